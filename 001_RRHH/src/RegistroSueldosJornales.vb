' Collects the criteria for a wage and salary register report and opens that report in a viewer
' window. The criteria are a one-month period, optional employee and branch number ranges, and an
' employer number. Load clears the fields, fills the employer combo through CargarCombo and sets
' captions, then applies the window state and gradient colours stored in ElriVo.xml; _Closing
' writes those back. Enter and the arrow keys move focus through the fields in a fixed order, and
' "*" either fills a date or opens a lookup. On Mostrar, Validaciones must pass before
' ArmarCondicion fills the shared condiciones string, which infSueldosJornales then hands to the
' report query.
Option Explicit On 
Imports System.IO
Imports System.Xml
Imports System.Globalization.CultureInfo
Public Class RegistroSueldosJornales
    Inherits System.Windows.Forms.Form

    Dim i As Integer
#Region " Codigo generado por el Diseñador de Windows Forms "

    ''' <summary>
    ''' Colour names of the gradient, updated after every picker change. Painting and _Closing read
    ''' the pickers themselves, not these fields.
    ''' </summary>
    Dim Color1 As String
    Dim Color2 As String

    ''' <summary>
    ''' Repaints the gradient and keeps the colour names of the last change.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        ' Refresh repaints the whole form, so OnPaintBackground rebuilds the gradient from the
        ' pickers' new colours.
        Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Paints the client area with a diagonal gradient from TopLeftColor to BottomRightColor in
    ''' place of the usual solid background.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim graph As Brush = Nothing
        Try
            ' LinearGradientBrush throws for a zero-width or zero-height rectangle, as when the
            ' form is minimized. The empty Catch then skips painting, and Finally disposes any
            ' brush that was created.
            graph = New System.Drawing.Drawing2D.LinearGradientBrush(ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(graph, ClientRectangle)
        Catch
        Finally
            If Not graph Is Nothing Then
                graph.Dispose()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' The gradient is sized to ClientRectangle, so every resize needs a full repaint or stretched
    ''' areas would show stale bands.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Refresh()
    End Sub

#End Region

#Region " Variables "


    ''' <summary>
    ''' Filter text built by ArmarCondicion and read by infSueldosJornales. An empty string means no
    ''' employee or branch filter.
    ''' </summary>
    Private condiciones As String = ""
    ''' <summary>
    ''' Number of decimals passed to the report. infSueldosJornales sets it on each run from the
    ''' currency settings.
    ''' </summary>
    Dim canDecimales As Integer
#End Region

#Region " Funciones "
    Dim dtIPS As DataTable
#Region " Configuraciones "
    Dim archivo As New RichTextBox

    ''' <summary>
    ''' Runs last in _Load, so stored settings override the designer defaults. XmlDocument.Load
    ''' throws if the file is absent. The For Each needs both configuration and Usuario present,
    ''' because a missing element indexer yields Nothing.
    ''' </summary>
    Private Sub Configuraciones()
        Dim a As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim filename As String = a.Location
        Dim app As String = System.IO.Path.GetDirectoryName(filename)

        Dim CurFile As New System.IO.FileInfo(app & "\" & "ElriVo.xml")

        Dim xmlDoc As New XmlDocument()
        xmlDoc.XmlResolver = Nothing
        xmlDoc.Load(CurFile.FullName)

        Dim childNode As XmlNode

        ' Settings come from ElriVo.xml in the executable's folder. It must contain a
        ' configuration/Usuario element holding <add key value> entries. The key equal to the form
        ' name holds "1" for maximized; any other value means normal. The keys ending in Color1
        ' and Color2 hold colour names read with ColorDesdeNombre.
        For Each childNode In xmlDoc("configuration")("Usuario")
            If childNode.Name = "add" Then
                If childNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If childNode.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If

                If childNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    TopLeftColor.Color = ColorDesdeNombre(childNode.Attributes.GetNamedItem("value").Value.ToString)
                End If

                If childNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(childNode.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Mirrors Configuraciones on the same file but writes instead of reads. Only entries that
    ''' already exist are updated, and no new add element is created for a missing key. Maximized
    ''' writes "1"; normal or minimized writes "0".
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim a As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim filename As String = a.Location
        Dim app As String = System.IO.Path.GetDirectoryName(filename)

        Dim CurFile As New System.IO.FileInfo(app & "\" & "ElriVo.xml")

        Dim xmlDoc As New XmlDocument()
        xmlDoc.XmlResolver = Nothing
        xmlDoc.Load(CurFile.FullName)

        Dim childNode As XmlNode

        For Each childNode In xmlDoc("configuration")("Usuario")
            If childNode.Name = "add" Then
                If childNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        childNode.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        childNode.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If

                If childNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    childNode.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If

                If childNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    childNode.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next

        ' Saves over the same file, so every form sharing ElriVo.xml sees the new values on its
        ' next load.
        xmlDoc.Save(CurFile.FullName)
    End Sub

#End Region

    ' || SALIR CON ESCAPE ||
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' Character 27 is Escape. Texto attaches this handler to the form's KeyPress, so Escape
        ' closes the form.
        If KeyAscii = 27 Then
            Me.Close()
        End If
    End Sub
#Region " LIMPIAR "

    ''' <summary>
    ''' Resets every criterion, including the branch key kept in TextBox9.Tag, then reloads the
    ''' employer combo and returns focus to the first date.
    ''' </summary>
    Private Sub Limpiar()

        Label12.Text = ""
        Label13.Text = ""
        Label22.Text = ""
        Label21.Text = ""
        TextBox5.Text = ""
        TextBox6.Text = ""
        TextBox9.Text = ""
        TextBox9.Tag = Nothing
        TextBox10.Text = ""
        Fecha1.ResetText()
        Fecha2.ResetText()

        ' || BORRA EL FLATCOMBOBOX ||
        FlatComboBox1.DataSource = Nothing
        ' A WinForms ComboBox refuses Items.Clear while DataSource is set, so the binding is
        ' dropped first.
        FlatComboBox1.Items.Clear()

        ' Rebinding right after the clear means a reset always shows the current employer list
        ' rather than an empty combo.
        CargarCombo()

        Fecha1.Focus()

    End Sub
    Dim SentEmpleado As New SentEmpleado.Empleado
    Dim dt As New DataTable("PATRONAL")

    ''' <summary>
    ''' Loads the employer numbers for EmpCodigo and binds them to the combo: NUMPATRONAL is shown
    ''' and CODSUCURSAL is the value. The shown text is what infSueldosJornales sends to the report.
    ''' </summary>
    Private Sub CargarCombo()
        ' Empties the table bound from the previous load before the field is pointed at the new
        ' result.
        dt.Rows.Clear()
        dt = SentEmpleado.SucursalPatronal(EmpCodigo, 1)
        ' With no rows the combo stays unbound and, after Limpiar, empty, so the report receives
        ' an empty employer number.
        If dt.Rows.Count > 0 Then
            FlatComboBox1.DataSource = dt
            FlatComboBox1.DisplayMember = "NUMPATRONAL"
            FlatComboBox1.ValueMember = "CODSUCURSAL"
        End If
    End Sub
#End Region

#Region " TEXTOS "

    Private Sub Texto()
        Label1.Text = "Fecha Desde"
        Label16.Text = "Fecha Hasta"
        Label8.Text = "Desde Empleado"
        Label9.Text = "Hasta Empleado"
        Label20.Text = "Desde Sucursal"
        Label19.Text = "Hasta Sucursal"
        Label45.Text = "Número Patronal"
        cmdMostrar.Text = "&Mostrar"
        cmdLimpiar.Text = "&Limpiar"

        Tool1.SetToolTip(cmdMostrar, "Muestra el informe")
        Tool1.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")

        ' Texto runs once per Load, so the Escape handler is attached once.
        AddHandler MyBase.KeyPress, AddressOf Salir
    End Sub

#End Region

#Region "Metodos de Entrada del Formulario"
#Region " Load "

    ''' <summary>
    ''' Order matters: AsignarEventos runs first, Limpiar fills the combo, Texto sets captions and
    ''' the Escape handler, and Configuraciones applies the stored window state and colours last.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()

    End Sub

#End Region
#End Region

#Region "Metodos de salida del formulario"

    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub
#End Region

#End Region

#Region "SENTENCIAS KEYPRESS"

    ''' <summary>
    ''' 13 is Enter and moves to the next field. 42 is "*" and acts as a shortcut. Enter moves in
    ''' the order Fecha1, Fecha2, TextBox9, TextBox10, TextBox5, TextBox6, the combo, then
    ''' cmdMostrar.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            Fecha2.Focus()
        End If
        If KeyAscii = 42 Then
            ' "*" fills in the first day of the current month.
            Fecha1.FechaDate = New Date(Now.Year, Now.Month, 1)
        End If
    End Sub

    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            TextBox9.Focus()
        End If
        If KeyAscii = 42 Then
            Select Case Now.Month
                Case 1, 3, 5, 7, 8, 10, 12
                    ' "*" fills the month's last day. In April the string is "30/4/" plus the
                    ' year, and the matching validation in Validaciones expects the same day.
                    Fecha2.Text = CDate("31/" & Now.Month & "/" & Now.Year).ToShortDateString
                Case 2
                    Fecha2.Text = CDate("28/" & Now.Month & "/" & Now.Year).ToShortDateString
                    ' Writes the 28th first, then reads the year back from that date; in a leap
                    ' year it overwrites the day with the 29th.
                    If DateTime.IsLeapYear(Fecha2.FechaDate.Year) Then
                        Fecha2.Text = CDate("29/" & Now.Month & "/" & Now.Year).ToShortDateString
                    End If
                Case 4, 6, 9, 11
                    Fecha2.Text = CDate("30/" & Now.Month & "/" & Now.Year).ToShortDateString
            End Select
        End If
    End Sub

    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            TextBox10.Focus()
        End If
        If KeyAscii = 42 Then
            ' "*" opens the branch lookup. The chosen key and number come back through
            ' Campo_clave_tablas and Campo_numero_tablas.
            Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal", "", "", "", "", "", "", "", "", "", "", "", "")
            ' A key of zero means the lookup closed without a choice. The box is left as it was,
            ' and Handled keeps the "*" out of the text.
            If Val(Campo_clave_tablas) = 0 Then
                e.Handled = True
                Exit Sub
            End If
            ' The branch key is kept in Tag next to the visible number. TextBox9.Tag is what
            ' infSueldosJornales passes as the last report argument.
            TextBox9.Tag = Campo_clave_tablas
            TextBox9.Text = Campo_numero_tablas
            Label22.Text = funcion.Descripcion_Tabla("RTRIM(DESSUCURSAL)", "SUCURSAL", "CODSUCURSAL", Val(Campo_clave_tablas), EmpCodigo)
            ' A description of "0" is treated as not found and shown as blank.
            If Label22.Text = "0" Then
                Label22.Text = ""
            End If
            e.Handled = True
        End If
        ' A character code of 0 is swallowed so it never reaches the text box.
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            TextBox5.Focus()
        End If
        If KeyAscii = 42 Then
            Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal", "", "", "", "", "", "", "", "", "", "", "", "")
            If Val(Campo_clave_tablas) = 0 Then
                e.Handled = True
                Exit Sub
            End If
            TextBox10.Tag = Campo_clave_tablas
            TextBox10.Text = Campo_numero_tablas
            Label21.Text = funcion.Descripcion_Tabla("RTRIM(DESSUCURSAL)", "SUCURSAL", "CODSUCURSAL", Val(Campo_clave_tablas), EmpCodigo)
            If Label21.Text = "0" Then
                Label21.Text = ""
            End If
            e.Handled = True
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            TextBox6.Focus()
        End If
        If KeyAscii = 42 Then
            ' The employee lookup offers extra columns for first name, identity document and IPS
            ' number beside the surname.
            Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
            If Val(Campo_clave_tablas) = 0 Then
                e.Handled = True
                Exit Sub
            End If
            ' Employee boxes keep only the number, with no Tag. ArmarCondicion filters employees
            ' by that text.
            TextBox5.Text = Campo_numero_tablas
            Label12.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
            If Label12.Text = "0" Then
                Label12.Text = ""
            End If
            e.Handled = True
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            FlatComboBox1.Focus()
        End If
        If KeyAscii = 42 Then
            Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
            If Val(Campo_clave_tablas) = 0 Then
                e.Handled = True
                Exit Sub
            End If
            TextBox6.Text = Campo_numero_tablas
            Label13.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
            If Label13.Text = "0" Then
                Label13.Text = ""
            End If
            e.Handled = True
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub Flatcombobox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FlatComboBox1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            cmdMostrar.Focus()
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

#End Region

#Region " SENTENCIAS KEYDOWN "

    ''' <summary>
    ''' Up and Down walk the same order as Enter. Handled marks the arrow key as consumed by this
    ''' navigation.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox6.Focus()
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
                TextBox9.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox9_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox9.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox10.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox9.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox5.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox10.Focus()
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
                FlatComboBox1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Flatcombobox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FlatComboBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox6.Focus()
                e.Handled = True
            Case Keys.Down
                ' Down from the combo wraps round to the first date field.
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub

#End Region

#Region "SENTENCIAS VALIDATED"

    Private Sub TextBox9_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.Validated
        ' Each Validated handler shows whatever message the shared check returns. The branch
        ' checks also receive cmdMostrar, the description label and EmpCodigo.
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdMostrar, TextBox9, Label22, "CODSUCURSAL", "SUCURSAL", "RTRIM(DESSUCURSAL)", "NUMSUCURSAL", EmpCodigo))
    End Sub

    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdMostrar, TextBox10, Label21, "CODSUCURSAL", "SUCURSAL", "RTRIM(DESSUCURSAL)", "NUMSUCURSAL", EmpCodigo))
    End Sub

    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        Mensaje(funcion.descripcion_rango(TextBox5, Label12, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub

    Private Sub TextBox6_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.Validated
        Mensaje(funcion.descripcion_rango(TextBox6, Label13, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub

    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        ' The date control builds its own message, and this handler only displays it.
        Mensaje(Fecha1.Mensaje)
    End Sub

    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)
    End Sub

#End Region

#Region "VALIDACIONES"

    ''' <summary>
    ''' Returns False on the first failed rule, after showing a message and focusing the field to
    ''' correct. Both dates are required and must cover exactly one calendar month, from the 1st to
    ''' the month's last day. For example, 1/4 to 30/4 passes; 1/4 to 31/5 fails as different
    ''' months; 2/4 to 30/4 fails because it starts after the 1st.
    ''' </summary>
    Public Function Validaciones() As Boolean

        ' SI EXISTE UN PERIODO
        If Fecha1.FechaCadena <> "" And Fecha2.FechaCadena <> "" Then
            ' FECHA HASTA MENOR A FECHA DESDE
            If Fecha2.FechaDate < Fecha1.FechaDate Then
                Mensaje("La fecha desde debe ser Menor")
                Fecha2.Focus()
                Return False
                ' FECHAS DE DISTINTO AÑO
            ElseIf Fecha2.FechaDate.Year <> Fecha1.FechaDate.Year Then
                Mensaje("Las fechas deber ser del mismo Año...")
                Fecha1.Focus()
                Return False
                ' FECHAS DE DISTINTO MES
            ElseIf Fecha2.FechaDate.Month <> Fecha1.FechaDate.Month Then
                Mensaje("Las fechas deben ser del mismo Mes... ")
                Fecha1.Focus()
                Return False
                ' FECHA DESDE NO ES EL 1º DE CADA MES
            ElseIf Fecha1.FechaDate.Day <> 1 Then
                Mensaje("La fecha desde debe empezar el 1º de cada Mes...")
                Fecha1.Focus()
                Return False
                ' VALIDA FECHAS HASTA DE CADA MES
            Else
                ' Month lengths are written out by hand. In February the leap-year check picks 29
                ' or 28, so 1/2 to 28/2 fails in a leap year.
                Select Case Fecha2.FechaDate.Month
                    Case 1, 3, 5, 7, 8, 10, 12
                        If Fecha2.FechaDate.Day <> 31 Then
                            Mensaje("La fecha Hasta debe terminar el 31 del Mes ingresado")
                            Fecha2.Focus()
                            Return False
                        End If
                    Case 4, 6, 9, 11
                        If Fecha2.FechaDate.Day <> 30 Then
                            Mensaje("La fecha Hasta debe terminar el 30 del Mes ingresado")
                            Fecha2.Focus()
                            Return False
                        End If
                    Case 2
                        If DateTime.IsLeapYear(Fecha2.FechaDate.Year) Then
                            If Fecha2.FechaDate.Day <> 29 Then
                                Mensaje("La fecha Hasta debe terminar el 29 del Mes ingresado")
                                Fecha2.Focus()
                                Return False
                            End If
                        Else
                            If Fecha2.FechaDate.Day <> 28 Then
                                Mensaje("La fecha Hasta debe terminar el 28 del Mes ingresado")
                                Fecha2.Focus()
                                Return False
                            End If
                        End If
                End Select
            End If
        Else
            ' Reached when either date string is empty; the ranges are checked only after the
            ' period is valid.
            Mensaje("Ingrese las Fechas...")
            Fecha1.Focus()
            Return False
        End If

        ' VALIDA EMPLEADOS DESDE/HASTA 
        If TextBox5.Text.Trim.Length <> 0 And TextBox6.Text.Trim.Length <> 0 Then
            ' Numbers compare by value and anything else compares as text. "9" to "10" passes
            ' numerically, while "A9" to "A10" fails because "A9" sorts after "A10" as text. If
            ' only one side is empty, the range is not checked.
            If IsNumeric(TextBox5.Text) And IsNumeric(TextBox6.Text) Then
                If Val(TextBox5.Text) > Val(TextBox6.Text) Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                    TextBox6.Focus()
                    Return False
                End If
            ElseIf TextBox5.Text > TextBox6.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox6.Focus()
                Return False
            End If
        End If


        '********** SUCURSALES DESDE/HASTA *************
        If TextBox9.Text.Trim.Length <> 0 And TextBox10.Text.Trim.Length <> 0 Then
            ' Same range rule for branch numbers as for employees, applied only when both ends are
            ' filled.
            If IsNumeric(TextBox9.Text) And IsNumeric(TextBox10.Text) Then
                If Val(TextBox9.Text) > Val(TextBox10.Text) Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                    TextBox10.Focus()
                    Return False
                End If
            ElseIf TextBox9.Text > TextBox10.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox9.Focus()
                Return False
            End If
        End If

        Return True

    End Function

#End Region

#Region " TIPO INFORME "

    ''' <summary>
    ''' condiciones is a field, so ArmarCondicion must run between validation and the report, or the
    ''' report would use the previous criteria.
    ''' </summary>
    Private Sub cmdMostrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMostrar.Click
        If Validaciones() Then
            ArmarCondicion()
            infSueldosJornales()
        End If
    End Sub

#End Region

#Region " ARMAR CONDICION "

    ''' <summary>
    ''' Builds condiciones from scratch as fragments that each begin with " AND ". A filled range
    ''' becomes &gt;= and &lt;= against E.NUMEMPLEADO or SS.NUMSUCURSAL, and a single filled end
    ''' becomes a one-sided bound.
    ''' </summary>
    Private Sub ArmarCondicion()

        condiciones = ""

        ' EMPLEADO
        If TextBox5.Text.Trim.Length > 0 And TextBox6.Text.Trim.Length > 0 Then
            ' Single quotes are doubled inside the quoted literals. From "12" to "O'Neil" gives "
            ' AND E.NUMEMPLEADO >='12' AND E.NUMEMPLEADO <='O''Neil'".
            condiciones = condiciones & " AND E.NUMEMPLEADO >='" & TextBox5.Text.Trim.Replace("'", "''") & "' AND E.NUMEMPLEADO <='" & TextBox6.Text.Trim.Replace("'", "''") & "'"
        ElseIf TextBox5.Text.Trim.Length = 0 And TextBox6.Text.Trim.Length > 0 Then
            ' Only "hasta" filled: employees up to that number. The next branch covers only
            ' "desde" filled.
            condiciones = condiciones & " AND E.NUMEMPLEADO <='" & TextBox6.Text.Trim.Replace("'", "''") & "'"
        ElseIf TextBox5.Text.Trim.Length > 0 And TextBox6.Text.Trim.Length = 0 Then
            condiciones = condiciones & " AND E.NUMEMPLEADO >='" & TextBox5.Text.Trim.Replace("'", "''") & "'"
        End If

        ' SUCURSAL
        If TextBox9.Text.Trim.Length > 0 And TextBox10.Text.Trim.Length > 0 Then
            ' The branch range uses the visible numbers. The branch key in TextBox9.Tag travels to
            ' the report as a separate argument.
            condiciones = condiciones & " AND SS.NUMSUCURSAL >='" & TextBox9.Text.Trim.Replace("'", "''") & "' AND SS.NUMSUCURSAL <='" & TextBox10.Text.Trim.Replace("'", "''") & "'"
        ElseIf TextBox9.Text.Trim.Length = 0 And TextBox10.Text.Trim.Length > 0 Then
            condiciones = condiciones & " AND SS.NUMSUCURSAL <='" & TextBox10.Text.Trim.Replace("'", "''") & "'"
        ElseIf TextBox9.Text.Trim.Length > 0 And TextBox10.Text.Trim.Length = 0 Then
            condiciones = condiciones & " AND SS.NUMSUCURSAL >='" & TextBox9.Text.Trim.Replace("'", "''") & "'"
        End If


    End Sub

#End Region

    Private Sub infSueldosJornales()
        Dim diaspagados As String
        Dim FechaInicio As Date
        ' Parses the "hasta" date from its text form; Validaciones has already ensured it is
        ' filled.
        FechaInicio = CDate(Fecha2.FechaCadena)

        ' Paid days are passed to the report as 30 for every period, held as a string.
        diaspagados = 30
        If diaspagados = "" Or diaspagados = "0" Then
            Mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha")
        Else

            ' A new viewer window is created for each run, so earlier reports stay open.
            Ver = New VerInformes

            ' Selects the report layout by the length of the chosen month, using Fecha1, which
            ' Validaciones keeps in the same month as Fecha2. For example, January uses
            ' InfSueldosyJornales1, June uses InfSueldosyJornales2, and February uses 3 or 4.
            Select Case DateAndTime.Month(CDate(Fecha1.FechaCadena))
                Case 1, 3, 5, 7, 8, 10, 12
                    reporte = New Reportes.InfSueldosyJornales1
                Case 4, 6, 9, 11
                    reporte = New Reportes.InfSueldosyJornales2
                Case 2
                    ' DaysInMonth gives 29 for February of a leap year, selecting
                    ' InfSueldosyJornales4; for other years it gives 28 and selects
                    ' InfSueldosyJornales3.
                    If Date.DaysInMonth(DateAndTime.Year(CDate(Fecha1.FechaCadena)), DateAndTime.Month(CDate(Fecha1.FechaCadena))) = 29 Then
                        reporte = New Reportes.InfSueldosyJornales4
                    Else
                        reporte = New Reportes.InfSueldosyJornales3
                    End If
            End Select

            ' When the DECIMALES setting of currency MONEDA1 compares equal to 0, amounts are
            ' shown with no decimals; otherwise CANDECIMALESIMPORTE sets the count.
            If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
                canDecimales = 0
            Else
                canDecimales = CANDECIMALESIMPORTE
            End If

            ' The report data comes from the displayed employer number, both date strings, the
            ' filter built by ArmarCondicion, a set of shared settings, the paid days, the decimal
            ' count and the numeric branch key from TextBox9.Tag.
            reporte.SetDataSource(informe.infRegistroSueldoJornales(FlatComboBox1.Text.Trim, Fecha1.FechaCadena, Fecha2.FechaCadena, condiciones, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, AGUINALDO, HORASLABORALES, _
                HORASLABORALES, DIASLABORALES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, AGUINALDOPROPORCIONAL, VACACIONESPROPORCIONALES, SUELDO, 33, IPS, diaspagados, canDecimales, Val(TextBox9.Tag)))

            Ver.MyCrystalReportViewer1.DisplayGroupTree = False
            Ver.MyCrystalReportViewer1.ReportSource = reporte
            Ver.WindowState = FormWindowState.Maximized
            ' Show is non-modal, so the criteria form stays usable while the report is open.
            Ver.Show()
        End If
    End Sub
End Class
