' Runs a Windows Forms screen that collects a date range and optional department, division and
' employee ranges, then opens a closing report in a Crystal Reports viewer. Two check boxes choose
' the report. FlatCheckBox4 gives a yearly report for the whole current year, and FlatCheckBox3
' gives a monthly one that must cover exactly one calendar month. Clicking cmdMostrar runs
' Validaciones, then ArmarCondicion, which turns the ranges into two SQL filter fragments, then
' infMovimientos, which builds the report and shows it. Window state and the two gradient colours
' are read from an XML settings file on load and written back on closing.
Imports WinPopup
Imports VB = Microsoft.VisualBasic
Imports CrystalDecisions.CrystalReports.Engine
Public Class InformeCierre
    Dim i As Integer
    ''' <summary>
    ''' Hold the colour names from the last ColorChanged. Saving on close reads the pickers
    ''' directly, not these fields.
    ''' </summary>
    Dim Color1 As String
    Dim Color2 As String
    Dim canDecimales As Integer

    Dim diashabiles As Integer
    ''' <summary>
    ''' Filter fragment built by ArmarCondicion against the D, DI and E aliases. Every clause starts
    ''' with AND, so the fragment can only be appended after an existing condition.
    ''' </summary>
    Dim condiciones As String = ""
    ''' <summary>
    ''' Same ranges as condiciones, written against the ci alias and its NRO columns. Only the
    ''' yearly report receives it.
    ''' </summary>
    Dim condiciones2 As String = ""
    Dim condiciones3 As String = ""

    ''' <summary>
    ''' Set only by a right click on cmdMostrar. It keeps its value for the life of the form and is
    ''' passed only to the yearly report.
    ''' </summary>
    Dim tipo As Integer
    ''' <summary>
    ''' Paints a diagonal gradient from TopLeftColor to BottomRightColor across the whole client
    ''' area, in place of the plain background.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        Dim b As Brush
        ' LinearGradientBrush throws on a rectangle with zero width or height, which a minimised
        ' form has. The empty Catch then skips painting instead of failing the paint pass.
        Try
            b = New System.Drawing.Drawing2D.LinearGradientBrush(ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(b, ClientRectangle)
        Catch
        Finally
            ' If the constructor threw, b was never assigned, so it is disposed only when it
            ' exists.
            If Not b Is Nothing Then
                b.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' A gradient depends on the full client size. Without a full repaint on resize, only the newly
    ''' exposed strip would be redrawn, with a gradient that no longer matches.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Reads per-form settings from ElriVo.xml in the executing assembly's folder. The form Name
    ''' key holds the window state ("1" is maximised, anything else normal). Name plus Color1 or
    ''' Color2 holds a gradient end. The file, configuration/Usuario and each entry's key and value
    ''' attributes must exist, or Load throws.
    ''' </summary>
    Private Sub Configuraciones()
        Dim Ass As Reflection.Assembly
        Dim miInfo As IO.FileInfo
        Dim miNodo As Xml.XmlNode

        Ass = Reflection.Assembly.GetExecutingAssembly

        Dim path = Ass.Location

        Dim directorio = System.IO.Path.GetDirectoryName(path)

        miInfo = New IO.FileInfo(directorio & "\" & "ElriVo.xml")
        Dim cargar As New Xml.XmlDocument
        ' With no resolver, loading the settings file fetches no external DTDs or entities.
        cargar.XmlResolver = Nothing
        cargar.Load(miInfo.FullName)

        ' Only "add" children of configuration/Usuario are checked. Any key that matches neither
        ' the form name nor its colour keys is ignored.
        For Each miNodo In cargar("configuration")("Usuario")

            If miNodo.Name = "add" Then

                If miNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If miNodo.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If

                End If
                If miNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString() & "Color1" Then
                    ' Colours are stored by name. A colour with no known name is saved by
                    ' Color.Name as a hex string, which is read back as its ARGB value.
                    TopLeftColor.Color = ColorDesdeNombre(miNodo.Attributes.GetNamedItem("value").Value.ToString)

                End If
                If miNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString() & "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(miNodo.Attributes.GetNamedItem("value").Value.ToString)

                End If
            End If

        Next
    End Sub
    ''' <summary>
    ''' Refresh repaints the gradient, and the names of the last change are kept.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Saves the current window state and both colour names into the settings file that
    ''' Configuraciones reads. It must find the same file and nodes, or closing throws.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim Ass As Reflection.Assembly
        Dim miInfo As System.IO.FileInfo
        Dim miNodo As Xml.XmlNode

        Ass = Reflection.Assembly.GetExecutingAssembly
        Dim path = Ass.Location

        Dim directorio = System.IO.Path.GetDirectoryName(path)

        miInfo = New System.IO.FileInfo(directorio & "\" & "ElriVo.xml")

        Dim cargar As New Xml.XmlDocument()
        cargar.XmlResolver = Nothing
        cargar.Load(miInfo.FullName)

        ' Only entries that already exist are updated. If a key for this form is missing, nothing
        ' is added, so that setting is not saved.
        For Each miNodo In cargar("configuration")("Usuario")
            If miNodo.Name = "add" Then

                If miNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Writes "1" for maximised and "0" otherwise. Configuraciones treats any value
                    ' other than "1" as a normal window, so a minimised form reopens normal.
                    If Me.WindowState = FormWindowState.Maximized Then
                        miNodo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        miNodo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If miNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString() & "Color1" Then
                    miNodo.Attributes.GetNamedItem("value").Value = TopLeftColor.Color.Name.ToString

                End If
                If miNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString() & "Color2" Then
                    miNodo.Attributes.GetNamedItem("value").Value = BottomRightColor.Color.Name.ToString

                End If
            End If

        Next
        ' Overwrites the file in place with every node loaded above, including entries for other
        ' forms, which are left as they were.
        cargar.Save(miInfo.FullName)

    End Sub
    ''' <summary>
    ''' Closes the form on Esc (27). It is attached to the form's KeyPress in Texto, and a form
    ''' receives keys typed in its child controls only when KeyPreview is on.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 27 Then Me.Close()

    End Sub
    ''' <summary>
    ''' Resets every criterion. Labels hold the descriptions shown beside the code boxes, and the
    ''' text boxes hold the range codes.
    ''' </summary>
    Private Sub Limpiar()

        Label2.Text = ""
        Label4.Text = ""
        Label10.Text = ""
        Label9.Text = ""
        Label13.Text = ""
        Label11.Text = ""
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox6.Text = ""
        ' Builds the first day of the current month as day/month/year text and reformats it
        ' through CDate, so the text follows the short-date format Validaciones compares against.
        Fecha1.Text = CDate("01/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString
        Fecha2.Text = "31/12/" & Now.Year.ToString
        FlatCheckBox3.Checked = False
        ' When this check box raises CheckedChanged, FlatCheckBox4_CheckedChanged rewrites both
        ' dates to the whole current year. That replaces the two dates set just above.
        FlatCheckBox4.Checked = True
        Fecha1.Focus()
        FlatCheckBox1.Checked = True

    End Sub
    ''' <summary>
    ''' Sets the captions and tooltips. The asterisk in the range captions matches the '*' key that
    ''' opens a lookup in those boxes.
    ''' </summary>
    Private Sub Texto()

        Label1.Text = "Fecha Desde"
        Label16.Text = "Fecha Hasta"
        Label3.Text = "Desde Departamento*"
        Label5.Text = "Hasta Departamento*"
        Label6.Text = "Desde División*"
        Label7.Text = "Hasta División*"
        Label8.Text = "Desde Empleado*"
        Label12.Text = "Hasta Empleado*"
        FlatCheckBox1.Text = "Título en Todas las Páginas"
        cmdMostrar.Text = "&Mostrar"
        cmdLimpiar.Text = "&Limpiar"
        Tool1.SetToolTip(cmdMostrar, "Muestra el informe")
        Tool1.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")
        ' Texto is called only from _Load, so Salir is attached once. A second call would attach
        ' it again and run it twice per key.
        AddHandler KeyPress, AddressOf Salir
    End Sub

    ''' <summary>
    ''' Limpiar runs before Configuraciones, so stored window state and colours are applied after
    ''' the criteria are reset. Checking FlatCheckBox4 last leaves the yearly mode and its dates in
    ''' place.
    ''' </summary>
    Private Sub _Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()
        FlatCheckBox4.Checked = True
    End Sub

    ''' <summary>
    ''' Unlike a load, clearing switches to the monthly report. Checking FlatCheckBox3 runs its
    ''' handler, which sets the current month's dates and unchecks FlatCheckBox4.
    ''' </summary>
    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
        FlatCheckBox3.Checked = True
        FlatCheckBox4.Checked = False
    End Sub

    ''' <summary>
    ''' Enter moves to Fecha2, and '*' (42) shows the date control's own Mensaje text.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress

        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If KeyAscii = 13 Then
            Fecha2.Focus()
        End If
        If KeyAscii = 42 Then
            Mensaje(Fecha1.Mensaje, Nothing)
        End If
    End Sub

    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress

        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If KeyAscii = 13 Then
            TextBox3.Focus()
            TextBox3.Select()
            TextBox3.SelectAll()
        End If
        If KeyAscii = 42 Then
            Mensaje(Fecha2.Mensaje, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Enter follows the keyboard order Fecha1, Fecha2, TextBox3, TextBox4, TextBox1, TextBox2,
    ''' TextBox5, TextBox6, then cmdMostrar. The Up and Down arrows in the KeyDown handlers walk the
    ''' same chain.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If KeyAscii = 13 Then
            TextBox2.Focus()
            TextBox2.Select()
            TextBox2.SelectAll()
        End If
        If KeyAscii = 42 Then
            ' Opens the division lookup. The chosen key is read back from
            ' MdBuscador.Campo_clave_tablas once it returns.
            Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
            ' A key of 0 means nothing was chosen. The '*' is swallowed and the box keeps its
            ' text.
            If Val(MdBuscador.Campo_clave_tablas) = 0 Then
                e.Handled = True
                Exit Sub
            End If
            ' Fills the box with the division number and the label with its description, both
            ' looked up by the chosen key and EmpCodigo.
            TextBox1.Text = funcion.Descripcion_Tabla("NUMDIVISION", "DIVISIONEMPRESA", "CODDIVISION", Val(MdBuscador.Campo_clave_tablas), EmpCodigo)
            Label2.Text = funcion.Descripcion_Tabla("DESDIVISION", "DIVISIONEMPRESA", "CODDIVISION", Val(MdBuscador.Campo_clave_tablas), EmpCodigo)
            ' A result of "0" means no description was found, so the label is blanked rather than
            ' showing a zero.
            If Label2.Text = "0" Then Label2.Text = ""
            ' Marks the key handled so the '*' itself is not typed into the box after the lookup
            ' fills it.
            e.Handled = True
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If KeyAscii = 13 Then
            TextBox5.Focus()
            TextBox5.Select()
            TextBox5.SelectAll()
        End If
        If KeyAscii = 42 Then
            Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
            If Val(MdBuscador.Campo_clave_tablas) = 0 Then
                e.Handled = True
                Exit Sub
            End If
            TextBox2.Text = funcion.Descripcion_Tabla("NUMDIVISION", "DIVISIONEMPRESA", "CODDIVISION", Val(MdBuscador.Campo_clave_tablas), EmpCodigo)
            Label4.Text = funcion.Descripcion_Tabla("DESDIVISION", "DIVISIONEMPRESA", "CODDIVISION", Val(MdBuscador.Campo_clave_tablas), EmpCodigo)
            If Label4.Text = "0" Then Label4.Text = ""
            e.Handled = True
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If KeyAscii = 13 Then
            TextBox4.Focus()
            TextBox4.Select()
            TextBox4.SelectAll()
        End If
        If KeyAscii = 42 Then
            Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
            If Val(MdBuscador.Campo_clave_tablas) = 0 Then
                e.Handled = True
                Exit Sub
            End If
            TextBox3.Text = funcion.Descripcion_Tabla("NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "CODDEPARTAMENTO", Val(MdBuscador.Campo_clave_tablas), EmpCodigo)
            Label10.Text = funcion.Descripcion_Tabla("DESDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "CODDEPARTAMENTO", Val(MdBuscador.Campo_clave_tablas), EmpCodigo)
            If Label10.Text = "0" Then Label10.Text = ""
            e.Handled = True
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If KeyAscii = 13 Then
            TextBox1.Focus()
            TextBox1.Select()
            TextBox1.SelectAll()
        End If
        If KeyAscii = 42 Then
            Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
            If Val(MdBuscador.Campo_clave_tablas) = 0 Then
                e.Handled = True
                Exit Sub
            End If
            TextBox4.Text = funcion.Descripcion_Tabla("NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "CODDEPARTAMENTO", Val(MdBuscador.Campo_clave_tablas), EmpCodigo)
            Label11.Text = funcion.Descripcion_Tabla("DESDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "CODDEPARTAMENTO", Val(MdBuscador.Campo_clave_tablas), EmpCodigo)
            If Label11.Text = "0" Then Label11.Text = ""
            e.Handled = True
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Up keeps focus on Fecha1, the first field, and selects its text. Down moves to Fecha2.
    ''' Handled stops the control from also acting on the arrow.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha1.Focus()
                Fecha1.Select()
                Fecha1.SelectAll()
                e.Handled = True
            Case Keys.Down
                Fecha2.Select()
                Fecha2.SelectAll()
                Fecha2.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha1.Focus()
                Fecha1.Select()
                Fecha1.SelectAll()
                e.Handled = True
            Case Keys.Down
                TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus()
                TextBox4.Select()
                TextBox4.SelectAll()
                e.Handled = True
            Case Keys.Down
                TextBox2.Focus()
                TextBox2.Select()
                TextBox2.SelectAll()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()
                TextBox1.Select()
                TextBox1.SelectAll()
                e.Handled = True
            Case Keys.Down
                TextBox5.Focus()
                TextBox5.Select()
                TextBox5.SelectAll()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha2.Focus()
                Fecha2.Select()
                Fecha2.SelectAll()
                e.Handled = True
            Case Keys.Down
                TextBox4.Focus()
                TextBox4.Select()
                TextBox4.SelectAll()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
                TextBox3.Select()
                TextBox3.SelectAll()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                TextBox1.Select()
                TextBox1.SelectAll()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' When focus leaves a range box, descripcion_rango gets the box, its description label, the
    ''' code column, the table and the description column for this company. Its returned text is
    ''' shown through Mensaje.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Mensaje(funcion.descripcion_rango(TextBox1, Label2, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo), Nothing)
    End Sub

    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Mensaje(funcion.descripcion_rango(TextBox2, Label4, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo), Nothing)
    End Sub

    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        Mensaje(funcion.descripcion_rango(TextBox3, Label10, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo), Nothing)
    End Sub

    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Mensaje(funcion.descripcion_rango(TextBox4, Label11, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo), Nothing)
    End Sub

    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje, Nothing)
    End Sub

    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje, Nothing)
    End Sub


    ''' <summary>
    ''' Returns False at the first failed rule, after showing a message and moving focus. Callers
    ''' build the report only on True.
    ''' </summary>
    Public Function Validaciones() As Boolean
        ' The order check runs only when both dates are filled. The blank checks below then catch
        ' a missing date.
        If (Fecha1.FechaCadena <> "" And Fecha2.FechaCadena <> "") Then
            If Fecha2.FechaDate < Fecha1.FechaDate Then
                Mensaje("La fecha desde debe ser Menor", Nothing)
                Fecha2.Focus()
                Return False

            End If
        End If

        ' FechaCadena is the control's text form of the date, and an empty string means no date
        ' was entered.
        If Fecha1.FechaCadena = "" Then
            Mensaje("Ingrese la Fecha desde", Nothing)
            Fecha1.Focus()
            Return False
        End If
        If Fecha2.FechaCadena = "" Then
            Mensaje("Ingrese la Fecha hasta", Nothing)
            Fecha2.Focus()
            Return False
        End If
        ' Monthly mode requires one whole calendar month: the same month and year, a first day of
        ' 1, and a last day equal to that month's length.
        If FlatCheckBox3.Checked = True Then
            If (Fecha1.FechaDate.Month <> Fecha2.FechaDate.Month) Or (Fecha1.FechaDate.Year <> Fecha2.FechaDate.Year) Then
                Mensaje("La Fecha desde debe ser del mismo mes y del mismo año que la Fecha hasta", Nothing)
                Fecha2.ResetText()
                Fecha2.Focus()
                Return False
            End If
            ' Rebuilds day 1 of Fecha1's month and compares it as text. A start on day 15 of the
            ' same month yields a different string and is rejected.
            If CDate("01" & "/" & CDate(Fecha1.FechaCadena).Month.ToString & "/" & CDate(Fecha1.FechaCadena).Year.ToString).ToShortDateString <> Fecha1.FechaCadena Then
                Mensaje("La fecha desde debe ser el primer dia del mes", Nothing)
                Fecha1.ResetText()
                Fecha2.Focus()
                Return False
            End If
            Dim DiaAStr(4) As String
            ' Fecha1's year is combined with Fecha2's month. Both were just required to match, so
            ' this is the month being checked. For month 4, DaysInMonth returns 30, giving
            ' 30/4/year.
            DiaAStr(0) = CStr(Date.DaysInMonth(CDate(Fecha1.FechaCadena).Year, CDate(Fecha2.FechaCadena).Month)) 'ultimo dia
            DiaAStr(1) = "/"
            DiaAStr(2) = CDate(Fecha1.FechaCadena).Month.ToString 'mes
            DiaAStr(3) = "/"
            DiaAStr(4) = CDate(Fecha1.FechaCadena).Year.ToString 'anio
            Dim fechaCompleta As New Date
            fechaCompleta = CDate(String.Concat(DiaAStr))
            ' The comparison is on text, so FechaCadena must use the same short-date format that
            ' ToShortDateString produces. Otherwise a correct last day would be rejected.
            If (fechaCompleta.ToShortDateString <> Fecha2.FechaCadena) Then
                Mensaje("La fecha hasta debe ser el ultimo dia del mes", Nothing)
                Fecha2.ResetText()
                Fecha2.Focus()
                Return False
            End If
        Else
            ' The yearly mode only needs both dates in the same year. Any day range inside that
            ' year passes here, but infMovimientos later replaces both dates with the full current
            ' year.
            If Fecha1.FechaDate.Year <> Fecha2.FechaDate.Year Then
                Mensaje("La Fecha desde debe ser del mismo año que la Fecha hasta", Nothing)
                Fecha2.ResetText()
                Fecha2.Focus()
                Return False
            End If
        End If

        ' The ranges are checked only when both ends are filled. A single bound is accepted and
        ' becomes a one-sided filter in ArmarCondicion.
        If TextBox1.Text.Trim.Length <> 0 And TextBox2.Text.Trim.Length <> 0 Then
            ' Numeric codes are compared by value. "9" to "10" passes, because 9 is not greater
            ' than 10, whereas as text "9" sorts after "10" and would fail.
            If IsNumeric(TextBox1.Text) And IsNumeric(TextBox2.Text) Then
                If Val(TextBox1.Text) > Val(TextBox2.Text) Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                    TextBox2.Focus()
                    Return False

                End If
            Else
                ' If either end is not numeric, the plain string comparison decides, so the order
                ' follows character codes.
                If TextBox1.Text > TextBox2.Text Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                    TextBox2.Focus()
                    Return False

                End If
            End If
        End If
        If TextBox3.Text.Trim.Length <> 0 And TextBox4.Text.Trim.Length <> 0 Then
            If IsNumeric(TextBox3.Text) And IsNumeric(TextBox4.Text) Then
                If Val(TextBox3.Text) > Val(TextBox4.Text) Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                    TextBox4.Focus()
                    Return False

                End If
            Else
                If TextBox3.Text > TextBox4.Text Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                    TextBox4.Focus()
                    Return False

                End If
            End If
        End If


        Return True
    End Function

    ''' <summary>
    ''' Both check box branches call infMovimientos, which reads FlatCheckBox4 itself to choose the
    ''' yearly or monthly report. The first branch only reports that no mode is chosen.
    ''' </summary>
    Private Sub cmdMostrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMostrar.Click

        If Validaciones() Then
            ArmarCondicion()
            If (Me.FlatCheckBox3.Checked = False) And (Me.FlatCheckBox4.Checked = False) Then
                Mensaje("Seleccione un Tipo de Informe para Generar", Nothing)
            ElseIf FlatCheckBox3.Checked = True Then
                infMovimientos()
            ElseIf FlatCheckBox4.Checked = True Then
                infMovimientos()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Doubles every single quote so a typed value stays inside its quoted SQL literal: a'b becomes
    ''' a''b.
    ''' </summary>
    Private Function Escapar(ByVal texto As String) As String
        Return texto.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Each range yields up to two clauses. With both ends filled it gives &gt;= and &lt;=, with
    ''' only the end filled it gives &lt;=, with only the start filled it gives &gt;=, and with
    ''' neither it gives nothing. For example, TextBox3 "5" with TextBox4 empty adds " AND
    ''' D.NUMDEPARTAMENTO &gt;='5'" to condiciones.
    ''' </summary>
    Private Sub ArmarCondicion()
        condiciones = ""
        condiciones2 = ""
        ' TextBox3 and TextBox4 are the department range. Every value is compared as a quoted text
        ' literal.
        If TextBox3.Text.Trim.Length > 0 And TextBox4.Text.Trim.Length > 0 Then
            condiciones &= "  AND D.NUMDEPARTAMENTO >='" & Escapar(TextBox3.Text.Trim) & "' AND D.NUMDEPARTAMENTO <='" & Escapar(TextBox4.Text.Trim) & "'  "

        End If
        If TextBox3.Text.Trim.Length = 0 And TextBox4.Text.Trim.Length > 0 Then
            condiciones &= " AND  D.NUMDEPARTAMENTO <='" & Escapar(TextBox4.Text.Trim) & "'  "

        End If
        If TextBox3.Text.Trim.Length > 0 And TextBox4.Text.Trim.Length = 0 Then
            condiciones &= " AND D.NUMDEPARTAMENTO >='" & Escapar(TextBox3.Text.Trim) & "'  "
        End If

        ' The same department range is written again for the ci alias, whose column is named
        ' NRODEPARTAMENTO.
        If TextBox3.Text.Trim.Length > 0 And TextBox4.Text.Trim.Length > 0 Then
            condiciones2 &= "  AND ci.NRODEPARTAMENTO >='" & Escapar(TextBox3.Text.Trim) & "' AND ci.NRODEPARTAMENTO <='" & Escapar(TextBox4.Text.Trim) & "'  "

        End If
        If TextBox3.Text.Trim.Length = 0 And TextBox4.Text.Trim.Length > 0 Then
            condiciones2 &= " AND  ci.NRODEPARTAMENTO <='" & Escapar(TextBox4.Text.Trim) & "'  "

        End If
        If TextBox3.Text.Trim.Length > 0 And TextBox4.Text.Trim.Length = 0 Then
            condiciones2 &= " AND ci.NRODEPARTAMENTO >='" & Escapar(TextBox3.Text.Trim) & "'  "
        End If


        ' TextBox1 and TextBox2 are the division range, and TextBox5 and TextBox6 below are the
        ' employee range. Each one is added to both fragments.
        If TextBox1.Text.Trim.Length > 0 And TextBox2.Text.Trim.Length > 0 Then
            condiciones2 &= "AND ci.NRODIVISION >= '" & Escapar(TextBox1.Text.Trim) & "' AND ci.NRODIVISION <= '" & Escapar(TextBox2.Text.Trim) & "'  "
        End If
        If TextBox1.Text.Trim.Length = 0 And TextBox2.Text.Trim.Length > 0 Then
            condiciones2 &= " AND ci.NRODIVISION <='" & Escapar(TextBox2.Text.Trim) & "'  "
        End If
        If TextBox1.Text.Trim.Length > 0 And TextBox2.Text.Trim.Length = 0 Then
            condiciones2 &= " AND ci.NRODIVISION >='" & Escapar(TextBox1.Text.Trim) & "'  "
        End If


        If TextBox1.Text.Trim.Length > 0 And TextBox2.Text.Trim.Length > 0 Then
            condiciones &= "AND DI.NUMDIVISION >= '" & Escapar(TextBox1.Text.Trim) & "' AND DI.NUMDIVISION <= '" & Escapar(TextBox2.Text.Trim) & "'  "
        End If
        If TextBox1.Text.Trim.Length = 0 And TextBox2.Text.Trim.Length > 0 Then
            condiciones &= " AND DI.NUMDIVISION <='" & Escapar(TextBox2.Text.Trim) & "'  "
        End If
        If TextBox1.Text.Trim.Length > 0 And TextBox2.Text.Trim.Length = 0 Then
            condiciones &= " AND DI.NUMDIVISION >='" & Escapar(TextBox1.Text.Trim) & "'  "
        End If

        If TextBox5.Text.Trim.Length > 0 And TextBox6.Text.Trim.Length > 0 Then
            condiciones2 &= "AND ci.NROEMPLEADO >= '" & Escapar(TextBox5.Text.Trim) & "' AND ci.NROEMPLEADO <= '" & Escapar(TextBox6.Text.Trim) & "'  "
        End If
        If TextBox5.Text.Trim.Length = 0 And TextBox6.Text.Trim.Length > 0 Then
            condiciones2 &= " AND ci.NROEMPLEADO <='" & Escapar(TextBox6.Text.Trim) & "'  "
        End If
        If TextBox5.Text.Trim.Length > 0 And TextBox6.Text.Trim.Length = 0 Then
            condiciones2 &= " AND ci.NROEMPLEADO >='" & Escapar(TextBox5.Text.Trim) & "'  "
        End If

        If TextBox5.Text.Trim.Length > 0 And TextBox6.Text.Trim.Length > 0 Then
            condiciones &= "AND E.NUMEMPLEADO >= '" & Escapar(TextBox5.Text.Trim) & "' AND E.NUMEMPLEADO <= '" & Escapar(TextBox6.Text.Trim) & "'  "
        End If
        If TextBox5.Text.Trim.Length = 0 And TextBox6.Text.Trim.Length > 0 Then
            condiciones &= " AND E.NUMEMPLEADO <='" & Escapar(TextBox6.Text.Trim) & "'  "
        End If
        If TextBox5.Text.Trim.Length > 0 And TextBox6.Text.Trim.Length = 0 Then
            condiciones &= " AND E.NUMEMPLEADO >='" & Escapar(TextBox5.Text.Trim) & "'  "
        End If
    End Sub
    ''' <summary>
    ''' Creates the viewer and the report object, fills the report from the informe query that
    ''' matches the mode, and shows the viewer without blocking this form.
    ''' </summary>
    Private Sub infMovimientos()
        Dim cuota As Integer
        Dim nconcepto As Integer
        Dim saltopagina As Integer
        Dim indirecto As Long
        Dim situacion As Integer
        Dim segundaLinea As Integer
        Dim cantDep As Integer

        ' Rebuilds the fragments from the current boxes, so the method gives the same filters even
        ' when it is not reached through cmdMostrar_Click.
        ArmarCondicion()

        nconcepto = 0
        saltopagina = 0
        cuota = 0
        situacion = 0
        cantDep = 0
        segundaLinea = 16 ' 2DA. LINEA DE ENCABEZADO

        cuota = 23
        Dim sintitulo As Byte
        Dim conIndirectos As Integer
        conIndirectos = 0


        ' FlatCheckBox1 is the "Título en Todas las Páginas" box, and its state is passed on as 1
        ' or 0.
        If (FlatCheckBox1.Checked) Then
            sintitulo = 1
        Else
            sintitulo = 0
        End If

        If (FlatCheckBox2.Checked) Then
            indirecto = 1
        Else
            indirecto = 0
        End If


        ' A new viewer is created on each run, so every click opens a separate report window.
        ver = New RRHH.VerInformes

        ' In yearly mode the report class depends on PARACALCULO: 1 selects InformeCierreMensual,
        ' and any other value selects the other yearly layout.
        If FlatCheckBox4.Checked = True Then 'anual
            If PARACALCULO = 1 Then
                reporte = New Reportes.InformeCierreMensual
            Else
                reporte = New Reportes.InformeCierreAnual_SOLVATEC
            End If
            ' Both dates are forced to the whole current year before the query, so whatever dates
            ' the user entered are replaced on screen and in the report.
            Fecha1.Text = "01/01/" & Now.Year.ToString
            Fecha2.Text = "31/12/" & Now.Year.ToString
            ' Each range bound is passed as its code followed by its description label, for
            ' display. The filtering itself comes from condiciones and condiciones2.
            reporte.SetDataSource(informe.InformeCierreAnual(Fecha1.FechaCadena, Fecha2.FechaCadena,
                                                  Me.TextBox3.Text.Trim & " " & Me.Label10.Text.Trim, Me.TextBox4.Text.Trim & " " & Me.Label11.Text.Trim,
                                Me.TextBox1.Text.Trim & " " & Me.Label2.Text.Trim, Me.TextBox2.Text.Trim & " " & Me.Label4.Text.Trim, condiciones,
                                                  sintitulo, HORASLABORALES, DIASLABORALES, canDecimales, MENSUAL, DESTAJO, DIASLABORALES,
                                                   diashabiles, SUELDO, AUSENCIAS, VACACIONES, PREMIO, HORASEXTRASNORMALES,
                                                   HORASEXTRASNOCTURNAS, EmpCodigo, segundaLinea, cuota, TextBox5.Text.Trim & " " & Label9.Text.Trim,
                                                  TextBox6.Text.Trim & " " & Label13.Text.Trim, EmpCodigo, condiciones2, indirecto, PARACALCULO, tipo))

        Else
            ' The monthly report uses the dates as entered and validated, and its query gets
            ' neither condiciones2 nor tipo.
            reporte = New Reportes.InformeCierreMensual_2
            reporte.SetDataSource(informe.InformeCierreMensual(Fecha1.FechaCadena, Fecha2.FechaCadena, Me.TextBox3.Text.Trim & " " & Me.Label10.Text.Trim, Me.TextBox4.Text.Trim & " " & Me.Label11.Text.Trim,
                            Me.TextBox1.Text.Trim & " " & Me.Label2.Text.Trim, Me.TextBox2.Text.Trim & " " & Me.Label4.Text.Trim, condiciones,
                                                sintitulo, HORASLABORALES, DIASLABORALES, canDecimales, MENSUAL, DESTAJO, DIASLABORALES,
                                                    diashabiles, SUELDO, AUSENCIAS, VACACIONES, PREMIO, HORASEXTRASNORMALES,
                                                    HORASEXTRASNOCTURNAS, EmpCodigo, segundaLinea, cuota, TextBox5.Text.Trim & " " & Label9.Text.Trim,
                                                  TextBox6.Text.Trim & " " & Label13.Text.Trim, indirecto))
        End If


        ' The group tree pane is hidden, and the maximised viewer shows the filled report.
        ver.MyCrystalReportViewer1.DisplayGroupTree = False
        ver.MyCrystalReportViewer1.ReportSource = reporte
        ver.WindowState = FormWindowState.Maximized
        ver.Show()
    End Sub

    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        Mensaje(funcion.descripcion_rango(TextBox5, Label9, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo), Nothing)

    End Sub

    Private Sub TextBox6_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.Validated
        Mensaje(funcion.descripcion_rango(TextBox6, Label13, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo), Nothing)

    End Sub

    ''' <summary>
    ''' Keys not found in StringCadena are dropped. Enter and '*' are acted on only if StringCadena
    ''' contains them.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' InStr returns 0 when the character is absent. KeyAscii then becomes 0, and the last line
        ' marks the key handled so it is not typed.
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox6.Focus()
                TextBox6.Select()
                TextBox6.SelectAll()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If CDbl(MdBuscador.Campo_clave_tablas) <> 0 Then
                    TextBox5.Tag = MdBuscador.Campo_clave_tablas
                    TextBox5.Text = MdBuscador.Campo_numero_tablas
                    Label9.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(MdBuscador.Campo_clave_tablas), EmpCodigo)
                End If
                ' The '*' is always swallowed, whether or not an employee was chosen in the
                ' lookup.
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' The employee lookup also stores the chosen key in Tag, puts the employee number from
    ''' Campo_numero_tablas in the box, and shows the surname and first name, each trimmed, in
    ''' Label13.
    ''' </summary>
    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            ' Enter in the last field moves straight to cmdMostrar.
            If KeyAscii = 13 Then cmdMostrar.Focus()
            If KeyAscii = 42 Then
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If MdBuscador.Campo_clave_tablas <> 0 Then
                    TextBox6.Tag = MdBuscador.Campo_clave_tablas
                    TextBox6.Text = MdBuscador.Campo_numero_tablas
                    Label13.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(MdBuscador.Campo_clave_tablas), EmpCodigo)
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' TextBox5 and TextBox6 move focus without selecting text, unlike the other range boxes.
    ''' </summary>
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

    ''' <summary>
    ''' Down on the last field keeps focus where it is.
    ''' </summary>
    Private Sub TextBox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox5.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox6.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' The yearly and monthly boxes behave as a pair. Each handler acts only when its box becomes
    ''' checked and then unchecks the other, and the early exit stops the two handlers from
    ''' triggering each other in a loop.
    ''' </summary>
    Private Sub FlatCheckBox4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FlatCheckBox4.CheckedChanged
        If Not FlatCheckBox4.Checked Then Exit Sub
        Fecha1.Text = "01/01/" & Now.Year.ToString
        Fecha2.Text = "31/12/" & Now.Year.ToString

        FlatCheckBox3.Checked = False

    End Sub

    ''' <summary>
    ''' Sets the range to the whole current month: day 1 through that month's last day.
    ''' </summary>
    Private Sub FlatCheckBox3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FlatCheckBox3.CheckedChanged
        If Not FlatCheckBox3.Checked Then Exit Sub
        FlatCheckBox4.Checked = False

        Fecha1.Text = CDate("01" & "/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString

        Dim DiaAStr(4) As String

        ' DaysInMonth handles month length and leap years. Month 2 gives 29 in a leap year and 28
        ' otherwise.
        DiaAStr(0) = CStr(Date.DaysInMonth(Now.Year, Now.Month)) 'ultimo dia
        DiaAStr(1) = "/"
        DiaAStr(2) = Now.Month.ToString 'mes
        DiaAStr(3) = "/"
        DiaAStr(4) = Now.Year.ToString 'anio

        Dim fechaCompleta As New Date
        fechaCompleta = CDate(String.Concat(DiaAStr))

        Fecha2.Text = fechaCompleta.ToShortDateString


    End Sub

    ''' <summary>
    ''' A right click sets the report type used by the next yearly report. A left click still runs
    ''' cmdMostrar_Click as usual.
    ''' </summary>
    Private Sub cmdMostrar_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdMostrar.MouseDown
        If e.Button = MouseButtons.Right Then
            Dim result As String

            result = InputBox("Ingrese el tipo de reporte" & vbCrLf &
                         "1 De todos los Empleados con IPS" & vbCrLf &
                         "2 De todos los Empleados")

            ' Only "2" selects type 1. Any other entry, including Cancel, which makes InputBox
            ' return an empty string, selects type 0, even "1".
            If (result = "2") Then
                tipo = 1
            Else
                tipo = 0
            End If

        End If
    End Sub

End Class
