''' <summary>
''' Report screen for bonus and advance pay envelopes. It collects a date range plus optional
''' division, department and employee ranges, builds an extra SQL filter and shows ImpresionSobre3
''' in a viewer. Window state and gradient colours are kept in ElriVo.xml.
''' </summary>
Public Class RangoReciboSobre
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Extra SQL filter built by ArmarCondicion and passed to IMPRIMIRSOBRES. Every clause starts
    ''' with "AND ", so it can be appended after an existing WHERE. An empty string adds no filter.
    ''' Limpiar clears it.
    ''' </summary>
    Dim condicion As String
    ''' <summary>
    ''' Colour names of the last change; set only in ColorChanged.
    ''' </summary>
    Dim Color1 As String
    Dim Color2 As String
    ''' <summary>
    ''' Set by DecimalMoneda just before each report. It is 0 when the currency row for MONEDA1 has
    ''' DECIMALES = 0, otherwise CANDECIMALESIMPORTE. It is passed to IMPRIMIRSOBRES.
    ''' </summary>
    Dim canDecimales As Integer
    Dim porcentaje As Decimal
    Dim importe As Decimal
    ''' <summary>
    ''' Report kind passed to IMPRIMIRSOBRES. It starts at 0 and changes only through the XButton2
    ''' prompt in cmdGenerar_MouseDown. The value then sticks for all later Generar clicks until the
    ''' prompt is used again.
    ''' </summary>
    Dim tipo As Integer
#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Refresh forces OnPaintBackground to run again, so the gradient shows the newly picked colour
    ''' at once instead of at the next repaint.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        Me.Refresh()
        ' Stored as names.
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Replaces the normal background with a horizontal gradient from TopLeftColor to
    ''' BottomRightColor across the whole client area. The base OnPaintBackground is not called. Any
    ''' exception from building or filling the brush is swallowed, which leaves the background
    ''' unpainted instead of failing the paint. A zero-width client area, as when minimized, is one
    ''' case where the LinearGradientBrush constructor throws.
    ''' </summary>
    Protected Overloads Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim b As Brush
        Try
            b = New System.Drawing.Drawing2D.LinearGradientBrush(ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.Horizontal)
            e.Graphics.FillRectangle(b, Me.ClientRectangle)
        Catch
        Finally
            ' b is still Nothing when the constructor threw, so Dispose is only called on a brush
            ' that was actually created.
            If Not (b Is Nothing) Then
                b.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The gradient is sized to ClientRectangle, so the whole form must repaint on resize.
    ''' Otherwise only newly exposed strips repaint and the old gradient shows seams.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Reads ElriVo.xml beside the assembly and applies the configuration/Usuario "add" entries
    ''' keyed by the form name: "1" maximizes, anything else restores. The keys Name &amp; "Color1"
    ''' and Name &amp; "Color2" hold colour names. Missing keys leave the designer defaults.
    ''' </summary>
    Private Sub Configuraciones()
        Dim asm As System.Reflection.Assembly
        asm = System.Reflection.Assembly.GetExecutingAssembly()

        Dim ruta As String = asm.Location
        ruta = System.IO.Path.GetDirectoryName(ruta)
        Dim fic As System.IO.FileInfo
        ' The file name is appended to the assembly's folder, so ElriVo.xml must sit beside the
        ' executing assembly.
        fic = New System.IO.FileInfo(ruta + "\ElriVo.xml")
        Dim docXML As New Xml.XmlDocument
        ' With no resolver, Load does not fetch external DTDs or entities referenced by the file.
        docXML.XmlResolver = Nothing
        ' There is no Try here. A missing or malformed file raises its exception into _Load, so
        ' the form's Load handler stops at this point.
        docXML.Load(fic.FullName)
        Dim aux As Xml.XmlNode
        ' Requires a configuration root with a Usuario child. Each child node is visited; only
        ' "add" elements are looked at, and each of them must carry both key and value attributes.
        For Each aux In docXML.Item("configuration").Item("Usuario")
            If aux.Name = "add" Then
                ' The plain form-name key stores window state only as "1" (maximized) or any other
                ' value (normal), matching what _Closing writes.
                If aux.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If aux.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If aux.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' The stored value is the Color.Name text that _Closing writes for
                    ' TopLeftColor.
                    TopLeftColor.Color = ColorDesdeNombre(aux.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If aux.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(aux.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Mirror of Configuraciones. It reopens ElriVo.xml and overwrites the value attribute of the
    ''' matching entries. Keys that are not already in the file are never added, so this form's
    ''' state only persists if its three entries exist. Color.Name gives a known-colour name such as
    ''' "Red", or eight hex ARGB digits otherwise; for example, FromArgb(255,10,20,30) is stored as
    ''' "ff0a141e".
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim asm As System.Reflection.Assembly
        asm = System.Reflection.Assembly.GetExecutingAssembly()

        Dim ruta As String = asm.Location
        ruta = System.IO.Path.GetDirectoryName(ruta)
        Dim fic As System.IO.FileInfo
        fic = New System.IO.FileInfo(ruta + "\ElriVo.xml")
        Dim docXML As New Xml.XmlDocument
        docXML.XmlResolver = Nothing
        docXML.Load(fic.FullName)
        Dim aux As Xml.XmlNode
        For Each aux In docXML.Item("configuration").Item("Usuario")
            If aux.Name = "add" Then
                If aux.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        aux.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        aux.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If aux.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    aux.Attributes.GetNamedItem("value").Value = TopLeftColor.Color.Name.ToString
                End If
                If aux.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    aux.Attributes.GetNamedItem("value").Value = BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' Saves the whole document back to the same path even when no entry matched, rewriting the
        ' file on every close.
        docXML.Save(fic.FullName)
    End Sub

    ''' <summary>
    ''' Attached to the form's KeyPress in Texto. Asc of the typed character is compared with
    ''' Keys.Escape, whose numeric value is 27, the Esc character code.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' PULSAR EL BOTON DE ESCAPE "ESC"
        Dim short_key_press As Short = Asc(e.KeyChar)
        If short_key_press = Keys.Escape Then Me.Close()
    End Sub

    ''' <summary>
    ''' Returns every criterion to its default. The Tags of TextBox3/TextBox4 go back to 0 because
    ''' Validaciones and ArmarCondicion read the employee keys from Tag, not Text. Without this, a
    ''' stale key from an earlier search would survive a clear.
    ''' </summary>
    Private Sub Limpiar()
        condicion = ""
        Fecha1.ResetText()
        Fecha2.ResetText()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox3.Tag = 0
        TextBox4.Tag = 0
        TextBox5.Text = ""
        TextBox6.Text = ""
        Label2.Text = ""
        Label4.Text = ""
        Label6.Text = ""
        Label8.Text = ""
        Label11.Text = ""
        Label13.Text = ""
        ' Default range is the whole current month, written day-first and without zero-padding the
        ' month. In month 2 of a leap year this gives "01/2/yyyy" and "29/2/yyyy", the last day
        ' coming from DaysInMonth.
        Fecha1.Text = "01/" + Now.Month.ToString + "/" + Now.Year.ToString
        Fecha2.Text = Date.DaysInMonth(Now.Year, Now.Month).ToString + "/" + Now.Month.ToString + "/" + Now.Year.ToString

    End Sub

    ''' <summary>
    ''' Captions ending in * mark the boxes whose KeyPress opens a lookup list when * is typed.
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
        ' Load runs once per form instance, so Salir is attached only once.
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub
    ''' <summary>
    ''' Order matters. Limpiar sets the default dates and clears the fields, Texto sets captions and
    ''' the Esc handler, and Configuraciones runs last so the saved window state and colours
    ''' override the designer values.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()
    End Sub

    ''' <summary>
    ''' ArmarCondicion must run after validation and before infLiquidacion, because infLiquidacion
    ''' sends the current condicion to the report query.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
        If Validaciones() = True Then
            ArmarCondicion()
            infLiquidacion()
        End If
    End Sub

    ''' <summary>
    ''' A hidden way to choose the report kind, using the mouse's XButton2 side button. InputBox
    ''' returns "" on Cancel, so anything except "2", Cancel included, sets tipo to 0.
    ''' </summary>
    Private Sub cmdGenerar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdGenerar.MouseDown
        If e.Button = MouseButtons.XButton2 Then
            Dim tipo_reporte As String = InputBox("Ingrese el tipo de reporte" + vbCrLf + "1 De todos los Empleados con IPS" + vbCrLf + "2 De todos los Empleados")
            If tipo_reporte = "2" Then
                tipo = 1
            Else
                tipo = 0
            End If
        End If
    End Sub

    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub

    ''' <summary>
    ''' Enter moves on to Fecha2. Character 42 is "*", which passes the date control's Mensaje text
    ''' to Mensaje.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim short_key_press As Short = Asc(e.KeyChar)
        If short_key_press = Keys.Enter Then Me.Fecha2.Focus()
        If short_key_press = 42 Then
            Mensaje(Fecha1.Mensaje)
        End If
    End Sub
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim short_key_press As Short = Asc(e.KeyChar)
        If short_key_press = Keys.Enter Then Me.TextBox1.Focus()
        If short_key_press = 42 Then
            Mensaje(Fecha2.Mensaje)
        End If
    End Sub


    ''' <summary>
    ''' Characters missing from StringCadena are swallowed by setting Handled, so Enter and "*" only
    ''' act if StringCadena contains them. "*" opens Buscar_Tabla over DEPARTAMENTOEMPRESA even
    ''' though the caption says División. The pick comes back through the shared Campo_*_tablas
    ''' values: a key of 0 means nothing was chosen and the box keeps its contents. On a pick, Tag
    ''' gets the key, Text gets the number and Label2 the description. The "*" itself is never typed
    ''' into the box.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim short_key_press As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(short_key_press)) = 0 Then
            short_key_press = 0
        Else
            If short_key_press = Keys.Enter Then Me.TextBox2.Focus()
            If short_key_press = 42 Then
                Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox1.Tag = Campo_clave_tablas
                    TextBox1.Text = Campo_numero_tablas
                    Label2.Text = Campo_descripcion_tablas
                End If
                short_key_press = 0
            End If
        End If
        If short_key_press = 0 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Same as TextBox1. Enter jumps to TextBox5, so keyboard order is Fecha1, Fecha2, 1, 2, 5, 6,
    ''' 3, 4, then cmdGenerar.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim short_key_press As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(short_key_press)) = 0 Then
            short_key_press = 0
        Else
            If short_key_press = Keys.Enter Then Me.TextBox5.Focus()
            If short_key_press = 42 Then
                Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox2.Tag = Campo_clave_tablas
                    TextBox2.Text = Campo_numero_tablas
                    Label4.Text = Campo_descripcion_tablas
                End If
                short_key_press = 0
            End If
        End If
        If short_key_press = 0 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Same filter and flow as TextBox1, but the lookup reads DIVISIONEMPRESA and fills Label11.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim short_key_press As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(short_key_press)) = 0 Then
            short_key_press = 0
        Else
            If short_key_press = Keys.Enter Then Me.TextBox6.Focus()
            If short_key_press = 42 Then
                Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox5.Tag = Campo_clave_tablas
                    TextBox5.Text = Campo_numero_tablas
                    Label11.Text = Campo_descripcion_tablas
                End If
                short_key_press = 0
            End If
        End If
        If short_key_press = 0 Then e.Handled = True
    End Sub
    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim short_key_press As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(short_key_press)) = 0 Then
            short_key_press = 0
        Else
            If short_key_press = Keys.Enter Then Me.TextBox3.Focus()
            If short_key_press = 42 Then
                Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox6.Tag = Campo_clave_tablas
                    TextBox6.Text = Campo_numero_tablas
                    Label13.Text = Campo_descripcion_tablas
                End If
                short_key_press = 0
            End If
        End If
        If short_key_press = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' The employee lookup also lists NOMBRE, DOCUMENTOIDENTIDAD and NUMEROIPS columns. The label
    ''' is then filled by a second query that joins the trimmed APELLIDO and NOMBRE of the chosen
    ''' CODEMPLEADO.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim short_key_press As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(short_key_press)) = 0 Then
            short_key_press = 0
        Else
            If short_key_press = Keys.Enter Then Me.TextBox4.Focus()
            If short_key_press = 42 Then
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox3.Tag = Campo_clave_tablas
                    TextBox3.Text = Campo_numero_tablas
                    Label6.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                short_key_press = 0
            End If
        End If
        If short_key_press = 0 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Last box in the chain. Enter sends focus to cmdGenerar so a second Enter can start the
    ''' report.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim short_key_press As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(short_key_press)) = 0 Then
            short_key_press = 0
        Else
            If short_key_press = Keys.Enter Then Me.cmdGenerar.Focus()
            If short_key_press = 42 Then
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox4.Tag = Campo_clave_tablas
                    TextBox4.Text = Campo_numero_tablas
                    Label8.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                short_key_press = 0
            End If
        End If
        If short_key_press = 0 Then e.Handled = True
    End Sub


    ''' <summary>
    ''' Up and Down walk the same cycle as Enter, in both directions and wrapping at the ends
    ''' (Fecha1 up goes to TextBox4). Handled stops the control's own arrow-key behaviour.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox4.Focus()
                e.Handled = True
            Case Keys.Down
                Me.Fecha2.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.Fecha1.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.Fecha2.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox1.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox5.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox2.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox6.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox5.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox6.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox4.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox3.Focus()
                e.Handled = True
            Case Keys.Down
                Me.Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Runs each time focus leaves the date, passing the control's current Mensaje text to Mensaje.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje)
    End Sub

    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)
    End Sub

    ''' <summary>
    ''' The typed department number is checked against NUMDEPARTAMENTO of DEPARTAMENTOEMPRESA, with
    ''' Label2 given to descripcion_rango. Its result goes to Mensaje.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Mensaje(funcion.descripcion_rango(TextBox1, Label2, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo))
    End Sub
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Mensaje(funcion.descripcion_rango(TextBox2, Label4, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo))
    End Sub
    ''' <summary>
    ''' Same check for the TextBox5 number, against NUMDIVISION of DIVISIONEMPRESA with Label11.
    ''' </summary>
    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        Mensaje(funcion.descripcion_rango(TextBox5, Label11, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo))
    End Sub
    Private Sub TextBox6_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.Validated
        Mensaje(funcion.descripcion_rango(TextBox6, Label13, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo))
    End Sub

    ''' <summary>
    ''' The last line re-derives Tag from the typed employee number through Validar_Tabla. Without
    ''' it, a hand-typed number would keep the key from an earlier "*" search, and ArmarCondicion
    ''' would filter on the wrong employee.
    ''' </summary>
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        Dim descripcion As Object
        descripcion = funcion.descripcion_rango(TextBox3, Label6, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo)
        Mensaje(funcion.descripcion_rango(TextBox3, Label6, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
        TextBox3.Tag = funcion.Validar_Tabla("CODEMPLEADO", "EMPLEADO", "NUMEMPLEADO", TextBox3.Text, EmpCodigo)
    End Sub
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Dim descripcion As Object
        descripcion = funcion.descripcion_rango(TextBox4, Label8, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo)
        Mensaje(funcion.descripcion_rango(TextBox4, Label8, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
        TextBox4.Tag = funcion.Validar_Tabla("CODEMPLEADO", "EMPLEADO", "NUMEMPLEADO", TextBox4.Text, EmpCodigo)
    End Sub


    ''' <summary>
    ''' Checks run in a fixed order: both dates present, then Hasta not before Desde, then each
    ''' range pair. The first failure shows a message, focuses the box to correct and returns False,
    ''' so the report is never built.
    ''' </summary>
    Public Function Validaciones() As Boolean

        If Fecha1.FechaCadena = "" Then
            Mensaje("Ingrese una fecha")
            Fecha1.Focus()
            Return False
        ElseIf Fecha2.FechaCadena = "" Then
            Mensaje("Ingrese una fecha")
            Fecha2.Focus()
            Return False
        ElseIf Fecha2.FechaDate < Fecha1.FechaDate Then
            Mensaje("La fecha debe ser mayor")
            Fecha2.Focus()
            Return False
        End If
        ' A range is only checked when both ends are filled. The comparison is on strings, so "10"
        ' sorts before "9", and a range from 9 to 10 is rejected.
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            'AQUI Ahora si Pregunto si mi numero Desde es mayor a Mi numero Hasta
            If TextBox2.Text < TextBox1.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox2.Focus()
                Return False
            End If
        End If
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            'AQUI Ahora si Pregunto si mi numero Desde es mayor a Mi numero Hasta
            If TextBox6.Text < TextBox5.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox6.Focus()
                Return False
            End If
        End If
        ' Employee ranges are compared by CODEMPLEADO key held in Tag, not by the typed number. A
        ' Tag of 0 (cleared or not found) skips the check.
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
    ''' For each pair of boxes: both filled gives a &gt;= and &lt;= clause, one filled gives a
    ''' single bound, and none adds nothing. Single quotes in typed text are doubled. For example,
    ''' TextBox1 "3" with TextBox2 empty appends "AND D.NUMDEPARTAMENTO &gt;= '3'". The fragment
    ''' refers to aliases D, DI and E, so it only works inside a query where those are in scope.
    ''' </summary>
    Private Sub ArmarCondicion()
        condicion = ""
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            condicion = condicion + "AND D.NUMDEPARTAMENTO >= '" + TextBox1.Text.Replace("'", "''") + "' AND D.NUMDEPARTAMENTO <= '" + TextBox2.Text.Replace("'", "''") + "' "
        End If
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length = 0 Then
            condicion = condicion + "AND D.NUMDEPARTAMENTO >= '" + TextBox1.Text.Replace("'", "''") + "'"
        ElseIf TextBox1.Text.Length = 0 And TextBox2.Text.Length <> 0 Then
            condicion = condicion + "AND D.NUMDEPARTAMENTO <= '" + TextBox2.Text.Replace("'", "''") + "' "
        End If
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion + "AND DI.NUMDIVISION >= '" + TextBox5.Text.Replace("'", "''") + "' AND DI.NUMDIVISION <= '" + TextBox6.Text.Replace("'", "''") + "' "
        End If
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length = 0 Then
            condicion = condicion + "AND DI.NUMDIVISION >= '" + TextBox5.Text.Replace("'", "''") + "'"
        ElseIf TextBox5.Text.Length = 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion + "AND DI.NUMDIVISION <= '" + TextBox6.Text.Replace("'", "''") + "' "
        End If
        ' Employee bounds use Tag (the CODEMPLEADO key) even though the test is on whether Text is
        ' filled. This relies on the Validated handlers having kept Tag in sync.
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
            condicion = condicion + "AND E.CODEMPLEADO >= '" & TextBox3.Tag & "' AND E.CODEMPLEADO <= '" & TextBox4.Tag & "' "
        End If
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length = 0 Then
            condicion = condicion + "AND E.CODEMPLEADO >= '" & TextBox3.Tag & "'"
        ElseIf TextBox3.Text.Length = 0 And TextBox4.Text.Length <> 0 Then
            condicion = condicion + "AND E.CODEMPLEADO <= '" & TextBox4.Tag & "' "
        End If
    End Sub
    ''' <summary>
    ''' Looks up the DECIMALES value of the MONEDA1 row. Zero forces whole amounts; any other value
    ''' uses the global CANDECIMALESIMPORTE instead of the looked-up number.
    ''' </summary>
    Private Sub DecimalMoneda()
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub

    ''' <summary>
    ''' Builds a fresh viewer and ImpresionSobre3 report on each run and stores them in the shared
    ''' Ver and reporte variables. It then fills the report from IMPRIMIRSOBRES. That call is
    ''' positional, so the order of its many arguments must match its declaration. It receives both
    ''' date strings, condicion, tipo, canDecimales and MDI.ProgressBar1.
    ''' </summary>
    Private Sub infLiquidacion()
        Dim fecha As Date
        fecha = Fecha2.FechaCadena
        Ver = New VerInformes()
        reporte = New Reportes.ImpresionSobre3()
        ' Must come before the data call, since canDecimales is one of its arguments.
        DecimalMoneda()
        reporte.SetDataSource(informe.IMPRIMIRSOBRES(Fecha1.FechaCadena, Fecha2.FechaCadena, SUELDO, DIASLABORALES, HORASLABORALES, HORASLABORALES, ANTICIPO, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, AGUINALDO, VACACIONES, MENSUAL, DESTAJO, JORNAL, SEMANAL, FAENA, 0, MONEDA2, 30, tipo, SALARIOPROPORCIONAL, PRESTAMOS, IPS, 1, 1, 1, 1, canDecimales, condicion, 1, 1, MUTUAL, TIGO, UNIFORME, ALTERNATIVA, PAGARE, FACU, MEDICO, UsuCodigo, SucCodigo, MDI.ProgressBar1, PREMIO))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        ' Show is non-modal, so this form stays open and can start another report while the viewer
        ' is up.
        Ver.Show()
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub
End Class
