Imports System.IO
Imports System.Xml
Imports System.Reflection
Imports CrystalDecisions.CrystalReports.Engine

''' <summary>
''' Form that works on one salary-advance movement (MOVISUELDO rows of type ANTICIPO on a given
''' date). From the same inputs it prints a bank request report, prints a control report, or writes
''' a semicolon-separated bank file or a quoted comma-separated web payment file. Every action first
''' passes Validaciones. When CheckBox1 is ticked, the movement number must also exist for the
''' movement date. The form also remembers its window state and gradient colours in an XML settings
''' file next to the executable.
''' </summary>
Public Class RangoPagoAdelantoSUDAMERIS
    Inherits System.Windows.Forms.Form

    Dim condicion As String
    Dim Color1 As String
    Dim Color2 As String
    ''' <summary>
    ''' Number of decimals passed to the report and export queries; DecimalMoneda sets it from the
    ''' MONEDA1 currency row, either 0 or CANDECIMALESIMPORTE.
    ''' </summary>
    Dim canDecimales As Integer
    Dim porcentaje As Decimal
    Dim importe As Decimal
    Dim tipo As Integer
    ''' <summary>
    ''' Rows returned by the export queries; the bank export treats its last row as the header
    ''' record and all other rows as detail records.
    ''' </summary>
    Dim dtBanco As DataTable
    ''' <summary>
    ''' Off-screen RichTextBox used only as a text buffer: cleared before each export, filled with
    ''' AppendText, then written out with SaveFile as plain text.
    ''' </summary>
    Dim archivo As New RichTextBox
    ''' <summary>
    ''' Shared loop counter for both export loops.
    ''' </summary>
    Dim i As Integer
    ''' <summary>
    ''' Key of the default currency found by MonedaPredeterminada; MonedaCotizacion needs it set
    ''' before it looks up the exchange rates.
    ''' </summary>
    Dim codmoneda As Int64
    ''' <summary>
    ''' Selling rates for the default currency on the movement date, stored as strings and passed on
    ''' to the export queries; they keep earlier values when no rate row is found.
    ''' </summary>
    Dim cotizacion1, cotizacion2 As String

    ''' <summary>
    ''' Repaints so the gradient background follows a new colour at once, and records both colour
    ''' names.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        Me.Refresh()
        Color1 = Me.TopLeftColor.Color.Name.ToString
        Color2 = Me.BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Fills the whole client area with a diagonal gradient from the top-left colour to the
    ''' bottom-right colour instead of the plain background.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim brush As Brush
        ' The gradient brush constructor throws when the client rectangle has zero width or
        ' height, for example while minimized; the empty Catch drops that error, and Finally still
        ' disposes any brush that was built.
        Try
            brush = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(brush, Me.ClientRectangle)
        Catch
        Finally
            If Not brush Is Nothing Then
                brush.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The gradient is sized to the client rectangle, so a resize needs a full repaint or stale
    ''' bands remain.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Reads the "add" entries under configuration/Usuario in the XML file beside the running
    ''' assembly. An entry keyed by the form's Name sets the window state ("1" is maximized, any
    ''' other value is normal). Entries keyed Name+"Color1" and Name+"Color2" set the two gradient
    ''' colours through ColorDesdeNombre. Keys that are absent leave the defaults untouched.
    ''' </summary>
    Private Sub Configuraciones()

        Dim assembly As assembly = assembly.GetExecutingAssembly()
        Dim strAssemblyFileName As [String] = assembly.Location
        Dim carpeta As [String] = System.IO.Path.GetDirectoryName(strAssemblyFileName)

        Dim file1 As New FileInfo(carpeta & "\ElriVo.xml")

        Dim doc1 As New XmlDocument()

        doc1.Load(file1.FullName)

        Dim node As Xml.XmlNode
        ' Each entry is compared with all three key patterns, so the order of entries in the file
        ' does not matter.
        For Each node In doc1("configuration")("Usuario")
            If node.Name = "add" Then
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If node.Attributes.GetNamedItem("value").Value = "1" Then
                        WindowState = FormWindowState.Maximized
                    Else
                        WindowState = FormWindowState.Normal
                    End If
                End If
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    Me.TopLeftColor.Color = ColorDesdeNombre(node.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(node.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Mirror of Configuraciones run on close: it rewrites the same three entries with the current
    ''' state and colours and saves the file. It only updates entries that already exist, so a form
    ''' with no entries in the file never gets any.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Dim assembly As assembly = assembly.GetExecutingAssembly()
        Dim strAssemblyFileName As [String] = assembly.Location
        Dim carpeta As [String] = System.IO.Path.GetDirectoryName(strAssemblyFileName)

        Dim file1 As New FileInfo(carpeta & "\ElriVo.xml")

        Dim doc1 As New XmlDocument()

        doc1.Load(file1.FullName)

        Dim node As Xml.XmlNode
        For Each node In doc1("configuration")("Usuario")
            If node.Name = "add" Then
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If WindowState = FormWindowState.Maximized Then
                        node.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        node.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' Color.Name gives a known colour's name, or the ARGB hex digits for a custom
                    ' colour; Configuraciones turns that text back into a colour through
                    ' ColorDesdeNombre.
                    node.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    node.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next

        doc1.Save(file1.FullName)

    End Sub

    ''' <summary>
    ''' Form-level key handler added in Texto: ASCII 27 (Escape) closes the form.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim tecla As Short
        tecla = Asc(e.KeyChar)
        If tecla = 27 Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Returns every input to its empty state. TextBox2 becomes editable again with CheckBox1
    ''' ticked, so the movement-number check is on by default. The time picker is set to 01/01/1900
    ''' 00:00:00 and unchecked, and Fuente then shows it struck out to signal that no hour has been
    ''' entered yet.
    ''' </summary>
    Private Sub Limpiar()
        condicion = ""
        Fecha1.ResetText()
        TextBox2.Text = ""
        Label4.Text = ""
        Fecha3.ResetText()
        Fecha4.ResetText()
        TextBox1.Text = ""
        TextBox10.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        Label1.Text = ""
        TextBox5.Text = ""
        TextBox6.Text = ""
        TextBox7.Text = ""
        TextBox8.Text = ""
        TextBox9.Text = ""
        Label15.Text = ""
        Label22.Text = ""
        CheckBox1.Checked = True
        TextBox2.ReadOnly = False
        Me.DateTimePicker1.Tag = 0
        ' Day and month are both 01, so this string gives the same date whichever way the culture
        ' orders them.
        Me.DateTimePicker1.Value = CType("01/01/1900 00:00:00", Date)
        Me.DateTimePicker1.Checked = False
        Fuente()
    End Sub

    ''' <summary>
    ''' Sets captions and tooltips. It also attaches the Escape handler; Texto runs only from _Load,
    ''' so the handler is attached once per form.
    ''' </summary>
    Private Sub Texto()
        Label14.Text = "Fecha Movimiento"
        Label7.Text = "Nro. Movimiento*"
        Label5.Text = "Fecha de Proceso"
        Label6.Text = "Fecha de Acreditación"
        Label2.Text = "Banco*"
        Label3.Text = "Cuenta Bancaria*"
        Label8.Text = "Atención de "
        Label9.Text = "Concepto de Pago"
        Label18.Text = "Hora"
        Label16.Text = "Tipo Liquidación"
        cmdGenerar.Text = "&Generar Solicitud"
        cmdlimpiar.Text = "&Limpiar"
        cmdcontrol.Text = "&Planilla"
        cmdbanco.Text = "&Generar Banco Txt"
        Tool1.SetToolTip(Me.cmdGenerar, "Inicia la Generación del Movimiento")
        Tool1.SetToolTip(Me.cmdlimpiar, "Limpia los criterios del informe")
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub

    ''' <summary>
    ''' Order matters: AsignarEventos first, then Limpiar and Texto set defaults, and
    ''' Configuraciones runs last so the saved window state and colours override them.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()
    End Sub

    ''' <summary>
    ''' Prints the bank request report only when all required dates and the payment concept pass
    ''' Validaciones.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
        If Validaciones() Then InfSolicitud()
    End Sub

    ''' <summary>
    ''' tipo starts at the Integer default of 0, which selects the control report; the other branch
    ''' does nothing.
    ''' </summary>
    Private Sub cmdcontrol_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdcontrol.Click

        If Validaciones() Then
            If tipo = 0 Then
                infControlPagoSueldo()
            Else
            End If

        End If

    End Sub


    ''' <summary>
    ''' Enter (13) moves forward to the liquidation type field; '*' (42) shows the date control's
    ''' own message.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim tecla As Short
        tecla = Asc(e.KeyChar)
        If tecla = 13 Then
            TextBox9.Focus()
        End If
        If tecla = 42 Then
            Mensaje(Fecha1.Mensaje())
        End If
    End Sub

    ''' <summary>
    ''' Any character not found in StringCadena is swallowed by setting tecla to 0 and marking the
    ''' key handled. Enter moves to the bank field. '*' opens a lookup of advance movements limited
    ''' to the date in Fecha1, so it does nothing until that date is filled in. A lookup result of 0
    ''' means nothing was chosen, and the field keeps its content.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim tecla As Short
        tecla = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            If tecla = 13 Then
                TextBox1.Focus()
            End If
            If Fecha1.FechaCadena <> "" Then
                If tecla = 42 Then
                    ' The lookup lists movement number plus type description, keyed by CODMOVI,
                    ' filtered on movement type ANTICIPO and the exact date; the filter ends with
                    ' an open CODEMPRESA comparison.
                    Buscar_Tabla("MOVISUELDO M INNER JOIN TIPOMOVIMIENTOSUELDO T ON M.CODTIPOMOV = T.CODTIPOMOV", "CAST(M.NUMMOVI AS VARCHAR) + ' - ' + T.DESTIPOMOV", "M.CODMOVI", "CONVERT(VARCHAR(10),M.FECHAMOVI,103)", "Buscar Adelantos ", "M.CODTIPOMOV = " & ANTICIPO & " AND M.FECHAMOVI = '" & Fecha1.FechaCadena & "' AND M.CODEMPRESA = ")
                    If Campo_clave_tablas <> 0 Then
                        ' Tag keeps the internal movement key while Text shows the movement number
                        ' read back for that key.
                        TextBox2.Tag = Campo_clave_tablas
                        TextBox2.Text = funcion.Descripcion_Tabla("NUMMOVI", "MOVISUELDO", "CODMOVI", Campo_clave_tablas, EmpCodigo)
                        Label4.Text = Campo_descripcion_tablas
                    End If
                    tecla = 0
                End If
            End If
        End If
        If tecla = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Same character filter as TextBox2. '*' opens the bank lookup, storing the bank key in Tag,
    ''' the bank number in Text and the name in Label1. TextBox10's account lookup and
    ''' TextBox10_Validated both rely on that Tag.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim tecla As Short
        tecla = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            If tecla = 13 Then
                TextBox10.Focus()
            End If
            If tecla = 42 Then
                Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Cuenta Bancaria")
                If Campo_clave_tablas <> 0 Then
                    TextBox1.Tag = Campo_clave_tablas
                    TextBox1.Text = Campo_numero_tablas
                    Label1.Text = Campo_descripcion_tablas
                End If
                tecla = 0
            End If
        End If
        If tecla = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' '*' opens the account lookup, limited to the bank in TextBox1.Tag. With no bank chosen, Val
    ''' of the empty Tag gives 0 and the filter matches bank key 0.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim tecla As Short
        tecla = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            If tecla = 13 Then
                Fecha4.Focus()
            End If
            If tecla = 42 Then
                Buscar_Tabla("CUENTABANCARIA", "DESCRIPCION", "CODBANCO", "NUMCUENTA", "Buscar Cuenta Bancaria", "CODBANCO = " & Val(TextBox1.Tag) & " AND CODEMPRESA = ")
                If Campo_clave_tablas <> 0 Then
                    TextBox10.Tag = Campo_clave_tablas
                    TextBox10.Text = Campo_numero_tablas
                    Label22.Text = Campo_descripcion_tablas
                End If
                tecla = 0
            End If
        End If
        If tecla = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Enter moves from the processing date to the crediting date.
    ''' </summary>
    Private Sub Fecha4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha4.KeyPress
        Dim tecla As Short
        tecla = Asc(e.KeyChar)
        If tecla = 13 Then
            Fecha3.Focus()
        End If
        If tecla = 42 Then
            Mensaje(Fecha4.Mensaje())
        End If
    End Sub

    ''' <summary>
    ''' Leaving towards the time picker refreshes its font first, so the strike-out matches its
    ''' checked state.
    ''' </summary>
    Private Sub Fecha3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim tecla As Short
        tecla = Asc(e.KeyChar)
        If tecla = 13 Then
            Fuente()
            DateTimePicker1.Focus()
        End If
        If tecla = 42 Then
            Mensaje(Fecha3.Mensaje())
        End If
    End Sub

    ''' <summary>
    ''' TextBox3 through TextBox8 only pass Enter on to the next field; TextBox8 ends the chain on
    ''' the Generate button.
    ''' </summary>
    Private Sub Textbox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim tecla As Short
        tecla = Asc(e.KeyChar)
        If tecla = 13 Then
            TextBox4.Focus()
        End If
    End Sub

    Private Sub Textbox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim tecla As Short
        tecla = Asc(e.KeyChar)
        If tecla = 13 Then
            TextBox5.Focus()
        End If
    End Sub

    Private Sub Textbox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim tecla As Short
        tecla = Asc(e.KeyChar)
        If tecla = 13 Then
            TextBox6.Focus()
        End If
    End Sub

    Private Sub Textbox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim tecla As Short
        tecla = Asc(e.KeyChar)
        If tecla = 13 Then
            TextBox7.Focus()
        End If
    End Sub

    Private Sub Textbox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress
        Dim tecla As Short
        tecla = Asc(e.KeyChar)
        If tecla = 13 Then
            TextBox8.Focus()
        End If
    End Sub

    Private Sub Textbox8_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox8.KeyPress
        Dim tecla As Short
        tecla = Asc(e.KeyChar)
        If tecla = 13 Then
            cmdGenerar.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Up/Down arrows repeat the Enter order: Fecha1, TextBox9, TextBox2, TextBox1, TextBox10,
    ''' Fecha4, Fecha3, DateTimePicker1, TextBox3 to TextBox8. Down on TextBox8 wraps to Fecha1, but
    ''' Up on Fecha1 jumps to Fecha3 rather than TextBox8.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                Fecha3.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                TextBox9.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Texbox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                TextBox9.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Texbox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                TextBox2.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                TextBox10.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Texbox10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                TextBox1.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                Fecha4.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha4.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                TextBox10.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                Fecha3.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha3.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                Fecha4.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                Fuente()
                DateTimePicker1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Textbox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                Fuente()
                DateTimePicker1.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                TextBox4.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Textbox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                TextBox3.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                TextBox5.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Textbox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                TextBox4.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                TextBox6.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Textbox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                TextBox5.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                TextBox7.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Textbox7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox7.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                TextBox6.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                TextBox8.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Textbox8_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox8.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                TextBox7.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Shows the date control's message, then refuses to let the user leave an empty movement date
    ''' by taking focus back.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje())
        If Fecha1.FechaCadena = "" Then
            Mensaje("Por favor ingrese la Fecha del Movimento para continuar")
            Fecha1.Focus()
        Else
        End If
    End Sub

    ''' <summary>
    ''' Resolves the typed bank number: descripcion_rango fills Label1, Validar_Tabla puts the bank
    ''' key into Tag, and the number read back is compared with a fixed bank code. Any other bank is
    ''' rejected with a message and focus returns to the field, though Tag keeps the key already
    ''' resolved.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Mensaje(funcion.descripcion_rango(Me.TextBox1, Me.Label1, "NUMBANCO", "BANCO", "DESBANCO", EmpCodigo))
        Me.TextBox1.Tag = funcion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", Me.TextBox1.Text, EmpCodigo)
        If funcion.Descripcion_Tabla("NUMBANCO", "BANCO", "NUMBANCO", Me.TextBox1.Text, EmpCodigo) <> "SUDA" Then
            Mensaje("El tipo de Banco elegido no corresponde a esta pantalla. Favor verificar, Sudameris")
            Me.TextBox1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Replaces the typed number with the value found for that number on the movement date with
    ''' type ANTICIPO. A result of 0 means no such advance movement, and the field and its label are
    ''' cleared. When a movement is found, Tag gets its CODMOVI and Label4 the advance type
    ''' description.
    ''' </summary>
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        If TextBox2.Text <> "" Then
            TextBox2.Text = funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI = ' " & Fecha1.FechaCadena & "' AND  CODTIPOMOV = " & ANTICIPO & " AND NUMMOVI", Me.TextBox2.Text, EmpCodigo)
            If Me.TextBox2.Text = 0 Then
                Mensaje("Verifique no exite ningun movimiento de Anticipo. En la Fecha Ingresada..")
                TextBox2.Text = ""
                Label4.Text = ""
                TextBox2.Focus()
            Else
                Me.TextBox2.Tag = funcion.Validar_Tabla("CODMOVI", "MOVISUELDO", "NUMMOVI", Me.TextBox2.Text, EmpCodigo)
                Me.Label4.Text = funcion.Descripcion_Tabla("DESTIPOMOV", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", ANTICIPO, EmpCodigo)
            End If
        Else
        End If
    End Sub

    ''' <summary>
    ''' A 0 result means the typed account is not registered for the bank in TextBox1.Tag; focus
    ''' goes back to the bank field rather than the account.
    ''' </summary>
    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        If funcion.Validar_Tabla("CODBANCO", "CUENTABANCARIA", "CODBANCO = " & TextBox1.Tag & " AND NUMCUENTA", TextBox10.Text, EmpCodigo) = 0 Then
            Mensaje("Este Banco no tiene una cuenta Asignada. Verifique.....")
            TextBox1.Focus()
        Else
        End If
    End Sub

    Private Sub Fecha4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha4.Validated
        Mensaje(Fecha4.Mensaje())
    End Sub

    Private Sub Fecha3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.Validated
        Mensaje(Fecha3.Mensaje())
    End Sub

    ''' <summary>
    ''' Checks in order: movement date, processing date, crediting date and payment concept are
    ''' required, with movement ≤ processing ≤ crediting. For example, movement 10/05, processing
    ''' 09/05 fails the second comparison and focus goes to Fecha4. Bank and account are not checked
    ''' here, only by their Validated handlers. Returns False at the first failure, after showing a
    ''' message and focusing the offending field.
    ''' </summary>
    Function Validaciones() As Boolean
        If Fecha1.FechaCadena = "" Then
            Mensaje("Ingrese una fecha")
            Fecha1.Focus()
            Return False
        End If
        If Fecha4.FechaCadena = "" Then
            Mensaje("Ingrese la Fecha de Proceso")
            Fecha4.Focus()
            Return False
        End If
        If CType(Fecha4.FechaCadena, Date) < CType(Fecha1.FechaCadena, Date) Then
            Mensaje("La fecha de Proceso debe ser mayor o igual a fecha de Liquidación")
            Fecha4.Focus()
            Return False
        End If
        If Fecha3.FechaCadena = "" Then
            Mensaje("Ingresela fecha de Acreditación")
            Fecha3.Focus()
            Return False
        End If
        If CType(Fecha3.FechaCadena, Date) < CType(Fecha4.FechaCadena, Date) Then
            Mensaje("La fecha de Acreditación debe ser mayor o igual a la Fecha de Proceso")
            Fecha3.Focus()
            Return False
        End If
        If Me.TextBox4.Text = "" Then
            Mensaje("Por favor ingrese el Concepto de Pago")
            Me.TextBox4.Focus()
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' A currency with 0 decimals forces 0 for every amount; any other value uses the global
    ''' CANDECIMALESIMPORTE rather than the currency's own count.
    ''' </summary>
    Private Sub DecimalMoneda()
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub

    ''' <summary>
    ''' Builds the semicolon-separated bank file. After validation it repeats the movement-existence
    ''' check when CheckBox1 is ticked and warns when the movement date falls inside a closed
    ''' liquidation period. It then asks for a folder, loads the default currency and rates, runs
    ''' the export query, and writes one header line followed by the detail lines.
    ''' </summary>
    Private Sub cmdbanco_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdbanco.Click

        If Validaciones() Then

            ' verificacion is passed to the query as 1 when the movement number must be matched
            ' and 0 when CheckBox1 is cleared.
            Dim verificacion As Integer = 0

            If CheckBox1.Checked Then
                verificacion = 1
                If 0 = funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI = ' " & Me.Fecha1.FechaCadena & "' AND  CODTIPOMOV = " & ANTICIPO & " AND NUMMOVI", TextBox2.Text, EmpCodigo) Then
                    Mensaje("Verifique el Nro del Movimiento y la Fecha .. NO existe el movimiento en esta fecha")
                    TextBox2.Focus()
                    Exit Sub
                End If
            End If


            ' Any PROCESOCIERRE row whose FECHADESDE–FECHAHASTA range contains the movement date
            ' counts as a closed period; the user may still go on by answering Yes.
            If funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE", " '" & Fecha1.FechaCadena & "' BETWEEN FECHADESDE AND FECHAHASTA AND CODEMPRESA", EmpCodigo, EmpCodigo) > 0 Then
                If MsgBox("Esta Generación forma parte de un Periodo de Liquidación que ya fue cerrado." & Chr(13) + Chr(10) & " Esta Seguro que desea Continuar..", MsgBoxStyle.Information + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If

            Dim folderDlg As New System.Windows.Forms.FolderBrowserDialog
            folderDlg.Description = "Seleccione una carpeta para exportar el Archivo"
            folderDlg.RootFolder = Environment.SpecialFolder.Desktop

            Dim carpeta As String

            If (folderDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then

                carpeta = folderDlg.SelectedPath

                ' The dialog is disposed only on the OK path; after Cancel the method just shows a
                ' message.
                folderDlg.Dispose()

                archivo.Clear()

                ' MonedaPredeterminada has already shown its own message before rethrowing, so the
                ' export stops here without another one.
                Try
                    MonedaPredeterminada()
                Catch
                    Exit Sub
                End Try

                ' Fecha1 is passed twice, as both start and end of the range, so the query covers
                ' a single movement date.
                dtBanco = informe.InfPagoAdelantoTorvelixSudameris(Fecha1.FechaCadena, Fecha1.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, TextBox2.Text, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox1.Tag, TextBox2.Tag, canDecimales, UsuCodigo, codmoneda, cotizacion1, cotizacion2, verificacion, DateTimePicker1.Value.ToLongTimeString, TextBox9.Text, Label15.Text, CODEMPRESABANCO, CODCONTRATOEMPRESA, CODEMPRESABANCOOTROS)

                Dim num As String = ""

                ' This range always has at most one step: with 5 rows it runs only for i = 4, and
                ' with no rows it runs 0 To -1 and writes nothing. That last row becomes the
                ' header line, and its REFERENCIA names the file.
                For i = Math.Max(dtBanco.Rows.Count - 1, 0) To dtBanco.Rows.Count - 1
                    ' Amounts get a literal ".00" appended after the value, whatever canDecimales
                    ' holds.
                    archivo.AppendText(dtBanco.Rows(i)("MARCARH") & ";" & dtBanco.Rows(i)("CODIGOCONTRATO") & ";" & dtBanco.Rows(i)("EMAIL") & ";" & dtBanco.Rows(i)("MONEDA") & ";" & dtBanco.Rows(i)("IMPORTE") _
                                       & ".00" & ";" & dtBanco.Rows(i)("CANTIDADDOC") & ";" & dtBanco.Rows(i)("FECHAPAGO") & ";" & dtBanco.Rows(i)("REFERENCIA") & ";" & dtBanco.Rows(i)("TIPOCOBRO") &
                                       ";" & dtBanco.Rows(i)("DEBITOCREDITO") & ";" & dtBanco.Rows(i)("CUENTADEBITO") & ";" & dtBanco.Rows(i)("SUCURSALDEBITO") & ";" & dtBanco.Rows(i)("MODULODEBITO") & ";" & dtBanco.Rows(i)("MONEDADEBITO") &
                                       ";" & dtBanco.Rows(i)("OPERACIONDEBITO") & ";" & dtBanco.Rows(i)("SUBOPERACIONDEBITO") & ";" & dtBanco.Rows(i)("TIPOOPERACIONDEBITO") & vbCrLf)
                    num = dtBanco.Rows(i)("REFERENCIA")
                Next

                ' Detail lines come from rows 0 to Count-2, so every row except the header row.
                ' With 5 rows, rows 0–3 follow the header; with one row, the file holds only the
                ' header.
                For i = 0 To dtBanco.Rows.Count - 2
                    ' The SUELDOBRUTO field is followed by the fixed text ".00;//" before the
                    ' contract end date.
                    archivo.AppendText(dtBanco.Rows(i)("MARCAD") & ";" & dtBanco.Rows(i)("CONCEPTO") & ";" & _
                                        dtBanco.Rows(i)("PRIMERAPELLIDO") & ";" & dtBanco.Rows(i)("SEGUNDOAPELLIDO") & ";" & dtBanco.Rows(i)("PRIMERNOMBRE") & _
                                       ";" & dtBanco.Rows(i)("SEGUNDONOMBRE") & ";" & dtBanco.Rows(i)("PAIS") & ";" & dtBanco.Rows(i)("TIPODEDOCUMENTO") & _
                                       ";" & dtBanco.Rows(i)("NUMERODOCUMENTO") & ";" & dtBanco.Rows(i)("MONEDAEMPRESA") & ";" & dtBanco.Rows(i)("IMPORTEEMPLEADO") & _
                                       ".00" & ";" & dtBanco.Rows(i)("FECHAPAGOEM") & ";" & dtBanco.Rows(i)("MODALIDADPAGO") & ";" & dtBanco.Rows(i)("NUMERODECUENTA") & _
                                       ";" & dtBanco.Rows(i)("SUCURSALEMPLEADO") & ";" & dtBanco.Rows(i)("MONEDAEMPLEADO") & ";" & dtBanco.Rows(i)("OPERACIONEMPLEADO") & ";" & _
                                       dtBanco.Rows(i)("TIPOOPERACIONEMPLEADO") & ";" & dtBanco.Rows(i)("SUBOPERACIONEMPLEADO") & ";" & _
                                       dtBanco.Rows(i)("REFERENCIAEMPRESA") & ";" & dtBanco.Rows(i)("TIPODECONTRATO") & ";" & dtBanco.Rows(i)("SUELDOBRUTO") & _
                                       ".00;//" & ";" & dtBanco.Rows(i)("FECHAFINCONTRATO") & vbCrLf)
                Next

                ' A root folder such as "C:\" already ends in a backslash, giving
                ' "C:\ANTICIPO12.txt"; "C:\Pagos" gives "C:\Pagos\ANTICIPO12.txt". With no rows
                ' num stays empty and the name becomes "ANTICIPO.txt".
                If carpeta.EndsWith("\") Then
                    archivo.SaveFile(carpeta & "ANTICIPO" & num & ".txt", RichTextBoxStreamType.PlainText)
                Else
                    archivo.SaveFile(carpeta & "\ANTICIPO" & num & ".txt", RichTextBoxStreamType.PlainText)
                End If

                Mensaje("Exportación finalizada")

            Else
                Mensaje("Seleccione una carpeta para exportar el Archivo")
            End If

        End If

    End Sub

    ''' <summary>
    ''' Builds the control report and shows it in a maximized viewer that is not modal.
    ''' DecimalMoneda must run before the data source is built because canDecimales is one of its
    ''' arguments. When CheckBox1 is ticked, a movement number not found on the movement date stops
    ''' the report before any query runs.
    ''' </summary>
    Private Sub infControlPagoSueldo()
        Dim valor As String = "0"
        Dim FechaControl As Date = CType(Fecha1.FechaCadena, Date)
        Ver = New VerInformes
        reporte = New Reportes.infPlanillaControlAguinalBancoSudameris
        DecimalMoneda()

        Dim verificacion As Integer = 0

        If CheckBox1.Checked Then
            verificacion = 1
            If 0 = funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI = ' " & Me.Fecha1.FechaCadena & "' AND  CODTIPOMOV = " & ANTICIPO & " AND NUMMOVI", TextBox2.Text, EmpCodigo) Then
                Mensaje("Verifique el Nro del Movimiento y la Fecha .. NO existe el movimiento en esta fecha")
                TextBox2.Focus()
                Exit Sub
            End If
        End If
        ' valor is the text "0", so the query always receives a zero decimal for that argument.
        reporte.SetDataSource(informe.InfControlPagoAnticipoSueldoTorvelixSUDAMERIS(Fecha1.FechaCadena, Fecha3.FechaCadena, TextBox2.Text, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, TextBox1.Text, TextBox10.Text, CDec(valor), canDecimales, verificacion, TextBox4.Text, DateTimePicker1.Value.ToLongTimeString, TextBox9.Text, Label15.Text, CODEMPRESABANCO, CODCONTRATOEMPRESA, CODEMPRESABANCOOTROS))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

    ''' <summary>
    ''' Bank request report: the same movement check as the control report, then the query gets the
    ''' three dates, the bank and account numbers, and the free text of TextBox3 to TextBox8;
    ''' TextBox4 is guaranteed non-empty by Validaciones.
    ''' </summary>
    Private Sub InfSolicitud()
        Ver = New VerInformes
        reporte = New Reportes.InfSolicitudBanco
        DecimalMoneda()
        Dim verificacion As Integer = 0

        If CheckBox1.Checked Then
            verificacion = 1
            If 0 = funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI = ' " & Me.Fecha1.FechaCadena & "' AND  CODTIPOMOV = " & ANTICIPO & " AND NUMMOVI", TextBox2.Text, EmpCodigo) Then
                Mensaje("Verifique el Nro del Movimiento y la Fecha .. NO existe el movimiento en esta fecha")
                TextBox2.Focus()
                Exit Sub
            End If
        End If

        reporte.SetDataSource(informe.InfSolicitudAdelanto(Fecha1.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, TextBox2.Text, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox3.Text, TextBox4.Text, canDecimales, verificacion, TextBox5.Text, TextBox6.Text, TextBox7.Text, TextBox8.Text))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()


    End Sub

    ''' <summary>
    ''' Variant of the request report fed by the liquidation query. It skips the CheckBox1 movement
    ''' check, passes TextBox2.Tag instead of a verificacion flag, and has no caller in this class's
    ''' event handlers.
    ''' </summary>
    Private Sub InfSolicitudLiquidacion()
        Ver = New VerInformes
        reporte = New Reportes.InfSolicitudBanco
        DecimalMoneda()
        reporte.SetDataSource(informe.InfSolicitudAdelantoLiquidacion(Fecha1.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, TextBox2.Text, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox2.Tag, canDecimales))

        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

    Private Sub cmdlimpiar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdlimpiar.Click
        Limpiar()
    End Sub

    ''' <summary>
    ''' Takes the first row of the currency table ordered by PRIORIDAD as the default currency, then
    ''' sets the decimals and loads the rates for it, in that order because MonedaCotizacion reads
    ''' codmoneda. When no row exists it only shows a message, so the caller goes on with the
    ''' earlier codmoneda. Errors are shown together with the movement date and then rethrown.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Dim dtMoneda As DataTable
        dtMoneda = New DataTable
        Try
            dtMoneda = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
            If dtMoneda.Rows.Count <> 0 Then
                codmoneda = dtMoneda.Rows(0).Item("CODMONEDA")
                DecimalMoneda()
                MonedaCotizacion()
            Else
                Mensaje("No existe una moneda predeterminada")
            End If
        Catch ex As Exception
            Mensaje("No se pudo obtener la moneda o la cotización para la fecha " & Me.Fecha1.Text & ": " & ex.Message)
            Throw
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Reads the two selling rates of codmoneda for the movement date from the first returned row.
    ''' With no row it shows a message and leaves cotizacion1 and cotizacion2 unchanged. A bare
    ''' Throw passes any error, such as CDec on a null value, up with its stack intact, and Finally
    ''' disposes the table on every path.
    ''' </summary>
    Private Sub MonedaCotizacion()

        Dim dtcotizacionConta As DataTable
        dtcotizacionConta = New DataTable
        Try

            dtcotizacionConta = funcion.Moneda_Cotizacion(EmpCodigo, codmoneda, Fecha1.FechaCadena).Tables("Table")

            If dtcotizacionConta.Rows.Count <> 0 Then
                cotizacion1 = CDec(dtcotizacionConta.Rows(0).Item("COTIZACION1VENTA"))
                cotizacion2 = CDec(dtcotizacionConta.Rows(0).Item("COTIZACION2VENTA"))
            Else
                Mensaje("No existe una cotización cargada para la fecha " & Me.Fecha1.Text)
            End If
        Catch ex As Exception
            Throw
        Finally
            dtcotizacionConta.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Clearing the box disables the movement filter: the number, its key and its label are cleared
    ''' and the field becomes read-only, so later exports and reports send verificacion 0 and skip
    ''' the existence check.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked Then
            TextBox2.ReadOnly = False
        Else
            TextBox2.ReadOnly = True
            TextBox2.Text = ""
            TextBox2.Tag = 0
            Label4.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Web payment export: the same validation and movement check as the bank file, but without the
    ''' closed-period warning. Every returned row becomes one line, and the file is always named
    ''' Webpago.txt, so an earlier file with that name in the chosen folder is replaced.
    ''' </summary>
    Private Sub cmdWeb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdWeb.Click

        If Validaciones() Then

            Dim verificacion As Integer = 0

            If CheckBox1.Checked Then
                verificacion = 1
                If 0 = funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI = ' " & Me.Fecha1.FechaCadena & "' AND  CODTIPOMOV = " & ANTICIPO & " AND NUMMOVI", TextBox2.Text, EmpCodigo) Then
                    Mensaje("Verifique el Nro del Movimiento y la Fecha .. NO existe el movimiento en esta fecha")
                    TextBox2.Focus()
                    Exit Sub
                End If
            End If


            Dim folderDlg As New System.Windows.Forms.FolderBrowserDialog
            folderDlg.Description = "Seleccione una carpeta para exportar el Archivo"
            folderDlg.RootFolder = Environment.SpecialFolder.Desktop

            Dim carpeta As String

            If (folderDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then

                carpeta = folderDlg.SelectedPath

                folderDlg.Dispose()

                archivo.Clear()

                Try
                    MonedaPredeterminada()
                Catch
                    Exit Sub
                End Try

                dtBanco = informe.InfPagoAdelantoTorvelixWeb(Fecha1.FechaCadena, Fecha1.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, TextBox2.Text, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox1.Tag, TextBox2.Tag, canDecimales, UsuCodigo, codmoneda, cotizacion1, cotizacion2, verificacion)

                ' Each line holds five double-quoted, comma-separated fields: CI; SUCURSALDEBE, a
                ' fixed "23", NROCUENTADEBE and SUBCUENTADEBE joined into one account text;
                ' CONCEPTO; MONTO with ".00" appended; and the constant "NO".
                For i = 0 To dtBanco.Rows.Count - 1
                    archivo.AppendText(Chr(34) & dtBanco.Rows(i)("CI") & Chr(34) & "," & Chr(34) & dtBanco.Rows(i)("SUCURSALDEBE") & "23" & dtBanco.Rows(i)("NROCUENTADEBE") _
                                       & dtBanco.Rows(i)("SUBCUENTADEBE") & Chr(34) & "," & Chr(34) & dtBanco.Rows(i)("CONCEPTO") & Chr(34) & "," & Chr(34) & dtBanco.Rows(i)("MONTO") _
                                       & ".00" & Chr(34) & "," & Chr(34) & "NO" & Chr(34) & vbCrLf)
                Next

                If carpeta.EndsWith("\") Then
                    archivo.SaveFile(carpeta & "Webpago.txt", RichTextBoxStreamType.PlainText)
                Else
                    archivo.SaveFile(carpeta & "\Webpago.txt", RichTextBoxStreamType.PlainText)
                End If

                Mensaje("Exportación finalizada")

            Else
                Mensaje("Seleccione una carpeta para exportar el Archivo")
            End If

        End If
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

#Region "Manejo de fuentes"

    ''' <summary>
    ''' Shows the time picker struck out while it is unchecked (no hour given) and regular once
    ''' checked, at TAMANO1 plus 0.25 points; TAMANO1 = 8 gives 8.25.
    ''' </summary>
    Private Sub Fuente()
        If Not DateTimePicker1.Checked Then
            DateTimePicker1.Font = New Drawing.Font("Microsoft Sans Serif", CSng(CDbl(TAMANO1) + 0.25), FontStyle.Strikeout)
        Else
            DateTimePicker1.Font = New Drawing.Font("Microsoft Sans Serif", CSng(CDbl(TAMANO1) + 0.25), FontStyle.Regular)
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Keeps the strike-out in step with the picker's value and checkbox.
    ''' </summary>
    Private Sub DateTimePicker1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimePicker1.ValueChanged
        Fuente()
    End Sub

    ''' <summary>
    ''' The hour is mandatory. An unchecked picker, or a checked one whose displayed text starts
    ''' with "00", shows a message and takes focus back.
    ''' </summary>
    Private Sub DateTimePicker1_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimePicker1.Validated
        If Not DateTimePicker1.Checked Then
            MsgBox("Debe ingresar la hora. Por favor")
            Fuente()
            DateTimePicker1.Focus()
        Else
            If DateTimePicker1.Checked Then
                If DateTimePicker1.Text.Substring(0, 2) = "00" Then
                    MsgBox("Debe ingresar la hora. Por favor")
                    Fuente()
                    DateTimePicker1.Focus()
                End If

            End If

        End If
    End Sub

    ''' <summary>
    ''' Enter moves from the hour to the first free-text field.
    ''' </summary>
    Private Sub DateTimePicker1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DateTimePicker1.KeyPress
        Dim tecla As Short
        tecla = Asc(e.KeyChar)
        If tecla = 13 Then
            TextBox3.Focus()
        End If
    End Sub

    Private Sub DateTimePicker1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DateTimePicker1.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                Fecha3.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha3.TextChanged

    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub

    Private Sub Fecha1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha1.TextChanged

    End Sub

    Private Sub TextBox9_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox9.TextChanged

    End Sub

    ''' <summary>
    ''' TextBox9 sits between the movement date and the movement number in the arrow-key order.
    ''' </summary>
    Private Sub TextBox9_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox9.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                Fecha1.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged

    End Sub

    ''' <summary>
    ''' Liquidation type field: the same character filter as the other lookup fields. '*' stores the
    ''' chosen key in Tag and the number in Text, and puts the description in Label15, which the
    ''' control report and bank export pass to their queries.
    ''' </summary>
    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        Dim tecla As Short
        tecla = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            If tecla = 13 Then
                TextBox2.Focus()
            End If
            If tecla = 42 Then
                Buscar_Tabla("TIPOLIQUIDACION", "DESLIQUIDACION", "CODLIQUIDACION", "NUMLIQUIDACION", "Buscar Tipo de Liquidación")
                If Campo_clave_tablas <> 0 Then
                    TextBox9.Tag = Campo_clave_tablas
                    TextBox9.Text = Campo_numero_tablas
                    Label15.Text = Campo_descripcion_tablas
                End If
                tecla = 0
            End If
        End If
        If tecla = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Resolves the typed liquidation number into Label15 and shows whatever message
    ''' descripcion_rango returns.
    ''' </summary>
    Private Sub TextBox9_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.Validated
        Mensaje(funcion.descripcion_rango(Me.TextBox9, Me.Label15, "NUMLIQUIDACION", "TIPOLIQUIDACION", "DESLIQUIDACION", EmpCodigo))
    End Sub
End Class
