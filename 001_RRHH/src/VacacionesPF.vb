' Lets the user choose a year and an optional employee number range, then shows an annual vacation
' report in a separate maximized viewer. On load the form wires events, clears its inputs, sets
' captions, and restores window state and gradient colours from ElriVo.xml, which _Closing writes
' back. The year and range boxes accept '*' to fill the current year or open an employee lookup,
' and Up/Down arrows cycle focus among them. Pressing Mostrar runs Validaciones, then
' ArmarCondicion to fill the condiciones field, then infVacacionesAnuales, which passes that field
' and the year to informe.infVacacionesPF.
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports SentEmpleado

Public Class VacacionesPF
    Private i As Integer
    ''' <summary>
    ''' Names of the current gradient colours, refreshed by ColorChanged.
    ''' </summary>
    Private Color1 As String
    Private Color2 As String
    ''' <summary>
    ''' Employee filter text built by ArmarCondicion and passed as it is to informe.infVacacionesPF;
    ''' it stays empty when both range boxes are blank.
    ''' </summary>
    Private condiciones As String = ""
    Private canDecimales As Integer
    Private SentEmpleado As New SentEmpleado.Empleado
    Private dt As New DataTable("PATRONAL")

    ''' <summary>
    ''' The colour names of the last change are kept.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        ' Refresh repaints the whole form so OnPaintBackground redraws the gradient with the new
        ' colours.
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Try
            ' The brush spans the client rectangle from TopLeftColor to BottomRightColor along the
            ' top-left to bottom-right diagonal. A zero-width or zero-height client area, as when
            ' the form is minimized, makes the LinearGradientBrush constructor throw, and the
            ' empty Catch then leaves the background unpainted instead of failing the paint.
            Using br As Brush = New LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, LinearGradientMode.ForwardDiagonal)
                e.Graphics.FillRectangle(br, Me.ClientRectangle)
            End Using
        Catch
        End Try
    End Sub
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Refresh invalidates the whole form so the gradient is stretched over the new client size
        ' rather than only the newly exposed strip.
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Reads ElriVo.xml beside the running assembly. Entries under configuration/Usuario are
    ''' matched by key: the form name holds "1" for maximized, and the name plus Color1 or Color2
    ''' holds a colour name for ColorDesdeNombre.
    ''' </summary>
    Private Sub Configuraciones()
        Dim assem As Reflection.Assembly
        assem = Reflection.Assembly.GetExecutingAssembly()
        Dim fullname As String = assem.Location
        Dim path As String = System.IO.Path.GetDirectoryName((fullname))
        Dim fi As New IO.FileInfo(path & "\ElriVo.xml")
        Dim xmlDoc As New XmlDocument
        xmlDoc.Load(fi.FullName)
        Dim nodo As XmlNode
        ' Every add entry is tested against all three keys, and if a key appears more than once,
        ' the later entry overrides the earlier one.
        For Each nodo In xmlDoc("configuration")("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Only the exact value "1" maximizes; "0", blank or anything else gives
                    ' Normal.
                    If nodo.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    TopLeftColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next nodo
    End Sub
    ''' <summary>
    ''' Reloads the same file and overwrites the matching add entries with the current window state
    ''' ("1" when maximized, "0" otherwise) and the colour names. Keys not already in the file are
    ''' not created, so only existing entries are kept up to date.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim assem As Reflection.Assembly
        assem = Reflection.Assembly.GetExecutingAssembly()
        Dim fullname As String = assem.Location
        Dim path As String = System.IO.Path.GetDirectoryName((fullname))
        Dim fi As New IO.FileInfo(path & "\ElriVo.xml")
        Dim xmlDoc As New XmlDocument
        xmlDoc.Load(fi.FullName)
        Dim nodo As XmlNode
        For Each nodo In xmlDoc("configuration")("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        nodo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        nodo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    nodo.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    nodo.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next nodo
        ' A single save after the loop writes all the updates back to the file beside the
        ' assembly.
        xmlDoc.Save(fi.FullName)
    End Sub

    ''' <summary>
    ''' Keyascii 27 is Escape. Texto attaches this handler to the form's KeyPress.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        If Keyascii = 27 Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Blanks the year, both range boxes and the name labels beside them, then focuses the year so
    ''' a new query starts there.
    ''' </summary>
    Private Sub Limpiar()
        TextBox1.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        Label12.Text = ""
        Label13.Text = ""
        TextBox1.Focus()
    End Sub
    Private Sub Texto()
        Me.Label1.Text = "Año"
        Me.Label8.Text = "Desde Empleado"
        Me.Label9.Text = "Hasta Empleado"
        Me.cmdMostrar.Text = "&Mostrar"
        Me.cmdLimpiar.Text = "&Limpiar"
        Me.Tool1.SetToolTip(Me.cmdMostrar, "Muestra el informe")
        Me.Tool1.SetToolTip(Me.cmdLimpiar, "Limpia los criterios del informe")
        ' Salir is attached here instead of through Handles, so it is active only once Texto has
        ' run from _Load.
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub
    ''' <summary>
    ''' Limpiar and Texto prepare the inputs first, and Configuraciones runs last so the saved
    ''' window state and colours are applied on top.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()
    End Sub
    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub
    Private Sub cmdMostrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMostrar.Click
        ' ArmarCondicion must run before infVacacionesAnuales because the report reads the
        ' condiciones field it sets. When validation fails, Validaciones has already shown a
        ' message and moved focus.
        If Validaciones() Then
            ArmarCondicion()
            infVacacionesAnuales()
        Else
            Exit Sub
        End If
    End Sub
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        ' The allowed keys are digits, '*', Enter and Backspace. Any other character sets Keyascii
        ' to 0 and is suppressed at the end.
        Dim InTabla As Object = "0123456789*" & vbCr & vbBack
        If InStr(InTabla, e.KeyChar) = 0 Then
            Keyascii = 0
        End If
        ' Enter is not marked handled; it only moves focus on to the Desde box.
        If Keyascii = 13 Then
            TextBox3.Focus()
        End If
        ' '*' replaces the text with the current year and is marked handled, so the asterisk
        ' itself never reaches the box.
        If Keyascii = 42 Then
            TextBox1.Text = Now.Year
            Mensaje("Año Actual")
            e.Handled = True
        End If
        If Keyascii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        If Keyascii = 13 Then
            TextBox4.Focus()
        End If
        If Keyascii = 42 Then
            ' '*' opens the employee lookup, and Campo_clave_tablas and Campo_numero_tablas are
            ' read afterwards as its results.
            Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
            ' A key that Val turns into 0, such as blank or non-numeric text, leaves the box and
            ' the label unchanged.
            If Val(Campo_clave_tablas) = 0 Then
                e.Handled = True
                Exit Sub
            End If
            TextBox3.Text = Campo_numero_tablas
            ' The label shows the surname and name found for Campo_clave_tablas, and a returned
            ' "0" is shown as blank.
            Label12.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
            If Label12.Text = "0" Then
                Label12.Text = ""
            End If
            e.Handled = True
        End If
        If Keyascii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        If Keyascii = 13 Then
            cmdMostrar.Focus()
        End If
        If Keyascii = 42 Then
            ' Same lookup as in the Desde box, filling TextBox4 and Label13 instead.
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
        If Keyascii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        ' Up and Down cycle focus in a ring: Down goes year -> Desde -> Hasta -> year, and Up goes
        ' the other way. Marking the key handled keeps the text box from acting on it.
        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus()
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
        Dim label As String
        ' On leaving the box, funcion.descripcion_rango receives the box and its label, and the
        ' text it returns is shown through Mensaje.
        label = funcion.descripcion_rango(TextBox3, Label12, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo)
        Mensaje(label)
    End Sub
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Dim label As String
        label = funcion.descripcion_rango(TextBox4, Label13, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo)
        Mensaje(label)
    End Sub

    Public Function Validaciones() As Boolean
        ' Returns False at the first failed check, after showing a message and focusing the box to
        ' correct. The year must not be blank, and "01/01/" plus the text must parse as a date.
        ' Lengths 1 and 3 are rejected even when they parse, so "1999" and "99" pass but "5" and
        ' "199" do not.
        If Me.TextBox1.Text.Trim.Length = 0 Then
            Mensaje("Especifique el Año...")
            TextBox1.Focus()
            Return False
        Else
            If IsDate("01/01/" & TextBox1.Text) = False Then
                Mensaje("Año no válido...")
                TextBox1.Focus()
                Return False
            Else
                If TextBox1.Text.Trim.Length = 3 Or TextBox1.Text.Trim.Length = 1 Then
                    Mensaje("Año no válido...")
                    TextBox1.Focus()
                    Return False
                End If
            End If
        End If
        ' Range order is checked only when both bounds are given. Numeric bounds compare by value,
        ' so 5 to 12 passes. Otherwise string comparison applies, so "B1" to "A9" is rejected
        ' because "B1" sorts after "A9".
        If TextBox3.Text.Trim.Length <> 0 And TextBox4.Text.Trim.Length <> 0 Then
            If IsNumeric(TextBox3.Text) And IsNumeric(TextBox4.Text) Then
                If Val(TextBox3.Text) > Val(TextBox4.Text) Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                    TextBox4.Focus()
                    Return False
                End If
            Else
                If TextBox3.Text > TextBox4.Text Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                    TextBox4.Focus()
                    Return False
                End If
            End If
        End If
        Return True
    End Function
    Private Sub ArmarCondicion()
        ' Reset so a previous query's filter never carries over. The three branches are exclusive,
        ' so at most one clause is produced, prefixed with two spaces, with the bounds quoted and
        ' single quotes doubled. For example, Desde 10 with Hasta blank gives E.NUMEMPLEADO
        ' >='10', and O'X becomes 'O''X'.
        condiciones = ""
        If TextBox3.Text.Trim.Length > 0 And TextBox4.Text.Trim.Length > 0 Then
            condiciones = condiciones & "  E.NUMEMPLEADO >='" & TextBox3.Text.Trim.Replace("'", "''") & "' AND E.NUMEMPLEADO <='" & TextBox4.Text.Trim.Replace("'", "''") & "'"
        End If
        If TextBox3.Text.Trim.Length = 0 And TextBox4.Text.Trim.Length > 0 Then
            condiciones = condiciones & "  E.NUMEMPLEADO <='" & TextBox4.Text.Trim.Replace("'", "''") & "'"
        End If
        If TextBox3.Text.Trim.Length > 0 And TextBox4.Text.Trim.Length = 0 Then
            condiciones = condiciones & "  E.NUMEMPLEADO >='" & TextBox3.Text.Trim.Replace("'", "''") & "'"
        End If
    End Sub
    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    Private Sub infVacacionesAnuales()
        ' A new viewer and report are created on each run, and Show does not block, so earlier
        ' report windows stay open alongside this form.
        Ver = New VerInformes
        reporte = New Reportes.InfRegistroVacacionesAnualesVarios
        ' The year reaches the report as an integer through CInt, after Validaciones has accepted
        ' the text. VACACIONES and VACACIONESPROPORCIONALES are passed through unchanged.
        reporte.SetDataSource(informe.infVacacionesPF(condiciones, VACACIONES, CInt(TextBox1.Text), VACACIONESPROPORCIONALES))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub
End Class
