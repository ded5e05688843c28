' Collects a date range plus optional from/to ranges of departments, divisions and employees, then
' passes them to informe.IMPRIMIRSOBRESAGUINALDO and shows the returned data in a maximized report
' window. On load the inputs are reset to the current month, captions are set, and the window
' state and gradient colours are read from an XML file beside the executable; closing writes the
' same keys back. Each input box filters keystrokes against StringCadena, moves focus on Enter or
' the arrow keys, and opens a table lookup on '*'. Generating needs Validaciones to pass before
' ArmarCondicion fills the shared condicion string that infLiquidacion then sends with the report
' request.
Imports System.IO
Imports System.Xml

Partial Public Class RangoReciboSobreAguinaldo
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' SQL filter fragment shared between ArmarCondicion, which rebuilds it, and infLiquidacion,
    ''' which passes it on; every clause it holds begins with "AND ", so the receiving query must
    ''' already have a WHERE to append to. Limpiar empties it.
    ''' </summary>
    Dim condicion As String
    ''' <summary>
    ''' Repaints the gradient and records the colour names.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Refresh forces OnPaintBackground to run again, so the new picker colour shows at once.
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Paints the whole client area with a horizontal gradient that runs from TopLeftColor on the
    ''' left edge to BottomRightColor on the right, instead of calling the base background paint.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim oFondo As Brush

        Try
            ' The brush is sized to the current client rectangle, which is why _Resize must
            ' repaint; a brush cannot be built for a zero-sized area, and that failure falls into
            ' the empty Catch below.
            oFondo = New System.Drawing.Drawing2D.LinearGradientBrush(ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.Horizontal)

            e.Graphics.FillRectangle(oFondo, ClientRectangle)
        Catch
        Finally
            ' oFondo is still Nothing when the brush constructor throws, so disposal runs only
            ' when a brush was actually created.
            If Not (oFondo Is Nothing) Then
                oFondo.Dispose()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Without this repaint, a form that grows would keep the gradient stretched over its old
    ''' width.
    ''' </summary>
    Private Sub _Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Restores the saved window state and both gradient colours; it runs last in _Load, so saved
    ''' values override whatever the designer set.
    ''' </summary>
    Private Sub Configuraciones()
        Dim ensamblado As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim strPath As String = ensamblado.Location
        Dim iDocConfig As System.IO.FileInfo
        Dim DirPath As String = System.IO.Path.GetDirectoryName(strPath)
        iDocConfig = New System.IO.FileInfo(DirPath & "\ElriVo.xml")

        Dim oXMLDoc As New XmlDocument
        Dim X As XmlNode

        oXMLDoc.Load(iDocConfig.FullName)

        ' Reads ElriVo.xml next to the executable, under configuration/Usuario. The keys are the
        ' form Name, Name & "Color1" and Name & "Color2". A missing file or node raises an
        ' exception out of Load.
        For Each X In oXMLDoc("configuration")("Usuario")
            If X.Name = "add" Then
                ' The entry keyed by the form name alone holds the window state: "1" maximizes,
                ' and any other value gives a normal window.
                If X.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If X.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If X.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' The colour is rebuilt from the name that _Closing stored through Color.Name,
                    ' so both methods must keep using the same naming.
                    TopLeftColor.Color = ColorDesdeNombre(X.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If X.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(X.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Decimal places for amounts in the report, set by DecimalMoneda just before each report
    ''' request.
    ''' </summary>
    Dim canDecimales As Integer
    Dim porcentaje As Decimal
    Dim importe As Decimal
    ''' <summary>
    ''' Mirrors Configuraciones: it walks the same configuration/Usuario entries, overwrites the
    ''' values of the three keys for this form, and saves the whole file. It only updates "add"
    ''' entries that already exist, so keys missing from the file are never created here.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim ensamblado As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim strPath As String = ensamblado.Location
        Dim iDocConfig As System.IO.FileInfo
        Dim DirPath As String = System.IO.Path.GetDirectoryName(strPath)
        iDocConfig = New System.IO.FileInfo(DirPath & "\ElriVo.xml")

        Dim oXMLDoc As New XmlDocument
        Dim X As XmlNode
        oXMLDoc.Load(iDocConfig.FullName)

        For Each X In oXMLDoc("configuration")("Usuario")
            If X.Name = "add" Then
                If X.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' A minimized window is stored as "0", the same as a normal one, so it reopens
                    ' normal.
                    If Me.WindowState = FormWindowState.Maximized Then
                        X.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        X.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                ' The pickers' current colours are written by name.
                If X.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    X.Attributes.GetNamedItem("value").Value = TopLeftColor.Color.Name.ToString
                End If
                If X.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    X.Attributes.GetNamedItem("value").Value = BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' Saving rewrites the file in place, including the entries that belong to other forms.
        oXMLDoc.Save(iDocConfig.FullName)
    End Sub
    ''' <summary>
    ''' Attached to the form's KeyPress in Texto, not through Handles, so it only closes the form on
    ''' Escape after Texto has run.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim key As Short = Asc(e.KeyChar)


        If key = System.Windows.Forms.Keys.Escape Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Empties every criterion, label and stored key, then sets the dates back to the current
    ''' month. Employee tags are set to Nothing because Validaciones and ArmarCondicion read those
    ''' tags, not the text.
    ''' </summary>
    Private Sub Limpiar()
        condicion = ""
        Fecha1.ResetText()
        Fecha2.ResetText()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox3.Tag = Nothing
        TextBox4.Tag = Nothing
        TextBox5.Text = ""
        TextBox6.Text = ""
        Label2.Text = ""
        Label4.Text = ""
        Label6.Text = ""
        Label8.Text = ""
        Label11.Text = ""
        Label13.Text = ""
        ' Fecha1 starts on day 1 of the current month.
        Fecha1.Text = "01/" & Now.Month.ToString & "/" & Now.Year.ToString
        ' Fecha2 gets the month's last day from DaysInMonth, so a 30-day month yields day 30 and a
        ' leap-year February yields day 29; the string is then parsed with CDate and shown in the
        ' short date format.
        Fecha2.Text = CDate(DateTime.DaysInMonth(Now.Year, Now.Month) & "/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString

    End Sub
    ''' <summary>
    ''' Sets the captions and tooltips in code, and hooks Escape-to-close onto the form.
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
        Tool1.SetToolTip(cmdGenerar, "Inicia la Generación del Movimiento")
        Tool1.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")
        AddHandler KeyPress, AddressOf Salir
    End Sub
    ''' <summary>
    ''' Order matters: the event wiring comes first, Limpiar fills the defaults, and Configuraciones
    ''' then applies the saved layout on top.
    ''' </summary>
    Private Sub _Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()
    End Sub
    ''' <summary>
    ''' Report variant sent to the report request: 1 when the user answered "2" at the right-click
    ''' prompt, otherwise 0. It keeps its last value until the next right-click.
    ''' </summary>
    Dim tipo As Integer
    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
        ' condicion is built only after validation succeeds, and it is always rebuilt right before
        ' the report runs, so old criteria never carry over.
        If (Validaciones()) Then
            ArmarCondicion()
            infLiquidacion()
        End If
    End Sub
    ''' <summary>
    ''' Right-clicking Generar is the only way to change tipo. Any answer other than "2", including
    ''' an empty or cancelled prompt, sets tipo back to 0.
    ''' </summary>
    Private Sub cmdGenerar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdGenerar.MouseDown
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            Dim dato As String
            dato = InputBox("Ingrese el tipo de reporte" & vbCrLf & "1 De todos los Empleados con IPS" & vbCrLf & "2 De todos los Empleados", "", "", -1, -1)
            If dato = "2" Then
                tipo = 1
            Else
                tipo = 0
            End If
        End If
    End Sub

    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub

    Private Sub Fecha1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If key = System.Windows.Forms.Keys.Enter Then
            Fecha2.Focus()
        End If
        ' Character code 42 is '*', which here shows the date control's own message instead of
        ' opening a lookup.
        If key = 42 Then
            Mensaje(Fecha1.Mensaje)
        End If
    End Sub

    Private Sub Fecha2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If key = System.Windows.Forms.Keys.Enter Then
            TextBox1.Focus()
        End If
        If key = 42 Then
            Mensaje(Fecha2.Mensaje)
        End If
    End Sub

    ''' <summary>
    ''' The focus chain for Enter runs Fecha1, Fecha2, TextBox1, TextBox2, TextBox5, TextBox6,
    ''' TextBox3, TextBox4, and then Generar.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        'Departamento del Empleado

        Dim key As Short = Asc(e.KeyChar)

        ' Any character not found in StringCadena gets key set to 0, which marks the keystroke as
        ' handled at the end, so the box never receives it.
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = System.Windows.Forms.Keys.Enter Then
                TextBox2.Focus()
            End If

            If key = 42 Then
                ' After the lookup, a nonzero Campo_clave_tablas counts as a selection. The box
                ' shows the record's number, keeps its key in Tag, and puts the description in the
                ' label beside it.
                Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox1.Tag = Campo_clave_tablas
                    TextBox1.Text = Campo_numero_tablas
                    Label2.Text = Campo_descripcion_tablas
                End If
                ' Setting key to 0 swallows the '*' so it never appears in the box.
                key = 0
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        'Departamento del Empleado
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = System.Windows.Forms.Keys.Enter Then
                TextBox5.Focus()
            End If

            If key = 42 Then
                ' The same lookup as TextBox1, but the result goes to the upper bound and Label4.
                Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox2.Tag = Campo_clave_tablas
                    TextBox2.Text = Campo_numero_tablas
                    Label4.Text = Campo_descripcion_tablas
                End If
                key = 0
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox5_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        'División del Empleado
        Dim key As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = System.Windows.Forms.Keys.Enter Then
                TextBox6.Focus()
            End If

            If key = 42 Then
                ' This box and TextBox6 search DIVISIONEMPRESA, while TextBox1 and TextBox2 search
                ' DEPARTAMENTOEMPRESA; the dialog titles are the other way round.
                Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox5.Tag = Campo_clave_tablas
                    TextBox5.Text = Campo_numero_tablas
                    Label11.Text = Campo_descripcion_tablas
                End If
                key = 0
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox6_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        'División del Empleado
        Dim key As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = System.Windows.Forms.Keys.Enter Then
                TextBox3.Focus()
            End If

            If key = 42 Then
                ' The same division lookup as TextBox5, with the result going to the upper bound
                ' and Label13.
                Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox6.Tag = Campo_clave_tablas
                    TextBox6.Text = Campo_numero_tablas
                    Label13.Text = Campo_descripcion_tablas
                End If
                key = 0
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox3_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim key As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = System.Windows.Forms.Keys.Enter Then
                TextBox4.Focus()
            End If

            If key = 42 Then
                ' For employees, both Text and Tag receive the key itself rather than a separate
                ' number, and the label shows the trimmed surname and first name joined by a
                ' space.
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox3.Tag = Campo_clave_tablas
                    TextBox3.Text = Campo_clave_tablas
                    ' Val turns the key string into a number for the name lookup; a key that is
                    ' not numeric yields 0.
                    Label6.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                key = 0
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox4_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim key As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = System.Windows.Forms.Keys.Enter Then
                cmdGenerar.Focus()
            End If

            If key = 42 Then
                ' The same employee lookup as TextBox3, with the result going to the upper bound
                ' and Label8.
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox4.Tag = Campo_clave_tablas
                    TextBox4.Text = Campo_clave_tablas
                    Label8.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                key = 0
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The Up and Down arrows walk the same chain as Enter, and wrap around: Up from Fecha1 goes to
    ''' TextBox4, and Down from TextBox4 comes back here.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                TextBox4.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                Fecha2.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                Fecha1.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                Fecha2.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                TextBox1.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                TextBox5.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                TextBox2.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                TextBox6.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                TextBox5.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                TextBox6.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                TextBox4.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                TextBox3.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' When focus leaves a date, its control's message is shown through Mensaje.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje)
    End Sub

    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)
    End Sub

    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        ' descripcion_rango receives the box and its label together with the number column, table
        ' and description column, and its result is shown through Mensaje.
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
        Dim descripcion As Object
        ' The employee description is the APELLIDO and NOMBRE expression, looked up by CODEMPLEADO
        ' against the typed text.
        descripcion = funcion.descripcion_rango(TextBox3, Label6, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo)
        Mensaje(funcion.descripcion_rango(TextBox3, Label6, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
        ' A code typed by hand also sets Tag here through Validar_Tabla, so ArmarCondicion, which
        ' filters employees by Tag, sees typed codes as well as ones picked with '*'.
        TextBox3.Tag = funcion.Validar_Tabla("CODEMPLEADO", "EMPLEADO", "CODEMPLEADO", TextBox3.Text, EmpCodigo)
    End Sub

    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Dim descripcion As Object
        descripcion = funcion.descripcion_rango(TextBox4, Label8, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo)
        Mensaje(funcion.descripcion_rango(TextBox4, Label8, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
        TextBox4.Tag = funcion.Validar_Tabla("CODEMPLEADO", "EMPLEADO", "CODEMPLEADO", TextBox4.Text, EmpCodigo)
    End Sub

    ''' <summary>
    ''' Returns False at the first failed rule, after showing a message and moving focus to the
    ''' field at fault. Both dates are required and must be in order; the range boxes are only
    ''' checked when both bounds are filled.
    ''' </summary>
    Public Function Validaciones() As Boolean
        If Fecha1.FechaCadena = "" Then
            Mensaje("Ingrese una fecha")
            Fecha1.Focus()
            Return False
        Else
            If Fecha2.FechaCadena = "" Then
                Mensaje("Ingrese una fecha")
                Fecha2.Focus()
                Return False
            End If
            ' The check is strict, so equal from and to dates pass.
            If Fecha2.FechaDate < Fecha1.FechaDate Then
                Mensaje("La fecha debe ser mayor")
                Fecha2.Focus()
                Return False

            End If
        End If
        If (TextBox1.Text.Length <> 0) And (TextBox2.Text.Length <> 0) Then
            ' Department numbers are compared as text, character by character, so "2" sorts after
            ' "10".
            If TextBox2.Text < TextBox1.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox2.Focus()
                Return False
            End If
        End If

        If (TextBox5.Text.Length <> 0) And (TextBox6.Text.Length <> 0) Then
            If TextBox6.Text < TextBox5.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox6.Focus()
                Return False
            End If
        End If
        ' Employee bounds are compared by their stored keys, not by text; the check runs only when
        ' both tags are positive, so a cleared or unresolved tag skips it.
        If TextBox3.Tag > 0 And TextBox4.Tag > 0 Then
            If TextBox3.Tag > TextBox4.Tag Then
                Mensaje("El Hasta no puede ser menor al Desde. Favor verifique.")
                TextBox4.Focus()
                Return False
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Each pair of boxes adds either both bounds or whichever single bound is filled, and an empty
    ''' pair adds nothing. For example, TextBox1 "05" with TextBox2 empty adds only AND
    ''' D.NUMDEPARTAMENTO &gt;= '05'.
    ''' </summary>
    Private Sub ArmarCondicion()
        condicion = ""
        If (TextBox1.Text.Length <> 0) And (TextBox2.Text.Length <> 0) Then
            ' Apostrophes in department and division text are doubled before they are placed
            ' inside the quoted literals.
            condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & Replace(TextBox1.Text, "'", "''") & "' " & "AND D.NUMDEPARTAMENTO <= '" & Replace(TextBox2.Text, "'", "''") & "' "
        End If
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length = 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & Replace(TextBox1.Text, "'", "''") & "'"
        End If
        If TextBox1.Text.Length = 0 And TextBox2.Text.Length <> 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO <= '" & Replace(TextBox2.Text, "'", "''") & "' "
        End If
        If (TextBox5.Text.Length <> 0) And (TextBox6.Text.Length <> 0) Then
            condicion = condicion & "AND DI.NUMDIVISION >= '" & Replace(TextBox5.Text, "'", "''") & "' " & "AND DI.NUMDIVISION <= '" & Replace(TextBox6.Text, "'", "''") & "' "
        End If
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length = 0 Then
            condicion = condicion & "AND DI.NUMDIVISION >= '" & Replace(TextBox5.Text, "'", "''") & "'"
        End If
        If TextBox5.Text.Length = 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion & "AND DI.NUMDIVISION <= '" & Replace(TextBox6.Text, "'", "''") & "' "
        End If
        If (TextBox3.Text.Length <> 0) And (TextBox4.Text.Length <> 0) Then
            ' The employee bounds come from Tag, so a filled box whose Tag is Nothing adds an
            ' empty literal.
            condicion = condicion & "AND E.CODEMPLEADO >= '" & TextBox3.Tag & "' " & "AND E.CODEMPLEADO <= '" & TextBox4.Tag & "' "
        End If
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length = 0 Then
            condicion = condicion & "AND E.CODEMPLEADO >= '" & TextBox3.Tag & "'"
        End If
        If TextBox3.Text.Length = 0 And TextBox4.Text.Length <> 0 Then
            condicion = condicion & "AND E.CODEMPLEADO <= '" & TextBox4.Tag & "' "
        End If
    End Sub
    Private Sub DecimalMoneda()
        ' The DECIMALES value for MONEDA1 works as a switch: 0 means whole amounts, and any other
        ' value uses the shared CANDECIMALESIMPORTE setting.
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            Me.canDecimales = 0
        Else
            Me.canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub
    Dim Color1 As String
    Dim Color2 As String
    ''' <summary>
    ''' Sends the dates, many shared concept codes, tipo, canDecimales, condicion, marca and the
    ''' user and branch codes to informe.IMPRIMIRSOBRESAGUINALDO, then shows the result in a new
    ''' viewer window. DecimalMoneda must run before the call, because canDecimales is read from the
    ''' field.
    ''' </summary>
    Private Sub infLiquidacion()
        Dim Fecha As Date
        Fecha = Fecha2.FechaCadena
        Ver = New VerInformes
        Dim marca As Long
        ' marca is 1 when CheckBox4 is ticked, 3 when only CheckBox1 is ticked, and 2 otherwise;
        ' CheckBox4 wins when both are ticked. Every branch builds the same report class, so marca
        ' is the only thing that differs.
        If CheckBox4.Checked = True Then
            marca = 1
            reporte = New Reportes.ImpresionSobreAguinaldo
        ElseIf CheckBox1.Checked = True Then
            marca = 3
            reporte = New Reportes.ImpresionSobreAguinaldo
        Else
            marca = 2
            reporte = New Reportes.ImpresionSobreAguinaldo
        End If

        DecimalMoneda()
        ' MDI.ProgressBar1 is passed along with the data request, and the report receives whatever
        ' data source that call returns.
        reporte.SetDataSource(informe.IMPRIMIRSOBRESAGUINALDO(Fecha1.FechaCadena, Fecha2.FechaCadena, SUELDO, DIASLABORALES, HORASLABORALES, HORASLABORALES, ANTICIPO, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, AGUINALDO, VACACIONES, MENSUAL, DESTAJO, JORNAL, SEMANAL, FAENA, 0, MONEDA2, 30, tipo, SALARIOPROPORCIONAL, PRESTAMOS, IPS, 1, 1, 1, 1, canDecimales, condicion, 1, 1, MUTUAL, TIGO, UNIFORME, ALTERNATIVA, PAGARE, FACU, MEDICO, UsuCodigo, SucCodigo, MDI.ProgressBar1, PREMIO, ADELANTOAGUINALDO, marca, PARACALCULO, AGUINALDOPREMIOS, AGUINALDOHORASEXTRAS, AGUINALDOCOMISIONES))
        ' The group tree is hidden, and the viewer opens maximized.
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

    ''' <summary>
    ''' InitializeComponent must run before any handler touches the controls; all other setup
    ''' happens in _Load.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

End Class
