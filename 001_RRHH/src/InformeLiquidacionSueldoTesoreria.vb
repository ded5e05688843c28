Imports System.Windows.Forms
Imports System.Reflection
Imports System.IO
Imports System.Xml
Imports [Interface].MiPrincipal
Imports Reportes
Imports System.ComponentModel
''' <summary>
''' Collects a payroll period and optional branch, department, division and employee number ranges,
''' then shows a treasury payroll settlement report for one whole calendar month. On load, fields
''' are reset to the current month, captions are set, and the saved window state and gradient
''' colours are read from ElriVo.xml next to the executable; closing writes them back. Each range
''' box takes filtered keystrokes, opens a lookup on '*', and shares one Up/Down/Enter focus chain
''' with the dates. Clicking Mostrar runs Validaciones, then ArmarCondicion, which fills the shared
''' condicion text, then infLiquidacion, which passes that text, tipo and the decimal count to the
''' report data source. A right-click on the same button picks the value of tipo, and it stays in
''' force until changed again.
''' </summary>
Public Class InformeLiquidacionSueldoTesoreria
    Dim condicion, Color1, Color2 As String
    Dim canDecimales As Integer
    'para impresion
    Dim porcentaje, importe As Decimal
    Dim tipo, titulo, incluir As Integer
    'Para Divisas
    Dim codmoneda As Long
    Dim cotizacion1 As String
    Dim cotizacion2 As String
    Dim SentEmpleado As New SentEmpleado.Empleado
    Dim newrow1 As DataRow
    Dim CondicionFija As String = ""

    Dim SentFormaPago As New SentLiquidacionFormaPago.LiquidacionFormaPago
    Dim importetotal As New TxtMoneda.TxtMoneda
    Dim detFormaPago As DataTable
    Dim modificaPagos As Integer = 0
    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

    ''' <summary>
    ''' Color1 and Color2 keep the colour names in step with the two pickers, and the refresh
    ''' repaints the gradient at once with the new colours.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        Me.Refresh()
        Color1 = Me.TopLeftColor.Color.Name.ToString()
        Color2 = Me.BottomRightColor.Color.Name.ToString()
    End Sub
    ''' <summary>
    ''' Paints the whole client area as a diagonal gradient from the top-left picker colour to the
    ''' bottom-right one. If the brush cannot be built, for example when a minimized form has an
    ''' empty client rectangle, the empty Catch skips the fill, and b stays Nothing so Finally
    ''' disposes only a brush that was created.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        Dim b As Brush
        Try
            b = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, _
                    Me.TopLeftColor.Color, Me.BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(b, ClientRectangle)
        Catch
        Finally
            If Not b Is Nothing Then
                b.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Forces a full repaint on every resize so the gradient is stretched over the new client
    ''' rectangle and does not keep stale bands.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Reads ElriVo.xml from the executable's folder and walks the "add" nodes under
    ''' configuration/Usuario. Keys are matched against the form's Name: the bare name holds "1" for
    ''' maximized and anything else for normal, and Name &amp; "Color1"/"Color2" hold the gradient
    ''' colours. A missing file or a missing configuration/Usuario element makes this throw, and the
    ''' form's load fails.
    ''' </summary>
    Private Sub Configuraciones()
        Dim a As [Assembly]
        Dim archivo As FileInfo
        Dim x As XmlNode
        Dim s As String
        'Obtiene los valores del archivo de configuraciones
        a = Assembly.GetExecutingAssembly
        s = a.Location
        s = Path.GetDirectoryName(s)
        archivo = New System.IO.FileInfo(s & "\ElriVo.xml")
        Dim conf As XmlDocument = New XmlDocument
        conf.Load(archivo.FullName)
        For Each x In conf.Item("configuration").Item("Usuario")
            If x.Name = "add" Then
                If x.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If x.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If x.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    Me.TopLeftColor.Color = ColorDesdeNombre(x.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If x.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(x.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Mirror of Configuraciones: rewrites the same three keys from the current window state and
    ''' picker colours, then saves the file. It only updates "add" nodes that already exist, so a
    ''' form whose keys are absent from the file never gets them saved. Color.Name gives a known
    ''' colour's name or an ARGB hex string for other colours.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        'Guarda los valores en el archivo de configuracion
        Dim a As [Assembly]
        Dim archivo As FileInfo
        Dim x As XmlNode
        Dim s As String
        a = Assembly.GetExecutingAssembly
        s = a.Location
        s = Path.GetDirectoryName(s)
        archivo = New System.IO.FileInfo(s & "\ElriVo.xml")
        Dim conf As XmlDocument = New XmlDocument
        conf.Load(archivo.FullName)
        For Each x In conf.Item("configuration").Item("Usuario")
            If x.Name = "add" Then
                If x.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        x.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        x.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If x.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    x.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString()
                End If
                If x.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    x.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString()
                End If
            End If
        Next
        conf.Save(archivo.FullName)
    End Sub
    ''' <summary>
    ''' Esc (27) closes the form. It is attached in Texto with AddHandler, not with Handles.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 27 Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Resets every range box, its description label and the check boxes to their defaults, and
    ''' presets the period to the current month. Both dates are built as day/month/year text before
    ''' CDate, so they parse as intended only under a day-first culture. In a 30-day month, the end
    ''' date is built as "30/&lt;month&gt;/&lt;year&gt;" from DaysInMonth. tipo is not reset here.
    ''' </summary>
    Private Sub Limpiar()
        condicion = ""
        Me.Fecha1.ResetText()
        Me.Fecha2.ResetText()
        Me.TextBox1.Text = ""
        Me.TextBox2.Text = ""
        Me.TextBox3.Text = ""
        Me.TextBox4.Text = ""
        Me.TextBox5.Text = ""
        Me.TextBox6.Text = ""
        Me.TextBox9.Text = ""
        Me.TextBox10.Text = ""
        Me.Label2.Text = ""
        Me.Label4.Text = ""
        Me.Label6.Text = ""
        Me.Label8.Text = ""
        Me.Label11.Text = ""
        Me.Label13.Text = ""
        Me.Label21.Text = ""
        Me.Label22.Text = ""
        Me.CheckBox1.Checked = True
        Me.CheckBox2.Checked = False
        Me.CheckBox3.Checked = False
        Me.FlatCheckBox1.Checked = True
        Me.FlatCheckBox2.Checked = False
        Me.Fecha1.Text = CDate("01/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString
        Me.Fecha2.Text = CDate(CStr(DateTime.DaysInMonth(Now.Year, Now.Month)) & "/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString
    End Sub

    ''' <summary>
    ''' Sets the captions and tooltips and hooks Esc to Salir. It runs once from _Load, and calling
    ''' it again would attach Salir a second time.
    ''' </summary>
    Private Sub Texto()
        Label1.Text = "Desde Departamento"
        Label3.Text = "Hasta Departamento"
        Label5.Text = "Desde Empleado"
        Label7.Text = "Hasta Empleado"
        Label14.Text = "Desde Fecha"
        Label9.Text = "Hasta Fecha"
        Label10.Text = "Desde División"
        Label12.Text = "Hasta División"
        Label20.Text = "Desde Sucursal"
        Label19.Text = "Hasta Sucursal"
        cmdGenerar.Text = "&Mostrar"
        cmdLimpiar.Text = "&Limpiar"
        FlatCheckBox1.Text = "Visualizar Parámetros de Selección"
        Tool1.SetToolTip(cmdGenerar, "Inicia la Generación del Movimiento")
        Tool1.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")
        AddHandler MyBase.KeyPress, AddressOf Salir
    End Sub

    ''' <summary>
    ''' Configuraciones runs last so the saved window state and colours override what Limpiar and
    ''' the designer set.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Principal.AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()
    End Sub

    ''' <summary>
    ''' Validaciones must pass before ArmarCondicion, because the filter is built straight from the
    ''' range boxes. ArmarCondicion must run before infLiquidacion, which reads condicion.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
        If Validaciones() Then
            ArmarCondicion()
            infLiquidacion()
        End If
    End Sub

    ''' <summary>
    ''' Right-clicking Mostrar asks for the report type. "1" sets tipo to 0 and "2" sets tipo to 1.
    ''' Any other reply, including an empty one from Cancel, sets tipo to 2. Until a right-click
    ''' happens, tipo keeps its Integer default of 0.
    ''' </summary>
    Private Sub cmdGenerar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdGenerar.MouseDown
        If e.Button = MouseButtons.Right Then
            Dim respuesta As String
            respuesta = InputBox("Ingrese el tipo de reporte" & vbCrLf & "1 De todos los Empleados con IPS" & vbCrLf & "2 De todos los Empleados" & vbCrLf & "3 De los Honorarios Administrativos")
            If respuesta = "2" Then
                tipo = 1
            Else
                If respuesta = "1" Then
                    tipo = 0
                Else
                    tipo = 2
                End If
            End If
        End If
    End Sub

    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub

    ''' <summary>
    ''' Enter (13) moves on to the end date, and '*' (42) shows the date control's own Mensaje text.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            Fecha2.Focus()
        End If
        If KeyAscii = 42 Then
            Principal.Mensaje(Fecha1.Mensaje, Nothing)
        End If
    End Sub
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            TextBox10.Focus()
        End If
        If KeyAscii = 42 Then
            Principal.Mensaje(Fecha2.Mensaje, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Every range box follows this pattern. A character not found in Principal.StringCadena is
    ''' zeroed and swallowed. Enter moves to the next box in the chain and '*' opens a lookup, and
    ''' each of these happens only if that character is itself in StringCadena. On '*' the key is
    ''' swallowed after the lookup so it never reaches the text.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If InStr(Principal.StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox9.Focus()
            End If
            If KeyAscii = 42 Then
                ' If a row is picked, Campo_clave_tablas is nonzero. The box then keeps the row's
                ' key in Tag, shows the row's number as its text and puts the description in its
                ' label. A cancelled lookup leaves all three untouched.
                MdBuscador.Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If MdBuscador.Campo_clave_tablas <> 0 Then
                    Me.TextBox10.Tag = MdBuscador.Campo_clave_tablas
                    Me.TextBox10.Text = MdBuscador.Campo_numero_tablas
                    Me.Label22.Text = MdBuscador.Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Second branch box: Enter moves on to the first department box, and its lookup fills Label21.
    ''' </summary>
    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If InStr(Principal.StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox1.Focus()
            End If
            If KeyAscii = 42 Then
                MdBuscador.Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If MdBuscador.Campo_clave_tablas <> 0 Then
                    Me.TextBox9.Tag = MdBuscador.Campo_clave_tablas
                    Me.TextBox9.Text = MdBuscador.Campo_numero_tablas
                    Me.Label21.Text = MdBuscador.Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' First department box. Its lookup over DEPARTAMENTOEMPRESA fills TextBox1 and Label2, and
    ''' Enter moves to TextBox2.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If InStr(Principal.StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox2.Focus()
            End If
            If KeyAscii = 42 Then
                MdBuscador.Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If MdBuscador.Campo_clave_tablas <> 0 Then
                    Me.TextBox1.Tag = MdBuscador.Campo_clave_tablas
                    Me.TextBox1.Text = MdBuscador.Campo_numero_tablas
                    Me.Label2.Text = MdBuscador.Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If InStr(Principal.StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox5.Focus()
            End If
            If KeyAscii = 42 Then
                MdBuscador.Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If MdBuscador.Campo_clave_tablas <> 0 Then
                    Me.TextBox2.Tag = MdBuscador.Campo_clave_tablas
                    Me.TextBox2.Text = MdBuscador.Campo_numero_tablas
                    Me.Label4.Text = MdBuscador.Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' First division box. Its lookup over DIVISIONEMPRESA fills TextBox5 and Label11, and Enter
    ''' moves to TextBox6.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If InStr(Principal.StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox6.Focus()
            End If
            If KeyAscii = 42 Then
                MdBuscador.Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If MdBuscador.Campo_clave_tablas <> 0 Then
                    Me.TextBox5.Tag = MdBuscador.Campo_clave_tablas
                    Me.TextBox5.Text = MdBuscador.Campo_numero_tablas
                    Me.Label11.Text = MdBuscador.Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If InStr(Principal.StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox3.Focus()
            End If
            If KeyAscii = 42 Then
                MdBuscador.Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If MdBuscador.Campo_clave_tablas <> 0 Then
                    Me.TextBox6.Tag = MdBuscador.Campo_clave_tablas
                    Me.TextBox6.Text = MdBuscador.Campo_numero_tablas
                    Me.Label13.Text = MdBuscador.Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' First employee box. It searches EMPLEADO by surname and passes extra column/caption pairs
    ''' for name, identity document and IPS number to the lookup.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If InStr(Principal.StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox4.Focus()
            End If
            If KeyAscii = 42 Then
                MdBuscador.Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If MdBuscador.Campo_clave_tablas <> 0 Then
                    Me.TextBox3.Tag = MdBuscador.Campo_clave_tablas
                    Me.TextBox3.Text = MdBuscador.Campo_numero_tablas
                    ' The label is not taken from the lookup's description. It is fetched again as
                    ' trimmed surname plus name for the chosen key, within the current company.
                    Me.Label6.Text = Principal.funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", CStr(Val(MdBuscador.Campo_clave_tablas)), Principal.EmpCodigo)
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Last field in the Enter chain: Enter here moves focus to Mostrar.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If InStr(Principal.StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                cmdGenerar.Focus()
            End If
            If KeyAscii = 42 Then
                MdBuscador.Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If MdBuscador.Campo_clave_tablas <> 0 Then
                    Me.TextBox4.Tag = MdBuscador.Campo_clave_tablas
                    Me.TextBox4.Text = MdBuscador.Campo_numero_tablas
                    Me.Label8.Text = Principal.funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", CStr(Val(MdBuscador.Campo_clave_tablas)), Principal.EmpCodigo)
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Up and Down walk one loop: Fecha1, Fecha2, TextBox10, TextBox9, TextBox1, TextBox2,
    ''' TextBox5, TextBox6, TextBox3, TextBox4 and back to Fecha1. Up from Fecha1 wraps to TextBox4.
    ''' Handled stops the control from acting on the arrow itself.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha2.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox10.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Texbox10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox9.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox9_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox9.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox10.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox9.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox5.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox6.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox5.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox6.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox4.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Down from the last employee box wraps to Fecha1, closing the arrow-key loop.
    ''' </summary>
    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' On leaving a date, its Mensaje text is shown through Principal.Mensaje.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Principal.Mensaje(Fecha1.Mensaje, Nothing)
    End Sub
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Principal.Mensaje(Fecha2.Mensaje, Nothing)
    End Sub
    ''' <summary>
    ''' On leaving a range box, descripcion_rango gets the box, its label, the number column, the
    ''' table, the description column and the company code, and whatever text it returns is shown.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Principal.Mensaje(Principal.funcion.descripcion_rango(TextBox1, Label2, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", CStr(Principal.EmpCodigo)), Nothing)
    End Sub
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Principal.Mensaje(Principal.funcion.descripcion_rango(TextBox2, Label4, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", CStr(Principal.EmpCodigo)), Nothing)
    End Sub

    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        Principal.Mensaje(Principal.funcion.descripcion_rango(TextBox5, Label11, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", CStr(Principal.EmpCodigo)), Nothing)
    End Sub
    Private Sub TextBox6_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.Validated
        Principal.Mensaje(Principal.funcion.descripcion_rango(TextBox6, Label13, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", CStr(Principal.EmpCodigo)), Nothing)
    End Sub

    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        ' For employees, the description column is passed as a SQL expression that joins surname
        ' and name, not as a single column.
        Principal.Mensaje(Principal.funcion.descripcion_rango(TextBox3, Label6, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", CStr(Principal.EmpCodigo)), Nothing)
    End Sub
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Principal.Mensaje(Principal.funcion.descripcion_rango(TextBox4, Label8, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", CStr(Principal.EmpCodigo)), Nothing)
    End Sub

    Private Sub TextBox9_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.Validated
        Principal.Mensaje(Principal.funcion.descripcion_rango(TextBox9, Label21, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", CStr(Principal.EmpCodigo)), Nothing)
    End Sub
    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        Principal.Mensaje(Principal.funcion.descripcion_rango(TextBox10, Label22, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", CStr(Principal.EmpCodigo)), Nothing)
    End Sub

    ''' <summary>
    ''' The checks run in a fixed order and stop at the first failure, which is reported and given
    ''' focus: both dates present, same month and year, start on day one, end on the last day, then
    ''' each start/end pair in order. For a February period in a leap year, the end date must read
    ''' as day 29.
    ''' </summary>
    Public Function Validaciones() As Boolean
        If Fecha1.FechaCadena = "" Then
            Principal.Mensaje("Ingrese una fecha", Nothing)
            Fecha1.Focus()
            Return False
        End If
        If Fecha2.FechaCadena = "" Then
            Principal.Mensaje("Ingrese una fecha", Nothing)
            Fecha2.Focus()
            Return False
        End If
        ' Or evaluates both sides, so each date is read for both the month and the year
        ' comparison.
        If Fecha1.FechaDate.Month <> Fecha2.FechaDate.Month Or Fecha1.FechaDate.Year <> Fecha2.FechaDate.Year Then
            Principal.Mensaje("La Fecha desde debe ser del mismo mes y del mismo año que la Fecha hasta", Nothing)
            ' Only the date judged wrong is cleared, so the user re-enters just that one.
            Fecha2.ResetText()
            Fecha2.Focus()
            Return False
        End If
        ' Checks the first two characters of the displayed text, so it relies on the date showing
        ' a two-digit day first.
        If Fecha1.Text.Substring(0, 2) <> "01" Then
            Principal.Mensaje("La fecha desde debe ser el primer dia del mes", Nothing)
            Fecha1.ResetText()
            Fecha1.Focus()
            Return False
        End If
        Dim ultimoDia As Date
        ' Rebuilds the last day of the start date's month as day/month/year text, then compares
        ' its short-date form with Fecha2's text. Both must use the same short-date format for a
        ' correct end date to match.
        ultimoDia = CDate(CStr(System.DateTime.DaysInMonth(CDate(Fecha1.FechaCadena).Year, CDate(Fecha1.FechaCadena).Month)) & "/" & CDate(Fecha1.FechaCadena).Month.ToString & "/" & CDate(Fecha1.FechaCadena).Year.ToString)
        If ultimoDia.ToShortDateString <> Fecha2.FechaCadena Then
            Principal.Mensaje("La fecha hasta debe ser el ultimo dia del mes", Nothing)
            Fecha2.ResetText()
            Fecha2.Focus()
            Return False
        End If
        ' A pair is compared only when both ends are filled. The comparison is on text, character
        ' by character, so "10" counts as lower than "9".
        If TextBox10.Text.Length <> 0 And TextBox9.Text.Length <> 0 Then
            If TextBox9.Text < TextBox10.Text Then
                Principal.Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                TextBox9.Focus()
                Return False
            End If
        End If
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            If TextBox2.Text < TextBox1.Text Then
                Principal.Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                TextBox2.Focus()
                Return False
            End If
        End If
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            If TextBox6.Text < TextBox5.Text Then
                Principal.Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                TextBox6.Focus()
                Return False
            End If
        End If
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
            If TextBox4.Text < TextBox3.Text Then
                Principal.Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                TextBox4.Focus()
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Rebuilds condicion from empty each time. Each filled range adds an independent fragment that
    ''' starts with AND, so the text is meant to follow an existing WHERE clause in the report
    ''' query. Both ends filled give a closed range, and one end gives an open range. For example,
    ''' TextBox1 "3" with TextBox2 empty yields AND D.NUMDEPARTAMENTO &gt;= '3'. Values are quoted,
    ''' so the database also compares them as text.
    ''' </summary>
    Private Sub ArmarCondicion()
        condicion = ""

        ' TextBox10 is always the lower branch bound and TextBox9 the upper, matching the pair
        ' order in Validaciones.
        If TextBox10.Text.Length <> 0 And TextBox9.Text.Length <> 0 Then
            condicion = condicion & "AND SS.NUMSUCURSAL >= '" & TextBox10.Text & "' AND SS.NUMSUCURSAL <= '" & TextBox9.Text & "' "
        End If
        If TextBox10.Text.Length <> 0 And TextBox9.Text.Length = 0 Then
            condicion = condicion & "AND SS.NUMSUCURSAL >= '" & TextBox10.Text & "'"
        End If
        If TextBox10.Text.Length = 0 And TextBox9.Text.Length <> 0 Then
            condicion = condicion & "AND SS.NUMSUCURSAL <= '" & TextBox9.Text & "' "
        End If

        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & TextBox1.Text & "' AND D.NUMDEPARTAMENTO <= '" & TextBox2.Text & "' "
        End If
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length = 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & TextBox1.Text & "'"
        End If
        If TextBox1.Text.Length = 0 And TextBox2.Text.Length <> 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO <= '" & TextBox2.Text & "' "
        End If

        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion & "AND DI.NUMDIVISION >= '" & TextBox5.Text & "' AND DI.NUMDIVISION <= '" & TextBox6.Text & "' "
        End If
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length = 0 Then
            condicion = condicion & "AND DI.NUMDIVISION >= '" & TextBox5.Text & "'"
        End If
        If TextBox5.Text.Length = 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion & "AND DI.NUMDIVISION <= '" & TextBox6.Text & "' "
        End If


        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
            condicion = condicion & "AND E.NUMEMPLEADO >= '" & TextBox3.Text & "' AND E.NUMEMPLEADO <= '" & TextBox4.Text & "' "
        End If
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length = 0 Then
            condicion = condicion & "AND E.NUMEMPLEADO >= '" & TextBox3.Text & "'"
        End If
        If TextBox3.Text.Length = 0 And TextBox4.Text.Length <> 0 Then
            condicion = condicion & "AND E.NUMEMPLEADO <= '" & TextBox4.Text & "' "
        End If
    End Sub

    ''' <summary>
    ''' If the DECIMALES value for Principal.MONEDA1 in the current company equals 0, amounts use 0
    ''' decimals. Otherwise they use the global CANDECIMALESIMPORTE. The report needs canDecimales,
    ''' so this must run before the data source is built.
    ''' </summary>
    Private Sub DecimalMoneda()
        If Principal.funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", Principal.MONEDA1, Principal.EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = Principal.CANDECIMALESIMPORTE
        End If
    End Sub

    ''' <summary>
    ''' Builds a fresh viewer and report on every click and fills the report from the data function.
    ''' That function receives the period, tipo, the currency fields, canDecimales, condicion, the
    ''' range captions and the department, division and extra-row flags.
    ''' </summary>
    Private Sub infLiquidacion()

        Dim hasta As Date
        Dim dep1, dep0, div1, div0, suc0, ordenar0 As Integer

        hasta = CDate(Fecha2.FechaCadena)

        Principal.Ver = New VerInformes
        DecimalMoneda()

        ' This local incluir hides the field of the same name, so the value passed to the report
        ' comes from FlatCheckBox2 only.
        Dim incluir As Integer
        suc0 = 0
        dep0 = 0
        div0 = 0
        ordenar0 = 0
        div1 = 0
        dep1 = 0
        ' Each check box becomes a 0/1 flag. suc0 is set here but not passed to the data function.
        ' titulo is stored in the field.
        If Me.CheckBox1.Checked = True Then suc0 = 1
        If Me.CheckBox2.Checked = True Then dep0 = 1
        If Me.CheckBox3.Checked = True Then div0 = 1
        If Me.FlatCheckBox1.Checked = True Then titulo = 1 Else titulo = 0
        incluir = 0
        If Me.FlatCheckBox2.Checked = True Then
            incluir = 1
        End If

        Principal.reporte = New InfPlanillaSalarioTesoreria
        ' The progress bar on MDI is passed in, and so are the "number description" captions for
        ' each range. codmoneda and both cotizacion fields go in with whatever values they hold,
        ' their defaults unless set elsewhere.
        Principal.reporte.SetDataSource(informe.InfPlanillaLiquidacionSueldoTesoreriaMensual(Fecha1.FechaCadena, Fecha2.FechaCadena, SUELDO, CStr(DIASLABORALES), CStr(HORASLABORALES), HORASLABORALES, CStr(ANTICIPO), AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, AGUINALDO, VACACIONES, MENSUAL, DESTAJO, JORNAL, SEMANAL, FAENA, 0, MONEDA2, "", tipo, CStr(SALARIOPROPORCIONAL), PRESTAMOS, IPS, codmoneda, cotizacion1, cotizacion2, 0, canDecimales, condicion, CondicionFija, 1, CStr(MUTUAL), TIGO, UNIFORME, ALTERNATIVA, PAGARE, FACU, MEDICO, UsuCodigo, SucCodigo, MDI.ProgressBar1, ADICIONALNOCTUNO, TextBox1.Text & " " & Label2.Text, TextBox2.Text & " " & Label4.Text, TextBox5.Text & " " & Label11.Text, TextBox6.Text & " " & Label13.Text, TextBox3.Text & " " & Label6.Text, TextBox4.Text & " " & Label8.Text, dep0, div0, incluir))

        ' Hides the viewer's group tree, then binds the report and shows the viewer maximized,
        ' without blocking this form.
        Principal.Ver.MyCrystalReportViewer1.DisplayGroupTree = False

        Principal.Ver.MyCrystalReportViewer1.ReportSource = Principal.reporte
        Principal.Ver.WindowState = FormWindowState.Maximized
        Principal.Ver.Show()

    End Sub

    ''' <summary>
    ''' Builds the empty detFormaPago schema, then points detFormaPago at the table that
    ''' DsRecorrerFormasPago1 returns for the numeric payment code and the selected period. Val
    ''' turns non-numeric text into 0.
    ''' </summary>
    Private Sub CargarFormaDePago(ByVal codpago As String)
        MakeTableFormaPago()
        detFormaPago = SentFormaPago.DsRecorrerFormasPago1(CLng(Val(codpago)), CDate(Fecha1.FechaCadena), CDate(Fecha2.FechaCadena))
    End Sub
    ''' <summary>
    ''' Defines an in-memory payment-detail table keyed on LIN. Most columns are typed as String,
    ''' even amounts and codes, apart from the Long type, currency and line columns.
    ''' </summary>
    Private Sub MakeTableFormaPago()
        detFormaPago = New DataTable("detFormaPago")

        Dim primary(1) As DataColumn

        'Creando Columnas
        Dim Lin As New DataColumn("LIN", GetType(Long))
        Dim Codtipopago As New DataColumn("CODTIPOPAGO", GetType(Long))
        Dim Numtipopago As New DataColumn("NUMTIPOPAGO", GetType(String))
        Dim ColCodMoneda As New DataColumn("CODMONEDA", GetType(Long))
        Dim NumMoneda As New DataColumn("NUMMONEDA", GetType(String))
        ' Inside this method, this local column hides the cotizacion1 field.
        Dim cotizacion1 As New DataColumn("COTIZACION1", GetType(String))
        Dim ColCotizacion2 As New DataColumn("COTIZACION2", GetType(String))
        Dim importe As New DataColumn("IMPORTE", GetType(String))
        Dim NumCaja As New DataColumn("NUMCAJA", GetType(String))
        Dim NumeroCaja As New DataColumn("NUMEROCAJA", GetType(String))
        Dim codconcepto As New DataColumn("CODCONCEPTO", GetType(String))
        Dim numconcepto As New DataColumn("NUMCONCEPTO", GetType(String))
        Dim desconcepto As New DataColumn("DESCONCEPTO", GetType(String))
        Dim numeroegreso As New DataColumn("NUMEROEGRESO", GetType(String))
        Dim codBanco As New DataColumn("CODBANCO", GetType(String))
        Dim numBanco As New DataColumn("NUMBANCO", GetType(String))
        Dim desBanco As New DataColumn("DESBANCO", GetType(String))
        Dim cuentabancaria As New DataColumn("CUENTABANCARIA", GetType(String))

        'haciendo Primary Key
        detFormaPago.Columns.Add(Lin)
        primary(0) = Lin

        detFormaPago.PrimaryKey = primary

        detFormaPago.Columns.Add(Codtipopago)
        detFormaPago.Columns.Add(Numtipopago)
        detFormaPago.Columns.Add(ColCodMoneda)
        detFormaPago.Columns.Add(NumMoneda)
        detFormaPago.Columns.Add(cotizacion1)
        detFormaPago.Columns.Add(ColCotizacion2)
        detFormaPago.Columns.Add(importe)
        detFormaPago.Columns.Add(NumCaja)
        detFormaPago.Columns.Add(NumeroCaja)
        detFormaPago.Columns.Add(codconcepto)
        detFormaPago.Columns.Add(numconcepto)
        detFormaPago.Columns.Add(desconcepto)
        detFormaPago.Columns.Add(numeroegreso)
        detFormaPago.Columns.Add(codBanco)
        detFormaPago.Columns.Add(numBanco)
        detFormaPago.Columns.Add(desBanco)
        detFormaPago.Columns.Add(cuentabancaria)
    End Sub

    Private Sub Label21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label21.Click

    End Sub

    Private Sub TextBox6_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox6.TextChanged

    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub
End Class
