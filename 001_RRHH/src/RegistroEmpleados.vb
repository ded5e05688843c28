' Runs a Windows Forms screen that collects a year, an optional semester, a range of branch
' numbers and an employer number, then opens a report built from them. On load, the
' branch-employer list is bound to the combo, and the saved window state and gradient colours are
' read from ElriVo.xml; on closing, they are written back. Key handlers let '*' fill a field or
' open a lookup, Enter and the arrow keys move focus in a fixed order, and Escape closes the form.
' Clicking Mostrar validates the fields, builds a SQL filter string and passes it with the other
' values to the report, whose annual or semester mode is chosen by right-clicking that button.
Imports System.IO
Imports System.Xml
Imports System.Reflection
Imports Reportes
Imports SentEmpleado.Empleado
Imports System.ComponentModel

Public Class RegistroEmpleados
    Inherits System.Windows.Forms.Form

    Private i As Integer
    Private Color1 As String
    Private Color2 As String
    ''' <summary>
    ''' SQL fragment rebuilt by ArmarCondicion and passed to the report query; empty means no branch
    ''' filter.
    ''' </summary>
    Private condiciones As String = ""
    ''' <summary>
    ''' Report mode: 0 is annual (the default), 1 is semester; only cmdMostrar_MouseDown changes it.
    ''' </summary>
    Private Tipo As Integer = 0
    Private SentEmpleado As New SentEmpleado.Empleado
    ''' <summary>
    ''' Replaced by each CargarCombo call, so this initial table only exists until the first load.
    ''' </summary>
    Private dt As New DataTable("PATRONAL")

    ''' <summary>
    ''' Color1 and Color2 hold the colour names of the last change.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' The repaint makes OnPaintBackground redraw the gradient with the new colours.
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim myBrush As Brush = Nothing
        Try
            ' ForwardDiagonal runs the gradient from the top-left corner (TopLeftColor) to the
            ' bottom-right corner (BottomRightColor) of the current client area.
            myBrush = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(myBrush, Me.ClientRectangle)
        Catch
        Finally
            ' The brush is released in Finally, so it is freed even when the fill throws.
            If Not (myBrush Is Nothing) Then myBrush.Dispose()
        End Try

    End Sub

    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The gradient is sized to ClientRectangle, so it has to be repainted whenever the form's
        ' size changes.
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Reads ElriVo.xml from the assembly's folder. Under configuration/Usuario, entries keyed by
    ''' the form name hold "1" for maximized; the name plus "Color1" or "Color2" holds a colour name
    ''' read back with ColorDesdeNombre.
    ''' </summary>
    Private Sub Configuraciones()
        Dim ensamblado As Assembly
        Dim strUbicacion, strDirectorio As String
        ensamblado = Assembly.GetExecutingAssembly()
        strUbicacion = ensamblado.Location
        strDirectorio = Path.GetDirectoryName(strUbicacion)
        Dim f As New FileInfo(strDirectorio & "\" & "ElriVo.xml")
        Dim d As New XmlDocument
        d.Load(f.FullName)

        Dim docnode As XmlNode
        ' Every child of configuration/Usuario is checked against all three keys. For a form named
        ' RegistroEmpleados, the keys are "RegistroEmpleados", "RegistroEmpleadosColor1" and
        ' "RegistroEmpleadosColor2".
        For Each docnode In d("configuration")("Usuario")
            If docnode.Name = "add" Then
                If docnode.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Any value other than "1" restores the normal window state.
                    If docnode.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If docnode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' Setting the colour pickers here raises ColorChanged, which repaints the form
                    ' and updates Color1 and Color2.
                    Me.TopLeftColor.Color = ColorDesdeNombre(docnode.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If docnode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(docnode.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rewrites the same ElriVo.xml entries read by Configuraciones. Only keys that already exist
    ''' are updated; none are added.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim ensamblado As Assembly
        Dim strUbicacion, strDirectorio As String
        ensamblado = Assembly.GetExecutingAssembly()
        strUbicacion = ensamblado.Location
        strDirectorio = Path.GetDirectoryName(strUbicacion)
        Dim f As New FileInfo(strDirectorio & "\" & "ElriVo.xml")
        Dim d As New XmlDocument
        d.Load(f.FullName)

        Dim docnode As XmlNode
        For Each docnode In d("configuration")("Usuario")
            If docnode.Name = "add" Then
                If docnode.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Writes "1" for maximized and "0" otherwise; "0" is read back by
                    ' Configuraciones as normal.
                    If Me.WindowState = FormWindowState.Maximized Then
                        docnode.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        docnode.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If docnode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    docnode.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If docnode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    docnode.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' The file is overwritten in the assembly's folder, the same place Configuraciones reads
        ' it from.
        d.Save(f.FullName)

    End Sub

    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim tecla As Short = Asc(e.KeyChar)
        ' Character 27 is Escape; this handler is attached by Texto rather than by a Handles
        ' clause.
        If tecla = 27 Then Me.Close()
    End Sub

    Private Sub Limpiar()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox5.Text = ""
        TextBox6.Text = ""
        TextBox5.Tag = ""
        TextBox6.Tag = ""
        Label12.Text = ""
        Label13.Text = ""

        ' The combo is unbound before its items are cleared, so the list is emptied while no data
        ' source is attached.
        FlatComboBox1.DataSource = Nothing
        FlatComboBox1.Items.Clear()

        CargarCombo()

        TextBox1.Focus()


    End Sub

    Private Sub CargarCombo()
        dt.Rows.Clear()
        ' Both the table and the binding are refreshed on every clear. When no rows come back, the
        ' combo stays unbound and empty.
        dt = SentEmpleado.SucursalPatronal(EmpCodigo, 0)
        If dt.Rows.Count > 0 Then
            FlatComboBox1.DataSource = dt
            ' The user sees NUMPATRONAL, and infRegistroEmpleado sends that displayed text to the
            ' report.
            FlatComboBox1.DisplayMember = "NUMPATRONAL"
            FlatComboBox1.ValueMember = "CODSUCURSAL"
        End If
    End Sub

    Private Sub Texto()
        Label1.Text = "Año"
        Label16.Text = "Semestre (1) (2)"
        Label8.Text = "Desde Sucursal"
        Label9.Text = "Hasta Sucursal"
        Label45.Text = "Número Patronal"

        cmdMostrar.Text = "&Mostrar"
        cmdLimpiar.Text = "&Limpiar"

        Tool1.SetToolTip(cmdMostrar, "Muestra el informe")
        Tool1.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")
        ' Attaching the handler here means Escape handling begins only after Texto runs during
        ' load.
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub

    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Order matters: Limpiar loads the combo, Texto sets captions and the Escape handler, and
        ' Configuraciones then applies the saved window state and colours.
        AsignarEventos(Me)
        Me.Limpiar()
        Me.Texto()
        Me.Configuraciones()
    End Sub

    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Me.Limpiar()
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        Dim car As Object
        ' Only digits, '*', Enter and Backspace are allowed. Any other character sets tecla to 0
        ' and is discarded at the end.
        car = "0123456789*" & Chr(13) & Chr(8)
        If InStr(car, e.KeyChar) = 0 Then
            tecla = 0
        End If
        If tecla = 13 Then
            TextBox2.Focus()
        End If

        If tecla = 42 Then
            ' '*' fills in the current year and is itself swallowed.
            TextBox1.Text = Now.Year
            Mensaje("Año Actual", Nothing)
            e.Handled = True
        End If

        If tecla = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        Dim car As Object
        ' Only "1", "2", '*', Enter and Backspace pass, so the semester can only be typed as 1 or
        ' 2.
        car = "12*" & Chr(13) & Chr(8)
        If InStr(car, e.KeyChar) = 0 Then
            tecla = 0
        End If
        If tecla = 13 Then
            TextBox5.Focus()
        End If

        If tecla = 42 Then
            ' '*' picks the semester from today's month: March gives 1, September gives 2.
            If Now.Month <= 6 Then
                TextBox2.Text = 1
            Else
                TextBox2.Text = 2
            End If
            e.Handled = True
        End If

        If tecla = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        ' Unlike the year and semester boxes, any character may be typed here.
        Dim tecla As Short = Asc(e.KeyChar)

        If tecla = 13 Then
            TextBox6.Focus()
        End If

        If tecla = 42 Then
            ' The lookup's choice is read from Campo_clave_tablas and Campo_numero_tablas. A key
            ' whose Val is 0 leaves the box and label untouched.
            Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal", "", "", "", "", "", "", "", "", "", "", "", "")
            If Val(Campo_clave_tablas) = 0 Then
                e.Handled = True
                Exit Sub
            End If
            TextBox5.Text = Campo_numero_tablas
            Label12.Text = funcion.Descripcion_Tabla("RTRIM(DESSUCURSAL)", "SUCURSAL", "CODSUCURSAL", Val(Campo_clave_tablas), EmpCodigo)
            ' A description of "0" is shown as blank.
            If Label12.Text = "0" Then Label12.Text = ""
            e.Handled = True
        End If

        If tecla = 0 Then e.Handled = True

    End Sub
    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)

        If tecla = 13 Then
            FlatComboBox1.Focus()
        End If

        If tecla = 42 Then
            ' Same lookup as TextBox5, but it fills the upper end of the range and Label13.
            Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal", "", "", "", "", "", "", "", "", "", "", "", "")
            If Val(Campo_clave_tablas) = 0 Then
                e.Handled = True
                Exit Sub
            End If
            TextBox6.Text = Campo_numero_tablas
            Label13.Text = funcion.Descripcion_Tabla("RTRIM(DESSUCURSAL)", "SUCURSAL", "CODSUCURSAL", Val(Campo_clave_tablas), EmpCodigo)
            If Label13.Text = "0" Then Label13.Text = ""
            e.Handled = True
        End If

        If tecla = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Enter moves focus to the Mostrar button so the report can be launched from the keyboard.
    ''' </summary>
    Private Sub FlatComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FlatComboBox1.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then cmdMostrar.Focus()
        If tecla = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        ' The arrow keys move focus through the fields. Down goes TextBox1, TextBox2, TextBox5,
        ' TextBox6, the combo, then back to TextBox1; Up from TextBox1 jumps to TextBox6.
        Select Case e.KeyCode
            Case Keys.Up
                TextBox6.Focus()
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
                FlatComboBox1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub FlatComboBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FlatComboBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox6.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        ' Updates the description label, then stores the lookup result in Tag. infRegistroEmpleado
        ' reads that Tag with Val, so a blank or non-numeric Tag becomes 0.
        Mensaje(funcion.descripcion_rango(TextBox5, Label12, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
        TextBox5.Tag = funcion.Validar_Tabla("CODSUCURSAL", "SUCURSAL", "NUMSUCURSAL", TextBox5.Text, EmpCodigo)
    End Sub

    Private Sub TextBox6_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.Validated
        Mensaje(funcion.descripcion_rango(TextBox6, Label13, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
        TextBox6.Tag = funcion.Validar_Tabla("CODSUCURSAL", "SUCURSAL", "NUMSUCURSAL", TextBox6.Text, EmpCodigo)
    End Sub

    Public Function Validaciones() As Boolean
        Dim f As Date

        If TextBox1.Text.Trim.Length = 0 Then
            Mensaje("Especifique el Año...", Nothing)
            TextBox1.Focus()
            Return False
        Else
            ' The year is checked by parsing "01/01/" plus the text, so "2023" passes and "abc"
            ' fails.
            If Not IsDate("01/01/" & Me.TextBox1.Text) Then
                Mensaje("Año no válido...", Nothing)
                TextBox1.Focus()
                Return False
            Else
                f = CDate("01/01/" & Me.TextBox1.Text)
                ' A three-digit year such as 999 is rejected even when it parses as a date.
                If TextBox1.Text.Trim.Length = 3 Then
                    Mensaje("Año no válido...", Nothing)
                    TextBox1.Focus()
                    Return False
                End If
            End If
        End If

        If (TextBox5.Text.Trim.Length <> 0) And (TextBox6.Text.Trim.Length <> 0) Then
            ' When both ends are numeric they are compared as numbers, so 9 to 10 is accepted.
            ' Otherwise they are compared as text, where "A9" is greater than "A10" and so is
            ' rejected.
            If IsNumeric(TextBox5.Text) And IsNumeric(TextBox6.Text) Then
                If Val(TextBox5.Text) > Val(TextBox6.Text) Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                    TextBox6.Focus()
                    Return False
                End If
            Else
                If TextBox5.Text > TextBox6.Text Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                    TextBox5.Focus()
                    Return False
                End If
            End If
        End If


        Return True
    End Function

    Private Sub ArmarCondicion()
        condiciones = ""

        ' Each end is added only when filled, with single quotes doubled. For example, 3 and 12
        ' give " AND SS.NUMSUCURSAL >='3' AND SS.NUMSUCURSAL <='12'", and both blank leaves the
        ' string empty.
        If (TextBox5.Text.Trim.Length > 0) And (TextBox6.Text.Trim.Length > 0) Then
            condiciones = condiciones & " AND SS.NUMSUCURSAL >='" & TextBox5.Text.Trim.Replace("'", "''") & "' AND SS.NUMSUCURSAL <='" & TextBox6.Text.Trim.Replace("'", "''") & "'"
        End If

        If (TextBox5.Text.Trim.Length = 0) And (TextBox6.Text.Trim.Length > 0) Then
            condiciones = condiciones & " AND SS.NUMSUCURSAL <='" & TextBox6.Text.Trim.Replace("'", "''") & "'"
        End If

        If (TextBox5.Text.Trim.Length > 0) And (TextBox6.Text.Trim.Length = 0) Then
            condiciones = condiciones & " AND SS.NUMSUCURSAL >='" & TextBox5.Text.Trim.Replace("'", "''") & "'"
        End If
    End Sub

    Private Sub cmdMostrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMostrar.Click

        If Me.Validaciones Then
            ' Re-runs the upper-bound validation so TextBox6's Tag and Label13 are current before
            ' the report is built.
            TextBox6_Validated(Nothing, Nothing)
            ArmarCondicion()
            infRegistroEmpleado()
        End If
    End Sub

    Private Sub infRegistroEmpleado()
        Dim Mes As Integer = 0
        ' A new viewer and a new report are created on each call, so every click opens its own
        ' window.
        Ver = New VerInformes
        reporte = New InfRegistroEmpleadoVarios

        ' Mes receives the semester (1 or 2) through implicit conversion of the text, and stays 0
        ' when the box is empty.
        If TextBox2.Text <> "" Then Mes = TextBox2.Text

        ' The semester is required only in semester mode. In annual mode a blank semester is sent
        ' as 0.
        If Tipo = 1 Then

            If TextBox2.Text.Trim.Length = 0 Then
                Mensaje("Especifique el Semestre...", Nothing)
                TextBox2.Focus()
                Exit Sub
            End If
        End If
        ' Sends the displayed employer number, the two branch keys from the Tags, the year text,
        ' the semester, the mode and the filter built by ArmarCondicion.
        reporte.SetDataSource(informe.infRegistroEmpleados(FlatComboBox1.Text.Trim, Val(TextBox5.Tag), Val(TextBox6.Tag), TextBox1.Text, Mes, Tipo, condiciones))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        ' Show is not modal, so this form stays usable while the report is open.
        Ver.Show()
    End Sub

    Private Sub cmdMostrar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdMostrar.MouseDown
        Dim respuesta As String
        If e.Button = MouseButtons.Right Then
            ' Only an answer of "2" selects semester mode. Any other answer, including Cancel,
            ' resets to annual.
            respuesta = InputBox("Ingrese el tipo de reporte" & vbCrLf & "1 Anual" & vbCrLf & "2 SemestraL")

            If respuesta = "2" Then
                Tipo = 1
            Else
                Tipo = 0
            End If
        End If
    End Sub
End Class
