' Collects filter ranges (dates, departments, divisions, employees and an observation text) and
' shows the report returned by informe.RECIBOVACACIONES in a Crystal Reports viewer. Loading the
' form clears the fields to the current month, sets captions and restores window state and
' gradient colours from an XML settings file; closing writes those values back. Each range box
' accepts only characters found in StringCadena, moves focus on with Enter, opens a table lookup
' on an asterisk and resolves its description when focus leaves. Generar runs Validaciones, then
' ArmarCondicion builds filter text in condicion, which infLiquidacion passes to the report along
' with the dates, tipo and canDecimales.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports System.IO
Imports System.Xml
Public Class RangoReciboVacaciones
    ''' <summary>
    ''' SQL filter fragment built by ArmarCondicion and read by infLiquidacion. Limpiar and
    ''' ArmarCondicion both reset it to empty, so no filter from an earlier run carries over.
    ''' </summary>
    Dim condicion As String
    Private Color1 As String
    Private Color2 As String
    ''' <summary>
    ''' Decimal places passed to the report. DecimalMoneda sets it before every run, so no stale
    ''' value reaches the data source.
    ''' </summary>
    Dim canDecimales As Integer
    Dim porcentaje As Decimal
    Dim importe As Decimal
    ''' <summary>
    ''' Report variant chosen by a right click on Generar: 1 when the answer is "2", otherwise 0. It
    ''' keeps its value across later runs and starts at 0, the Integer default.
    ''' </summary>
    Dim tipo As Integer

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Repaints with the new gradient and keeps the colour names. _Closing writes the pickers'
    ''' current colours back to the settings file.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
      Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Refresh forces OnPaintBackground to run again, so the gradient is redrawn from the
        ' pickers' new colours.
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString()
        Color2 = BottomRightColor.Color.Name.ToString()
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        Dim b As Brush
        Try
            ' The gradient is rebuilt on every paint from the current client rectangle and both
            ' picker colours, so it always spans the form's present size from top-left to
            ' bottom-right.
            b = New Drawing2D.LinearGradientBrush( _
                          Me.ClientRectangle, _
                          Me.TopLeftColor.Color, _
                          Me.BottomRightColor.Color, _
                          Drawing2D.LinearGradientMode.ForwardDiagonal)

            ' Any failure while creating or drawing the brush is swallowed, and the background is
            ' left unpainted for that pass.
            e.Graphics.FillRectangle(b, Me.ClientRectangle)
        Catch

        Finally
            ' The brush is disposed in Finally so its GDI+ handle is released even when the fill
            ' throws; the Nothing check covers a failed constructor.
            If Not b Is Nothing Then b.Dispose()
        End Try
    End Sub
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The gradient depends on ClientRectangle, so a resize must repaint the whole form or
        ' stretched areas would keep the old gradient.
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Restores window state and gradient colours from ElriVo.xml, which sits next to the
    ''' executing assembly. Entries are "add" elements under configuration/Usuario, keyed by the
    ''' form Name, Name &amp; "Color1" and Name &amp; "Color2". Keys that are absent leave the
    ''' designer values in place.
    ''' </summary>
    Private Sub Configuraciones()
        Dim o As XmlNode
        Dim ensamblado As Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim Archivo As New FileInfo(Path.GetDirectoryName(ensamblado.Location) + "\ElriVo.xml")
        Dim xmlDoc As New XmlDocument
        xmlDoc.Load(Archivo.FullName)
        ' Every child of configuration/Usuario is scanned, and only "add" elements are used. If
        ' either element is missing, indexing the document returns Nothing and the loop throws.
        For Each o In xmlDoc("configuration")("Usuario")
            If o.Name = "add" Then

                If o.Attributes.GetNamedItem("key").Value = Name.ToString Then
                    ' Only the exact string "1" maximizes the form; any other stored value gives a
                    ' normal window. _Closing writes "1" or "0" to match.
                    If o.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
                    Else
                        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
                    End If
                End If
                If o.Attributes.GetNamedItem("key").Value = Name.ToString & "Color1" Then
                    TopLeftColor.Color = ColorDesdeNombre(o.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If o.Attributes.GetNamedItem("key").Value = Name.ToString & "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(o.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Mirrors Configuraciones. It updates only "add" entries whose key already exists for this
    ''' form's Name, so no missing key is ever created. The whole document is then saved over the
    ''' same file.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim o As XmlNode
        Dim ensamblado As Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim Archivo As New FileInfo(Path.GetDirectoryName(ensamblado.Location) + "\ElriVo.xml")
        Dim xmlDoc As New XmlDocument
        xmlDoc.Load(Archivo.FullName)
        For Each o In xmlDoc("configuration")("Usuario")
            If o.Name = "add" Then
                If o.Attributes.GetNamedItem("key").Value = Name.ToString Then
                    If Me.WindowState = System.Windows.Forms.FormWindowState.Maximized Then
                        o.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        o.Attributes.GetNamedItem("value").Value = "0"
                    End If

                End If

                If o.Attributes.GetNamedItem("key").Value = Name.ToString & "Color1" Then
                    ' Color.Name gives the known colour name for named colours and a hex ARGB
                    ' string for others; this is the text Configuraciones reads back on the next
                    ' load.
                    o.Attributes.GetNamedItem("value").Value = TopLeftColor.Color.Name.ToString
                End If

                If o.Attributes.GetNamedItem("key").Value = Name.ToString & "Color2" Then
                    o.Attributes.GetNamedItem("value").Value = BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        xmlDoc.Save(Archivo.FullName)
    End Sub

    ''' <summary>
    ''' Attached to the form's KeyPress in Texto rather than through Handles. Character code 27 is
    ''' Escape, which closes the form and so triggers _Closing.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 27 Then Me.Close()
    End Sub

    ''' <summary>
    ''' Returns every criterion to empty, clearing both employee Tags so Validaciones skips the
    ''' employee order check. It then sets the date range to the first and last day of the current
    ''' month.
    ''' </summary>
    Private Sub Limpiar()
        condicion = ""
        Fecha1.ResetText()
        Fecha2.ResetText()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox3.Tag = Nothing
        TextBox4.Tag = Nothing
        TextBox5.Text = ""
        TextBox6.Text = ""
        TextBox7.Text = ""
        Label2.Text = ""
        Label4.Text = ""
        Label6.Text = ""
        Label8.Text = ""
        label11.Text = ""
        Label13.Text = ""
        ' The date text is assembled day first, as "01/month/year", and CDate parses it under the
        ' current culture before it is reformatted as a short date.
        Fecha1.Text = CDate("01/" & Now.Month.ToString + "/" & Now.Year.ToString).ToShortDateString
        ' DaysInMonth supplies the last day of the month; in a 30-day month the text becomes
        ' "30/month/year".
        Fecha2.Text = CDate(System.DateTime.DaysInMonth(Now.Year, Now.Month) & "/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString
    End Sub

    Private Sub Texto()
        Me.Label1.Text = "Desde División*"
        Me.Label3.Text = "Hasta División*"
        Me.Label5.Text = "Desde Empleado*"
        Me.Label7.Text = "Hasta Empleado*"
        Me.Label14.Text = "Desde Fecha"
        Me.Label9.Text = "Hasta Fecha"
        Me.Label10.Text = "Desde Departamento*"
        Me.Label12.Text = "Hasta Departamento*"
        Me.Label15.Text = "Observación"
        Me.cmdGenerar.Text = "&Generar"
        Me.cmdLimpiar.Text = "&Limpiar"
        Me.Tool1.SetToolTip(Me.cmdGenerar, "Inicia la Generación del Movimiento")
        Me.Tool1.SetToolTip(Me.cmdLimpiar, "Limpia los criterios del informe")
        ' The Escape handler is attached here, so calling Texto more than once would attach Salir
        ' again.
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub

    ''' <summary>
    ''' Order matters. Limpiar fills the default dates before Texto sets captions, and
    ''' Configuraciones runs last so the saved window state and colours replace the designer values.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Me.Texto()
        Configuraciones()
    End Sub

    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
        ' ArmarCondicion must run before infLiquidacion because the report reads condicion.
        ' Nothing runs if validation fails.
        If Me.Validaciones Then
            ArmarCondicion()
            infLiquidacion()
        End If
    End Sub

    Private Sub cmdGenerar_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdGenerar.MouseDown

        If e.Button = MouseButtons.Right Then
            ' InputBox returns an empty string on cancel, so cancelling, or any answer other than
            ' "2", sets tipo to 0.
            Dim resp1 As String = InputBox("Ingrese el tipo de reporte" & ControlChars.CrLf & "1 De todos los Empleados con IPS" & ControlChars.CrLf & "2 De todos los Empleados", , )
            If resp1 = "2" Then
                tipo = 1
            Else
                tipo = 0
            End If
        End If

    End Sub


    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub

    ''' <summary>
    ''' Enter (13) moves focus to Fecha2. Asterisk (42) shows the control's own Mensaje text.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            Fecha2.Focus()
        End If
        If KeyAscii = 42 Then Mensaje(Fecha1.Mensaje)
    End Sub

    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            TextBox1.Focus()
        End If
        If KeyAscii = 42 Then Mensaje(Fecha2.Mensaje)
    End Sub

    ''' <summary>
    ''' Handlers TextBox1 to TextBox6 share one pattern. A character not found in StringCadena is
    ''' dropped by setting KeyAscii to 0 and then Handled. Enter moves focus on. An asterisk opens a
    ''' lookup and is swallowed, so it never appears in the box.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox2.Focus()
            End If
            If KeyAscii = 42 Then
                ' After the lookup the code reads the shared Campo_clave_tablas,
                ' Campo_numero_tablas and Campo_descripcion_tablas values. A key of 0 leaves the
                ' box unchanged.
                Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa", _
                "", "", "", "", "", "", "", "", "", "", "", "")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox1.Tag = Campo_clave_tablas
                    ' The departmental number, not the key, is shown in the box. The key is kept
                    ' in Tag.
                    TextBox1.Text = Campo_numero_tablas
                    Label2.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox5.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa", _
                "", "", "", "", "", "", "", "", "", "", "", "")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox2.Tag = Campo_clave_tablas
                    TextBox2.Text = Campo_numero_tablas
                    Label4.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox6.Focus()
            End If
            If KeyAscii = 42 Then
                ' Division lookups for TextBox5 and TextBox6 use DIVISIONEMPRESA, with the same
                ' key, number and description handling as the department boxes.
                Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa", _
                "", "", "", "", "", "", "", "", "", "", "", "")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox5.Tag = Campo_clave_tablas
                    TextBox5.Text = Campo_numero_tablas
                    label11.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox3.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa", _
                "", "", "", "", "", "", "", "", "", "", "", "")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox6.Tag = Campo_clave_tablas
                    TextBox6.Text = Campo_numero_tablas
                    Label13.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox4.Focus()
            End If
            If KeyAscii = 42 Then
                ' The employee lookup adds the Nombre, DNI and Número IPS columns. The key is cast
                ' to CHAR(10), so it arrives padded, which the Trim below removes.
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CAST(CODEMPLEADO AS CHAR(10))", "NUMEMPLEADO", "Buscar Empleado", _
                "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox3.Tag = Campo_clave_tablas
                    ' Unlike the department and division boxes, the employee box shows the trimmed
                    ' key itself, because ArmarCondicion filters on E.CODEMPLEADO.
                    TextBox3.Text = Trim(Campo_clave_tablas)
                    ' The label is filled by a separate query joining trimmed APELLIDO and NOMBRE,
                    ' looked up by the numeric key within EmpCodigo.
                    Label6.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox7.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CAST(CODEMPLEADO AS CHAR(10))", "NUMEMPLEADO", "Buscar Empleado", _
                "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox4.Tag = Campo_clave_tablas
                    TextBox4.Text = Trim(Campo_clave_tablas)
                    Label8.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Up and Down arrows walk the same chain that Enter follows: Fecha1, Fecha2, TextBox1,
    ''' TextBox2, TextBox5, TextBox6, TextBox3, TextBox4, TextBox7. Up from Fecha1 wraps to
    ''' TextBox4.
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
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha2.Focus()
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

    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox7.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje)
    End Sub

    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)
    End Sub

    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        ' descripcion_rango receives the box and its label and returns the message text that
        ' Mensaje shows.
        Mensaje(funcion.descripcion_rango(TextBox1, Label2, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo))
    End Sub

    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Mensaje(funcion.descripcion_rango(TextBox2, Label4, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo))
    End Sub

    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        Mensaje(funcion.descripcion_rango(TextBox5, label11, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo))
    End Sub

    Private Sub TextBox6_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.Validated
        Mensaje(funcion.descripcion_rango(TextBox6, Label13, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo))
    End Sub

    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        Dim tab As Object
        tab = funcion.descripcion_rango(TextBox3, Label6, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo)
        Mensaje(funcion.descripcion_rango(TextBox3, Label6, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
        ' The Tag receives Validar_Tabla's result for the typed code. Validaciones compares these
        ' Tags, so typed codes are checked the same way as codes picked through the lookup.
        TextBox3.Tag = funcion.Validar_Tabla("CODEMPLEADO", "EMPLEADO", "CODEMPLEADO", TextBox3.Text, EmpCodigo)
    End Sub

    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Dim tab As Object
        tab = funcion.descripcion_rango(TextBox4, Label8, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo)
        Mensaje(funcion.descripcion_rango(TextBox4, Label8, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
        TextBox4.Tag = funcion.Validar_Tabla("CODEMPLEADO", "EMPLEADO", "CODEMPLEADO", TextBox4.Text, EmpCodigo)
    End Sub

    Public Function Validaciones() As Boolean
        If Fecha1.FechaCadena = "" Then
            Mensaje("Ingrese una fecha")
            Fecha1.Focus()
            Return False
        End If
        If Fecha2.FechaCadena = "" Then
            Mensaje("Ingrese una fecha")
            Fecha2.Focus()
            Return False
        End If
        ' Both dates must be filled, and Fecha2 must be on or after Fecha1. Equal dates pass.
        If Fecha2.FechaDate < Fecha1.FechaDate Then
            Mensaje("La fecha debe ser mayor")
            Fecha2.Focus()
            Return False
        End If
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            ' These are text comparisons, so department "10" sorts before "9" and would be
            ' rejected as Hasta when the Desde is "9". The check runs only when both ends are
            ' filled.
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
        ' Employee order is checked on the Tags, not the text, and only when both are positive. A
        ' range with one side empty or unresolved passes.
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
    ''' For each of the department, division and employee pairs, both ends give a closed range and a
    ''' single end gives a one-sided bound. Single quotes are doubled so the value stays inside its
    ''' SQL literal; for example, Desde "O'B" becomes 'O''B'.
    ''' </summary>
    Private Sub ArmarCondicion()
        condicion = ""
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            ' Every fragment begins with "AND", so the text reads as a continuation of conditions
            ' in informe.RECIBOVACACIONES. With only TextBox1 = "3", condicion is "AND
            ' D.NUMDEPARTAMENTO >= '3'".
            condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & TextBox1.Text.Replace("'", "''") & _
            "' AND D.NUMDEPARTAMENTO <= '" & TextBox2.Text.Replace("'", "''") & "' "
        End If
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length = 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & TextBox1.Text.Replace("'", "''") & "'"
        End If
        If TextBox1.Text.Length = 0 And TextBox2.Text.Length <> 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO <= '" & TextBox2.Text.Replace("'", "''") & "' "
        End If
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion & "AND DI.NUMDIVISION >= '" & TextBox5.Text.Replace("'", "''") & _
            "' AND DI.NUMDIVISION <= '" & TextBox6.Text.Replace("'", "''") & "' "
        End If
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length = 0 Then
            condicion = condicion & "AND DI.NUMDIVISION >= '" & TextBox5.Text.Replace("'", "''") & "'"
        End If
        If TextBox5.Text.Length = 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion & "AND DI.NUMDIVISION <= '" & TextBox6.Text.Replace("'", "''") & "' "
        End If
        ' The employee code is compared as a quoted literal, matching the trimmed key placed in
        ' TextBox3 and TextBox4.
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
            condicion = condicion & "AND E.CODEMPLEADO >= '" & TextBox3.Text.Replace("'", "''") & _
            "' AND E.CODEMPLEADO <= '" & TextBox4.Text.Replace("'", "''") & "' "
        End If
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length = 0 Then
            condicion = condicion & "AND E.CODEMPLEADO >= '" & TextBox3.Text.Replace("'", "''") & "'"
        End If
        If TextBox3.Text.Length = 0 And TextBox4.Text.Length <> 0 Then
            condicion = condicion & "AND E.CODEMPLEADO <= '" & TextBox4.Text.Replace("'", "''") & "' "
        End If

    End Sub
    Private Sub DecimalMoneda()
        ' Looks up DECIMALES for the MONEDA1 currency. A zero there means whole amounts; any other
        ' value uses CANDECIMALESIMPORTE.
        If CDbl(funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo)) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub

    Private Sub infLiquidacion()
        Dim fechahasta As Date = fecha2.FechaCadena
        ' A new viewer and report object are created on every run, so each Generar opens its own
        ' viewer window.
        Ver = New VerInformes
        reporte = New Reportes.ImpresionReciboVacaciones
        DecimalMoneda()
        ' Both dates are passed as text. tipo, canDecimales, condicion and the TextBox7
        ' observation are passed as the form's values, and MDI.ProgressBar1 is passed to the data
        ' source call along with them.
        reporte.SetDataSource(informe.RECIBOVACACIONES(Fecha1.FechaCadena, Fecha2.FechaCadena, SUELDO, DIASLABORALES, HORASLABORALES, HORASLABORALES, ANTICIPO, AUSENCIAS, HORASEXTRASNORMALES,
        HORASEXTRASNOCTURNAS, HORASEXTRAS30, AGUINALDO, VACACIONES, MENSUAL, DESTAJO, JORNAL, SEMANAL, FAENA, 0, MONEDA2, 30, tipo, SALARIOPROPORCIONAL, PRESTAMOS, IPS, 1, 1, 1, 1, canDecimales,
        condicion, 1, 1, MUTUAL, TIGO, UNIFORME, ALTERNATIVA, PAGARE, FACU, MEDICO, UsuCodigo, SucCodigo, MDI.ProgressBar1, PREMIO, TextBox7.Text))
        ' The group tree is hidden and the viewer opens maximized.
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Ver.Show()
    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub

    Private Sub Label15_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label15.Click

    End Sub

    Private Sub TextBox4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged

    End Sub

    Private Sub TextBox7_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox7.TextChanged

    End Sub

    ''' <summary>
    ''' Enter in the observation box moves focus to Generar. Nothing else is filtered here, so any
    ''' character can be typed.
    ''' </summary>
    Private Sub TextBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            cmdGenerar.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Up returns to TextBox4. Down keeps focus on TextBox7 because it is the last box in the
    ''' chain.
    ''' </summary>
    Private Sub TextBox7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox7.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox7.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    Private Sub Fecha1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.TextChanged

    End Sub
End Class
