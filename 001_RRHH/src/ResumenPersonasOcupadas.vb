''' <summary>
''' A Windows Forms screen that gathers a year, a semester, a branch number and an employer number,
''' then opens a report of persons employed. On load it wires events, clears the inputs, fills the
''' employer-number combo, sets captions and restores window state and gradient colours from
''' ElriVo.xml; closing writes those same values back. The Show button checks the year, resolves the
''' branch code into TextBox9.Tag and builds the report. A right-click on that button sets Tipo, and
''' only Tipo 0 (annual) produces a report. Up and Down move focus in a loop through the four
''' inputs, and "*" fills a default or opens a lookup.
''' </summary>
Public Class ResumenPersonasOcupadas
    Dim i As Integer
    Dim Color1 As String
    Dim Color2 As String
    Dim condiciones As String = ""

    ''' <summary>
    ''' Decimal places passed to the report, recomputed on every run from the currency settings.
    ''' </summary>
    Dim canDecimales As Integer
    ''' <summary>
    ''' Report type: 0 for annual, 1 for semestral; set only by right-clicking the Show button.
    ''' </summary>
    Dim Tipo As Integer = 0

    Dim SentEmpleado As New SentEmpleado.Empleado

    ''' <summary>
    ''' Replaced by the table returned from SucursalPatronal on each CargarCombo, and bound to
    ''' FlatComboBox1 when it has rows.
    ''' </summary>
    Dim dt As New DataTable("PATRONAL")


    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' The background gradient is drawn from both pickers, so a repaint is needed for a colour
        ' change to show.
        Me.Refresh()
        ' Colour names of the last change are kept.
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString

    End Sub

    ''' <summary>
    ''' Paints the whole client area with a diagonal gradient running from TopLeftColor to
    ''' BottomRightColor.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)

        'This combines the colors into a gradient that is then shown
        'in the background of the form. This ensures that
        'any (not covered by control) parts of the form always looks good.
        Dim lgBrush As System.Drawing.Brush = Nothing
        ' The empty Catch ignores any paint failure, for example a zero-size client area while
        ' minimised, so painting never raises an error.
        Try

            lgBrush = New System.Drawing.Drawing2D.LinearGradientBrush(ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(lgBrush, ClientRectangle)
        Catch
        Finally
            ' The brush is still Nothing if its constructor threw, so it is disposed only when it
            ' was actually created.
            If lgBrush IsNot Nothing Then
                lgBrush.Dispose()
            End If
        End Try


    End Sub

    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The gradient is scaled to ClientRectangle, so the form is redrawn at every size change
        ' to stretch it over the new area.
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' This reads ElriVo.xml from the folder of the executing assembly. That file must hold a
    ''' configuration/Usuario element. Only "add" nodes are used, keyed by the form Name: Name gives
    ''' "1" for maximized, and Name &amp; "Color1"/"Color2" give colour names for ColorDesdeNombre.
    ''' </summary>
    Private Sub Configuraciones()

        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim assemblyLocation As String
        Dim localPath As String
        assemblyLocation = asm.Location
        localPath = System.IO.Path.GetDirectoryName(assemblyLocation)
        'localPath tiene la ruta donde se esta ejecutando la aplicación

        Dim fileInf As New System.IO.FileInfo(localPath & "\ElriVo.xml")

        Dim XDoc As New Xml.XmlDocument
        ' With no resolver, external DTDs or entities named in the file are not fetched while it
        ' loads.
        XDoc.XmlResolver = Nothing
        XDoc.Load(fileInf.FullName)
        Dim xNodo As Xml.XmlNode
        ' The file must contain configuration/Usuario, and every add node under it must carry key
        ' and value attributes; otherwise this loop fails with a null reference.
        For Each xNodo In XDoc("configuration")("Usuario")
            Select Case xNodo.Name
                Case "add"
                    'En esta sección leemos el archivo XML
                    ' se puede utilizar mas de un Select Case
                    'para ordenar mejor el programa. En el "add"
                    'es donde leemos los atributos y buscamos la
                    'opcion que necesitamos.
                    If xNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                        ' Only "1" maximises the form; "0" or any other value leaves it in the
                        ' normal state.
                        If xNodo.Attributes.GetNamedItem("value").Value = "1" Then
                            Me.WindowState = FormWindowState.Maximized
                        Else
                            Me.WindowState = FormWindowState.Normal
                        End If
                    End If

                    ' COLOR1    
                    If xNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                        ' Keys are the form name plus "Color1" or "Color2", the same keys that
                        ' _Closing writes when the form closes.
                        TopLeftColor.Color = ColorDesdeNombre(xNodo.Attributes.GetNamedItem("value").Value.ToString)
                    End If

                    If xNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                        BottomRightColor.Color = ColorDesdeNombre(xNodo.Attributes.GetNamedItem("value").Value.ToString)
                    End If

            End Select
        Next

    End Sub

    ''' <summary>
    ''' Saves the window state and both colour names into ElriVo.xml. Only add nodes that already
    ''' exist are updated, and none are created, so a key missing from the file is never stored. The
    ''' whole document is written back after the loop.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly

        Dim assemblyLocation As String
        Dim localPath As String
        assemblyLocation = asm.Location
        localPath = System.IO.Path.GetDirectoryName(assemblyLocation)

        Dim fileInf As New System.IO.FileInfo(localPath & "\ElriVo.xml")
        Dim XDoc As New Xml.XmlDocument
        XDoc.XmlResolver = Nothing
        XDoc.Load(fileInf.FullName)
        Dim xNodo As Xml.XmlNode
        For Each xNodo In XDoc("configuration")("Usuario")
            Select Case xNodo.Name

                Case "add"
                    If xNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                        If Me.WindowState = FormWindowState.Maximized Then
                            ' A maximised form is stored as "1" and anything else as "0", which
                            ' Configuraciones reads back.
                            xNodo.Attributes.GetNamedItem("value").Value = "1"
                        Else
                            xNodo.Attributes.GetNamedItem("value").Value = "0"
                        End If
                    End If
                    'COLOR1   
                    If xNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                        ' Color.Name gives a known colour name such as "Red", or the hex ARGB
                        ' digits for a custom colour.
                        xNodo.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                    End If
                    If xNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                        xNodo.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                    End If
            End Select
        Next
        XDoc.Save(fileInf.FullName)

    End Sub

    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim key As Short = Asc(e.KeyChar)

        ' Escape arrives as character 27, the same value as Keys.Escape, so this comparison works
        ' on a KeyPress character.
        If key = Keys.Escape Then Me.Close()

    End Sub

    Private Sub Limpiar()

        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox9.Text = ""
        Label22.Text = ""

        ' A bound ComboBox does not allow changes to Items, so the binding is removed before the
        ' list is cleared.
        FlatComboBox1.DataSource = Nothing
        FlatComboBox1.Items.Clear()

        ' The combo is queried again on every clear, both at load and from the Clear button.
        CargarCombo()

        TextBox1.Focus()

    End Sub

    Private Sub CargarCombo()

        dt.Rows.Clear()
        dt = SentEmpleado.SucursalPatronal(Principal.EmpCodigo, 1)
        ' If the query returns no rows the combo stays unbound and empty, because Limpiar has
        ' already cleared it.
        If dt.Rows.Count > 0 Then

            FlatComboBox1.DataSource = dt
            ' Users see NUMPATRONAL. The report later receives FlatComboBox1.Text, which is this
            ' displayed number, not CODSUCURSAL.
            FlatComboBox1.DisplayMember = "NUMPATRONAL"
            FlatComboBox1.ValueMember = "CODSUCURSAL"

        End If

    End Sub


    Private Sub Texto()

        Label1.Text = "Año"
        Label16.Text = "Semestre (1) (2)"
        Label20.Text = "Sucursal"
        Label45.Text = "Número Patronal"

        cmdMostrar.Text = "&Mostrar"
        cmdLimpiar.Text = "&Limpiar"

        Tool1.SetToolTip(cmdMostrar, "Muestra el informe")
        Tool1.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")

        ' Texto runs only once, from _Load, so Escape gets a single handler.
        AddHandler Me.KeyPress, AddressOf Salir

    End Sub

    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Order matters: Limpiar fills the combo before Configuraciones restores the window state
        ' and colours.
        AsignarEventos(Me)
        Limpiar()

        Me.Texto()

        Configuraciones()

    End Sub

    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click

        Limpiar()

    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress

        Dim key As Short = Asc(e.KeyChar)
        Dim keystr As Object
        ' Any character outside this set becomes 0 and is dropped at the end, so only digits, "*",
        ' Enter and Backspace reach the box.
        keystr = "0123456789*" & ChrW(Keys.Enter) & ChrW(Keys.Back)

        If InStr(keystr, e.KeyChar) = 0 Then
            key = 0
        End If

        If key = Keys.Enter Then TextBox2.Focus()

        ' 42 is "*". It puts in the current year and is marked handled so the "*" itself is not
        ' typed.
        If key = 42 Then
            TextBox1.Text = Now.Year
            Mensaje("Año Actual")
            e.Handled = True
        End If

        If key = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        Dim keystr As Object
        ' Only the characters 1 and 2 are accepted as a semester, plus "*", Enter and Backspace.
        keystr = "12*" & ChrW(Keys.Enter) & ChrW(Keys.Back)

        If InStr(keystr, e.KeyChar) = 0 Then
            key = 0
        End If

        If key = Keys.Enter Then TextBox9.Focus()

        If key = 42 Then
            ' January to June gives semester 1 and July to December gives 2; for example,
            ' September gives 2.
            If Now.Month <= 6 Then
                TextBox2.Text = 1
            Else
                TextBox2.Text = 2
            End If
            e.Handled = True
        End If

        If key = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress

        ' This box has no character filter, so any text can be typed as a branch number.
        Dim key As Short = Asc(e.KeyChar)

        If key = Keys.Enter Then FlatComboBox1.Focus()

        If key = 42 Then
            ' Buscar_Tabla leaves its choice in Campo_clave_tablas and Campo_numero_tablas. A key
            ' that reads as 0 means nothing was picked, so the field is left as it was.
            Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal")
            If Val(Campo_clave_tablas) = 0 Then
                e.Handled = True
                Exit Sub
            End If

            TextBox9.Text = Campo_numero_tablas
            Label22.Text = funcion.Descripcion_Tabla("RTRIM(DESSUCURSAL)", "SUCURSAL", "CODSUCURSAL", Val(Campo_clave_tablas), EmpCodigo)
            ' A lookup result of "0" counts as not found, and the label is left blank.
            If Label22.Text = "0" Then Label22.Text = ""
            e.Handled = True
        End If

        If key = 0 Then e.Handled = True
    End Sub

    Private Sub Flatcombobox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FlatComboBox1.KeyPress
        Dim key As Short = Asc(e.KeyChar)

        ' Enter on the combo moves to the Show button, which ends the Enter chain Year → Semester
        ' → Branch → Employer.
        If key = Keys.Enter Then cmdMostrar.Focus()

        If key = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown

        Select Case e.KeyCode
            Case Windows.Forms.Keys.Up
                TextBox9.Focus()
                e.Handled = True
            Case Windows.Forms.Keys.Down
                TextBox2.Focus()
                e.Handled = True
        End Select

    End Sub

    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Windows.Forms.Keys.Up
                TextBox1.Focus()
                e.Handled = True
            Case Windows.Forms.Keys.Down
                TextBox9.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox9_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox9.KeyDown
        Select Case e.KeyCode
            Case Windows.Forms.Keys.Up
                TextBox2.Focus()
                e.Handled = True
            Case Windows.Forms.Keys.Down
                FlatComboBox1.Focus()
                e.Handled = True

        End Select
    End Sub

    Private Sub Flatcombobox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FlatComboBox1.KeyDown
        Select Case e.KeyCode
            Case Windows.Forms.Keys.Up
                TextBox9.Focus()
                e.Handled = True
            Case Windows.Forms.Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub


    Private Sub TextBox9_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.Validated
        ' First shows the description for the typed branch number, then stores its CODSUCURSAL in
        ' Tag, the value the report uses.
        Mensaje(funcion.descripcion_rango(TextBox9, Label22, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
        TextBox9.Tag = funcion.Descripcion_Tabla("CODSUCURSAL", "SUCURSAL", "NUMSUCURSAL", TextBox9.Text, EmpCodigo)
    End Sub

    Function Validaciones() As Boolean

        If TextBox1.Text.Trim.Length = 0 Then
            Mensaje("Especifique el Año...")
            TextBox1.Focus()
            Return False
        Else
            Dim fecha As Date
            ' The year is tested as a date built from it, so "2023" passes as 01/01/2023 while
            ' "abc" fails.
            If Not IsDate("01/01/" & TextBox1.Text) Then
                Mensaje("Año no válido...")
                TextBox1.Focus()
                Return False
            End If
            fecha = CDate("01/01/" & TextBox1.Text)
            ' Only a four-digit year is accepted, and it is then sent to the report through CInt
            ' as typed.
            If TextBox1.Text.Trim.Length <> 4 Then
                Mensaje("Año no válido...")
                TextBox1.Focus()
                Return False
            End If
        End If

        Return True
    End Function

    Private Sub cmdMostrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMostrar.Click
        If Validaciones() Then
            ' Called directly so Tag matches the current branch text, even if focus never left
            ' TextBox9.
            TextBox9_Validated(Nothing, Nothing)
            ' Tag is converted to Long on the call, so an empty Tag arrives as 0.
            infResumenPersonasOcupadas(TextBox9.Tag)
        End If
    End Sub

    Private Sub infResumenPersonasOcupadas(ByVal codsucursal As Long)

        ' A new viewer and report are created on each click, so several reports can stay open at
        ' the same time.
        ver = New VerInformes
        reporte = New Reportes.infResumenPersonasOcupadas

        ' A currency whose DECIMALES is 0 gives a report with no decimals; any other value uses
        ' CANDECIMALESIMPORTE.
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If

        ' Only the annual type is built; Tipo 1 shows a message and opens no viewer.
        If Tipo = 0 Then
            reporte.SetDataSource(informe.infResumenPersonasOcupadasAnual(AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, BONIFICACIONFAMILIAR, VACACIONES, AGUINALDO, HORASLABORALES, DIASLABORALES, SUPERVISOR, EMPLEADOS, OBRERO, MENOR, MASCULINO, FEMENINO, canDecimales, CInt(TextBox1.Text), TextBox9.Tag, FlatComboBox1.Text.Trim, IPS))
        Else
            Mensaje("Opción no disponible")
            Exit Sub
        End If

        ' The viewer opens maximised without its group tree and is shown modeless, so this form
        ' stays usable.
        ver.MyCrystalReportViewer1.DisplayGroupTree = False
        ver.MyCrystalReportViewer1.ReportSource = reporte
        ver.WindowState = FormWindowState.Maximized
        ver.Show()

    End Sub

    Private Sub cmdMostrar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdMostrar.MouseDown
        ' A right-click changes only the report type and does not run the report.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim opcion As String = InputBox("Ingrese el tipo de reporte" & vbCrLf & "1 Anual" & vbCrLf & "2 SemestraL")
            ' Only "2" selects the semestral type; "1", any other input, or Cancel (an empty
            ' string) resets Tipo to annual.
            If opcion = "2" Then
                Tipo = 1
            Else
                Tipo = 0
            End If
        End If

    End Sub
End Class
