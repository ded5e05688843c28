''' <summary>
''' Shows a form that collects a date range and optional from/to ranges of department, division and
''' employee, then produces a report through informe.IMPRIMIRSOBRESVACACIONES and shows it in a
''' Crystal Reports viewer. On load, Limpiar sets default values, Texto sets captions and the Escape
''' handler, and Configuraciones applies the saved window state and gradient colours from
''' ElriVo.xml. _Closing writes those settings back to the same file. Generating runs Validaciones,
''' then ArmarCondicion fills the shared condicion field, then infLiquidacion reads condicion, tipo
''' and canDecimales. Enter moves forward through the fields, the arrow keys cycle through them, and
''' asterisk opens a lookup.
''' </summary>
Public Class RangoReciboSobreVacaciones
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' SQL fragment of "AND ..." clauses built by ArmarCondicion; empty means no range filter.
    ''' Limpiar empties it and each Generar click rebuilds it.
    ''' </summary>
    Dim condicion As String
    ''' <summary>
    ''' Colour names of the last change. They are only updated in ColorChanged; _Closing writes
    ''' the pickers' current colours back to ElriVo.xml.
    ''' </summary>
    Dim Color1, Color2 As String
    ''' <summary>
    ''' Number of decimals passed to the report; DecimalMoneda sets it right before each report is
    ''' built.
    ''' </summary>
    Dim canDecimales As Integer
    Dim porcentaje, importe As Decimal
    ''' <summary>
    ''' Report variant passed to IMPRIMIRSOBRESVACACIONES; starts at 0 and changes only on a right
    ''' click of cmdGenerar. It keeps its value across generations, and Limpiar does not reset it.
    ''' </summary>
    Dim tipo As Integer

    ''' <summary>
    ''' Refresh so the gradient repaints with the new colour. Color.Name is stored.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Paints a horizontal gradient over the whole client area in place of the normal background,
    ''' using the two colour pickers as end colours.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim br As System.Drawing.Brush
        ' A zero-size client area, as when the form is minimized, makes the LinearGradientBrush
        ' constructor throw; the empty Catch then skips painting for that pass.
        Try
            br = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.Horizontal)
            e.Graphics.FillRectangle(br, Me.ClientRectangle)
        Catch
        Finally
            ' br is still Nothing when the constructor threw, so it is disposed only if it was
            ' created.
            If Not (br Is Nothing) Then
                br.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The gradient stretches over the full client rectangle, so after a resize the whole form must
    ''' repaint, not only the newly exposed strip.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Reads ElriVo.xml next to the executing assembly. Under configuration/Usuario, "add" entries
    ''' keyed by the form Name give window state ("1" = maximized), and Name &amp; "Color1"/"Color2"
    ''' give colour names. Missing keys leave the designer defaults. A missing file or section
    ''' throws out of Load.
    ''' </summary>
    Private Sub Configuraciones()
        Dim Ensamblado As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
        Dim Direc As String = Ensamblado.Location
        Dim Directorio As String = System.IO.Path.GetDirectoryName(Direc)
        Dim Arch As System.IO.FileInfo

        ' Same path that _Closing writes to, so settings saved on close are read back on the next
        ' load.
        Arch = New System.IO.FileInfo(Directorio & "\ElriVo.xml")

        Dim docXML As New Xml.XmlDocument
        Dim NodoHijo As Xml.XmlNode

        docXML.Load(Arch.FullName)
        ' The indexers return the first child element with each name; if "configuration" or
        ' "Usuario" is absent the result is Nothing and the access throws. Entries are read in
        ' document order, so a repeated key lets the later entry win.
        For Each NodoHijo In docXML("configuration")("Usuario").ChildNodes
            If NodoHijo.Name = "add" Then
                ' Every "add" entry must carry both "key" and "value" attributes; GetNamedItem
                ' returns Nothing for a missing one and .Value then throws. Any value other than
                ' "1" gives a normal window.
                If NodoHijo.Attributes().GetNamedItem("key").Value = Me.Name.ToString Then
                    If NodoHijo.Attributes().GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If NodoHijo.Attributes().GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' The stored value is whatever Color.Name produced in _Closing.
                    TopLeftColor.Color = ColorDesdeNombre(NodoHijo.Attributes().GetNamedItem("value").Value.ToString)
                End If
                If NodoHijo.Attributes().GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(NodoHijo.Attributes().GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reloads the file and changes only entries that already exist; no entry is added for a
    ''' missing key, so a setting persists only if the file already lists it. The file is saved even
    ''' when nothing matched.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim Ensamblado As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
        Dim Direc As String = Ensamblado.Location
        Dim Directorio As String = System.IO.Path.GetDirectoryName(Direc)
        Dim Arch As System.IO.FileInfo

        Arch = New System.IO.FileInfo(Directorio & "\ElriVo.xml")
        Dim docXML As New Xml.XmlDocument
        Dim NodoHijo As Xml.XmlNode

        docXML.Load(Arch.FullName)
        For Each NodoHijo In docXML("configuration")("Usuario").ChildNodes
            If NodoHijo.Name = "add" Then
                If NodoHijo.Attributes().GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        NodoHijo.Attributes().GetNamedItem("value").Value = "1"
                    Else
                        NodoHijo.Attributes().GetNamedItem("value").Value = "0"
                    End If
                End If
                If NodoHijo.Attributes().GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' Color.Name gives a known colour's name such as "Red", or the ARGB value in
                    ' hex for a colour without a name.
                    NodoHijo.Attributes().GetNamedItem("value").Value() = TopLeftColor.Color.Name.ToString
                End If
                If NodoHijo.Attributes().GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    NodoHijo.Attributes().GetNamedItem("value").Value() = BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' Writes the whole document back over ElriVo.xml, including any other users' entries as
        ' they were loaded.
        docXML.Save(Arch.FullName)
    End Sub

    ''' <summary>
    ''' Attached to the form's KeyPress in Texto; character code 27 is Escape.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 27 Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Resets every criterion. The employee Tags are not cleared here, but ArmarCondicion reads a
    ''' Tag only when its box has text, and validation recomputes it.
    ''' </summary>
    Private Sub Limpiar()
        ' Limpiar does not clear the division boxes' Tags either; the division filters use only
        ' the Text values.
        condicion = ""
        Fecha1.ResetText()
        Fecha2.ResetText()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox6.Text = ""
        Label2.Text = ""
        Label4.Text = ""
        Label6.Text = ""
        Label8.Text = ""
        Label11.Text = ""
        Label13.Text = ""

        ' The default range is the first to the last day of the current month, written
        ' day/month/year without zero-padding the month. For month 2 of a leap year, DaysInMonth
        ' returns 29, so Fecha2 becomes "29/2/" followed by the year.
        Fecha1.Text = "01" & "/" & Now.Month.ToString & "/" & Now.Year.ToString
        Fecha2.Text = DateTime.DaysInMonth(Now.Year, Now.Month) & "/" & Now.Month.ToString & "/" & Now.Year.ToString


    End Sub

    ''' <summary>
    ''' The asterisk in the captions marks the range fields that open a lookup when "*" is typed;
    ''' the date captions have none.
    ''' </summary>
    Private Sub Texto()
        Label1.Text = "Desde División*"
        Label3.Text = "Hasta División*"

        Label5.Text = "Desde Empleado*"
        Label7.Text = "Hasta Empleado*"

        Label14.Text = "Desde Fecha"
        Label9.Text = "Hasta Fecha"

        Label10.Text = "Desde Departamento*"
        Label12.Text = "Hasta Departamento*"
        cmdGenerar.Text = "&Generar"
        cmdLimpiar.Text = "&Limpiar"
        Me.Tool1.SetToolTip(cmdGenerar, "Inicia la Generación del Movimiento")
        Me.Tool1.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")

        ' Texto is called only from _Load. A second call would attach Salir again, and each Escape
        ' would then run Close once per attachment.
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub

    ''' <summary>
    ''' Limpiar must run before Configuraciones so the saved window state and colours are applied
    ''' last. If the XML file or its section is missing, the exception leaves Load after the
    ''' defaults and captions are already in place.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call AsignarEventos(Me)
        Call Limpiar()
        Call Texto()
        Call Configuraciones()
    End Sub

    Private Sub cmdGenerar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
        ' If validation fails, the offending field already has focus and a message was shown;
        ' condicion and the report are left untouched.
        If Validaciones() = True Then
            Call ArmarCondicion()
            Call infLiquidacion()
        End If

    End Sub
    ''' <summary>
    ''' A right click does not raise Click, so it only chooses the variant for the next Generar.
    ''' InputBox returns an empty string on Cancel, so Cancel and any answer other than "2" give
    ''' tipo 0.
    ''' </summary>
    Private Sub cmdGenerar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdGenerar.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim respuesta As String
            respuesta = InputBox("Ingrese el tipo de reporte" & Chr(13) & Chr(10) & "1 De todos los Empleados con IPS" & Chr(13) & Chr(10) & "2 De todos los Empleados")
            If respuesta = "2" Then
                tipo = 1
            Else
                tipo = 0
            End If

        End If
    End Sub
    Private Sub cmdLimpiar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Call Limpiar()
    End Sub
    ''' <summary>
    ''' Enter (13) goes to Fecha2 and "*" (42) shows the control's own message. e.Handled is not
    ''' set, so both characters still reach the control.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            Fecha2.Focus()
        End If
        If KeyAscii = 42 Then Call Mensaje(Fecha1.Mensaje, Nothing)
    End Sub

    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            TextBox1.Focus()
        End If
        If KeyAscii = 42 Then Call Mensaje(Fecha2.Mensaje, Nothing)
    End Sub
    ''' <summary>
    ''' Characters missing from StringCadena are swallowed through KeyAscii = 0 and e.Handled. Enter
    ''' and "*" reach their branches only if StringCadena contains them. A nonzero
    ''' Campo_clave_tablas after Buscar_Tabla means a row was picked: Tag takes the key, Text takes
    ''' the department number and the label takes the description. The "*" itself is always
    ''' swallowed.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                ' The Enter sequence is Fecha1, Fecha2, TextBox1, TextBox2, TextBox5, TextBox6,
                ' TextBox3, TextBox4, then cmdGenerar.
                TextBox2.Focus()
            End If
            If KeyAscii = 42 Then
                Call Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    TextBox1.Tag = Campo_clave_tablas
                    TextBox1.Text = Campo_numero_tablas
                    Label2.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same filter and lookup as TextBox1, for the upper end of the department range.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox5.Focus()
            End If
            If KeyAscii = 42 Then
                Call Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    TextBox2.Tag = Campo_clave_tablas
                    TextBox2.Text = Campo_numero_tablas
                    Label4.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Division lookup for the lower end; it fills TextBox5 and Label11 the same way as the
    ''' department boxes.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox6.Focus()
            End If
            If KeyAscii = 42 Then
                Call Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    TextBox5.Tag = Campo_clave_tablas
                    TextBox5.Text = Campo_numero_tablas
                    Label11.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Division lookup for the upper end; Enter continues to the employee range.
    ''' </summary>
    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox3.Focus()
            End If
            If KeyAscii = 42 Then
                Call Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    TextBox6.Tag = Campo_clave_tablas
                    TextBox6.Text = Campo_numero_tablas
                    Label13.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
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
                ' The employee lookup also lists name, identity document and IPS number columns.
                Call Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    TextBox3.Tag = Campo_clave_tablas
                    ' Unlike the department and division boxes, the box shows the employee key
                    ' (CODEMPLEADO), because the employee filter compares keys. The label text is
                    ' built from the trimmed surname and first name.
                    TextBox3.Text = Campo_clave_tablas
                    Label6.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                cmdGenerar.Focus()
            End If
            If KeyAscii = 42 Then
                ' Same employee lookup as TextBox3, for the upper end; Enter then moves to
                ' cmdGenerar.
                Call Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    TextBox4.Tag = Campo_clave_tablas
                    TextBox4.Text = Campo_clave_tablas
                    Label8.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' The arrow keys move through the same eight fields as a ring: Up from Fecha1 wraps to
    ''' TextBox4, and Down from TextBox4 wraps back to Fecha1. e.Handled keeps the control from also
    ''' acting on the arrow key.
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
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        ' After a date is accepted, the control's own Mensaje text is shown.
        Call Mensaje(Fecha1.Mensaje, Nothing)
    End Sub

    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Call Mensaje(Fecha2.Mensaje, Nothing)
    End Sub
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        ' The text returned by descripcion_rango for the department number is shown through
        ' Mensaje; EmpCodigo is passed as text.
        Call Mensaje(funcion.descripcion_rango(TextBox1, Label2, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", CStr(EmpCodigo)), Nothing)
    End Sub
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Call Mensaje(funcion.descripcion_rango(TextBox2, Label4, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", CStr(EmpCodigo)), Nothing)
    End Sub
    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        ' Same as the department boxes, but looks up NUMDIVISION in DIVISIONEMPRESA.
        Call Mensaje(funcion.descripcion_rango(TextBox5, Label11, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", CStr(EmpCodigo)), Nothing)
    End Sub
    Private Sub TextBox6_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.Validated
        Call Mensaje(funcion.descripcion_rango(TextBox6, Label13, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", CStr(EmpCodigo)), Nothing)
    End Sub
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        Dim Descripcion As Object
        Descripcion = funcion.descripcion_rango(TextBox3, Label6, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", CStr(EmpCodigo))
        Call Mensaje(funcion.descripcion_rango(TextBox3, Label6, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", CStr(EmpCodigo)), Nothing)
        ' Recomputes Tag from the typed text, so a code typed by hand also gets a Tag.
        ' Validaciones compares these Tags and ArmarCondicion puts them into the SQL.
        TextBox3.Tag = funcion.Validar_Tabla("CODEMPLEADO", "EMPLEADO", "CODEMPLEADO", TextBox3.Text, CStr(EmpCodigo))
    End Sub
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Dim Descripcion As Object
        Descripcion = funcion.descripcion_rango(TextBox4, Label8, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", CStr(EmpCodigo))
        Call Mensaje(funcion.descripcion_rango(TextBox4, Label8, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", CStr(EmpCodigo)), Nothing)
        ' Same as TextBox3; the upper employee bound used by Validaciones and ArmarCondicion comes
        ' from this Tag.
        TextBox4.Tag = funcion.Validar_Tabla("CODEMPLEADO", "EMPLEADO", "CODEMPLEADO", TextBox4.Text, CStr(EmpCodigo))
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and stop at the first failure, which shows a message and focuses
    ''' the field at fault. Both dates are required; every range bound is optional.
    ''' </summary>
    Function Validaciones() As Boolean
        If Fecha1.FechaCadena = "" Then
            Call Mensaje("Ingrese una fecha", Nothing)
            Fecha1.Focus()
            Return False
        End If
        If Fecha2.FechaCadena = "" Then
            Call Mensaje("Ingrese una fecha", Nothing)
            Fecha2.Focus()
            Return False
        End If
        If Fecha2.FechaDate < Fecha1.FechaDate Then
            Call Mensaje("La fecha debe ser mayor", Nothing)
            Fecha2.Focus()
            Return False
        End If
        ' Department and division bounds are compared as text, matching ArmarCondicion, which
        ' quotes them as string literals. A range is checked only when both ends are filled.
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            If TextBox2.Text < TextBox1.Text Then
                Call Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                TextBox2.Focus()
                Return False
            End If
        End If
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            If TextBox6.Text < TextBox5.Text Then
                Call Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                TextBox6.Focus()
                Return False
            End If
        End If
        ' The employee order is checked on the Tags, and only when both boxes have text and both
        ' Tags are positive; a code that did not resolve skips this check.
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 AndAlso TextBox3.Tag > 0 And TextBox4.Tag > 0 Then
            If TextBox3.Tag > TextBox4.Tag Then
                Call Mensaje("El Hasta no puede ser menor al Desde. Favor verifique.", Nothing)
                TextBox4.Focus()
                Return False
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Each range pair gives a closed range, a lower bound only, or an upper bound only; with both
    ''' boxes empty it adds nothing. Department and division bounds come from Text, employee bounds
    ''' from Tag. For department "3" to "7" the fragment is "AND D.NUMDEPARTAMENTO &gt;= '3' AND
    ''' D.NUMDEPARTAMENTO &lt;= '7' ". Every fragment starts with AND; the finished string is passed
    ''' as an argument to IMPRIMIRSOBRESVACACIONES.
    ''' </summary>
    Private Sub ArmarCondicion()
        condicion = ""
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            ' Replace doubles any single quote so that a quote typed by the user stays inside the
            ' SQL string literal.
            condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & Replace(TextBox1.Text, "'", "''") & "' AND D.NUMDEPARTAMENTO <= '" & Replace(TextBox2.Text, "'", "''") & "' "
        End If

        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length = 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & Replace(TextBox1.Text, "'", "''") & "'"
        End If

        If TextBox1.Text.Length = 0 And TextBox2.Text.Length <> 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO <= '" & Replace(TextBox2.Text, "'", "''") & "' "
        End If

        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion & "AND DI.NUMDIVISION >= '" & Replace(TextBox5.Text, "'", "''") & "' AND DI.NUMDIVISION <= '" & Replace(TextBox6.Text, "'", "''") & "' "
        End If

        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length = 0 Then
            condicion = condicion & "AND DI.NUMDIVISION >= '" & Replace(TextBox5.Text, "'", "''") & "'"
        End If

        If TextBox5.Text.Length = 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion & "AND DI.NUMDIVISION <= '" & Replace(TextBox6.Text, "'", "''") & "' "
        End If

        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
            ' The employee bounds are the Tags set by the lookup or by Validar_Tabla, put into the
            ' SQL without doubling quotes.
            condicion = condicion & "AND E.CODEMPLEADO >= '" & TextBox3.Tag & "' AND E.CODEMPLEADO <= '" & TextBox4.Tag & "' "
        End If

        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length = 0 Then
            condicion = condicion & "AND E.CODEMPLEADO >= '" & TextBox3.Tag & "'"
        End If

        If TextBox3.Text.Length = 0 And TextBox4.Text.Length <> 0 Then
            condicion = condicion & "AND E.CODEMPLEADO <= '" & TextBox4.Tag & "' "
        End If



    End Sub

    ''' <summary>
    ''' Uses 0 decimals when the DECIMALES value stored for MONEDA1 is 0; for any other stored value
    ''' it uses CANDECIMALESIMPORTE, not the stored number.
    ''' </summary>
    Private Sub DecimalMoneda()
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub

    ''' <summary>
    ''' Each call makes a new viewer and a new report object, so every generation opens another
    ''' viewer window. Both dates go to the data method as text.
    ''' </summary>
    Private Sub infLiquidacion()
        Dim Finmes As Date
        Finmes = CDate(Fecha2.FechaCadena)
        ver = New VerInformes
        reporte = New Reportes.ImpresionSobreVacaciones
        ' Must run before SetDataSource, because canDecimales is one of the arguments.
        Call DecimalMoneda()
        reporte.SetDataSource(informe.IMPRIMIRSOBRESVACACIONES(Fecha1.FechaCadena, Fecha2.FechaCadena, SUELDO, DIASLABORALES, HORASLABORALES, HORASLABORALES, ANTICIPO, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, AGUINALDO, VACACIONES, MENSUAL, DESTAJO, JORNAL, SEMANAL, FAENA, 0, MONEDA2, 30, tipo, SALARIOPROPORCIONAL, PRESTAMOS, IPS, 1, 1, 1, COMISION, canDecimales, condicion, 1, 1, MUTUAL, TIGO, UNIFORME, ALTERNATIVA, PAGARE, FACU, MEDICO, UsuCodigo, SucCodigo, MDI.ProgressBar1, PREMIO))
        ' Show is not modal, so this form stays usable while the report is open.
        ver.MyCrystalReportViewer1.DisplayGroupTree = False
        ver.MyCrystalReportViewer1.ReportSource = reporte
        ver.WindowState = FormWindowState.Maximized
        ver.Show()
    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub
End Class
