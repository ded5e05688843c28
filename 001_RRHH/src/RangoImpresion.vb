' A report-criteria form: the user picks a movement type, a date range inside one month and
' optional from/to ranges of department, division and employee, and the form then opens a report
' built from them. _Load runs AsignarEventos, Limpiar, Texto and Configuraciones in that order,
' then puts focus on the movement-type box. Enter and the arrow keys move focus through one fixed
' ring of fields, and '*' opens a lookup whose result comes back through the shared Campo_*_tablas
' values. Generar runs Validaciones, then ArmarCondicion fills condicion, then
' infLiquidacionAnticipo hands condicion and tipo to the report. Window state and the two gradient
' colours are loaded from ElriVo.xml on load and written back on close.
Imports System.IO
Imports System.Xml
Imports System.Reflection

Public Class RangoImpresion

#Region "VARIABLES"
    ''' <summary>
    ''' SQL filter text rebuilt by ArmarCondicion before every report. Each clause starts with "AND
    ''' ", so the query that receives it must already have a WHERE clause to append to; empty means
    ''' no extra filter.
    ''' </summary>
    Dim condicion As String
    Dim Color1, Color2 As String
    ''' <summary>
    ''' Decimal places for amounts in the report, set by DecimalMoneda just before the report is
    ''' built.
    ''' </summary>
    Dim canDecimales As Integer
    Dim porcentaje, importe As Decimal
    ''' <summary>
    ''' Report variant passed to the report as a byte: 1 when the right-click prompt got "2",
    ''' otherwise 0. It starts at 0, keeps its value between reports, and Limpiar does not reset it.
    ''' </summary>
    Dim tipo As Integer
#End Region

#Region "CONFIGURACIONES"

    ''' <summary>
    ''' Color1 and Color2 keep the picker colours as names; _Closing stores the pickers' colours as
    ''' text.
    ''' Refresh repaints the gradient with the new colour.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _
     TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim linearBrush As Brush = Nothing
        Try
            ' ForwardDiagonal runs the gradient from the top-left colour to the bottom-right
            ' colour across the whole client area. The brush constructor throws when the rectangle
            ' has zero width or height, as when the form is minimised; the empty Catch then just
            ' skips painting.
            linearBrush = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(linearBrush, Me.ClientRectangle)
        Catch
        Finally
            ' Disposing in Finally releases the GDI brush even when building or filling failed.
            If Not linearBrush Is Nothing Then linearBrush.Dispose()
        End Try
    End Sub

    Private Sub _Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' The gradient is sized to ClientRectangle, so the whole form must repaint on resize;
        ' otherwise only the newly exposed strip would be painted with a gradient of a different
        ' size.
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Reads ElriVo.xml from the folder of the executing assembly. Under configuration/Usuario,
    ''' each "add" whose key is this form's Name holds "1" for maximised. The keys Name &amp;
    ''' "Color1" and Name &amp; "Color2" hold colour names. Every "add" element needs key and value
    ''' attributes, or GetNamedItem returns Nothing and this throws.
    ''' </summary>
    Private Sub Configuraciones()
        Dim ensamblado As Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim rutaEnsamblado As String = ensamblado.Location
        Dim DirectorioExe As String = System.IO.Path.GetDirectoryName(rutaEnsamblado)
        Dim objConfig As New FileInfo(DirectorioExe & "\" & "ElriVo.xml")
        Dim docXML As XmlDocument = New XmlDocument()
        ' With no resolver, external DTDs and entities named in the file are not fetched while it
        ' loads.
        docXML.XmlResolver = Nothing
        docXML.Load(objConfig.FullName)
        Dim n As XmlNode
        ' If either the configuration or the Usuario element is missing, the indexer returns
        ' Nothing and the For Each throws.
        For Each n In docXML("configuration")("Usuario")
            If n.Name = "add" Then
                ' The three key tests are independent, so one node sets at most one setting; if a
                ' key appears twice, the later node wins.
                If n.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If n.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If n.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' The value is read back in the form _Closing writes it: Color.Name, which is
                    ' the colour's name for known colours and its hex ARGB value for others.
                    TopLeftColor.Color = ColorDesdeNombre(n.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If n.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(n.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next n
    End Sub


    ''' <summary>
    ''' Writes back the window state and colour names, but only to keys already in the file. Missing
    ''' keys are never added, so a new form needs its entries created in ElriVo.xml first. The
    ''' whole file is rewritten on every close.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        'Aqui se guarda la configuracion
        Dim ensamblado As Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim rutaEnsamblado As String = ensamblado.Location
        Dim DirectorioExe As String = System.IO.Path.GetDirectoryName(rutaEnsamblado)
        Dim objConfig As New FileInfo(DirectorioExe & "\" & "ElriVo.xml")
        Dim docXML As XmlDocument = New XmlDocument()
        docXML.XmlResolver = Nothing
        docXML.Load(objConfig.FullName)
        Dim n As XmlNode
        ' The same walk as in Configuraciones, but writing instead of reading, so each key's
        ' format must match on both sides.
        For Each n In docXML("configuration")("Usuario")
            If n.Name = "add" Then
                If n.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        ' Configuraciones treats any value other than "1" as normal, so a
                        ' minimised window is saved as "0" and reopens normal.
                        n.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        n.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If n.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    n.Attributes.GetNamedItem("value").Value = TopLeftColor.Color.Name.ToString
                End If
                If n.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    n.Attributes.GetNamedItem("value").Value = BottomRightColor.Color.Name.ToString
                End If
            End If
        Next n
        ' Save overwrites ElriVo.xml in place; if the folder is not writable the exception comes
        ' out of the Closing handler.
        docXML.Save(objConfig.FullName)
    End Sub

    Private Sub Salir(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        ' Code 27 is Escape. Closing goes through _Closing, so leaving with Escape still saves the
        ' settings.
        Select Case Asc(e.KeyChar)
            Case 27 : Me.Close()
        End Select
    End Sub

    Private Sub Limpiar()
        ' Only text is cleared here; the Tag values set by the lookups stay until another lookup
        ' replaces them.
        condicion = ""
        Fecha1.ResetText()
        Fecha2.ResetText()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox6.Text = ""
        TextBox7.Text = ""
        Label2.Text = ""
        Label4.Text = ""
        Label6.Text = ""
        Label8.Text = ""
        Label11.Text = ""
        Label13.Text = ""
        Label15.Text = ""
        Label16.Text = ""
        ' The first day of the current month is built as a day/month/year string. CDate parses it
        ' with the current culture, so the result is that day only where the culture puts the day
        ' first.
        Fecha1.Text = CDate("01" & "/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString
        ' DaysInMonth gives the last day of the current month, for example 30 in a 30-day month or
        ' 28 or 29 in February, so Fecha1 to Fecha2 cover the whole current month and pass the
        ' same-month check in Validaciones.
        Fecha2.Text = CDate(System.DateTime.DaysInMonth(Now.Year, Now.Month) & "/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString
    End Sub

    Private Sub Texto()
        Label16.Text = "Movimiento"
        Label1.Text = "Desde Departamento"
        Label3.Text = "Hasta Departamento"
        Label5.Text = "Desde Empleado"
        Label7.Text = "Hasta Empleado"
        Label14.Text = "Desde Fecha"
        Label9.Text = "Hasta Fecha"
        Label10.Text = "Desde División"
        Label12.Text = "Hasta División"
        Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
        TextBox7.Font = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
        TextBox7.ForeColor = Color.IndianRed
        ' The ampersand makes the following letter an Alt shortcut for the button.
        cmdGenerar.Text = "&Generar"
        cmdLimpiar.Text = "&Limpiar"
        Tool.SetToolTip(cmdGenerar, "Inicia la Generación del Movimiento")
        Tool.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")
        ' Texto is run only from _Load; running it again would attach Salir a second time.
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub
#End Region

#Region "CONTROLES"

    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Texto must come after Limpiar, because Limpiar blanks Label16 and Texto then gives it
        ' its caption. Configuraciones comes last so the saved window state and colours override
        ' the designer defaults.
        AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()
        TextBox7.Focus()
    End Sub

    Private Sub cmdGenerar_Click( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles cmdGenerar.Click
        ' Nothing reaches the report unless every check in Validaciones passes, and condicion is
        ' rebuilt on each attempt, so earlier criteria never carry over.
        If Validaciones() Then
            ArmarCondicion()
            infLiquidacionAnticipo()
        End If
    End Sub

    Private Sub cmdGenerar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdGenerar.MouseDown
        ' A right click also raises MouseDown but not Click, so choosing the variant never starts
        ' a report by itself.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim numReporte As String = InputBox("Ingrese el tipo de reporte" & vbNewLine & _
                                      "1 De todos los Empleados con IPS" & vbNewLine & _
                                      "2 De todos los Empleados")
            ' Any answer other than "2", including an empty string from Cancel, selects variant 0.
            If numReporte = "2" Then
                tipo = 1
            Else
                tipo = 0
            End If
        End If

    End Sub

    Private Sub cmdLimpiar_Click( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub

    Private Sub textbox7_keypress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Select Case KeyAscii
            ' Enter (13) moves to the next field and '*' (42) opens the lookup; this box has no
            ' StringCadena filter, unlike the range boxes.
            Case 13 : Fecha1.Focus()
            Case 42
                Buscar_Tabla("TIPOMOVIMIENTOSUELDO", "DESTIPOMOV", "CODTIPOMOV", "NUMTIPOMOV", "Buscar Tipo de Movimiento", "", "", "", "", "", "", "", "", "", "", "", "")
                ' A zero key means no row was chosen, so the box keeps what it had. Otherwise Tag
                ' keeps the table key, Text the visible number and the label the description;
                ' infLiquidacionAnticipo later reads the key from Tag.
                If Campo_clave_tablas <> 0 Then
                    TextBox7.Tag = Campo_clave_tablas
                    TextBox7.Text = Campo_numero_tablas
                    Label15.Text = Campo_descripcion_tablas
                End If
                ' Zeroing KeyAscii sets Handled below, so the '*' never gets typed into the box.
                KeyAscii = 0
        End Select
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub Fecha1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Select Case Asc(e.KeyChar)
            Case 13 : Fecha2.Focus()
            Case 42 : Mensaje(Fecha1.Mensaje, Nothing)
        End Select
    End Sub

    Private Sub Fecha2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Select Case Asc(e.KeyChar)
            Case 13 : TextBox1.Focus()
            Case 42 : Mensaje(Fecha2.Mensaje, Nothing)
        End Select
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' Only characters found in StringCadena pass; any other key is zeroed and swallowed. Enter
        ' and '*' must be in StringCadena, or the Select below never sees them.
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else

            Select Case KeyAscii
                Case 13 : TextBox2.Focus()
                Case 42
                    Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                    If Campo_clave_tablas <> 0 Then
                        TextBox1.Tag = Campo_clave_tablas
                        TextBox1.Text = Campo_numero_tablas
                        Label2.Text = Campo_descripcion_tablas
                    End If
                    KeyAscii = 0
            End Select
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            Select Case KeyAscii
                Case 13 : TextBox5.Focus()
                Case 42
                    Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                    If Campo_clave_tablas <> 0 Then
                        TextBox2.Tag = Campo_clave_tablas
                        TextBox2.Text = Campo_numero_tablas
                        Label4.Text = Campo_descripcion_tablas
                    End If
                    KeyAscii = 0
            End Select
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox5_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            Select Case KeyAscii
                Case 13 : TextBox6.Focus()
                Case 42
                    Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                    If Campo_clave_tablas <> 0 Then
                        TextBox5.Tag = Campo_clave_tablas
                        TextBox5.Text = Campo_numero_tablas
                        Label11.Text = Campo_descripcion_tablas
                    End If
                    KeyAscii = 0
            End Select
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox6_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            Select Case KeyAscii
                Case 13 : TextBox3.Focus()
                Case 42
                    Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                    If Campo_clave_tablas <> 0 Then
                        TextBox6.Tag = Campo_clave_tablas
                        TextBox6.Text = Campo_numero_tablas
                        Label13.Text = Campo_descripcion_tablas
                    End If
                    KeyAscii = 0
            End Select
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox3_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            Select Case KeyAscii
                Case 13 : TextBox4.Focus()
                Case 42
                    Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", _
                        "NOMBRE", "Nombre", _
                        "DOCUMENTOIDENTIDAD", "DNI", _
                        "NUMEROIPS", "Número IPS", "", "", "")
                    If Campo_clave_tablas <> 0 Then
                        TextBox3.Tag = Campo_clave_tablas
                        TextBox3.Text = Campo_numero_tablas
                        ' The employee label is not taken from Campo_descripcion_tablas; it is
                        ' looked up again as surname plus name by the key, which CStr(Val(...))
                        ' turns into a plain number string.
                        Label6.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", CStr(Val(Campo_clave_tablas)), EmpCodigo)
                    End If
                    KeyAscii = 0
            End Select
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox4_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            Select Case KeyAscii
                ' The last field in the Enter chain hands focus to Generar, while Down from here
                ' wraps back to the movement-type box.
                Case 13 : cmdGenerar.Focus()
                Case 42
                    Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", _
                        "NOMBRE", "Nombre", _
                        "DOCUMENTOIDENTIDAD", "DNI", _
                        "NUMEROIPS", "Número IPS", "", "", "")
                    If Campo_clave_tablas <> 0 Then
                        TextBox4.Tag = Campo_clave_tablas
                        TextBox4.Text = Campo_numero_tablas
                        Label8.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", CStr(Val(Campo_clave_tablas)), EmpCodigo)
                    End If
                    KeyAscii = 0
            End Select
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox7_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox7.KeyDown
        Select Case e.KeyCode
            ' Up and Down walk the same ring as Enter: TextBox7, Fecha1, Fecha2, TextBox1,
            ' TextBox2, TextBox5, TextBox6, TextBox3, TextBox4 and back to TextBox7. Handled stops
            ' the key from reaching the control after focus moves.
            Case Keys.Up : TextBox4.Focus() : e.Handled = True
            Case Keys.Down : Fecha1.Focus() : e.Handled = True
        End Select
    End Sub

    Private Sub Fecha1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up : TextBox7.Focus() : e.Handled = True
            Case Keys.Down : Fecha2.Focus() : e.Handled = True
        End Select
    End Sub

    Private Sub Fecha2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up : Fecha1.Focus() : e.Handled = True
            Case Keys.Down : TextBox1.Focus() : e.Handled = True
        End Select
    End Sub

    Private Sub TextBox1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up : Fecha2.Focus() : e.Handled = True
            Case Keys.Down : TextBox2.Focus() : e.Handled = True
        End Select
    End Sub

    Private Sub TextBox2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up : TextBox1.Focus() : e.Handled = True
            Case Keys.Down : TextBox5.Focus() : e.Handled = True
        End Select
    End Sub

    Private Sub TextBox5_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case Keys.Up : TextBox2.Focus() : e.Handled = True
            Case Keys.Down : TextBox6.Focus() : e.Handled = True
        End Select
    End Sub

    Private Sub TextBox6_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case Keys.Up : TextBox5.Focus() : e.Handled = True
            Case Keys.Down : TextBox3.Focus() : e.Handled = True
        End Select
    End Sub

    Private Sub TextBox3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up : TextBox6.Focus() : e.Handled = True
            Case Keys.Down : TextBox4.Focus() : e.Handled = True
        End Select
    End Sub

    Private Sub TextBox4_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up : TextBox3.Focus() : e.Handled = True
            Case Keys.Down : TextBox7.Focus() : e.Handled = True
        End Select
    End Sub

    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje, Nothing)
    End Sub
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje, Nothing)
    End Sub

    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        ' After the user leaves the box, the typed department number is looked up for company
        ' EmpCodigo, and whatever text the helper returns goes to Mensaje.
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
        ' The description column for employees is a SQL expression that joins surname and name
        ' with a space.
        Mensaje(funcion.descripcion_rango(TextBox3, Label6, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub

    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Mensaje(funcion.descripcion_rango(TextBox4, Label8, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub

    Private Sub TextBox7_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox7.Validated
        ' The movement type is checked against TIPOMOVIMIENTOSUELDO by its number for the company;
        ' cmdGenerar is also handed to the helper.
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdGenerar, TextBox7, Label15, "CODTIPOMOV", "TIPOMOVIMIENTOSUELDO", _
                                                             "DESTIPOMOV", "NUMTIPOMOV", EmpCodigo, 0))
    End Sub


#End Region

#Region "FUNCIONES"

    Public Function Validaciones() As Boolean
        ' The checks run in a fixed order and stop at the first failure, which shows a message and
        ' puts focus on the field to correct: movement type, both dates, same month and year, date
        ' order, then each range pair.
        If TextBox7.Text = "" Then
            Mensaje("Ingrese un tipo de Movimiento", Nothing)
            TextBox7.Focus()
            Return False
        ElseIf Fecha1.FechaCadena = "" Then
            Mensaje("Ingrese una fecha", Nothing)
            Fecha1.Focus()
            Return False
        ElseIf Fecha2.FechaCadena = "" Then
            Mensaje("Ingrese una fecha", Nothing)
            Fecha2.Focus()
            Return False
        Else
            If Not Fecha1.FechaCadena = "" Then
                ' The two dates must share month and year. This branch resets Fecha2 and returns
                ' False.
                If Not Fecha1.FechaDate.Month = Fecha2.FechaDate.Month Or Not Fecha1.FechaDate.Year = Fecha2.FechaDate.Year Then
                    Mensaje("La Fecha desde debe ser del mismo mes y del mismo año que la Fecha hasta", Nothing)
                    Fecha2.ResetText()
                    Fecha2.Focus()
                    Return False
                End If
            End If
            ' After the same-month check only the day order can fail here, for example a range
            ' from the 20th to the 5th.
            If Fecha2.FechaDate < Fecha1.FechaDate Then
                Mensaje("La fecha debe ser mayor", Nothing)
                Fecha2.Focus()
                Return False
            Else
                If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
                    ' This compares text, not numbers: a range from 9 to 10 is rejected because
                    ' "10" sorts before "9". ArmarCondicion also compares quoted strings, so both
                    ' sides use the same order.
                    If TextBox2.Text < TextBox1.Text Then
                        Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                        TextBox2.Focus()
                        Return False
                    End If
                End If
                If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
                    If TextBox6.Text < TextBox5.Text Then
                        Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                        TextBox6.Focus()
                        Return False
                    End If
                End If
                If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
                    If TextBox4.Text < TextBox3.Text Then
                        Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                        TextBox4.Focus()
                        Return False
                    End If
                End If
                Return True
            End If
        End If
    End Function

    Private Function SinComillas(ByVal texto As String) As String
        ' Each single quote is doubled so that a value stays inside its SQL string literal; "A'B"
        ' becomes "A''B".
        Return Replace(texto, "'", "''")
    End Function

    Private Sub ArmarCondicion()
        condicion = ""
        ' For each from/to pair, at most one of the three branches applies: both bounds, only the
        ' lower one or only the upper one; with both boxes empty the pair adds nothing. For
        ' example, department 3 with an empty upper box gives "AND D.NUMDEPARTAMENTO >= '3'".
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            ' The aliases D, DI and E are written as they are, so the query that receives
            ' condicion must define those aliases.
            condicion &= "AND D.NUMDEPARTAMENTO >= '" & SinComillas(TextBox1.Text) & "' AND D.NUMDEPARTAMENTO <= '" & SinComillas(TextBox2.Text) & "' "
        End If
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length = 0 Then
            condicion &= "AND D.NUMDEPARTAMENTO >= '" & SinComillas(TextBox1.Text) & "'"
        End If
        If TextBox1.Text.Length = 0 And TextBox2.Text.Length <> 0 Then
            condicion &= "AND D.NUMDEPARTAMENTO <= '" & SinComillas(TextBox2.Text) & "' "
        End If

        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            condicion &= "AND DI.NUMDIVISION >= '" & SinComillas(TextBox5.Text) & "' AND DI.NUMDIVISION <= '" & SinComillas(TextBox6.Text) & "' "
        End If
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length = 0 Then
            condicion &= "AND DI.NUMDIVISION >= '" & SinComillas(TextBox5.Text) & "'"
        End If
        If TextBox5.Text.Length = 0 And TextBox6.Text.Length <> 0 Then
            condicion &= "AND DI.NUMDIVISION <= '" & SinComillas(TextBox6.Text) & "' "
        End If

        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
            condicion &= "AND E.NUMEMPLEADO >= '" & SinComillas(TextBox3.Text) & "' AND E.NUMEMPLEADO <= '" & SinComillas(TextBox4.Text) & "' "
        End If
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length = 0 Then
            condicion &= "AND E.NUMEMPLEADO >= '" & SinComillas(TextBox3.Text) & "'"
        End If
        If TextBox3.Text.Length = 0 And TextBox4.Text.Length <> 0 Then
            condicion &= "AND E.NUMEMPLEADO <= '" & SinComillas(TextBox4.Text) & "' "
        End If
    End Sub

    Private Sub DecimalMoneda()
        ' When the currency MONEDA1 has zero decimals, amounts are shown with none; otherwise the
        ' shared CANDECIMALESIMPORTE value is used.
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub

    Private Sub infLiquidacionAnticipo()
        ' A new viewer and a new report are created on every run, so each click opens its own
        ' maximised window.
        Ver = New VerInformes
        reporte = New Reportes.InfImpresionComision
        ' canDecimales must be set before the data source call below, which reads it.
        DecimalMoneda()
        reporte.SetDataSource( _
        informe.InfReciboComision( _
        CLng(Val(TextBox7.Tag)), _
        Label15.Text, _
        Fecha1.FechaCadena, _
        Fecha2.FechaCadena, _
        DIASLABORALES, _
        HORASLABORALES, _
        AUSENCIAS, _
        HORASEXTRASNORMALES, _
        HORASEXTRASNOCTURNAS, _
        AGUINALDO, _
        MENSUAL, _
        DESTAJO, _
        JORNAL, _
        IPS, _
        CTACTE, _
        SUELDO, _
        UsuCodigo, _
        CByte(tipo), _
        canDecimales, _
        condicion, _
        MDI.ProgressBar1))
        ' With the group tree hidden, the viewer shows only the report page.
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

#End Region

End Class
