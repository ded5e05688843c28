' Collects a year, optional employee-number and branch-number ranges and an employer number chosen
' from a combo, then shows an annual vacation report built from them. On load it wires events,
' clears the fields and fills the combo, sets captions, and finally applies the window state and
' gradient colours stored in ElriVo.xml; closing writes those same keys back. Keyboard handlers
' move focus between the five text boxes, and "*" calls Buscar_Tabla, whose chosen key and number
' come back through Campo_clave_tablas and Campo_numero_tablas. Mostrar validates first, then
' ArmarCondicion fills the shared condiciones string that infVacacionesAnuales passes to the
' report query.
Imports System.Xml

Public Class RegistroVacacionesAnuales
    Inherits System.Windows.Forms.Form
    Dim i As Integer
    Dim Color1 As String
    Dim Color2 As String
    ''' <summary>
    ''' SQL filter text rebuilt from empty by ArmarCondicion on every Mostrar and read only by
    ''' infVacacionesAnuales, so it must be built before the report runs.
    ''' </summary>
    Private condiciones As String = ""
    Dim canDecimales As Integer
    Dim SentEmpleado As New SentEmpleado.Empleado
    ''' <summary>
    ''' Rows bound to FlatComboBox1; CargarCombo replaces this table with a new query result on each
    ''' reload.
    ''' </summary>
    Dim dt As New DataTable("PATRONAL")

    ''' <summary>
    ''' Color1 and Color2 keep the colour names of the last change. Refresh repaints the
    ''' gradient with the new colours.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Painting reads the pickers' colours directly, not Color1 and Color2, so refreshing
        ' before those fields are updated still paints the new colours.
        Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Replaces the default background with a diagonal gradient from TopLeftColor at the top-left
    ''' to BottomRightColor at the bottom-right of the client area. Any error while creating or
    ''' filling the brush is swallowed, so painting never raises here.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)

        Dim br As Brush
        Try
            br = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(br, ClientRectangle)
        Catch
        Finally
            ' br is still Nothing when the brush constructor throws, so it is checked before
            ' disposing.
            If Not br Is Nothing Then
                br.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The gradient spans the whole client rectangle, so a full repaint recomputes it for the new
    ''' size.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Refresh()
    End Sub

    ''' <summary>
    ''' Reads per-user settings from ElriVo.xml beside the executing assembly, under
    ''' configuration/Usuario. Key = form Name holds "1" for maximized, anything else gives normal.
    ''' Keys Name+"Color1" and Name+"Color2" hold colour names for ColorDesdeNombre. Load throws if
    ''' the file is missing, and every add node needs both a key and a value attribute.
    ''' </summary>
    Private Sub Configuraciones()

        Dim Conf As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim Ruta = Conf.Location
        Dim Directorio As String = System.IO.Path.GetDirectoryName(Ruta)

        Dim oInfo As System.IO.FileInfo = New System.IO.FileInfo(Directorio & "\ElriVo.xml")
        Dim xmlDoc As New XmlDocument()
        ' With no resolver, loading does not fetch external DTDs or entities.
        xmlDoc.XmlResolver = Nothing
        xmlDoc.Load(oInfo.FullName)
        Dim Nodo As XmlNode
        ' Matching nodes are applied in file order, so a repeated key ends with the value of its
        ' last occurrence.
        For Each Nodo In xmlDoc.Item("configuration").Item("Usuario")
            If Nodo.Name = "add" Then
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Nodo.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If

                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    TopLeftColor.Color = ColorDesdeNombre(Nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(Nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Mirrors Configuraciones: reloads ElriVo.xml, overwrites the value of each matching add node
    ''' with "1" when maximized or "0" otherwise, plus the current colour names, then saves. Only
    ''' keys already in the file are updated; no node is added for a missing key, so a setting
    ''' absent from the file is never stored.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim Conf As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim Ruta = Conf.Location
        Dim Directorio As String = System.IO.Path.GetDirectoryName(Ruta)

        Dim oInfo As System.IO.FileInfo = New System.IO.FileInfo(Directorio & "\ElriVo.xml")
        Dim xmlDoc As New XmlDocument()
        xmlDoc.XmlResolver = Nothing
        xmlDoc.Load(oInfo.FullName)
        Dim Nodo As XmlNode
        For Each Nodo In xmlDoc.Item("configuration").Item("Usuario")
            If Nodo.Name = "add" Then
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        Nodo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        Nodo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If

                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    ' Color.Name yields a known colour name, or an ARGB hex string for an unnamed
                    ' colour; this text is what Configuraciones later passes to ColorDesdeNombre.
                    Nodo.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    Nodo.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If

            End If
        Next
        ' The whole file is rewritten on every close, even when nothing changed.
        xmlDoc.Save(oInfo.FullName)

    End Sub

    ''' <summary>
    ''' Attached to the form's KeyPress in Texto; character 27 is Escape, which closes the form.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 27 Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Clears the five criteria boxes and their description labels, then reloads the
    ''' employer-number combo and returns focus to the year.
    ''' </summary>
    Private Sub Limpiar()

        TextBox1.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox6.Text = ""

        Label2.Text = ""
        Label3.Text = ""
        Label12.Text = ""
        Label13.Text = ""

        ' A bound combo's Items cannot be cleared directly, so the DataSource is removed before
        ' Items.Clear.
        FlatComboBox1.DataSource = Nothing
        FlatComboBox1.Items.Clear()
        CargarCombo()

        TextBox1.Focus()

    End Sub

    Private Sub CargarCombo()

        dt.Rows.Clear()
        ' Rows for the company in EmpCodigo. With no rows the combo stays unbound from Limpiar,
        ' its Text is empty and the report receives an empty employer number.
        dt = SentEmpleado.SucursalPatronal(EmpCodigo, 0)
        If dt.Rows.Count > 0 Then
            FlatComboBox1.DataSource = dt
            ' The combo shows NUMPATRONAL, and infVacacionesAnuales passes this displayed text,
            ' not the CODSUCURSAL value.
            FlatComboBox1.DisplayMember = "NUMPATRONAL"
            FlatComboBox1.ValueMember = "CODSUCURSAL"
        End If

    End Sub

    Private Sub Texto()

        Label1.Text = "Año"
        Label8.Text = "Desde Empleado"
        Label9.Text = "Hasta Empleado"
        Label5.Text = "Desde Sucursal"
        Label4.Text = "Hasta Sucursal"
        Label45.Text = "Número Patronal"

        cmdMostrar.Text = "&Mostrar"
        cmdLimpiar.Text = "&Limpiar"

        Tool1.SetToolTip(cmdMostrar, "Muestra el informe")
        Tool1.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")

        ' Texto runs once from _Load, so Salir is attached once.
        AddHandler KeyPress, AddressOf Salir

    End Sub

    ''' <summary>
    ''' Limpiar loads the combo before Texto sets captions; Configuraciones runs last, so stored
    ''' window state and colours are applied after the fields are reset. A missing ElriVo.xml raises
    ''' from its Load at this point.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()
    End Sub

    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub

    Private Sub cmdMostrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMostrar.Click
        ' ArmarCondicion must run before infVacacionesAnuales because the report reads
        ' condiciones.
        If Validaciones() = True Then
            ArmarCondicion()
            infVacacionesAnuales()
        End If
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        ' Accepted characters are digits, "*", Enter (13) and Backspace (8).
        Dim car As Object = "0123456789*" & Chr(13) & Chr(8)

        ' InStr is 1-based and returns 0 when absent; typing "a" gives 0, tecla becomes 0 and the
        ' key is swallowed below.
        If InStr(car, e.KeyChar) = 0 Then
            tecla = 0
        End If

        ' Enter follows the order year, TextBox5, TextBox6, TextBox3, TextBox4, then the Mostrar
        ' button.
        If tecla = 13 Then
            TextBox5.Focus()
        End If

        ' "*" (42) replaces the box with the current year and is itself suppressed.
        If tecla = 42 Then
            TextBox1.Text = Now.Year
            Mensaje("Año Actual", Nothing)
            e.Handled = True
        End If

        If tecla = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        ' Unlike the year box, no character filter is applied here, so tecla is 0 only for a NUL
        ' character.
        Dim tecla As Short = Asc(e.KeyChar)

        If tecla = 13 Then
            TextBox6.Focus()
        End If
        If tecla = 42 Then
            Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal", "", "", "", "", "", "", "", "", "", "", "", "")
            ' Val turns an empty or non-numeric key into 0, which is treated as no selection and
            ' leaves the box unchanged.
            If Val(Campo_clave_tablas) = 0 Then
                e.Handled = True
                Exit Sub
            End If
            TextBox5.Text = Campo_numero_tablas
            Label3.Text = funcion.Descripcion_Tabla("RTRIM(DESSUCURSAL)", "SUCURSAL", "CODSUCURSAL", Val(Campo_clave_tablas), EmpCodigo)
            ' A description of "0" is blanked rather than shown.
            If Label3.Text = "0" Then
                Label3.Text = ""
            End If
            e.Handled = True
        End If
        If tecla = 0 Then e.Handled = True
    End Sub
    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)

        If tecla = 13 Then
            TextBox3.Focus()
        End If
        If tecla = 42 Then
            Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal", "", "", "", "", "", "", "", "", "", "", "", "")
            If Val(Campo_clave_tablas) = 0 Then
                e.Handled = True
                Exit Sub
            End If
            TextBox6.Text = Campo_numero_tablas
            Label2.Text = funcion.Descripcion_Tabla("RTRIM(DESSUCURSAL)", "SUCURSAL", "CODSUCURSAL", Val(Campo_clave_tablas), EmpCodigo)
            If Label2.Text = "0" Then
                Label2.Text = ""
            End If
            e.Handled = True
        End If
        If tecla = 0 Then e.Handled = True
    End Sub
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)

        If tecla = 13 Then
            TextBox4.Focus()
        End If
        If tecla = 42 Then
            ' Employee lookup also lists NOMBRE, DOCUMENTOIDENTIDAD and NUMEROIPS with their
            ' captions.
            Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
            If Val(Campo_clave_tablas) = 0 Then
                e.Handled = True
                Exit Sub
            End If
            TextBox3.Text = Campo_numero_tablas
            ' The label shows the trimmed surname and first name joined by a space.
            Label12.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
            If Label12.Text = "0" Then
                Label12.Text = ""
            End If
            e.Handled = True
        End If
        If tecla = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then
            cmdMostrar.Focus()
        End If
        If tecla = 42 Then
            Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
            If Val(Campo_clave_tablas) = 0 Then
                e.Handled = True
                Exit Sub
            End If
            TextBox4.Text = Campo_numero_tablas
            Label13.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
            If Label13.Text = "0" Then
                Label13.Text = ""
            End If
            e.Handled = True
        End If
        If tecla = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Down arrow cycles TextBox1, TextBox5, TextBox6, TextBox3, TextBox4 and back to TextBox1; Up
    ''' from the year goes to TextBox4. Handled stops the caret from also moving.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox5.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            ' Up from TextBox5 goes to TextBox3, not to the year box.
            Case Keys.Up
                TextBox3.Focus()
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
                TextBox1.Focus()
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
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        ' Runs after focus leaves the box; descripcion_rango gets the box, its label, the number
        ' column, table and description expression for EmpCodigo, and its result is passed to
        ' Mensaje.
        Mensaje(funcion.descripcion_rango(TextBox3, Label12, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub

    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Mensaje(funcion.descripcion_rango(TextBox4, Label13, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub

    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        Mensaje(funcion.descripcion_rango(TextBox5, Label3, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
    End Sub
    Private Sub TextBox6_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.Validated
        Mensaje(funcion.descripcion_rango(TextBox6, Label2, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
    End Sub

    ''' <summary>
    ''' Returns False at the first failed check, after showing a message and focusing the offending
    ''' box; empty employee or branch bounds are always accepted.
    ''' </summary>
    Function Validaciones() As Boolean
        If TextBox1.Text.Trim.Length = 0 Then
            Mensaje("Especifique el Año...", Nothing)
            TextBox1.Focus()
            Return False
        Else
            ' "01/01/" plus the year is checked as text in the current culture, so text that
            ' cannot form a date gives the message.
            If Not IsDate("01/01/" & TextBox1.Text) Then
                Mensaje("Año no válido...", Nothing)
                TextBox1.Focus()
                Return False
            Else
                ' A single digit or three digits can still form a date, so those lengths are
                ' refused separately; two- and four-digit years pass.
                If TextBox1.Text.Trim.Length = 3 Or TextBox1.Text.Trim.Length = 1 Then
                    Mensaje("Año no válido...", Nothing)
                    TextBox1.Focus()
                    Return False
                End If
            End If
        End If
        ' Numeric bounds are compared by value, others as text: "9" and "10" pass numerically (9 <
        ' 10) but would fail as text, since "9" sorts after "10".
        If (TextBox3.Text.Trim.Length <> 0 And TextBox4.Text.Trim.Length <> 0) Then
            If (IsNumeric(TextBox3.Text) And IsNumeric(TextBox4.Text)) Then
                If (Val(TextBox3.Text) > Val(TextBox4.Text)) Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                    TextBox4.Focus()
                    Return False
                End If
            ElseIf (TextBox3.Text > TextBox4.Text) Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                TextBox4.Focus()
                Return False
            End If
        End If
        ' Same check for branches; a numeric failure focuses TextBox6, a text failure focuses
        ' TextBox5.
        If (TextBox5.Text.Trim.Length <> 0 And TextBox6.Text.Trim.Length <> 0) Then
            If (IsNumeric(TextBox5.Text) And IsNumeric(TextBox6.Text)) Then
                If (Val(TextBox5.Text) > Val(TextBox6.Text)) Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                    TextBox6.Focus()
                    Return False
                End If
            ElseIf (TextBox5.Text > TextBox6.Text) Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                TextBox5.Focus()
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Doubles each single quote so the value stays inside a quoted SQL literal: O'Neil becomes
    ''' O''Neil.
    ''' </summary>
    Private Function Escapar(ByVal texto As String) As String
        Return Replace(texto, "'", "''")
    End Function

    ''' <summary>
    ''' Each clause starts with " AND ", so the text follows other conditions in the report query.
    ''' Bounds are quoted text; an empty bound drops that side, so "5" with an empty upper box gives
    ''' " AND E.NUMEMPLEADO &gt;='5'", and four empty boxes leave condiciones as "".
    ''' </summary>
    Private Sub ArmarCondicion()
        condiciones = ""

        If TextBox3.Text.Trim.Length > 0 And TextBox4.Text.Trim.Length > 0 Then
            condiciones = condiciones & " AND E.NUMEMPLEADO >='" & Escapar(TextBox3.Text.Trim) & "' AND E.NUMEMPLEADO <='" & Escapar(TextBox4.Text.Trim) & "'"
        End If

        If TextBox3.Text.Trim.Length = 0 And TextBox4.Text.Trim.Length > 0 Then
            condiciones = condiciones & " AND E.NUMEMPLEADO <='" & Escapar(TextBox4.Text.Trim) & "'"
        End If

        If TextBox3.Text.Trim.Length > 0 And TextBox4.Text.Trim.Length = 0 Then
            condiciones = condiciones & " AND E.NUMEMPLEADO >='" & Escapar(TextBox3.Text.Trim) & "'"
        End If
        If TextBox5.Text.Trim.Length > 0 And TextBox6.Text.Trim.Length > 0 Then
            condiciones = condiciones & " AND SS.NUMSUCURSAL >='" & Escapar(TextBox5.Text.Trim) & "' AND SS.NUMSUCURSAL <='" & Escapar(TextBox6.Text.Trim) & "'"
        End If

        If TextBox5.Text.Trim.Length = 0 And TextBox6.Text.Trim.Length > 0 Then
            condiciones = condiciones & " AND SS.NUMSUCURSAL <='" & Escapar(TextBox6.Text.Trim) & "'"
        End If

        If TextBox5.Text.Trim.Length > 0 And TextBox6.Text.Trim.Length = 0 Then
            condiciones = condiciones & " AND SS.NUMSUCURSAL >='" & Escapar(TextBox5.Text.Trim) & "'"
        End If

    End Sub
    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub
    ''' <summary>
    ''' Creates a new viewer and report on every call, so each Mostrar opens a separate window that
    ''' does not block this form.
    ''' </summary>
    Private Sub infVacacionesAnuales()

        Ver = New VerInformes
        reporte = New Reportes.InfRegistroVacacionesAnualesVarios

        ' canDecimales is 0 when the DECIMALES lookup for currency MONEDA1 returns 0, otherwise
        ' CANDECIMALESIMPORTE.
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If

        ' CInt on the year relies on Validaciones having accepted its text; the arguments are the
        ' displayed employer number, condiciones, VACACIONES, the year and
        ' VACACIONESPROPORCIONALES.
        reporte.SetDataSource(informe.infRegistroVacacionesAnuales(FlatComboBox1.Text.Trim, condiciones, VACACIONES, CInt(TextBox1.Text), VACACIONESPROPORCIONALES))

        ' The group tree panel is hidden and the window is maximized before Show.
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()

    End Sub
End Class
