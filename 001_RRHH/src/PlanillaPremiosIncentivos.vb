''' <summary>
''' Collects the filters for an incentives and bonuses payroll report: a company, ranges of
''' department, division and employee, a date range and a movement date. It then passes them to
''' informe.PLANILLAINCENTIVOPREMIO, and the result is shown in a Crystal report inside a new
''' VerInformes window. On load, AsignarEventos, Limpiar, Texto and Configuraciones run in that
''' order, so the defaults and captions are set before the saved window state and gradient colours
''' are applied. When the form closes, the same XML entries are rewritten. Enter and the Up/Down
''' arrows move focus along a fixed chain of fields, and '*' opens a lookup or shows a date
''' control's message. The condicion field connects the steps: Validaciones runs first, then
''' ArmarCondicion fills condicion, then infLiquidacion reads it.
''' </summary>
Public Class PlanillaPremiosIncentivos
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' SQL fragment built by ArmarCondicion. Limpiar empties it, and infLiquidacion passes it to
    ''' the report query.
    ''' </summary>
    Dim condicion As String
    ''' <summary>
    ''' Colour names that ColorChanged copies from the pickers. _Closing reads the pickers directly,
    ''' not these fields.
    ''' </summary>
    Dim Color1 As String
    Dim Color2 As String
    ''' <summary>
    ''' Set by DecimalMoneda to 0 or CANDECIMALESIMPORTE, depending on the decimals stored for
    ''' MONEDA1.
    ''' </summary>
    Dim canDecimales As Integer
    Dim porcentaje As Decimal
    Dim importe As Decimal
    ''' <summary>
    ''' Set only by a right-click on cmdGenerar: an answer of "2" gives 1, and any other answer
    ''' gives 0.
    ''' </summary>
    Dim tipo As Integer

    ''' <summary>
    ''' Keeps the colour names. _Closing writes the pickers' current colours by name, and
    ''' Configuraciones turns them into colours again with ColorDesdeNombre.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' A colour change affects the whole gradient, so the entire form is repainted rather than
        ' only an invalidated area.
        Me.Refresh()
        Color1 = Me.TopLeftColor.Color.Name.ToString
        Color2 = Me.BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Paints the client area with a diagonal gradient, from TopLeftColor at the top-left corner to
    ''' BottomRightColor at the bottom-right corner.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim l As Drawing.Brush
        ' A client rectangle with zero width or height, as when the form is minimised, makes the
        ' LinearGradientBrush constructor throw. The empty Catch then leaves the background
        ' unpainted instead of failing the paint.
        Try
            l = New  _
                System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, _
                    TopLeftColor.Color, _
                    BottomRightColor.Color, _
                    System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)

            e.Graphics.FillRectangle(l, Me.ClientRectangle)
        Catch
        Finally
            ' The brush is created inside the Try, so it can still be Nothing here if construction
            ' threw. Dispose is called only on a brush that exists.
            If Not l Is Nothing Then l.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The gradient is stretched to the client rectangle, so any size change must repaint
    ''' everything; otherwise bands drawn at the old size would remain.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Restores window state and gradient colours from ElriVo.xml in the assembly's folder. Only
    ''' add elements under configuration/Usuario are read. They are keyed by the form's Name, Name
    ''' &amp; "Color1" and Name &amp; "Color2", so one file can hold entries for many forms. A
    ''' missing file or missing elements raise an exception out of Load.
    ''' </summary>
    Private Sub Configuraciones()
        Dim nodo As System.Xml.XmlNode
        Dim ensamblado As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim Donde As String = ensamblado.Location
        Dim directorio As String = System.IO.Path.GetDirectoryName(Donde)
        Dim ofile As New System.IO.FileInfo(directorio & "\ElriVo.xml")
        Dim xmlDoc As New System.Xml.XmlDocument
        ' With no resolver, loading the file does not fetch external DTDs or entities; only the
        ' local file is read.
        xmlDoc.XmlResolver = Nothing
        xmlDoc.Load(ofile.FullName)

        ' Iterates every child node of configuration/Usuario. Nodes that are not add elements,
        ' such as XML comments, are skipped by the Name test.
        For Each nodo In xmlDoc("configuration")("Usuario")
            'Cargar configuraciones de los controles
            If nodo.Name = "add" Then
                If nodo.Attributes().GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Stored value "1" means maximised; any other value, including "0", gives a
                    ' normal window. For example, an entry whose key is the form's Name with value
                    ' "1" opens the form maximised.
                    If nodo.Attributes().GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                ' The colour entries hold the names written by _Closing, so a name saved there
                ' round-trips through ColorDesdeNombre back to the same picker.
                If nodo.Attributes().GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    Me.TopLeftColor.Color = ColorDesdeNombre(nodo.Attributes().GetNamedItem("value").Value.ToString)
                End If
                If nodo.Attributes().GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(nodo.Attributes().GetNamedItem("value").Value.ToString)
                End If

            End If
        Next
    End Sub
    ''' <summary>
    ''' Mirrors Configuraciones: it reloads the file, overwrites the value attribute of the matching
    ''' add entries, and saves the file in place.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim nodo As System.Xml.XmlNode
        Dim ensamblado As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim Donde As String = ensamblado.Location
        Dim directorio As String = System.IO.Path.GetDirectoryName(Donde)
        Dim ofile As New System.IO.FileInfo(directorio & "\ElriVo.xml")
        Dim xmlDoc As New System.Xml.XmlDocument
        xmlDoc.XmlResolver = Nothing
        xmlDoc.Load(ofile.FullName)
        ' Only entries that already exist are updated, and no add element is created. If the file
        ' has no entries for this form's Name, its state is not persisted.
        For Each nodo In xmlDoc("configuration")("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes().GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Writes "1" for maximised and "0" otherwise. Configuraciones reads these
                    ' values with the same meaning.
                    If Me.WindowState = FormWindowState.Maximized Then
                        nodo.Attributes().GetNamedItem("value").Value = "1"
                    Else
                        nodo.Attributes().GetNamedItem("value").Value = "0"
                    End If
                End If
                If nodo.Attributes().GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    nodo.Attributes().GetNamedItem("value").Value = TopLeftColor.Color.Name.ToString
                End If
                If nodo.Attributes().GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    nodo.Attributes().GetNamedItem("value").Value = BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' Saving rewrites the whole file, including entries that belong to other forms, exactly as
        ' they were loaded.
        xmlDoc.Save(ofile.FullName)
    End Sub

    ''' <summary>
    ''' Attached to the form's KeyPress by Texto. Character 27 is Esc, which closes the form and so
    ''' triggers _Closing.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 27 Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Resets every criterion, the lookup descriptions and condicion. It then defaults the date
    ''' range to the current month.
    ''' </summary>
    Private Sub Limpiar()
        condicion = ""
        Fecha1.ResetText()
        Fecha2.ResetText()
        Fecha3.ResetText()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox6.Text = ""
        TextBox10.Text = ""
        Label2.Text = ""
        Label4.Text = ""
        Label6.Text = ""
        Label8.Text = ""
        Label11.Text = ""
        Label13.Text = ""
        Label22.Text = ""
        ' The day is fixed as "01" but the month is not zero-padded, so a fourth month gives
        ' "01/4/" followed by the year. The text is day/month/year.
        Fecha1.Text = "01/" + Now.Month.ToString + "/" + Now.Year.ToString
        ' DaysInMonth supplies the last day of the current month. For a 30-day month, Fecha2
        ' becomes "30/" followed by the month and year. Fecha3 stays empty until Fecha2 is
        ' validated.
        Fecha2.Text = Date.DaysInMonth(Now.Year, Now.Month).ToString + "/" + Now.Month.ToString + "/" + Now.Year.ToString
    End Sub
    Private Sub Texto()
        Label1.Text = "Desde Departamento "
        Label3.Text = "Hasta Departamento "
        Label5.Text = "Desde Empleado"
        Label7.Text = "Hasta Empleado"
        Label14.Text = "Desde Fecha"
        Label9.Text = "Hasta Fecha"
        Label23.Text = "Fecha Movimiento"
        Label10.Text = "Desde División/Área"
        Label12.Text = "Hasta División/Área"
        Label20.Text = "Empresa"
        cmdGenerar.Text = "&Generar"
        cmdLimpiar.Text = "&Limpiar"
        Tool1.SetToolTip(Me.cmdGenerar, "Inicia la Generación del Movimiento")
        Tool1.SetToolTip(Me.cmdLimpiar, "Limpia los criterios del informe")
        ' Texto runs once from _Load. Calling it again would attach Salir a second time.
        AddHandler KeyPress, AddressOf Salir
    End Sub
    ''' <summary>
    ''' Configuraciones runs last, so if it throws because the settings file or an element is
    ''' missing, the fields are already cleared and labelled.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Me.Texto()
        Configuraciones()
    End Sub

    'PARA FECHA 1
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' 13 is Enter, which moves on to the next date. 42 is '*', which shows the control's own
        ' Mensaje text.
        If KeyAscii = 13 Then
            Me.Fecha2.Focus()
        End If
        If KeyAscii = 42 Then
            Mensaje(Me.Fecha1.Mensaje)
        End If
    End Sub
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            Me.Fecha3.Focus()
        End If
        If KeyAscii = 42 Then
            Mensaje(Me.Fecha2.Mensaje)
        End If
    End Sub
    Private Sub Fecha3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' Fecha3 is the last date, so Enter moves focus to the company box and selects its text so
        ' that typing replaces it.
        If KeyAscii = 13 Then
            Me.TextBox10.Focus()
            Me.TextBox10.Select()
            Me.TextBox10.SelectAll()
        End If
        If KeyAscii = 42 Then
            Mensaje(Me.Fecha3.Mensaje)
        End If
    End Sub
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        ' KeyAscii is set to 0 as a marker that the key must be swallowed. The final If converts
        ' that marker into e.Handled.
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' Any character that InStr cannot find in StringCadena is rejected before it reaches the
        ' box.
        If InStr(StringCadena, Chr(KeyAscii)) = False Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                Me.TextBox1.Focus()
                Me.TextBox1.Select()
                Me.TextBox1.SelectAll()
            End If
            If KeyAscii = 42 Then
                ' The '*' lookup searches the EMPRESA table. When it leaves a nonzero
                ' Campo_clave_tablas, the key goes to Tag, the number to Text and the description
                ' to Label22.
                Buscar_Tabla("EMPRESA", "DESEMPRESA", "CODEMPRESA", "NUMEMPRESA", "Buscar  Empresa", _
                             "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    Me.TextBox10.Tag = Campo_clave_tablas
                    Me.TextBox10.Text = Campo_numero_tablas
                    Me.Label22.Text = Campo_descripcion_tablas
                End If
                ' The '*' that triggered the lookup is swallowed, so it never appears in the box
                ' whether or not a record was chosen.
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same pattern as TextBox10: filtered input, Enter moves to the next box, and '*' opens a
    ''' lookup. Here the lookup is on DEPARTAMENTOEMPRESA, and the "from" department description
    ''' goes to Label2.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = False Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                Me.TextBox2.Focus()
                Me.TextBox2.Select()
                Me.TextBox2.SelectAll()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa", _
                             "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    Me.TextBox1.Tag = Campo_clave_tablas
                    Me.TextBox1.Text = Campo_numero_tablas
                    Me.Label2.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' "To" department box. Enter moves to TextBox5, which follows the department pair in the focus
    ''' chain.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = False Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                Me.TextBox5.Focus()
                Me.TextBox5.Select()
                Me.TextBox5.SelectAll()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa", _
                             "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    Me.TextBox2.Tag = Campo_clave_tablas
                    Me.TextBox2.Text = Campo_numero_tablas
                    Me.Label4.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' "From" division box. The lookup reads DIVISIONEMPRESA and writes the description to Label11.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = False Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                Me.TextBox6.Focus()
                Me.TextBox6.Select()
                Me.TextBox6.SelectAll()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa", _
                             "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    Me.TextBox5.Tag = Campo_clave_tablas
                    Me.TextBox5.Text = Campo_numero_tablas
                    Me.Label11.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' "To" division box. Enter moves to TextBox3, which starts the employee range.
    ''' </summary>
    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = False Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                Me.TextBox3.Focus()
                Me.TextBox3.Select()
                Me.TextBox3.SelectAll()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa", _
                             "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    Me.TextBox6.Tag = Campo_clave_tablas
                    Me.TextBox6.Text = Campo_numero_tablas
                    Me.Label13.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = False Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                Me.TextBox4.Focus()
                Me.TextBox4.Select()
                Me.TextBox4.SelectAll()
            End If
            If KeyAscii = 42 Then
                ' The employee search also passes NOMBRE, DOCUMENTOIDENTIDAD and NUMEROIPS with
                ' captions, which gives the search more columns than the other lookups.
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "CODEMPLEADO", "Buscar Empleado", _
                             "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    Me.TextBox3.Tag = Campo_clave_tablas
                    Me.TextBox3.Text = Campo_numero_tablas
                    ' The label is fetched again by key instead of taken from
                    ' Campo_descripcion_tablas. The description is built as trimmed APELLIDO, a
                    ' space and trimmed NOMBRE, and is filtered by EmpCodigo.
                    Me.Label6.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", CStr(Val(Campo_clave_tablas)), EmpCodigo)
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = False Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                ' TextBox4 ends the Enter chain, so focus moves to the Generar button and a
                ' further Enter can press it.
                Me.cmdGenerar.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "CODEMPLEADO", "Buscar Empleado", _
                             "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    Me.TextBox4.Tag = Campo_clave_tablas
                    Me.TextBox4.Text = Campo_numero_tablas
                    Me.Label8.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", CStr(Val(Campo_clave_tablas)), EmpCodigo)
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' KeyCode 38 is Up and 40 is Down. Up from the first date wraps to TextBox4, the last box, so
    ''' the arrows cycle through the fields.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case 38
                Me.TextBox4.Focus()
                e.Handled = True
            Case 40
                Me.Fecha2.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case e.KeyCode
            Case 38
                Me.Fecha1.Focus()
                e.Handled = True
            Case 40
                Me.Fecha3.Focus()
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Unlike Fecha1 and Fecha2, this handler also selects the target's text, matching the Enter
    ''' behaviour of Fecha3.
    ''' </summary>
    Private Sub Fecha3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha3.KeyDown
        Select Case e.KeyCode
            Case 38
                Me.Fecha2.Focus()
                Me.Fecha2.Select()
                Me.Fecha2.SelectAll()
                e.Handled = True
            Case 40
                Me.TextBox10.Focus()
                Me.TextBox10.Select()
                Me.TextBox10.SelectAll()
                e.Handled = True
        End Select
    End Sub
    Private Sub Texbox10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown
        Select Case e.KeyCode
            Case 38
                Me.Fecha3.Focus()
                e.Handled = True
            Case 40
                Me.TextBox1.Focus()
                Me.TextBox1.Select()
                Me.TextBox1.SelectAll()
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' There is no Handles clause, so this routine runs only if it is attached to a control's
    ''' KeyDown at run time.
    ''' </summary>
    Private Sub TextBox9_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case 38
                Me.TextBox10.Focus()
                Me.TextBox10.Select()
                Me.TextBox10.SelectAll()
                e.Handled = True
            Case 40
                Me.TextBox1.Focus()
                Me.TextBox1.Select()
                Me.TextBox1.SelectAll()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case 38
                Me.TextBox10.Focus()
                Me.TextBox10.Select()
                Me.TextBox10.SelectAll()
                e.Handled = True
            Case 40
                Me.TextBox2.Focus()
                Me.TextBox2.Select()
                Me.TextBox2.SelectAll()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case 38
                Me.TextBox1.Focus()
                Me.TextBox1.Select()
                Me.TextBox1.SelectAll()
                e.Handled = True
            Case 40
                Me.TextBox5.Focus()
                Me.TextBox5.Select()
                Me.TextBox5.SelectAll()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case 38
                Me.TextBox2.Focus()
                Me.TextBox2.Select()
                Me.TextBox2.SelectAll()
                e.Handled = True
            Case 40
                Me.TextBox6.Focus()
                Me.TextBox6.Select()
                Me.TextBox6.SelectAll()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case 38
                Me.TextBox5.Focus()
                Me.TextBox5.Select()
                Me.TextBox5.SelectAll()
                e.Handled = True
            Case 40
                Me.TextBox3.Focus()
                Me.TextBox3.Select()
                Me.TextBox3.SelectAll()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case 38
                Me.TextBox6.Focus()
                Me.TextBox6.Select()
                Me.TextBox6.SelectAll()
                e.Handled = True
            Case 40
                Me.TextBox4.Focus()
                Me.TextBox4.Select()
                Me.TextBox4.SelectAll()
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Down from the last employee box wraps to Fecha1, which closes the arrow-key cycle that
    ''' Fecha1_KeyDown opens with Up.
    ''' </summary>
    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case 38
                Me.TextBox3.Focus()
                Me.TextBox3.Select()
                Me.TextBox3.SelectAll()
                e.Handled = True
            Case 40
                Me.Fecha1.Focus()
                Me.Fecha1.Select()
                Me.Fecha1.SelectAll()
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Whatever Fecha1.Mensaje holds after validation is shown through Mensaje.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje)
    End Sub
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)
        ' Leaving Fecha2 always copies its text into Fecha3, so the movement date defaults to the
        ' end date and any earlier Fecha3 entry is overwritten.
        Me.Fecha3.Text = Me.Fecha2.Text
    End Sub
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        ' Hands the box, its description label, the column, the table and the description
        ' expression to funcion.descripcion_rango for company EmpCodigo, and shows whatever text
        ' comes back.
        Mensaje(funcion.descripcion_rango(Me.TextBox1, Me.Label2, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo))
    End Sub
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Mensaje(funcion.descripcion_rango(Me.TextBox2, Me.Label4, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo))
    End Sub
    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        Mensaje(funcion.descripcion_rango(Me.TextBox5, Me.Label11, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo))
    End Sub
    Private Sub TextBox6_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.Validated
        Mensaje(funcion.descripcion_rango(Me.TextBox6, Me.Label13, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo))
    End Sub
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        ' For employees, the description expression joins APELLIDO and NOMBRE with a space.
        Mensaje(funcion.descripcion_rango(Me.TextBox3, Me.Label6, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Mensaje(funcion.descripcion_rango(Me.TextBox4, Me.Label8, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub
    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        Mensaje(funcion.descripcion_rango(Me.TextBox10, Me.Label22, "CODEMPRESA", "EMPRESA", "DESEMPRESA", EmpCodigo))
    End Sub
    ''' <summary>
    ''' Checks run in a fixed order and stop at the first failure, which is reported and given
    ''' focus. The order is: the three dates must be present, the end date must not precede the
    ''' start date, then each filled range pair is checked.
    ''' </summary>
    Public Function Validaciones() As Boolean
        If Me.Fecha1.FechaCadena = "" Then
            Mensaje("Ingrese una fecha")
            Me.Fecha1.Focus()
            Return False
        ElseIf Me.Fecha2.FechaCadena = "" Then
            Mensaje("Ingrese una fecha")
            Me.Fecha2.Focus()
            Return False
        ElseIf Me.Fecha3.FechaCadena = "" Then
            Mensaje("Ingrese La Fecha del Movimiento para el Recibo")
            Me.Fecha3.Focus()
            Return False
        ElseIf Me.Fecha2.FechaDate < Me.Fecha1.FechaDate Then
            Mensaje("La fecha debe ser mayor")
            Me.Fecha2.Focus()
            Return False
        Else
            ' A range is checked only when both ends are filled; a single end passes. The
            ' comparison is on text, so "10" is less than "9". For example, from "9" to "10" is
            ' rejected.
            If Me.TextBox1.Text.Length <> 0 And Me.TextBox2.Text.Length <> 0 Then
                If Me.TextBox2.Text < Me.TextBox1.Text Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                    Me.TextBox2.Focus()
                    Return False
                End If
            End If
            If Me.TextBox5.Text.Length <> 0 And Me.TextBox6.Text.Length <> 0 Then
                If Me.TextBox6.Text < Me.TextBox5.Text Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                    Me.TextBox6.Focus()
                    Return False
                End If
            End If
            If Me.TextBox3.Text.Length <> 0 And Me.TextBox4.Text.Length <> 0 Then
                If Me.TextBox4.Text < Me.TextBox3.Text Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                    Me.TextBox4.Focus()
                    Return False
                End If
            End If
            Return True
        End If
    End Function
    ''' <summary>
    ''' Doubles each single quote so the value stays inside a quoted SQL literal: a value of O'Neil
    ''' becomes O''Neil.
    ''' </summary>
    Private Function Comillas(ByVal valor As String) As String
        Return Replace(valor, "'", "''")
    End Function
    ''' <summary>
    ''' Every clause starts with AND, so condicion is either empty or begins with AND, and can only
    ''' be appended to a condition that already exists. The company box has one clause. Each range
    ''' gives both bounds, only a lower or only an upper bound, depending on which of its boxes is
    ''' filled. For example, department "3" to "7" adds "AND D.NUMDEPARTAMENTO &gt;= '3' AND
    ''' D.NUMDEPARTAMENTO &lt;= '7' ".
    ''' </summary>
    Private Sub ArmarCondicion()
        condicion = ""
        If Me.TextBox10.Text.Length <> 0 Then
            condicion = condicion + "AND  E.CODEMPRESA= '" + Comillas(Me.TextBox10.Text) + "'"
        End If
        If Me.TextBox1.Text.Length <> 0 And Me.TextBox2.Text.Length <> 0 Then
            Me.condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & Comillas(Me.TextBox1.Text) & "' AND D.NUMDEPARTAMENTO <= '" & Comillas(Me.TextBox2.Text) & "' "
        End If
        If Me.TextBox1.Text.Length <> 0 And Me.TextBox2.Text.Length = 0 Then
            condicion = condicion + "AND D.NUMDEPARTAMENTO >= '" + Comillas(Me.TextBox1.Text) + "'"
        End If
        If Me.TextBox1.Text.Length = 0 And Me.TextBox2.Text.Length <> 0 Then
            condicion = condicion + "AND D.NUMDEPARTAMENTO <= '" + Comillas(Me.TextBox2.Text) + "' "
        End If
        If Me.TextBox5.Text.Length <> 0 And Me.TextBox6.Text.Length <> 0 Then
            Me.condicion = condicion & "AND DI.NUMDIVISION >= '" & Comillas(Me.TextBox5.Text) & "' AND DI.NUMDIVISION <= '" & Comillas(Me.TextBox6.Text) & "' "
        End If
        If Me.TextBox5.Text.Length <> 0 And Me.TextBox6.Text.Length = 0 Then
            condicion = condicion + "AND DI.NUMDIVISION >= '" + Comillas(Me.TextBox5.Text) + "'"
        End If
        If Me.TextBox5.Text.Length = 0 And Me.TextBox6.Text.Length <> 0 Then
            condicion = condicion + "AND DI.NUMDIVISION <= '" + Comillas(Me.TextBox6.Text) + "' "
        End If
        ' The employee range filters on E.NUMEMPLEADO.
        If Me.TextBox3.Text.Length <> 0 And Me.TextBox4.Text.Length <> 0 Then
            Me.condicion = condicion & "AND E.NUMEMPLEADO >= '" & Comillas(Me.TextBox3.Text) & "' AND E.NUMEMPLEADO <= '" & Comillas(Me.TextBox4.Text) & "' "
        End If
        If Me.TextBox3.Text.Length <> 0 And Me.TextBox4.Text.Length = 0 Then
            condicion = condicion + "AND E.NUMEMPLEADO >= '" + Comillas(Me.TextBox3.Text) + "'"
        End If
        If Me.TextBox3.Text.Length = 0 And Me.TextBox4.Text.Length <> 0 Then
            condicion = condicion + "AND E.NUMEMPLEADO <= '" + Comillas(Me.TextBox4.Text) + "' "
        End If
    End Sub
    Private Sub DecimalMoneda()
		' The result of the DECIMALES lookup for MONEDA1 is compared with 0. A zero result gives
		' no decimals; any other result uses CANDECIMALESIMPORTE.
		If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
			Me.canDecimales = 0
		Else
			Me.canDecimales = CANDECIMALESIMPORTE
		End If
	End Sub
    ''' <summary>
    ''' Builds a new viewer and report on each call, so every Generar opens a separate window. The
    ''' report data comes from the dates, the raw range texts, condicion and EmpCodigo together, so
    ''' ArmarCondicion must have run first.
    ''' </summary>
    Private Sub infLiquidacion()
        Dim fechaHasta As Date
        fechaHasta = Me.Fecha2.FechaCadena
        Me.DecimalMoneda()
        ver = New VerInformes
        reporte = New Reportes.PlanillaIncentivosPremios
        reporte.SetDataSource(informe.PLANILLAINCENTIVOPREMIO(Me.Fecha1.FechaCadena, Me.Fecha2.FechaCadena, Me.TextBox1.Text, Me.TextBox2.Text, Me.TextBox5.Text, Me.TextBox6.Text, Me.TextBox3.Text, Me.TextBox4.Text, Me.condicion, EmpCodigo))
        ' The group tree is hidden, and the viewer opens maximised with Show, which does not block
        ' this form.
        ver.MyCrystalReportViewer1.DisplayGroupTree = False
        ver.MyCrystalReportViewer1.ReportSource = reporte
        ver.WindowState = FormWindowState.Maximized
        ver.Show()
    End Sub
    ''' <summary>
    ''' Validation must pass before condicion is rebuilt and the report is requested. On failure,
    ''' nothing is built, and focus stays on the field that failed.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
        If Me.Validaciones() Then
            Me.ArmarCondicion()
            Me.infLiquidacion()
        End If
    End Sub
    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Me.Limpiar()
    End Sub
    Private Sub cmdGenerar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdGenerar.MouseDown
        If e.Button = MouseButtons.Right Then
            ' A right-click only sets tipo and does not generate the report. An answer of "2"
            ' gives tipo 1; "1", any other text or a cancelled prompt (empty text) gives 0.
            Dim respuesta As String = InputBox("Ingrese el tipo de reporte" & vbCrLf & "1 Recibo, De todos los Empleados con IPS" & vbCrLf & "2 Recibo, De todos los Empleados")
            If respuesta = "2" Then
                Me.tipo = 1
            Else
                Me.tipo = 0
            End If
        End If
    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub

    Private Sub TextBox4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged

    End Sub

    Private Sub TextBox10_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged

    End Sub

    Private Sub Fecha2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha2.TextChanged

    End Sub

    Private Sub Fecha3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha3.TextChanged

    End Sub

End Class
