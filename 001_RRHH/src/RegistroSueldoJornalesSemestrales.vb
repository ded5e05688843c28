''' <summary>
''' Windows Forms screen that gathers the criteria for a payroll register (year, semester, employee
''' range, branch range and employer number) and opens the matching report in a viewer window. On
''' load it calls Principal.AsignarEventos, clears the fields, loads the employer combo, sets the
''' captions and restores window state and gradient colours from ElriVo.xml; closing writes those
''' settings back to the same file. Key handlers move focus through the fields and let "*" fill a
''' default or open a lookup. Mostrar runs Validaciones, then ArmarCondicion fills the shared
''' condiciones string, and infSueldosJornalesSemestrales reads it together with Tipo, which a
''' right-click on Mostrar sets, to choose the annual or the semester report.
''' </summary>
Public Class RegistroSueldoJornalesSemestrales

    Dim i As Integer
    Dim Color1 As String
    Dim Color2 As String
    ''' <summary>
    ''' SQL fragment rebuilt by ArmarCondicion on every Mostrar and passed unchanged to the report
    ''' query; empty means no employee or branch filter.
    ''' </summary>
    Dim condiciones As String = ""
    ''' <summary>
    ''' Decimal places handed to the report: 0 when the currency's DECIMALES is 0, otherwise
    ''' CANDECIMALESIMPORTE.
    ''' </summary>
    Dim canDecimales As Integer
    ''' <summary>
    ''' Report kind: 0 is the annual register, 1 the semester register. Only the right-click prompt
    ''' on Mostrar changes it, and Limpiar leaves it as it is, so a choice holds for every later
    ''' click.
    ''' </summary>
    Dim Tipo As Integer = 0
    ''' <summary>
    ''' Source of the employer numbers and branches for the combo.
    ''' </summary>
    Dim SentEmpleado As New SentEmpleado.Empleado
    ''' <summary>
    ''' Replaced on each CargarCombo by the table SucursalPatronal returns and bound to
    ''' FlatComboBox1.
    ''' </summary>
    Dim dt As New DataTable("PATRONAL")


    ''' <summary>
    ''' Both pickers share this handler; Refresh repaints at once so the gradient shows the new
    ''' colour.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        Refresh()
        ' The colour names are kept here. _Closing saves the pickers' colour names, and
        ' Configuraciones turns them back into colours with ColorDesdeNombre.
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Fills the whole client area with a diagonal gradient between the two pickers' colours
    ''' instead of a flat background. Drawing errors are swallowed, for example the brush
    ''' constructor rejecting a zero-size rectangle while the form is minimized, and Finally
    ''' disposes the brush on every path.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim cb As Brush = Nothing
        Try
            cb = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(cb, Me.ClientRectangle)
        Catch
        Finally
            If Not cb Is Nothing Then
                cb.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The gradient is sized to the client rectangle, so the form is repainted in full whenever its
    ''' size changes.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Refresh()
    End Sub

    ''' <summary>
    ''' Restores window state and background colours from ElriVo.xml beside the program. The file
    ''' needs configuration/Usuario holding add elements, each with key and value attributes. The
    ''' key equal to the form name gives the window state: "1" means maximized, anything else
    ''' normal. The keys ending in Color1 and Color2 hold colour names.
    ''' </summary>
    Private Sub Configuraciones()
        ' Propiedades del formulario

        Dim Assem As System.Reflection.Assembly
        Assem = System.Reflection.Assembly.GetExecutingAssembly()
        Dim ubicacion As String = Assem.Location
        Dim path As String
        path = System.IO.Path.GetDirectoryName(ubicacion)
        Dim fil As New System.IO.FileInfo(path & "\ElriVo.xml")
        Dim xmDoc As New System.Xml.XmlDocument
        Dim XmlElem As Xml.XmlNode
        ' No external resources are resolved while the settings file is read.
        xmDoc.XmlResolver = Nothing
        xmDoc.Load(fil.FullName)

        ' A missing configuration or Usuario element, or an add element with no key or value
        ' attribute, ends in an exception here, and the settings stay at their designer values.
        ' Keys are compared with the form name exactly, including case.
        For Each XmlElem In xmDoc("configuration").Item("Usuario")
            If XmlElem.Name = "add" Then
                If XmlElem.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If XmlElem.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If

                End If
                If XmlElem.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    Me.TopLeftColor.Color = ColorDesdeNombre(XmlElem.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If XmlElem.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(XmlElem.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next


    End Sub


    ''' <summary>
    ''' Mirror of Configuraciones: it rewrites only the add entries already in ElriVo.xml, so a key
    ''' missing from the file is never created and that setting is never kept. The whole document is
    ''' then saved over the file.
    ''' </summary>
    Private Sub _Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim Assem As System.Reflection.Assembly
        Assem = System.Reflection.Assembly.GetExecutingAssembly()
        Dim ubicacion As String = Assem.Location
        Dim path As String
        path = System.IO.Path.GetDirectoryName(ubicacion)
        Dim fil As New System.IO.FileInfo(path & "\ElriVo.xml")
        Dim xmDoc As New System.Xml.XmlDocument
        Dim XmlElem As Xml.XmlNode
        xmDoc.XmlResolver = Nothing
        xmDoc.Load(fil.FullName)

        For Each XmlElem In xmDoc("configuration").Item("Usuario")
            If XmlElem.Name = "add" Then
                If XmlElem.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Any state other than maximized, minimized included, is stored as "0" and
                    ' comes back as a normal window.
                    If Me.WindowState = FormWindowState.Maximized Then
                        XmlElem.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        XmlElem.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If XmlElem.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' Color.Name gives the known colour name, or a hex ARGB string for a custom
                    ' colour; ColorDesdeNombre gets that text back on the next load.
                    XmlElem.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If XmlElem.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    XmlElem.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        xmDoc.Save(fil.FullName)
    End Sub

    ''' <summary>
    ''' Attached to the form's KeyPress in Texto; Keys.Escape (27) matches the code of the Esc
    ''' character, so Esc closes the form.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim TeclaPresionada As Int16
        TeclaPresionada = Asc(e.KeyChar)
        If TeclaPresionada = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Resets every criterion and the lookup labels, then reloads the employer combo and puts the
    ''' cursor on the year.
    ''' </summary>
    Private Sub Limpiar()
        Me.TextBox1.Text = ""
        Me.TextBox2.Text = ""
        Me.TextBox3.Text = ""
        Me.TextBox4.Text = ""
        Me.TextBox9.Text = ""
        Me.TextBox10.Text = ""
        Me.Label12.Text = ""
        Me.Label13.Text = ""
        Me.Label22.Text = ""
        Me.Label21.Text = ""
        ' DataSource must be cleared before Items.Clear, because a combo bound to a data source
        ' does not allow its Items collection to be changed.
        Me.FlatComboBox1.DataSource = Nothing
        Me.FlatComboBox1.Items.Clear()

        CargarCombo()
        TextBox1.Focus()
    End Sub


    ''' <summary>
    ''' Fills the employer combo for the current company; it shows NUMPATRONAL and carries
    ''' CODSUCURSAL as value. With no rows the combo stays unbound and empty, and its Text is then
    ''' an empty string.
    ''' </summary>
    Private Sub CargarCombo()
        dt.Rows.Clear()

        dt = SentEmpleado.SucursalPatronal(EmpCodigo, 1)

        If dt.Rows.Count > 0 Then
            FlatComboBox1.DataSource = dt
            FlatComboBox1.DisplayMember = "NUMPATRONAL"
            FlatComboBox1.ValueMember = "CODSUCURSAL"
        End If

    End Sub


    ''' <summary>
    ''' Sets the captions and tooltips and attaches Salir; it runs once from _Load, and each further
    ''' call would attach Salir again.
    ''' </summary>
    Private Sub Texto()
        Me.Label1.Text = "Año"
        Me.Label16.Text = "Semestre (1) (2)"
        Me.Label8.Text = "Desde Empleado"
        Me.Label9.Text = "Hasta Empleado"
        Me.Label20.Text = "Desde Sucursal"
        Me.Label19.Text = "Hasta Sucursal"
        Me.Label45.Text = "Número Patronal"

        Me.cmdMostrar.Text = "&Mostrar"
        Me.cmdLimpiar.Text = "&Limpiar"


        Tool1.SetToolTip(Me.cmdMostrar, "Muestra el informe")
        Tool1.SetToolTip(Me.cmdLimpiar, "Limpia los criterios del informe")

        AddHandler Me.KeyPress, AddressOf Salir
    End Sub


    ''' <summary>
    ''' Fields and captions are set first and the saved window state and colours last. If ElriVo.xml
    ''' cannot be read, the exception comes after the form is already filled.
    ''' </summary>
    Private Sub _Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Principal.AsignarEventos(Me)
        Limpiar()
        Call Texto()

        Call Configuraciones()
    End Sub

    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub

    ''' <summary>
    ''' ArmarCondicion must run before the report method, which reads condiciones; when validation
    ''' fails neither runs.
    ''' </summary>
    Private Sub cmdMostrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMostrar.Click
        If Validaciones() = True Then
            ArmarCondicion()
            infSueldosJornalesSemestrales()
        End If

    End Sub

    ''' <summary>
    ''' Only digits, "*", Enter and Backspace get through; any other character sets the code to 0
    ''' and is swallowed at the end, for example typing "a" gives InStr 0. "*" puts the current year
    ''' in the box in place of the star.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim TeclaPresionada As Int16
        TeclaPresionada = Asc(e.KeyChar)
        Dim str As Object
        str = ("0123456789*" & Chr(Keys.Enter) & Chr(Keys.Back))
        If InStr(str, e.KeyChar) = 0 Then
            TeclaPresionada = 0
        End If
        ' Enter moves on to the semester box.
        If TeclaPresionada = Keys.Enter Then
            TextBox2.Focus()
        End If

        If TeclaPresionada = Asc("*"c) Then
            TextBox1.Text = Now.Year
            Principal.Mensaje("Año Actual", Nothing)
            e.Handled = True
        End If

        If TeclaPresionada = 0 Then
            e.Handled = True
        End If


    End Sub


    ''' <summary>
    ''' Allows only "1", "2", "*", Enter and Backspace. "*" fills the semester from today's month:
    ''' January to June gives 1, and for example August gives 2.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim TeclaPresionada As Int16
        TeclaPresionada = Asc(e.KeyChar)
        Dim str As Object
        str = ("12*" & Chr(Keys.Enter) & Chr(Keys.Back))
        If InStr(str, e.KeyChar) = 0 Then
            TeclaPresionada = 0
        End If
        If TeclaPresionada = Keys.Enter Then
            TextBox9.Focus()
        End If

        If TeclaPresionada = Asc("*"c) Then
            If Now.Month <= 6 Then
                TextBox2.Text = 1
            Else
                TextBox2.Text = 2
            End If
            e.Handled = True
        End If

        If TeclaPresionada = 0 Then
            e.Handled = True
        End If
    End Sub


    ''' <summary>
    ''' No character filter here, so any key reaches the box. "*" opens the branch lookup, and its
    ''' result comes back through the shared Campo_clave_tablas (key) and Campo_numero_tablas
    ''' (number).
    ''' </summary>
    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress

        Dim TeclaPresionada As Int16
        TeclaPresionada = Asc(e.KeyChar)

        If TeclaPresionada = Keys.Enter Then
            TextBox10.Focus()
        End If

        If TeclaPresionada = Asc("*"c) Then
            Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal", "", "", "", "", "", "", "", "", "", "", "", "")
            ' A key of 0 means nothing was picked; the star is swallowed either way, so it never
            ' lands in the box.
            If Val(Campo_clave_tablas) <> 0 Then
                ' The key goes to Tag and the visible branch number to Text; ArmarCondicion
                ' filters on the number.
                TextBox9.Tag = Campo_clave_tablas
                TextBox9.Text = Campo_numero_tablas
                Label22.Text = funcion.Descripcion_Tabla("RTRIM(DESSUCURSAL)", "SUCURSAL", "CODSUCURSAL", Val(Campo_clave_tablas), EmpCodigo)
                ' Descripcion_Tabla returns "0" when nothing is found, and that is shown as a
                ' blank label.
                If Label22.Text = "0" Then
                    Label22.Text = ""
                End If
                e.Handled = True
            Else
                e.Handled = True
            End If
        End If

        If TeclaPresionada = 0 Then
            e.Handled = True
        End If
    End Sub


    ''' <summary>
    ''' Works as TextBox9 for the upper branch bound, with its description shown in Label21.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress

        Dim TeclaPresionada As Int16
        TeclaPresionada = Asc(e.KeyChar)

        If TeclaPresionada = Keys.Enter Then
            TextBox3.Focus()
        End If

        If TeclaPresionada = Asc("*"c) Then
            Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal", "", "", "", "", "", "", "", "", "", "", "", "")
            If Val(Campo_clave_tablas) <> 0 Then
                TextBox10.Tag = Campo_clave_tablas
                TextBox10.Text = Campo_numero_tablas
                Label21.Text = funcion.Descripcion_Tabla("RTRIM(DESSUCURSAL)", "SUCURSAL", "CODSUCURSAL", Val(Campo_clave_tablas), EmpCodigo)
                If Label21.Text = "0" Then
                    Label21.Text = ""
                End If
                e.Handled = True
            Else
                e.Handled = True
            End If
        End If

        If TeclaPresionada = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Employee lookup for the lower bound; the search also offers Nombre, DNI and Número IPS. Only
    ''' the employee number goes into the box, and Tag is not set.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim TeclaPresionada As Int16
        TeclaPresionada = Asc(e.KeyChar)

        If TeclaPresionada = Keys.Enter Then
            TextBox4.Focus()
        End If

        If TeclaPresionada = Asc("*"c) Then
            Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", _
                                     "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", _
                                     "")
            If Val(Campo_clave_tablas) <> 0 Then
                TextBox3.Text = Campo_numero_tablas
                Label12.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                If Label12.Text = "0" Then
                    Label12.Text = ""
                End If
                e.Handled = True
            Else
                e.Handled = True
            End If
        End If

        If TeclaPresionada = 0 Then
            e.Handled = True
        End If
    End Sub


    ''' <summary>
    ''' Upper employee bound, with the same lookup; Enter jumps to Mostrar, not to the combo.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim TeclaPresionada As Int16
        TeclaPresionada = Asc(e.KeyChar)

        If TeclaPresionada = Keys.Enter Then
            cmdMostrar.Focus()
        End If

        If TeclaPresionada = Asc("*"c) Then
            Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", _
                                     "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", _
                                     "")
            If Val(Campo_clave_tablas) <> 0 Then
                TextBox4.Text = Campo_numero_tablas
                Label13.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                If Label13.Text = "0" Then
                    Label13.Text = ""
                End If
                e.Handled = True
            Else
                e.Handled = True
            End If
        End If
        If TeclaPresionada = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Enter moves to Mostrar so the report can be run from the keyboard.
    ''' </summary>
    Private Sub Flatcombobox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FlatComboBox1.KeyPress
        Dim TeclaPresionada As Int16
        TeclaPresionada = Asc(e.KeyChar)

        If TeclaPresionada = Keys.Enter Then
            cmdMostrar.Focus()
        End If

        If TeclaPresionada = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Arrow keys cycle through the fields in a ring: year, semester, branch from, branch to,
    ''' employee from, employee to, combo and back to year. Up on the year goes to the employee
    ''' upper bound, not the combo.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox2.Focus()
                e.Handled = True

        End Select
    End Sub


    ''' <summary>
    ''' Up and Down between year and branch from.
    ''' </summary>
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox9.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Up and Down between semester and branch to.
    ''' </summary>
    Private Sub TextBox9_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox9.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox10.Focus()
                e.Handled = True

        End Select
    End Sub

    ''' <summary>
    ''' Up and Down between branch from and employee from.
    ''' </summary>
    Private Sub TextBox10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox9.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Up and Down between branch to and employee to.
    ''' </summary>
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox10.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox4.Focus()
                e.Handled = True

        End Select
    End Sub

    ''' <summary>
    ''' Down goes to the combo, the only field besides the year that the arrows reach the combo
    ''' from.
    ''' </summary>
    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
                e.Handled = True
            Case Keys.Down
                FlatComboBox1.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Down wraps around to the year box.
    ''' </summary>
    Private Sub Flatcombobox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FlatComboBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Each Validated handler passes the box, its description label, the table's key, description
    ''' and number columns and the company to validacion_codigo_tabla_dependiente, and hands the
    ''' returned text to Mensaje.
    ''' </summary>
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(Me.cmdMostrar, Me.TextBox3, Me.Label12, "CODEMPLEADO", "EMPLEADO", "RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "NUMEMPLEADO", EmpCodigo))
    End Sub

    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(Me.cmdMostrar, Me.TextBox4, Me.Label13, "CODEMPLEADO", "EMPLEADO", "RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "NUMEMPLEADO", EmpCodigo))
    End Sub

    Private Sub TextBox9_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(Me.cmdMostrar, Me.TextBox9, Me.Label22, "CODSUCURSAL", "SUCURSAL", "RTRIM(DESSUCURSAL)", "NUMSUCURSAL", EmpCodigo))
    End Sub

    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(Me.cmdMostrar, Me.TextBox10, Me.Label21, "CODSUCURSAL", "SUCURSAL", "RTRIM(DESSUCURSAL)", "NUMSUCURSAL", EmpCodigo))
    End Sub
    ''' <summary>
    ''' Checks only the year and the employee range; the semester is checked later and only for the
    ''' semester report, and the branch range and combo are not checked. Returns False after showing
    ''' a message and focusing the box at fault.
    ''' </summary>
    Function Validaciones() As Boolean
        Dim FechaInicio As Date
        'Valida que el año ingresado este bien cargado
        If Me.TextBox1.Text.Trim.Length = 0 Then
            Mensaje("Especifique el Año...", Nothing)
            Me.TextBox1.Focus()
            Return False ' hay errores '
        End If
        ' The date parse follows the current culture.
        If Not IsDate("01/01/" & TextBox1.Text) Then
            Mensaje("Año no válido...", Nothing)
            Me.TextBox1.Focus()
            Return False
        End If
        FechaInicio = CDate("01/01/" & TextBox1.Text)
        ' The length check turns down years that still parse as dates, for example "99"; "2023"
        ' passes both checks, and that is what makes the later CInt of the year succeed.
        If TextBox1.Text.Trim.Length <> 4 Then
            Mensaje("Año no válido...", Nothing)
            Me.TextBox1.Focus()
            Return False
        End If

        If Me.TextBox3.Text.Trim.Length <> 0 And Me.TextBox4.Text.Trim.Length <> 0 Then
            ' Both numeric: compared by value, so "9" to "10" is accepted, where a text comparison
            ' would reject it because "9" sorts after "1".
            If IsNumeric(Me.TextBox3.Text) And IsNumeric(Me.TextBox4.Text) Then
                If Val(Me.TextBox3.Text) > Val(Me.TextBox4.Text) Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                    Me.TextBox4.Focus()
                    Return False ' hay errores '
                End If
            Else
                ' Otherwise the two texts are compared as strings.
                If Me.TextBox3.Text > Me.TextBox4.Text Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                    Me.TextBox4.Focus()
                    Return False ' hay errores '
                End If
            End If
        End If

        Return True ' Ok. No hay errores
    End Function

    ''' <summary>
    ''' Each part starts with " AND " so it can be appended after other conditions, and single
    ''' quotes are doubled so the typed text stays inside its SQL literal. The values are quoted, so
    ''' the database compares them as text: for example only "5" in the lower box gives " AND
    ''' E.NUMEMPLEADO &gt;='5'". The aliases E and SS have to exist in the query that receives the
    ''' string.
    ''' </summary>
    Private Sub ArmarCondicion()
        ' With the employee and branch boxes empty the condition stays empty, and no filter is
        ' applied.
        condiciones = ""

        If Me.TextBox3.Text.Trim.Length > 0 And Me.TextBox4.Text.Trim.Length > 0 Then
            condiciones = condiciones & " AND E.NUMEMPLEADO >='" & Me.TextBox3.Text.Trim.Replace("'", "''") & "' AND E.NUMEMPLEADO <='" & Me.TextBox4.Text.Trim.Replace("'", "''") & "'"
        End If

        ' An empty lower bound with an upper bound gives just the upper limit.
        If Me.TextBox3.Text.Trim.Length = 0 And Me.TextBox4.Text.Trim.Length > 0 Then
            condiciones = condiciones & " AND E.NUMEMPLEADO <='" & Me.TextBox4.Text.Trim.Replace("'", "''") & "'"
        End If

        ' An empty upper bound with a lower bound gives just the lower limit.
        If Me.TextBox3.Text.Trim.Length > 0 And Me.TextBox4.Text.Trim.Length = 0 Then
            condiciones = condiciones & " AND E.NUMEMPLEADO >='" & Me.TextBox3.Text.Trim.Replace("'", "''") & "'"
        End If

        ' The branch boxes bound the employee's branch number the same way, each end on its own.
        If Me.TextBox9.Text.Trim.Length > 0 Then
            condiciones = condiciones & " AND SS.NUMSUCURSAL >='" & Me.TextBox9.Text.Trim.Replace("'", "''") & "'"
        End If

        If Me.TextBox10.Text.Trim.Length > 0 Then
            condiciones = condiciones & " AND SS.NUMSUCURSAL <='" & Me.TextBox10.Text.Trim.Replace("'", "''") & "'"
        End If
    End Sub

    ''' <summary>
    ''' A new viewer is created on every call; if the semester is missing, it returns before the
    ''' viewer is shown.
    ''' </summary>
    Private Sub infSueldosJornalesSemestrales()
        Ver = New VerInformes
        ' The currency's DECIMALES value only decides between no decimals and the program's amount
        ' setting.
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If

        If Tipo = 0 Then
            reporte = New Reportes.InfSueldosyJornalesAnual
            ' The annual register takes the employer number as shown in the combo, not its
            ' CODSUCURSAL value; the branches are limited by condiciones, so no single branch is passed.
            reporte.SetDataSource(informe.InfRegistroSueldoJornalesSemestralesAnual(FlatComboBox1.Text.Trim, condiciones, SUELDO, IPS, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, DIASLABORALES, REPOSO, HORASEXTRAS30, AGUINALDOPROPORCIONAL, VACACIONESPROPORCIONALES, canDecimales, CInt(TextBox1.Text), 0, 1))
        Else
            ' The semester is required only for this report; the text ("1" or "2") is passed as
            ' typed.
            If TextBox2.Text.Trim.Length = 0 Then
                Mensaje("Especifique el Semestre...", Nothing)
                Me.TextBox2.Focus()
                Exit Sub
            End If

            reporte = New Reportes.InfSueldoJornalesSemestralesVarios
            reporte.SetDataSource(informe.infRegistroSueldoJornalesSemestralesVarios(condiciones, SUELDO, IPS, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, DIASLABORALES, REPOSO, HORASEXTRAS30, AGUINALDOPROPORCIONAL, VACACIONESPROPORCIONALES, canDecimales, CInt(TextBox1.Text), TextBox2.Text))
        End If
        ' The report opens maximized with the group tree hidden.
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

    ''' <summary>
    ''' A right-click on Mostrar chooses the report kind: "2" selects the semester register, and any
    ''' other answer, Cancel included, selects the annual one. The choice is kept for later clicks.
    ''' </summary>
    Private Sub cmdMostrar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdMostrar.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim respuesta As String = InputBox("Ingrese el tipo de reporte" & vbCrLf & "1 Anual" & vbCrLf & "2 Semestral ")

            If respuesta = "2" Then
                Tipo = 1
            Else
                Tipo = 0
            End If
        End If

    End Sub

End Class
