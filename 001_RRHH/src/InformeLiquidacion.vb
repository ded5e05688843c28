' Shows a monthly payroll settlement report built from a date range and optional branch,
' department, division and employee ranges. On load the fields are reset to the current month,
' captions are set, and the window state and gradient colours are read from ElriVo.xml; closing
' writes them back. Each range field filters keys, opens a lookup on "*", moves focus on Enter or
' the arrow keys, and fills its description label when validated. Mostrar runs Validaciones, then
' ArmarCondicion into the shared condicion field, then infLiquidacion, which passes that filter
' and the report type chosen by right click to the report builder.
Imports System.Xml
Imports VB = Microsoft.VisualBasic
Imports System.IO

Partial Class InformeLiquidacion

    ''' <summary>
    ''' InitializeComponent has to run before any handler here, because every method reads controls
    ''' that the designer code creates.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

    End Sub

    'Capturo los colores que cambio el Usuario
    Dim condicion As String
    ''' <summary>
    ''' Color1 and Color2 are assigned only here.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Refresh repaints the form, so OnPaintBackground redraws the gradient with the newly
        ' chosen colours.
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    'Dibuja el fondo de mi Formulario.
    Private Color1 As String
    Private Color2 As String
    ''' <summary>
    ''' Fills the whole client area with a diagonal gradient from TopLeftColor to BottomRightColor.
    ''' Errors while creating the brush or filling are swallowed, so a bad colour does not stop the
    ''' form from painting, and the Finally block disposes the brush whether or not the fill
    ''' succeeded.
    ''' </summary>
    Protected Overloads Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim oBrush As System.Drawing.Brush
        Try
            ' ForwardDiagonal blends from the rectangle's upper-left corner to its lower-right
            ' corner, so the gradient always spans the current client size.
            oBrush = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
            Dim formGraphics As System.Drawing.Graphics = e.Graphics
            formGraphics.FillRectangle(oBrush, Me.ClientRectangle)
        Catch
        Finally
            If Not oBrush Is Nothing Then oBrush.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' The gradient is sized to ClientRectangle, so the form is repainted on every resize to
    ''' stretch it over the new area.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Reads the per-user window state and gradient colours from ElriVo.xml in the folder of the
    ''' running assembly. The file and its configuration/Usuario element must exist, and every "add"
    ''' child needs both a "key" and a "value" attribute. The keys are the form Name, Name &amp;
    ''' "Color1" and Name &amp; "Color2". A value of "1" means maximized.
    ''' </summary>
    Private Sub Configuraciones()
        Dim info As FileInfo
        Dim nodes As XmlNode
        Dim asm As System.Reflection.Assembly

        ' The file is looked up beside the executing assembly, not in the working directory; if it
        ' is missing there, doc.Load throws and the form's load fails.
        asm = System.Reflection.Assembly.GetExecutingAssembly
        Dim direct As String = asm.Location
        Dim stringdir As String = System.IO.Path.GetDirectoryName(direct)
        info = New FileInfo(stringdir & "\ElriVo.xml")
        Dim doc As New XmlDocument
        doc.Load(info.FullName)

        ' Every add node is tested against all three keys independently. If a key appears twice,
        ' the later node wins. Nodes that are not add, such as XML comments, are skipped.
        For Each nodes In doc("configuration")("Usuario")
            If nodes.Name = "add" Then
                If nodes.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Any value other than "1", including "0" or blank, restores the normal window
                    ' state.
                    If nodes.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If nodes.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' A name that is not a known colour is read as its ARGB value in hexadecimal.
                    TopLeftColor.Color = ColorDesdeNombre(nodes.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If nodes.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(nodes.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes the current window state and gradient colours into the same ElriVo.xml entries that
    ''' Configuraciones reads, then saves the file. Only existing add entries are updated. A key
    ''' that is absent from the file is not created, so that setting is simply not kept between
    ''' sessions.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim info As FileInfo
        Dim nodes As XmlNode
        Dim asm As System.Reflection.Assembly

        asm = System.Reflection.Assembly.GetExecutingAssembly
        Dim direct As String = asm.Location
        Dim stringdir As String = System.IO.Path.GetDirectoryName(direct)
        info = New FileInfo(stringdir & "\ElriVo.xml")
        Dim doc As New XmlDocument
        doc.Load(info.FullName)
        For Each nodes In doc("configuration")("Usuario")
            If nodes.Name = "add" Then
                If nodes.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' A minimized window counts as not maximized and is stored as "0", which
                    ' Configuraciones reads back as Normal.
                    If Me.WindowState = FormWindowState.Maximized Then
                        nodes.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        nodes.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If nodes.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' Color.Name is the known colour's name, or the ARGB value in hexadecimal for
                    ' a custom colour, which is the form Configuraciones reads back.
                    nodes.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If nodes.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    nodes.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' The whole document is saved even if no key matched, which rewrites the file with
        ' unchanged content.
        doc.Save(info.FullName)
    End Sub
    ''' <summary>
    ''' Attached to the form's KeyPress by Texto; character 27 is Escape, which closes the form and
    ''' so triggers _Closing.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim tecla As Int16 = Asc(e.KeyChar)
        If tecla = 27 Then
            Close()
        End If
    End Sub
    ''' <summary>
    ''' Resets every criterion: all range fields and description labels are emptied. CheckBox2 (sent
    ''' as Departamento) is turned on and CheckBox3 (sent as Division) off. FlatCheckBox1 is on and
    ''' FlatCheckBox2 (sent as verEmpleados) is off. The dates cover the whole current month.
    ''' </summary>
    Private Sub Limpiar()
        ' Clearing condicion drops the previous filter; ArmarCondicion rebuilds it anyway before
        ' each report.
        condicion = ""
        Fecha1.ResetText()
        Fecha2.ResetText()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox6.Text = ""
        TextBox9.Text = ""
        TextBox10.Text = ""
        Label2.Text = ""
        Label4.Text = ""
        Label6.Text = ""
        Label8.Text = ""
        Label11.Text = ""
        Label13.Text = ""
        Label21.Text = ""
        Label22.Text = ""

        CheckBox2.Checked = True
        CheckBox3.Checked = False

        FlatCheckBox1.Checked = True
        FlatCheckBox2.Checked = False

        ' Fecha1 gets day "01" and Fecha2 gets the month's day count, both with an unpadded month
        ' and year; for a 30-day month Fecha2 starts with "30/". These values pass the day checks
        ' in Validaciones.
        Fecha1.Text = "01" & "/" & Now.Month.ToString & "/" & Now.Year.ToString
        Fecha2.Text = CStr(System.DateTime.DaysInMonth(Now.Year, Now.Month)) & "/" & Now.Month.ToString & "/" & Now.Year.ToString

    End Sub
    ''' <summary>
    ''' Sets captions and tooltips and attaches Salir to the form's KeyPress. Each AddHandler call
    ''' adds another subscription, so this runs once per form instance, from _Load.
    ''' </summary>
    Private Sub Texto()
        Label1.Text = "Desde División*"
        Label3.Text = "Hasta División*"
        Label5.Text = "Desde Empleado"
        Label7.Text = "Hasta Empleado"
        Label14.Text = "Desde Fecha"
        Label9.Text = "Hasta Fecha"
        Label10.Text = "Desde Departamento*"
        Label12.Text = "Hasta Departamento*"
        Label20.Text = "Desde Sucursal*"
        Label19.Text = "Hasta Sucursal*"
        cmdGenerar.Text = "&Mostrar"
        cmdLimpiar.Text = "&Limpiar"
        FlatCheckBox1.Text = "Visualizar Parámetros de Selección"
        Tool1.SetToolTip(cmdGenerar, "Inicia la Generación del Movimiento")
        Tool1.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub
    ''' <summary>
    ''' Limpiar fills the default criteria before Configuraciones applies the saved window state and
    ''' colours, so the saved settings are applied last.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()

    End Sub
#Region "Controles del Formulario Informe de Liquidación"
    ''' <summary>
    ''' Nothing is built unless every check passes. ArmarCondicion must run before infLiquidacion
    ''' because the report reads the condicion field it fills.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
        If Validaciones() Then
            ArmarCondicion()
            infLiquidacion()
        End If
    End Sub
    ''' <summary>
    ''' Report type sent to the report builder. It changes only on a right click on Mostrar and is
    ''' then kept for every later report from this form instance.
    ''' </summary>
    Private tipo As Integer
    ''' <summary>
    ''' Runs on any mouse button, but only the right button opens the type prompt. A Button raises
    ''' Click for the left button, so choosing a type does not by itself run the report.
    ''' </summary>
    Private Sub cmdGenerar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdGenerar.MouseDown
        Dim respuesta As String
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            respuesta = InputBox("Ingrese el tipo de reporte" & vbCrLf _
                             & "1 De todos los Empleados con IPS" & vbCrLf _
                             & "2 De todos los Empleados" & vbCrLf _
                             & "3 De los Honorarios Administrativos")
            ' The typed text is read as a number: "1" gives tipo 0, "2" gives tipo 1, and any
            ' other answer, including blank or Cancel, gives tipo 2. Without a right click, tipo
            ' keeps its Integer default of 0.
            Select Case Val(respuesta)
                Case 2
                    tipo = 1
                Case 1
                    tipo = 0
                Case Else
                    tipo = 2
            End Select
        End If
    End Sub
#End Region
#Region "Botones para Limpiar y Generar los Informes de Liquidación"
    Private Sub cmdLimpiar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub
#End Region
#Region "Fechas Desde y hasta"
    ''' <summary>
    ''' Enter (13) moves on to Fecha2; "*" (42) shows the date control's own Mensaje text.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim tecla As Int16 = Asc(e.KeyChar)
        If tecla = 13 Then
            Fecha2.Focus()
        End If
        If tecla = 42 Then
            Mensaje(Fecha1.Mensaje)
        End If
    End Sub
    ''' <summary>
    ''' Enter moves from the upper date to the first branch field, continuing the Enter chain
    ''' through the criteria.
    ''' </summary>
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim tecla As Int16 = Asc(e.KeyChar)
        If tecla = 13 Then
            TextBox10.Focus()
        End If
        If tecla = 42 Then
            Mensaje(Fecha2.Mensaje)
        End If
    End Sub
#End Region
#Region "Lista de Codigo de Sucursal"
    ''' <summary>
    ''' Characters not found in StringCadena are turned into 0 and swallowed, so Enter and "*" act
    ''' only if StringCadena contains them. On "*" the branch lookup runs, and a non-zero
    ''' Campo_clave_tablas afterwards is taken as the choice. Its key goes to Tag, its number to the
    ''' text and its description to Label22. The "*" itself is always swallowed.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim tecla As Int16 = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        End If
        If tecla = 13 Then
            TextBox9.Focus()
        End If
        If tecla = 42 Then
            Buscar_Tabla("SUCURSAL", "DESSUCURSAL", _
                         "CODSUCURSAL", "NUMSUCURSAL", _
                         "Buscar Sucursal de la Empresa")
            ' A zero key leaves the field, its Tag and its label unchanged.
            If CDbl(Campo_clave_tablas) <> 0 Then
                TextBox10.Tag = Campo_clave_tablas
                TextBox10.Text = Campo_numero_tablas
                Label22.Text = Campo_descripcion_tablas
            End If
            tecla = 0
        End If
        If tecla = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Upper branch bound: same key filter and lookup as TextBox10, with the description shown in
    ''' Label21 and Enter moving on to the first department field.
    ''' </summary>
    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        Dim tecla As Int16 = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        End If
        If tecla = 13 Then
            TextBox1.Focus()
        End If
        If tecla = 42 Then
            Buscar_Tabla("SUCURSAL", "DESSUCURSAL", _
                         "CODSUCURSAL", "NUMSUCURSAL", _
                         "Buscar Sucursal de la Empresa")
            If CDbl(Campo_clave_tablas) <> 0 Then
                TextBox9.Tag = Campo_clave_tablas
                TextBox9.Text = Campo_numero_tablas
                Label21.Text = Campo_descripcion_tablas
            End If
            tecla = 0
        End If
        If tecla = 0 Then
            e.Handled = True
        End If
    End Sub
#End Region
#Region "Lista de Codigo de Departamento Desde y hasta"
    ''' <summary>
    ''' Lower department bound; a lookup choice fills Tag, the department number and Label2, and
    ''' Enter moves to the upper bound.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim tecla As Int16 = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        End If
        If tecla = 13 Then
            TextBox2.Focus()
        End If
        If tecla = 42 Then
            Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", _
                         "CODDEPARTAMENTO", "NUMDEPARTAMENTO", _
                         "Buscar Departamento de la Empresa")
            If CDbl(Campo_clave_tablas) <> 0 Then
                TextBox1.Tag = Campo_clave_tablas
                TextBox1.Text = Campo_numero_tablas
                Label2.Text = Campo_descripcion_tablas
            End If
            tecla = 0
        End If
        If tecla = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Upper department bound; its description goes to Label4, and Enter moves on to the first
    ''' division field.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim tecla As Int16 = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        End If
        If tecla = 13 Then
            TextBox5.Focus()
        End If
        If tecla = 42 Then
            Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", _
                         "CODDEPARTAMENTO", "NUMDEPARTAMENTO", _
                         "Buscar Departamento de la Empresa")
            If CDbl(Campo_clave_tablas) <> 0 Then
                TextBox2.Tag = Campo_clave_tablas
                TextBox2.Text = Campo_numero_tablas
                Label4.Text = Campo_descripcion_tablas
            End If
            tecla = 0
        End If
        If tecla = 0 Then
            e.Handled = True
        End If
    End Sub
#End Region
#Region "Listado de División Desde Hasta"
    ''' <summary>
    ''' Lower division bound; a lookup choice fills Tag, the division number and Label11.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim tecla As Int16 = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        End If
        If tecla = 13 Then
            TextBox6.Focus()
        End If
        If tecla = 42 Then
            Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", _
                         "CODDIVISION", "NUMDIVISION", _
                         "Buscar División de la Empresa")
            If CDbl(Campo_clave_tablas) <> 0 Then
                TextBox5.Tag = Campo_clave_tablas
                TextBox5.Text = Campo_numero_tablas
                Label11.Text = Campo_descripcion_tablas
            End If
            tecla = 0
        End If
        If tecla = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Upper division bound; its description goes to Label13, and Enter moves on to the first
    ''' employee field.
    ''' </summary>
    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim tecla As Int16 = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        End If
        If tecla = 13 Then
            TextBox3.Focus()
        End If
        If tecla = 42 Then
            Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", _
                         "CODDIVISION", "NUMDIVISION", _
                         "Buscar División de la Empresa")
            If CDbl(Campo_clave_tablas) <> 0 Then
                TextBox6.Tag = Campo_clave_tablas
                TextBox6.Text = Campo_numero_tablas
                Label13.Text = Campo_descripcion_tablas
            End If
            tecla = 0
        End If
        If tecla = 0 Then
            e.Handled = True
        End If
    End Sub
#End Region
#Region "Listado de Empleados Desde y hasta"
    ''' <summary>
    ''' The employee lookup searches by surname and also lists name, identity document and IPS
    ''' number. The code is shown through CAST as text. After a choice, Label6 is filled by a
    ''' separate Descripcion_Tabla query joining trimmed surname and name, with Val turning the
    ''' chosen key into plain number text.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim tecla As Int16 = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        End If
        If tecla = 13 Then
            TextBox4.Focus()
        End If
        If tecla = 42 Then
            Buscar_Tabla("EMPLEADO", "APELLIDO", _
                         "CODEMPLEADO", "CAST(CODEMPLEADO AS CHAR(10))", _
                         "Buscar Empleado", , , , "NOMBRE", "Nombre", _
                         "DOCUMENTOIDENTIDAD", "DNI", _
                         "NUMEROIPS", "Número IPS")
            If CDbl(Campo_clave_tablas) <> 0 Then
                TextBox3.Tag = Campo_clave_tablas
                TextBox3.Text = Campo_numero_tablas
                Label6.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", CStr(Val(Campo_clave_tablas)), EmpCodigo)
            End If
            tecla = 0
        End If
        If tecla = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Upper employee bound, with the same lookup as TextBox3. Enter here jumps to Mostrar instead
    ''' of continuing to another field.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim tecla As Int16 = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        End If
        If tecla = 13 Then
            cmdGenerar.Focus()
        End If
        If tecla = 42 Then
            Buscar_Tabla("EMPLEADO", "APELLIDO", _
                         "CODEMPLEADO", "CAST(CODEMPLEADO AS CHAR(10))", _
                         "Buscar Empleado", , , , "NOMBRE", "Nombre", _
                         "DOCUMENTOIDENTIDAD", "DNI", _
                         "NUMEROIPS", "Número IPS")
            If CDbl(Campo_clave_tablas) <> 0 Then
                TextBox4.Tag = Campo_clave_tablas
                TextBox4.Text = Campo_numero_tablas
                Label8.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", CStr(Val(Campo_clave_tablas)), EmpCodigo)

            End If
            tecla = 0
        End If
        If tecla = 0 Then
            e.Handled = True
        End If
    End Sub
#End Region
#Region "Controles de mi Formulario para el KeyDown De los componentes"
    ''' <summary>
    ''' Up and Down move around a ring: Fecha1, Fecha2, TextBox10, TextBox9, TextBox1, TextBox2,
    ''' TextBox5, TextBox6, TextBox3, TextBox4 and back to Fecha1. This is the Enter order, except
    ''' that Enter on TextBox4 goes to Mostrar. Setting Handled keeps the arrow from also acting
    ''' inside the control. A new field has to be linked into both neighbours.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox4.Focus()
                e.Handled = True
            Case Keys.Down
                Me.Fecha2.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.Fecha1.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox10.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Texbox10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.Fecha2.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox9.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox9_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox9.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox10.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox9.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox1.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox5.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox2.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox6.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox5.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox6.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox4.Focus()
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Down from the last employee field wraps around to Fecha1, closing the ring.
    ''' </summary>
    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox3.Focus()
                e.Handled = True
            Case Keys.Down
                Me.Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub
#End Region
#Region "Validación de los Rango y Listado del Informe de Liquidación"
    ''' <summary>
    ''' Runs after focus leaves the date control and shows whatever message the control holds about
    ''' its content.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje)
    End Sub
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)
    End Sub
    ''' <summary>
    ''' descripcion_rango receives the text box, its label, the number column, the table and the
    ''' description column for the current company, and its result is shown through Mensaje. The
    ''' same pattern serves every department, division and branch bound.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Mensaje(funcion.descripcion_rango(TextBox1, Label2, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo))
    End Sub
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Mensaje(funcion.descripcion_rango(TextBox2, Label4, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo))
    End Sub
    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        Mensaje(funcion.descripcion_rango(TextBox5, Label11, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo))
    End Sub
    Private Sub TextBox6_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.Validated
        Mensaje(funcion.descripcion_rango(TextBox6, Label13, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo))
    End Sub
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        ' For employees, the Tag is also replaced with the result of Validar_Tabla on the typed
        ' code. Validaciones compares these Tags, not the texts, to check the employee range.
        Dim resultado As Object = funcion.descripcion_rango(TextBox3, Label6, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo)
        Mensaje(funcion.descripcion_rango(TextBox3, Label6, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
        TextBox3.Tag = funcion.Validar_Tabla("CODEMPLEADO", "EMPLEADO", "CODEMPLEADO", TextBox3.Text, EmpCodigo)
    End Sub
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Dim resultado As Object = funcion.descripcion_rango(TextBox4, Label8, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo)
        Mensaje(funcion.descripcion_rango(TextBox4, Label8, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
        TextBox4.Tag = funcion.Validar_Tabla("CODEMPLEADO", "EMPLEADO", "CODEMPLEADO", TextBox4.Text, EmpCodigo)
    End Sub
    Private Sub TextBox9_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.Validated
        Mensaje(funcion.descripcion_rango(TextBox9, Label21, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
    End Sub
    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        Mensaje(funcion.descripcion_rango(TextBox10, Label22, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
    End Sub
    ''' <summary>
    ''' Checks in a fixed order and stops at the first failure, showing a message and focusing the
    ''' field concerned; several date failures also clear that field. The dates must be the first
    ''' and last day of one month. Any range with both bounds filled must not run backwards, and a
    ''' bound left empty is not checked. True means ArmarCondicion and the report may run.
    ''' </summary>
    Public Function Validaciones() As Boolean
        Dim fecha As Date
        If Fecha1.FechaCadena = "" Then
            Mensaje("Ingrese una fecha")
            Fecha1.Focus()
            Return False
        ElseIf Fecha2.FechaCadena = "" Then
            Mensaje("Ingrese una fecha")
            Fecha2.Focus()
            Return False
        ElseIf Fecha1.FechaDate.Month <> Fecha2.FechaDate.Month Or Fecha1.FechaDate.Year <> Fecha2.FechaDate.Year Then
            Mensaje("La Fecha desde debe ser del mismo mes y del mismo año que la Fecha hasta")
            Fecha2.ResetText()
            Fecha2.Focus()
            Return False
        ElseIf Fecha1.Text.Substring(0, 2) <> "01" Then
            Mensaje("La fecha desde debe ser el primer dia del mes")
            Fecha1.ResetText()
            Fecha1.Focus()
            Return False
        Else
            ' Builds "days/month/year" from the month's length, so a 31-day month gives a string
            ' starting "31/". CDate parses it with the current culture, and the short-date form is
            ' then compared as text with Fecha2.FechaCadena, so both must use the same short-date
            ' format.
            Dim tF1 As String() = New String() {CStr(System.DateTime.DaysInMonth(Fecha1.FechaDate.Year, Fecha1.FechaDate.Month)), "/", Fecha1.FechaDate.Month.ToString, "/", Fecha1.FechaDate.Year.ToString}
            fecha = CDate(String.Concat(tF1))
            If fecha.ToShortDateString <> Fecha2.FechaCadena Then
                Mensaje("La fecha hasta debe ser el ultimo dia del mes")
                Fecha2.ResetText()
                Fecha2.Focus()
                Return False
            End If
        End If
        ' Branch codes are compared with the string < operator, so the order is that of the texts,
        ' not of their numeric values.
        If TextBox10.Text.Length <> 0 And TextBox9.Text.Length <> 0 Then
            If TextBox9.Text < TextBox10.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox9.Focus()
                Return False
            End If
        End If
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            If TextBox2.Text < TextBox1.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox2.Focus()
                Return False
            End If
        End If
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            If TextBox6.Text < TextBox5.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox6.Focus()
                Return False
            End If
        End If
        ' Tag holds the employee key set by a lookup or by Validar_Tabla. An unset Tag compares as
        ' zero and skips the check. The comparisons on these Object values rely on late binding.
        If TextBox3.Tag > 0 And TextBox4.Tag > 0 Then
            If TextBox3.Tag > TextBox4.Tag Then
                Mensaje("El Hasta no puede ser menor al Desde. Favor verifique.")
                TextBox4.Focus()
                Return False
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Rebuilds condicion from scratch as SQL predicates for branch, department, division and
    ''' employee, in that order, each beginning with "AND". For each pair, two bounds give a closed
    ''' range, one bound gives one comparison, and two empty boxes add nothing. Example: TextBox1
    ''' "A'B" with TextBox2 empty adds AND D.NUMDEPARTAMENTO &gt;= 'A''B'.
    ''' </summary>
    Private Sub ArmarCondicion()
        condicion = ""
        If TextBox10.Text.Length <> 0 And TextBox9.Text.Length <> 0 Then
            ' Text codes are quoted with each embedded apostrophe doubled, so an apostrophe in a
            ' code cannot end the SQL string literal.
            Me.condicion = condicion & "AND SS.NUMSUCURSAL >= '" & Replace(TextBox10.Text, "'", "''") & "' AND SS.NUMSUCURSAL <= '" & Replace(TextBox9.Text, "'", "''") & "' "
        End If
        If TextBox10.Text.Length <> 0 And TextBox9.Text.Length = 0 Then
            condicion = condicion & "AND SS.NUMSUCURSAL >= '" & Replace(TextBox10.Text, "'", "''") & "'"
        End If
        If TextBox10.Text.Length = 0 And TextBox9.Text.Length <> 0 Then
            condicion = condicion & "AND SS.NUMSUCURSAL <= '" & Replace(TextBox9.Text, "'", "''") & "' "
        End If
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            Me.condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & Replace(TextBox1.Text, "'", "''") & "' AND D.NUMDEPARTAMENTO <= '" & Replace(TextBox2.Text, "'", "''") & "' "
        End If
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length = 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & Replace(TextBox1.Text, "'", "''") & "'"
        End If
        If TextBox1.Text.Length = 0 And TextBox2.Text.Length <> 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO <= '" & Replace(TextBox2.Text, "'", "''") & "' "
        End If
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            Me.condicion = condicion & "AND DI.NUMDIVISION >= '" & Replace(TextBox5.Text, "'", "''") & "' AND DI.NUMDIVISION <= '" & Replace(TextBox6.Text, "'", "''") & "' "
        End If
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length = 0 Then
            condicion = condicion & "AND DI.NUMDIVISION >= '" & Replace(TextBox5.Text, "'", "''") & "'"
        End If
        If TextBox5.Text.Length = 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion & "AND DI.NUMDIVISION <= '" & Replace(TextBox6.Text, "'", "''") & "' "
        End If
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
            ' Employee codes go through Val and are written unquoted: "12x" becomes 12 and text
            ' without leading digits becomes 0.
            Me.condicion = condicion & "AND E.CODEMPLEADO >= " & Val(TextBox3.Text) & " AND E.CODEMPLEADO <= " & Val(TextBox4.Text) & " "
        End If
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length = 0 Then
            condicion = condicion & "AND E.CODEMPLEADO >= " & Val(TextBox3.Text) & ""
        End If
        If TextBox3.Text.Length = 0 And TextBox4.Text.Length <> 0 Then
            condicion = condicion & "AND E.CODEMPLEADO <= " & Val(TextBox4.Text) & " "
        End If
    End Sub
    ''' <summary>
    ''' canDecimales is filled by DecimalMoneda and read by infLiquidacion when the report is built.
    ''' </summary>
    Dim canDecimales As Integer
    Dim porcentaje As Decimal
    Dim importe As Decimal
    ''' <summary>
    ''' Picks the decimal count for amounts: 0 when the DECIMALES value of the currency MONEDA1 is
    ''' zero, otherwise the global CANDECIMALESIMPORTE.
    ''' </summary>
    Private Sub DecimalMoneda()
        If (funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo)) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub
    Private titulo As Integer
    Dim incluir As Integer
    Dim codmoneda As Long
    Dim cotizacion1 As String
    Dim cotizacion2 As String
    ''' <summary>
    ''' Turns the check boxes into 0/1 flags, creates a new viewer and a new report on each call,
    ''' and binds the report to the table returned by InfPlanillaLiquidacionSueldoTesoreriaMensual.
    ''' DecimalMoneda must run first, because canDecimales is one of the arguments.
    ''' </summary>
    Private Sub infLiquidacion()
        Dim cotizacionEval As String
        Dim fechahastaTMP As Date
        fechahastaTMP = CDate(Fecha2.FechaCadena)
        Ver = New RRHH.VerInformes
        DecimalMoneda()
        Dim agruparxdivision As Integer = 0
        Dim agruparxdepartamento As Integer = 0
        Dim agruparxrango As Integer = 0
        Dim SubtotalxSalarioproporcional As Integer = 0
        Dim Departamento As Integer = 0
        Dim Division As Integer = 0
        If CheckBox2.Checked = True Then
            Departamento = 1
        End If
        If CheckBox3.Checked = True Then
            Division = 1
        End If
        If FlatCheckBox1.Checked = True Then
            titulo = 1
        Else
            titulo = 0
        End If
        Dim verEmpleados As Integer
        verEmpleados = 0
        If FlatCheckBox2.Checked = True Then
            verEmpleados = 1
        End If
        reporte = New Reportes.InfPlanillaSalarioShoppingTesoreria
        ' Besides the date texts, the concept codes and tipo, the call receives condicion and
        ' CondicionFija, MDI's progress bar, and each range code joined to its description label
        ' with a space for the report header. An empty bound therefore arrives as a lone space
        ' plus an empty label.
        reporte.SetDataSource(informe.InfPlanillaLiquidacionSueldoTesoreriaMensual(Fecha1.FechaCadena, Fecha2.FechaCadena, _
             SUELDO, CStr(DIASLABORALES), CStr(HORASLABORALES), HORASLABORALES, CStr(ANTICIPO), _
             AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, AGUINALDO, _
             VACACIONES, MENSUAL, DESTAJO, JORNAL, SEMANAL, Faena, 0, MONEDA2, _
             cotizacionEval, tipo, CStr(SALARIOPROPORCIONAL), PRESTAMOS, IPS, codmoneda, _
             cotizacion1, cotizacion2, Me.TxtMoneda5.TxtMonedaBase, canDecimales, condicion, CondicionFija, 1, _
             CStr(MUTUAL), TIGO, UNIFORME, ALTERNATIVA, PAGARE, FACU, MEDICO, UsuCodigo, _
             SucCodigo, MDI.ProgressBar1, ADICIONALNOCTUNO, TextBox1.Text & " " & Label2.Text, TextBox2.Text & " " & Label4.Text, _
             TextBox5.Text & " " & Label11.Text, TextBox6.Text & " " & Label13.Text, TextBox3.Text & " " & Label6.Text, TextBox4.Text & " " & Label8.Text, _
             Departamento, Division, verEmpleados))
        ' The viewer opens maximized with the group tree hidden. Show is modeless, so this form
        ' stays usable and each Mostrar opens a further viewer.
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub
    ''' <summary>
    ''' Builds the detFormaPago schema, then sets detFormaPago to the table DsRecorrerFormasPago1
    ''' returns for the numeric payment code and the two parsed dates.
    ''' </summary>
    Private Sub CargarFormaDePago(ByVal codpago As String)
        MakeTableFormaPago()
        detFormaPago = SentFormaPago.DsRecorrerFormasPago1(Val(codpago), _
                   CDate(Fecha1.FechaCadena), CDate(Fecha2.FechaCadena))
    End Sub
    Dim SentEmpleado As New SentEmpleado.Empleado
    Dim newrow1 As DataRow
    ''' <summary>
    ''' Sent to the report builder right after condicion; nothing in this form assigns it, so it
    ''' stays an empty string.
    ''' </summary>
    Dim CondicionFija As String = ""
    Dim SentFormaPago As New SentLiquidacionFormaPago.LiquidacionFormaPago
    Dim importetotal As New TxtMoneda.TxtMoneda
    Dim detFormaPago As DataTable
    Dim modificaPagos As Integer = 0
    ''' <summary>
    ''' Creates an empty in-memory table of payment lines keyed by LIN, so every row needs a unique,
    ''' non-null LIN. Columns take the order of the Add calls, not of the declarations: LIN, then
    ''' payment type, currency, rates, amount and cash columns, then concept, egress number and bank
    ''' columns. Rates and amounts are held as strings.
    ''' </summary>
    Private Sub MakeTableFormaPago()
        Dim key(1) As DataColumn
        detFormaPago = New DataTable("detFormaPago")

        Dim detFormaPagoLIN As New DataColumn("LIN", GetType(Long))
        Dim detFormaPagoCODCONCEPTO As New DataColumn("CODCONCEPTO", GetType(String))
        Dim detFormaPagoNUMCONCEPTO As New DataColumn("NUMCONCEPTO", GetType(String))
        Dim detFormaPagoDESCONCEPTO As New DataColumn("DESCONCEPTO", GetType(String))
        Dim detFormaPagoCODTIPOPAGO As New DataColumn("CODTIPOPAGO", GetType(Long))
        Dim detFormaPagoNUMTIPOPAGO As New DataColumn("NUMTIPOPAGO", GetType(String))
        Dim detFormaPagoCODMONEDA As New DataColumn("CODMONEDA", GetType(Long))
        Dim detFormaPagoNUMMONEDA As New DataColumn("NUMMONEDA", GetType(String))
        Dim detFormaPagoCOTIZACION1 As New DataColumn("COTIZACION1", GetType(String))
        Dim detFormaPagoCOTIZACION2 As New DataColumn("COTIZACION2", GetType(String))
        Dim detFormaPagoIMPORTE As New DataColumn("IMPORTE", GetType(String))
        Dim detFormaPagoNUMCAJA As New DataColumn("NUMCAJA", GetType(String))
        Dim detFormaPagoNUMEROCAJA As New DataColumn("NUMEROCAJA", GetType(String))
        Dim detFormaPagoNUMEROEGRESO As New DataColumn("NUMEROEGRESO", GetType(String))
        Dim detFormaPagoCODBANCO As New DataColumn("CODBANCO", GetType(String))
        Dim detFormaPagoNUMBANCO As New DataColumn("NUMBANCO", GetType(String))
        Dim detFormaPagoDESBANCO As New DataColumn("DESBANCO", GetType(String))
        Dim detFormaPagoCUENTABANCARIA As New DataColumn("CUENTABANCARIA", GetType(String))

        detFormaPago.Columns.Add(detFormaPagoLIN)
        key(0) = detFormaPagoLIN
        detFormaPago.PrimaryKey = key

        detFormaPago.Columns.Add(detFormaPagoCODTIPOPAGO)
        detFormaPago.Columns.Add(detFormaPagoNUMTIPOPAGO)
        detFormaPago.Columns.Add(detFormaPagoCODMONEDA)
        detFormaPago.Columns.Add(detFormaPagoNUMMONEDA)
        detFormaPago.Columns.Add(detFormaPagoCOTIZACION1)
        detFormaPago.Columns.Add(detFormaPagoCOTIZACION2)
        detFormaPago.Columns.Add(detFormaPagoIMPORTE)
        detFormaPago.Columns.Add(detFormaPagoNUMCAJA)
        detFormaPago.Columns.Add(detFormaPagoNUMEROCAJA)
        detFormaPago.Columns.Add(detFormaPagoCODCONCEPTO)
        detFormaPago.Columns.Add(detFormaPagoNUMCONCEPTO)
        detFormaPago.Columns.Add(detFormaPagoDESCONCEPTO)
        detFormaPago.Columns.Add(detFormaPagoNUMEROEGRESO)
        detFormaPago.Columns.Add(detFormaPagoCODBANCO)
        detFormaPago.Columns.Add(detFormaPagoNUMBANCO)
        detFormaPago.Columns.Add(detFormaPagoDESBANCO)
        detFormaPago.Columns.Add(detFormaPagoCUENTABANCARIA)

    End Sub
    Private Sub Label21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label21.Click

    End Sub

    Private Sub TextBox6_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.TextChanged

    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged

    End Sub

    Private Sub TextBox4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged

    End Sub

    Private Sub Fecha1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.TextChanged

    End Sub

#End Region
End Class
