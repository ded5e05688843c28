''' <summary>
''' Runs a commission-sheet report over a date range, with optional from/to bounds on four fields:
''' sucursal, departamento, división and empleado. On load, the form wires its controls, fills
''' default dates and captions, then restores window state and gradient colours from ElriVo.xml, and
''' writes them back there on closing. Each bound box filters keystrokes and opens a lookup on '*'.
''' Enter and the arrow keys move focus along one fixed chain. Generating goes through Validaciones,
''' then ArmarCondicion (which fills condicion), then InfPlanillaComisiones, which hands condicion,
''' tipo and canDecimales to the report's data source and shows the result in a new viewer.
''' </summary>
Public Class RangoComisiones
    ''' <summary>
    ''' SQL filter text built by ArmarCondicion and read only by InfPlanillaComisiones. Limpiar
    ''' empties it, and ArmarCondicion rebuilds it from scratch on every Generate.
    ''' </summary>
    Dim condicion As String
    ''' <summary>
    ''' Colour names as last seen by ColorChanged. _Closing writes the pickers' current colours
    ''' back to the settings file under this form's name.
    ''' </summary>
    Dim Color1, Color2 As String
    ''' <summary>
    ''' Number of decimals passed to the report, set by DecimalMoneda just before each report is
    ''' built.
    ''' </summary>
    Dim canDecimales As Integer
    Dim porcentaje, importe As Decimal
    ''' <summary>
    ''' Report type chosen by right-clicking the Generate button: 1 after the user enters "2",
    ''' otherwise 0. It starts at 0 and keeps its value across Generates and Limpiar calls until the
    ''' next right-click.
    ''' </summary>
    Dim tipo As Integer
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        Me.Refresh() 'Refresca el objeto pues desaparece el degrade

        'Guarda el dato del color del degrade
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Replaces the default background with a diagonal gradient from TopLeftColor to
    ''' BottomRightColor over the whole client area. The base method is not called, so nothing else
    ''' paints underneath.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim m_brush As Brush = Nothing

        Try
            ' LinearGradientBrush throws for a rectangle of zero width or height, as when the form
            ' is minimised. The empty Catch lets that paint pass without an error, and Finally
            ' still disposes any brush that was created.
            m_brush = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(m_brush, Me.ClientRectangle)
        Catch
        Finally
            If Not m_brush Is Nothing Then
                m_brush.Dispose()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' The gradient is sized to ClientRectangle, so a resize must repaint the whole form, not just
    ''' the newly exposed strip.
    ''' </summary>
    Private Sub _Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Reads ElriVo.xml next to the executable. Under configuration/Usuario, the "add" entry keyed
    ''' by the form name holds the window state ("1" means maximized), and the keys form name +
    ''' "Color1"/"Color2" hold colour names. Every "add" element needs both a key and a value
    ''' attribute, and a missing file makes Load throw.
    ''' </summary>
    Private Sub Configuraciones()
        Dim Ruta As New IO.FileInfo(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\ElriVo.xml")
        Dim elemento As Xml.XmlNode
        Dim Documento As New Xml.XmlDocument
        Documento.Load(Ruta.FullName)

        '-- Recorro todos los elementos "entradas" hijos del padre "configuration/Usuario"
        For Each elemento In Documento("configuration")("Usuario")
            If elemento.Name = "add" Then
                If elemento.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    '-- Para cada caso realizo la siguiente manipulación del elemento
                    If elemento.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If elemento.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    ' ColorDesdeNombre is the counterpart of Color.Name in _Closing, so the
                    ' saved and loaded forms must stay in step.
                    TopLeftColor.Color = ColorDesdeNombre(elemento.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If elemento.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(elemento.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If


        Next
    End Sub
    ''' <summary>
    ''' Loads the file again instead of reusing Configuraciones' document, and only rewrites values
    ''' of "add" entries that already exist. A key missing from the file is never created, so that
    ''' setting is not saved.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Dim Ruta As New IO.FileInfo(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\ElriVo.xml")
        Dim elemento As Xml.XmlNode
        Dim Documento As New Xml.XmlDocument
        Documento.Load(Ruta.FullName)

        '-- Recorro todos los elementos "entradas" hijos del padre "configuration/Usuario"
        For Each elemento In Documento("configuration")("Usuario")
            If elemento.Name = "add" Then

                If elemento.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    '-- Para cada caso realizo la siguiente manipulación del elemento valor 
                    If Me.WindowState = FormWindowState.Maximized Then
                        elemento.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        elemento.Attributes.GetNamedItem("value").Value = "0"
                    End If

                End If
                If elemento.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    elemento.Attributes.GetNamedItem("value").Value = TopLeftColor.Color.Name.ToString
                End If
                If elemento.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    elemento.Attributes.GetNamedItem("value").Value = BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' Save rewrites the whole file, and entries for other forms are kept as they were loaded.
        Documento.Save(Ruta.FullName)
    End Sub
    ''' <summary>
    ''' Attached to the form's KeyPress in Texto rather than through Handles. Character 27 is
    ''' Escape, which closes the form and so runs _Closing.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 27 Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Resets every bound box and its description label, and empties condicion. Tag values left by
    ''' earlier lookups are not cleared. tipo and CheckBox1 are also left as they are.
    ''' </summary>
    Private Sub Limpiar()
        condicion = ""
        Fecha1.ResetText()
        Fecha2.ResetText()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox6.Text = ""
        TextBox7.Text = ""
        TextBox8.Text = ""
        Label2.Text = ""
        Label4.Text = ""
        Label6.Text = ""
        Label8.Text = ""
        Label11.Text = ""
        Label13.Text = ""
        Label17.Text = ""
        Label18.Text = ""

        ' First day of the current month, built as day/month/year text with no zero padding on the
        ' month.
        Fecha1.Text = "01" & "/" & Now.Month.ToString & "/" & Now.Year.ToString

        ' Last day of the current month: DaysInMonth gives, for example, 30 for a 30-day month, so
        ' the text is "30/<month>/<year>". CDate parses that text with the current culture, and
        ' ToShortDateString formats it back with the same culture.
        Fecha2.Text = CDate(System.DateTime.DaysInMonth(Now.Year, Now.Month) & "/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString
    End Sub
    ''' <summary>
    ''' Sets captions and tooltips in code. The "&amp;" in the button texts makes G and L their Alt
    ''' shortcuts.
    ''' </summary>
    Private Sub Texto()
        Label16.Text = "Desde Sucursal"
        Label15.Text = "Hasta Sucursal"
        Label1.Text = "Desde Departamento"
        Label3.Text = "Hasta Departamento"
        Label5.Text = "Desde Empleado"
        Label7.Text = "Hasta Empleado"
        Label14.Text = "Desde Fecha"
        Label9.Text = "Hasta Fecha"
        Label10.Text = "Desde División"
        Label12.Text = "Hasta División"
        cmdMostrar.Text = "&Generar"
        cmdLimpiar.Text = "&Limpiar"
        Tool.SetToolTip(cmdMostrar, "Muestra el Informe")
        Tool.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")
        ' Each call adds another Salir handler, so Texto must run only once per load, or Escape
        ' would call Close more than once.
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub
    ''' <summary>
    ''' Configuraciones runs last, so the saved window state and colours override the designer
    ''' values and whatever Limpiar or Texto set.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call AsignarEventos(Me)
        Call Limpiar()
        Call Texto()
        Call Configuraciones()
    End Sub
    ''' <summary>
    ''' Nothing is built unless Validaciones passes, and ArmarCondicion must run before
    ''' InfPlanillaComisiones because the report reads condicion.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMostrar.Click

        If Validaciones() Then
            ArmarCondicion()
            InfPlanillaComisiones()
        End If
    End Sub
    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub

    ''' <summary>
    ''' 13 is Enter and moves on to Fecha2. 42 is '*' and shows the date control's own Mensaje text.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then Fecha2.Focus()
        If KeyAscii = 42 Then Mensaje(Fecha1.Mensaje)
    End Sub
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then TextBox8.Focus()
        If KeyAscii = 42 Then Mensaje(Fecha2.Mensaje)
    End Sub
    ''' <summary>
    ''' Pattern shared by all eight bound boxes: characters not in StringCadena are swallowed.
    ''' Because that check comes first, Enter and '*' act only if StringCadena contains them. Enter
    ''' advances focus, and '*' opens the Sucursal lookup.
    ''' </summary>
    Private Sub TextBox8_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox8.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then TextBox7.Focus()
            If KeyAscii = 42 Then
                Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa", _
                "", "", "", "", "", _
                "", "", "", "", "", _
                "", "")
                ' A key of zero leaves the box and label unchanged. Otherwise the Tag gets the
                ' key, the Text gets the visible number, and the paired label gets the
                ' description. Campo_clave_tablas must hold numeric text for CDbl.
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox8.Tag = Campo_clave_tablas
                    TextBox8.Text = Campo_numero_tablas
                    Label18.Text = Campo_descripcion_tablas
                End If
                ' Zeroing KeyAscii only marks the key for e.Handled below, so the '*' itself is
                ' never typed into the box.
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same as TextBox8 but fills Label17. TextBox7 is the upper Sucursal bound, and Enter moves to
    ''' TextBox1.
    ''' </summary>
    Private Sub TextBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then TextBox1.Focus()
            If KeyAscii = 42 Then
                Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa", _
                "", "", "", "", "", _
                "", "", "", "", "", _
                "", "")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox7.Tag = Campo_clave_tablas
                    TextBox7.Text = Campo_numero_tablas
                    Label17.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Lower Departamento bound, paired with Label2.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then TextBox2.Focus()
            If KeyAscii = 42 Then
                Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa", _
                "", "", "", "", "", _
                "", "", "", "", "", _
                "", "")
                If CDbl(Campo_clave_tablas) <> 0 Then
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
    ''' Upper Departamento bound, paired with Label4. Enter jumps to TextBox5, not TextBox3,
    ''' following the report's field order.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then TextBox5.Focus()
            If KeyAscii = 42 Then
                Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa", _
                "", "", "", "", "", _
                "", "", "", "", "", _
                "", "")
                If CDbl(Campo_clave_tablas) <> 0 Then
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
    ''' Lower División bound, paired with Label11.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then TextBox6.Focus()
            If KeyAscii = 42 Then
                Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa", _
                "", "", "", "", "", _
                "", "", "", "", "", _
                "", "")
                If CDbl(Campo_clave_tablas) <> 0 Then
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
    ''' Upper División bound, paired with Label13. Enter moves to the employee boxes.
    ''' </summary>
    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then TextBox3.Focus()
            If KeyAscii = 42 Then
                Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa", _
                "", "", "", "", "", _
                "", "", "", "", "", _
                "", "")
                If CDbl(Campo_clave_tablas) <> 0 Then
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
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then TextBox4.Focus()
            If KeyAscii = 42 Then
                ' The employee lookup also offers NOMBRE, DOCUMENTOIDENTIDAD and NUMEROIPS columns
                ' with their captions. The other lookups pass only empty extras.
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", _
                "", "", "", "NOMBRE", "Nombre", _
                "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", _
                "", "", "")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox3.Tag = Campo_clave_tablas
                    ' Unlike the other lookups, the box receives the key (CODEMPLEADO), not a
                    ' number. TextBox3_Validated, Validaciones and ArmarCondicion all treat the
                    ' employee bounds as CODEMPLEADO.
                    TextBox3.Text = Campo_clave_tablas
                    ' The description is looked up again as trimmed surname, a space, then name.
                    ' Val turns the key text into a number first, so " 12" is queried as "12".
                    Label6.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", CStr(Val(Campo_clave_tablas)), EmpCodigo)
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
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            ' Last box in the Enter chain, so focus goes to the Generate button.
            If KeyAscii = 13 Then cmdMostrar.Focus()
            If KeyAscii = 42 Then
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", _
                "", "", "", "NOMBRE", "Nombre", _
                "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", _
                "", "", "")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox4.Tag = Campo_clave_tablas
                    TextBox4.Text = Campo_clave_tablas
                    Label8.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", CStr(Val(Campo_clave_tablas)), EmpCodigo)
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Up and Down walk the same order as Enter, but in a ring: Up from Fecha1 wraps to TextBox4,
    ''' and Down from TextBox4 wraps to Fecha1. Setting Handled stops the control from also treating
    ''' the arrow itself.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus()
                e.Handled() = True
            Case Keys.Down
                Fecha2.Focus()
                e.Handled() = True
        End Select
    End Sub
    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha1.Focus()
                e.Handled() = True
            Case Keys.Down
                TextBox8.Focus()
                e.Handled() = True
        End Select
    End Sub
    Private Sub TextBox8_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox8.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha2.Focus()
                e.Handled() = True
            Case Keys.Down
                TextBox7.Focus()
                e.Handled() = True
        End Select
    End Sub
    Private Sub TextBox7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox7.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox8.Focus()
                e.Handled() = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled() = True
        End Select
    End Sub
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox7.Focus()
                e.Handled() = True
            Case Keys.Down
                TextBox2.Focus()
                e.Handled() = True
        End Select
    End Sub
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()
                e.Handled() = True
            Case Keys.Down
                TextBox5.Focus()
                e.Handled() = True
        End Select
    End Sub

    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
                e.Handled() = True
            Case Keys.Down
                TextBox6.Focus()
                e.Handled() = True
        End Select
    End Sub
    Private Sub TextBox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox5.Focus()
                e.Handled() = True
            Case Keys.Down
                TextBox3.Focus()
                e.Handled() = True
        End Select
    End Sub
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox6.Focus()
                e.Handled() = True
            Case Keys.Down
                TextBox4.Focus()
                e.Handled() = True
        End Select
    End Sub
    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
                e.Handled() = True
            Case Keys.Down
                ' Wraps the arrow ring back to the top.
                Fecha1.Focus()
                e.Handled() = True
        End Select
    End Sub
    ''' <summary>
    ''' After the date control validates, shows whatever message it exposes through Mensaje.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje)
    End Sub
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)
    End Sub
    ''' <summary>
    ''' On leaving a bound box, descripcion_rango gets the box, its description label, the column to
    ''' match the typed text against, the table, and the description expression. Its return is shown
    ''' through Mensaje. The box-label pairs must match those used by the '*' lookups.
    ''' </summary>
    Private Sub TextBox8_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox8.Validated
        Mensaje(funcion.descripcion_rango(TextBox8, Label18, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
    End Sub
    Private Sub TextBox7_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox7.Validated
        Mensaje(funcion.descripcion_rango(TextBox7, Label17, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
    End Sub
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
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
        ' Employee boxes are matched on CODEMPLEADO, consistent with the lookup that writes the
        ' key into Text. The description expression here is not trimmed, unlike the one built in
        ' the lookup.
        Mensaje(funcion.descripcion_rango(TextBox3, Label6, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Mensaje(funcion.descripcion_rango(TextBox4, Label8, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub
    ''' <summary>
    ''' Returns False at the first failing check, after showing a message and focusing the control
    ''' to fix. Empty range boxes are never an error, because bounds are optional.
    ''' </summary>
    Function Validaciones() As Boolean
        If Fecha1.FechaCadena = "" Then
            Mensaje("Ingrese una fecha")
            Fecha1.Focus()
            Return False
        ElseIf Fecha2.FechaCadena = "" Then
            Mensaje("Ingrese una fecha")
            Fecha2.Focus()
            Return False
        ElseIf (Fecha2.FechaDate < Fecha1.FechaDate) Then
            Mensaje("La fecha debe ser mayor")
            Fecha2.Focus()
            Return False
        Else
            ' A pair is checked only when both sides are filled.
            If (TextBox8.Text.Length <> 0) And (TextBox7.Text.Length <> 0) Then
                ' Sucursal, departamento and división bounds are compared as text, character by
                ' character. From "9" To "10" is rejected because "1" sorts before "9".
                If TextBox7.Text < TextBox8.Text Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                    TextBox7.Focus()
                    Return False
                End If
            End If
            If (TextBox1.Text.Length <> 0) And (TextBox2.Text.Length <> 0) Then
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
            If (TextBox3.Text.Length <> 0) And (TextBox4.Text.Length <> 0) Then
                ' Employee bounds go through Val, so they compare as numbers: 9 to 10 passes, and
                ' non-numeric text counts as 0.
                If Val(TextBox4.Text) < Val(TextBox3.Text) Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                    TextBox4.Focus()
                    Return False
                End If
            End If
            Return True
        End If
    End Function
    ''' <summary>
    ''' Each of the four fields adds at most one clause: both bounds give a &gt;= and &lt;= pair,
    ''' one bound gives a single comparison, and none adds nothing. With every box empty, condicion
    ''' stays "". Every clause starts with AND, so condicion is never a WHERE clause by itself.
    ''' </summary>
    Private Sub ArmarCondicion()
        condicion = ""
        If (TextBox8.Text.Length <> 0) And (TextBox7.Text.Length <> 0) Then
            ' Doubling single quotes keeps typed text inside the SQL string literal: A'1 becomes
            ' 'A''1'. All bounds, including employee codes, are compared as quoted strings.
            condicion = condicion & "AND SS.NUMSUCURSAL >= '" & TextBox8.Text.Replace("'", "''") & "' AND SS.NUMSUCURSAL <= '" & TextBox7.Text.Replace("'", "''") & "' "
        End If
        If (TextBox8.Text.Length <> 0) And (TextBox7.Text.Length = 0) Then
            ' With only the lower Sucursal bound "2", this adds "AND SS.NUMSUCURSAL >= '2'".
            condicion = condicion & "AND SS.NUMSUCURSAL >= '" & TextBox8.Text.Replace("'", "''") & "'"
        End If
        If (TextBox8.Text.Length = 0) And (TextBox7.Text.Length <> 0) Then
            condicion = condicion & "AND SS.NUMSUCURSAL <= '" & TextBox7.Text.Replace("'", "''") & "' "
        End If
        If (TextBox1.Text.Length <> 0) And (TextBox2.Text.Length <> 0) Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & TextBox1.Text.Replace("'", "''") & "' AND D.NUMDEPARTAMENTO <= '" & TextBox2.Text.Replace("'", "''") & "' "
        End If
        If (TextBox1.Text.Length <> 0) And (TextBox2.Text.Length = 0) Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & TextBox1.Text.Replace("'", "''") & "'"
        End If
        If (TextBox1.Text.Length = 0) And (TextBox2.Text.Length <> 0) Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO <= '" & TextBox2.Text.Replace("'", "''") & "' "
        End If
        If (TextBox5.Text.Length <> 0) And (TextBox6.Text.Length <> 0) Then
            condicion = condicion & "AND DI.NUMDIVISION >= '" & TextBox5.Text.Replace("'", "''") & "' AND DI.NUMDIVISION <= '" & TextBox6.Text.Replace("'", "''") & "' "
        End If
        If (TextBox5.Text.Length <> 0) And (TextBox6.Text.Length = 0) Then
            condicion = condicion & "AND DI.NUMDIVISION >= '" & TextBox5.Text.Replace("'", "''") & "'"
        End If
        If (TextBox5.Text.Length = 0) And (TextBox6.Text.Length <> 0) Then
            condicion = condicion & "AND DI.NUMDIVISION <= '" & TextBox6.Text.Replace("'", "''") & "' "
        End If
        ' The bounds here come from the employee boxes, which hold CODEMPLEADO values (see the
        ' lookup and Validated handlers).
        If (TextBox3.Text.Length <> 0) And (TextBox4.Text.Length <> 0) Then
            condicion = condicion & "AND E.CODEMPLEADO >= '" & TextBox3.Text.Replace("'", "''") & "' AND E.CODEMPLEADO <= '" & TextBox4.Text.Replace("'", "''") & "' "
        End If
        If (TextBox3.Text.Length <> 0) And (TextBox4.Text.Length = 0) Then
            condicion = condicion & "AND E.CODEMPLEADO >= '" & TextBox3.Text.Replace("'", "''") & "'"
        End If
        If (TextBox3.Text.Length = 0) And (TextBox4.Text.Length <> 0) Then
            condicion = condicion & "AND E.CODEMPLEADO <= '" & TextBox4.Text.Replace("'", "''") & "' "
        End If
    End Sub
    ''' <summary>
    ''' Chooses the decimals for amounts in the report: 0 when MONEDA1's DECIMALES column is 0,
    ''' otherwise the value of CANDECIMALESIMPORTE.
    ''' </summary>
    Private Sub DecimalMoneda()
        ' The returned description must be numeric text for CDbl.
        If CDbl(funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo)) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub
    ''' <summary>
    ''' Builds and shows the report. A new VerInformes is created on every call, so each Generate
    ''' opens its own viewer window.
    ''' </summary>
    Private Sub InfPlanillaComisiones()
        Ver = New VerInformes
        ' The checkbox picks between the two report layouts, and it is also passed as the last
        ' data-source argument.
        If CheckBox1.Checked = True Then
            reporte = New Reportes.InfPlanillaComisiones
        Else
            reporte = New Reportes.InfPlanillaComisiones12333
        End If
        ' Must run before the call below, which reads canDecimales.
        DecimalMoneda()
        ' Bound values are sent as the box text, two spaces, then the label description, such as
        ' "3  <description>". The filtering itself comes only from condicion.
        reporte.SetDataSource(informe.InfPlanillaComisiones(Fecha1.FechaCadena, Fecha2.FechaCadena, _
       TextBox8.Text & "  " & Label18.Text, _
       TextBox7.Text & "  " & Label17.Text, _
            TextBox1.Text & "  " & Label2.Text, _
            TextBox2.Text & "  " & Label4.Text, _
            TextBox5.Text & "  " & Label11.Text, _
            TextBox6.Text & "  " & Label13.Text, _
            TextBox3.Text & "  " & Label6.Text, _
            TextBox4.Text & "  " & Label8.Text, _
            CStr(DIASLABORALES), _
            CStr(HORASLABORALES), _
            AUSENCIAS, _
            HORASEXTRASNORMALES, _
            HORASEXTRASNOCTURNAS, _
            BONIFICACIONFAMILIAR, _
            CUOTA, _
            AGUINALDO, _
            IPS, ANTICIPO, _
            INDEMNIZACION, PREAVISO, _
            VACACIONESCAUSADAS, _
            VACACIONESVENCIDAS, CStr(canDecimales), _
            tipo, _
            condicion, _
            CheckBox1.Checked))
        ' Hides the group tree, sets the report as the viewer's source, and shows the viewer
        ' maximised without blocking this form.
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub
    ''' <summary>
    ''' Right-click only. A Button's Click is raised for the left button alone, so this sets tipo
    ''' without generating the report.
    ''' </summary>
    Private Sub cmdMostrar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdMostrar.MouseDown
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            Dim opcion As String
            opcion = InputBox("Ingrese el tipo de reporte" & vbCrLf & "1 De todos los Empleados con IPS" & vbCrLf & "2 De todos los Empleados")
            ' Only "2" selects tipo 1. "1", any other text, a blank entry, or Cancel (InputBox
            ' returns "") all give 0.
            If opcion = "2" Then
                tipo = 1
            Else
                tipo = 0
            End If
        End If
    End Sub
    ''' <summary>
    ''' This handler and the ones after it have empty bodies, so text and colour changes in these
    ''' controls trigger nothing beyond the KeyPress, KeyDown and Validated logic above.
    ''' </summary>
    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged
    End Sub

    Private Sub Fecha1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha1.TextChanged
    End Sub

    Private Sub Fecha1_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.BackColorChanged
    End Sub

    Private Sub TextBox5_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox5.TextChanged
    End Sub

    Private Sub TextBox6_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox6.TextChanged
    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged

    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

End Class
