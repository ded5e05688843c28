' Collects a liquidation period, process and crediting dates, a bank and account, and an optional
' employee number range. From these it produces vacation-pay output: a bank workbook filled cell
' by cell through Excel automation, or a control report that is either shown in a Crystal viewer
' or exported to .xls. Each generation path first runs Validaciones, checks that a working-days
' row exists for Fecha2's month, and resolves currency decimals and rates into the shared fields
' canDecimales, codmoneda, cotizacion1 and cotizacion2. The employee filter goes into condicion
' before the report layer is called. Window state and both gradient colours are loaded from
' ElriVo.xml on load and written back on close, and key handlers move focus through the fields in
' one fixed ring.
Imports System.Data.OleDb
Imports System.Object
Imports System.IO
Imports System.Xml
Imports System.Configuration
Imports System.Reflection
Imports System.ComponentModel
Imports Excel = Microsoft.Office.Interop.Excel

Public Class RangoVacacionesIXBEVO
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' SQL fragment built by ArmarCondicion for InfPagoVacacionesIXBEVO. It is empty when both
    ''' employee boxes are empty, and otherwise starts with "AND" so it can be appended to an
    ''' existing WHERE clause.
    ''' </summary>
    Dim condicion As String
    ''' <summary>
    ''' Color1 and Color2 hold the colour names from the latest picker change. _Closing saves the
    ''' pickers' own Color values, not these fields.
    ''' </summary>
    Dim Color1 As String
    Dim Color2 As String
    ''' <summary>
    ''' Number of decimals for amounts. It is 0 when the currency's DECIMALES column is 0, and
    ''' CANDECIMALESIMPORTE otherwise. DecimalMoneda and the inf* subs set it.
    ''' </summary>
    Dim canDecimales As Integer
    ''' <summary>
    ''' Becomes True only when MonedaPredeterminada or MonedaCotizacion catches an exception. Each
    ''' of them resets it to False on entry, and callers exit as soon as it is set.
    ''' </summary>
    Dim errorMoneda As Boolean
    ''' <summary>
    ''' IPS percentage read from TIPOMOVIMIENTOSUELDO in VerificacionIPS and passed to
    ''' SentGenerar.IPS.
    ''' </summary>
    Dim porcentaje As Decimal
    Dim importe As Decimal
    ''' <summary>
    ''' Output mode for cmdcontrol: 0 shows the control report, 1 exports it to Excel. It is chosen
    ''' with a right-click on the button and stays as set until the next right-click.
    ''' </summary>
    Dim tipo As Integer
    Dim dtBanco As DataTable
    Dim archivo As RichTextBox = New RichTextBox
    Dim i As Integer
    ''' <summary>
    ''' Currency code used for rate lookups. MonedaPredeterminada loads it from the default
    ''' currency, and the Excel export paths overwrite it with 1.
    ''' </summary>
    Dim codmoneda As Long
    ''' <summary>
    ''' Sell rates kept as text. MonedaCotizacion fills both, and InformeExcel then replaces
    ''' cotizacion1 with the highest FACTORVENTA of currency 1.
    ''' </summary>
    Dim cotizacion1 As String
    Dim cotizacion2 As String

    ''' <summary>
    ''' Runs the IPS generation step started from VerificacionIPS.
    ''' </summary>
    Dim SentGenerar As New MireVia.Generacion

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region
    ''' <summary>
    ''' Both pickers share this handler. Refresh forces OnPaintBackground to redraw the gradient
    ''' with the new colours at once.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Handles both color pickers.
        Me.Refresh()
        ' Keeps the color names of the last change.
        Color1 = TopLeftColor.Color.Name.ToString()
        Color2 = BottomRightColor.Color.Name.ToString()
    End Sub

    ''' <summary>
    ''' Replaces the default background with a diagonal gradient from TopLeftColor to
    ''' BottomRightColor over the whole client area. The base method is not called, so only the
    ''' gradient is painted.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Use an Try/Catch block to prevent a crash when the 
        ' form is sized very small.
        Dim brush As Drawing.Drawing2D.LinearGradientBrush = Nothing
        Try
            ' LinearGradientBrush throws when the rectangle has zero width or height, as happens
            ' when the window is minimised or shrunk to nothing. The empty Catch then skips
            ' painting for that pass.
            brush = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(brush, Me.ClientRectangle)
        Catch
        Finally
            ' The brush is disposed in Finally so its GDI+ handle is released even when
            ' construction or filling fails.
            If Not brush Is Nothing Then
                brush.Dispose()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' A gradient painted for the old size would be stretched or clipped, so any resize repaints
    ''' the whole form.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Reads ElriVo.xml from the directory of the executing assembly and scans the "add" entries
    ''' under configuration/Usuario. Keys are matched against the form's Name: the bare Name sets
    ''' window state, and Name plus "Color1" or "Color2" sets a picker. Settings with no matching
    ''' entry keep their designer defaults.
    ''' </summary>
    Private Sub Configuraciones()
        '-----color recuperado------
        ' Creating FileInfo object for configuration file.
        Dim ensamblado As [Assembly] = [Assembly].GetExecutingAssembly
        Dim ubicacion As String = ensamblado.Location
        Dim directorio As String = System.IO.Path.GetDirectoryName(ubicacion)
        Dim file As New System.IO.FileInfo(directorio & "\ElriVo.xml")
        Dim xmlDoc As New System.Xml.XmlDocument()
        ' With no resolver, external DTDs and entities named in the file are not fetched while
        ' loading.
        xmlDoc.XmlResolver = Nothing
        xmlDoc.Load(file.FullName)

        ' Using XmlDocument instance, accessing list of items in 
        ' XML file contained within <Usuario> element in <configuration> element.
        For Each itemNode As XmlNode In xmlDoc("configuration")("Usuario")
            ' Reading "add" node information.
            If itemNode.Name = "add" Then
                If itemNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Only the exact text "1" maximises. Any other value, including an empty one,
                    ' gives a normal window, which matches the "1"/"0" written by _Closing.
                    If itemNode.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                ' For a form whose Name is N, the keys read here are "NColor1" and "NColor2". Each
                ' holds a colour name as produced by Color.Name in _Closing.
                If itemNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' ColorDesdeNombre reads a known name or a custom colour's hexadecimal name
                    ' without raising an error.
                    Me.TopLeftColor.Color = ColorDesdeNombre(itemNode.Attributes.GetNamedItem("value").Value.ToString())
                End If
                If itemNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(itemNode.Attributes.GetNamedItem("value").Value.ToString())
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Mirrors Configuraciones. The same entries are found by key and their values are overwritten
    ''' from the current window state and picker colours, then the whole file is saved. Only entries
    ''' that already exist are updated; no new "add" nodes are created, so a form with no entries
    ''' saves nothing of its own.
    ''' </summary>
    Private Sub _Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        '--------guardar color--------------
        Dim ensamblado As [Assembly] = [Assembly].GetExecutingAssembly
        Dim ubicacion As String = ensamblado.Location
        Dim directorio As String = System.IO.Path.GetDirectoryName(ubicacion)
        Dim file As New System.IO.FileInfo(directorio & "\ElriVo.xml")
        Dim xmlDoc As New System.Xml.XmlDocument()
        xmlDoc.XmlResolver = Nothing
        xmlDoc.Load(file.FullName)
        For Each itemNode As XmlNode In xmlDoc("configuration")("Usuario")
            If itemNode.Name = "add" Then
                If itemNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        ' A maximised window is stored as "1" and every other state as "0". A
                        ' minimised form is therefore restored as normal next time.
                        itemNode.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        itemNode.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                ' Color.Name gives a known colour's name, or a hex ARGB text for custom colours.
                ' ColorDesdeNombre reads back both forms.
                If itemNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' The colours that the pickers show now are written.
                    itemNode.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If itemNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    itemNode.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' Rewrites the whole file in place, keeping every other form's entries that were loaded
        ' with it.
        xmlDoc.Save(file.FullName)
    End Sub
    ''' <summary>
    ''' Attached to the form's KeyPress in Texto. Character code 27 is Escape, which closes the form
    ''' and so runs _Closing.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim key As Short = Asc(e.KeyChar)
        If key = 27 Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Resets every criterion and lookup label, then defaults the period to the current month.
    ''' Fecha1 gets day 1 and Fecha2 gets the month's last day.
    ''' </summary>
    Private Sub Limpiar()
        condicion = ""
        Me.Fecha1.ResetText()
        Me.Fecha2.ResetText()
        Me.Fecha3.ResetText()
        Me.Fecha4.ResetText()
        Me.TextBox1.Text = ""
        Me.TextBox10.Text = ""
        Me.TextBox3.Text = ""
        Me.TextBox2.Text = ""
        Me.Label1.Text = ""
        Me.Label22.Text = ""
        Me.Label7.Text = ""
        Me.Label4.Text = ""
        ' The date text is built in day/month/year order and parsed by CDate under the current
        ' culture, so the control receives that culture's short date.
        Me.Fecha1.Text = CDate("01/" + CStr(Now.Month) + "/" + CStr(Now.Year)).ToShortDateString
        ' DaysInMonth gives the last day. For a 30-day month the text is "30/m/yyyy", and for
        ' February it is 28 or 29 depending on the year. This default passes the last-day rule in
        ' Validaciones.
        Me.Fecha2.Text = CDate(CStr(DateTime.DaysInMonth(Now.Year, Now.Month)) + "/" + CStr(Now.Month) + "/" + Now.Year.ToString).ToShortDateString

    End Sub
    ''' <summary>
    ''' Sets captions and tooltips, fixes the movement type to VACACIONES, hides cmdGenerar and
    ''' registers the Escape handler. It runs once from _Load; a second call would attach Salir
    ''' twice.
    ''' </summary>
    Private Sub Texto()
        Me.Label14.Text = "Desde Fecha"
        Me.Label9.Text = "Hasta Fecha"
        Me.Label5.Text = "Fecha de Proceso"
        Me.Label6.Text = "Fecha de Acreditación"
        Me.Label2.Text = "Banco"
        Me.Label3.Text = "Cuenta Bancaria"

        Me.Label10.Text = "Desde Empleado"
        Me.Label8.Text = "Hasta Empleado"

        Me.Label11.Text = "Movimiento"
        ' The Tag keeps the movement code. The Text shows its NUMTIPOMOV number and Label12 shows
        ' its description, both looked up by that code for the current company.
        Me.TextBox4.Tag = VACACIONES
        Me.TextBox4.Text = funcion.Descripcion_Tabla("NUMTIPOMOV", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", VACACIONES, EmpCodigo)
        Me.Label12.Text = funcion.Descripcion_Tabla("DESTIPOMOV", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", VACACIONES, EmpCodigo)
        Me.cmdlimpiar.Text = "&Limpiar"
        Me.cmdcontrol.Text = "&Generar Listado Control"
        Me.cmdbanco.Text = "&Generar Banco Excel"
        Me.cmdGenerar.Visible = False
        Me.Tool1.SetToolTip(Me.cmdlimpiar, "Limpia los criterios del informe")
        AddHandler Me.KeyPress, AddressOf Me.Salir
    End Sub
    ''' <summary>
    ''' Order matters. Limpiar must run before Texto, because Texto fills TextBox4 and Label12 after
    ''' the clearing step. Configuraciones runs last so the saved window state and colours take
    ''' effect after the controls are set up.
    ''' </summary>
    Private Sub _Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()
    End Sub


    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
    End Sub

    ''' <summary>
    ''' After validation, MonedaPredeterminada resolves the currency. Generation then runs through
    ''' VerificacionIPS, and the output follows tipo. VerificacionIPS reports its result only
    ''' through messages, so the report step runs whether or not generation completed.
    ''' </summary>
    Private Sub cmdcontrol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdcontrol.Click
        Dim vali As Boolean
        vali = Validaciones()
        If vali = True Then
            MonedaPredeterminada()
            If errorMoneda Then Exit Sub
            VerificacionIPS()
            ' Repaints the form after the generation dialogs and progress updates, before the
            ' report is built.
            Refresh()
            If tipo = 0 Then
                infControlPagoSueldo()
            Else
                ExportarExcelDetalle()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Requires a non-zero working-days row in DIASHABILESPORMES for Fecha2's month and year. It
    ''' then reads the IPS percentage and calls SentGenerar.IPS with the resolved currency, rates,
    ''' decimals and working days, reporting progress on MDI.ProgressBar1.
    ''' </summary>
    Private Sub VerificacionIPS()
        Dim rta As String
        ' The year comes from Fecha2 parsed with CDate, so a Fecha2 in any month of one year
        ' selects that year's row for that month.
        rta = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Me.Fecha2.FechaCadena & "') AND ANUAL", CStr(Year(CDate(Me.Fecha2.FechaCadena))), EmpCodigo)
        ' An empty result means no row was found, and "0" means the row exists but holds no days.
        ' Both stop generation.
        If rta = "" Or rta = "0" Then
            mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha", Nothing)
            Exit Sub
        End If
        porcentaje = funcion.Descripcion_Tabla("ISNULL(PORCENTAJE, 0)", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", IPS, EmpCodigo)
        ' The working days are passed as a Decimal from the lookup text, and Fecha2 is passed both
        ' as the period date and as a second date argument.
        rta = SentGenerar.IPS(IPS, Fecha2.FechaCadena, UsuCodigo, EmpCodigo, codmoneda, cotizacion1, cotizacion2, "", porcentaje, canDecimales, HORASLABORALES, DIASLABORALES, VACACIONES, MENSUAL, DESTAJO, JORNAL, SUELDO, HORASEXTRAS30, CDec(rta), 0, Fecha2.FechaCadena, MDI.ProgressBar1)
        ' Only this exact message text counts as failure. Any other return value is reported as a
        ' finished generation.
        If rta = "Ha ocurrido un error! El proceso de Generación ha sido cancelado." Then
            Exit Sub
        Else
            mensaje("El proceso de Generación ha terminado", Nothing)
        End If
    End Sub
    '------------Valdiando key press-----------------
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        ' Character 13 is Enter, which moves to the next field. Character 42 is '*', which shows
        ' the control's own Mensaje text.
        Dim key As Short = Asc(e.KeyChar)
        If key = 13 Then
            Me.Fecha2.Focus()
        End If
        If key = 42 Then
            mensaje(Fecha1.Mensaje, Nothing)
        End If
    End Sub
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If key = 13 Then
            Me.TextBox3.Focus()
        End If
        If key = 42 Then
            mensaje(Fecha2.Mensaje, Nothing)
        End If
    End Sub
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        ' The character is checked against StringCadena first. Anything not found there becomes 0
        ' and is swallowed at the end, so Enter and '*' only act when they appear in StringCadena.
        Dim key As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        End If
        If key = 13 Then
            Me.TextBox10.Focus()
        End If
        If key = 42 Then
            ' '*' opens the bank lookup. A non-zero Campo_clave_tablas means a row was chosen; its
            ' code goes to Tag, its number to Text and its description to Label1.
            Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Cuenta Bancaria", "", "", "", "", "", "", "", "", "", "", "", "")
            If Not Campo_clave_tablas = 0 Then
                Me.TextBox1.Tag = Campo_clave_tablas
                Me.TextBox1.Text = Campo_numero_tablas
                Me.Label1.Text = Campo_descripcion_tablas
            End If
            ' Setting key to 0 marks the '*' as handled so it is not typed into the box.
            key = 0
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim key As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        End If
        If key = 13 Then
            Me.Fecha4.Focus()
        End If
        If key = 42 Then
            ' The account lookup is restricted to the bank whose code sits in TextBox1.Tag. Val
            ' turns an empty or missing Tag into 0.
            Buscar_Tabla("CUENTABANCARIA", "DESCRIPCION", "CODBANCO", "NUMCUENTA", "Buscar Cuenta Bancaria", "CODBANCO = " & Val(TextBox1.Tag) & " AND CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
            If Not Campo_clave_tablas = 0 Then
                Me.TextBox10.Tag = Campo_clave_tablas
                Me.TextBox10.Text = Campo_numero_tablas
                Me.Label22.Text = Campo_descripcion_tablas
            End If
            key = 0
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub Fecha4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha4.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If key = 13 Then
            Me.Fecha3.Focus()
        End If
        If key = 42 Then
            mensaje(Fecha4.Mensaje, Nothing)
        End If
    End Sub
    Private Sub Fecha3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If key = 13 Then
            Me.cmdbanco.Focus()
        End If
        If key = 42 Then
            mensaje(Fecha3.Mensaje, Nothing)
        End If
    End Sub
    '---------------Key Down--------------------
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        ' Up and Down walk one ring in opposite directions: Fecha1, Fecha2, TextBox3, TextBox2,
        ' TextBox1, TextBox10, Fecha4, Fecha3, then back to Fecha1. Handled stops the date control
        ' from also treating the arrow key itself.
        Select Case e.KeyCode
            Case Keys.Up
                Fecha3.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha2.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Texbox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox10.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Texbox10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha4.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Fecha4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox10.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha3.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Fecha3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha4.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Shows the date control's Mensaje when focus leaves it, as the '*' key does on demand.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        mensaje(Fecha1.Mensaje, Nothing)
    End Sub
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        mensaje(Fecha2.Mensaje, Nothing)
    End Sub

    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        ' descripcion_rango fills Label1 from the typed bank number and returns a message text.
        ' The Tag then receives the bank code found for that number, which the account lookup,
        ' TextBox10_Validated and InformeExcel read.
        mensaje(funcion.descripcion_rango(TextBox1, Label1, "NUMBANCO", "BANCO", "DESBANCO", EmpCodigo), Nothing)
        TextBox1.Tag = funcion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo)
    End Sub

    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        ' A zero result means the typed account number is not registered for the bank in
        ' TextBox1.Tag. Focus returns to the bank box so both can be corrected together.
        If funcion.Validar_Tabla("CODBANCO", "CUENTABANCARIA", "CODBANCO = " & TextBox1.Tag & " AND NUMCUENTA", TextBox10.Text, EmpCodigo) = 0 Then
            mensaje("Este Banco no tiene una cuenta Asignada. Verifique.....", Nothing)
            TextBox1.Focus()
        End If
    End Sub
    Private Sub Fecha4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha4.Validated
        mensaje(Fecha4.Mensaje, Nothing)
    End Sub
    Private Sub Fecha3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.Validated
        mensaje(Fecha3.Mensaje, Nothing)
    End Sub
    ''' <summary>
    ''' Checks the criteria in a fixed order, shows a message for the first failure, focuses the
    ''' offending control and returns False. It returns True only when Fecha1 and Fecha2 are
    ''' present, Fecha2 is the last day of its month, both are in the same month and year with
    ''' Fecha2 not earlier, and the process and crediting dates are present with crediting not
    ''' earlier than process.
    ''' </summary>
    Public Function Validaciones() As Boolean
        Dim ultimoDia As String
        If Me.Fecha1.FechaCadena = "" Then
            mensaje("Ingrese una fecha", Nothing)
            Me.Fecha1.Focus()
            Return False
        ElseIf Me.Fecha2.FechaCadena = "" Then
            mensaje("Ingrese una fecha", Nothing)
            Me.Fecha2.Focus()
            Return False
        End If
        ' Assembles the month's last day as "d/m/yyyy" from Fecha2's own year and month, for
        ' parsing by CDate in the current culture.
        Dim partes() As String = {CStr(DateTime.DaysInMonth(CDate(Me.Fecha2.FechaCadena).Year, CDate(Me.Fecha2.FechaCadena).Month)), "/", CDate(Me.Fecha2.FechaCadena).Month.ToString, "/", CDate(Me.Fecha2.FechaCadena).Year.ToString}
        ultimoDia = CDate(String.Concat(partes)).ToShortDateString
        ' Fecha2 must be exactly the last day. For a Fecha2 on day 15 of a 31-day month, the
        ' rebuilt date is day 31, the two differ and the check fails.
        If CDate(Fecha2.Text) <> (CDate(String.Concat(New String() {CStr(DateTime.DaysInMonth(CDate(Me.Fecha2.FechaCadena).Year, CDate(Me.Fecha2.FechaCadena).Month)), "/", CDate(Me.Fecha2.FechaCadena).Month.ToString, "/", CDate(Me.Fecha2.FechaCadena).Year.ToString}))).ToShortDateString Then
            mensaje("La fecha Hasta debe ser el ultimo dia del mes del Periodo de Liquidación", Nothing)
            Me.Fecha2.Focus()
            Return False
        ElseIf Not Me.Fecha1.FechaCadena = "" Then
            ' Because Fecha2 is already the month's last day, this test only fails when Fecha1
            ' falls in another month or year. Fecha2 is then cleared so the period is entered
            ' again.
            If Not Me.Fecha1.FechaDate.Month = Me.Fecha2.FechaDate.Month Or Not Me.Fecha1.FechaDate.Year = Me.Fecha2.FechaDate.Year Then
                mensaje("La Fecha desde debe ser del mismo mes y del mismo año que la Fecha hasta", Nothing)
                Me.Fecha2.ResetText()
                Me.Fecha2.Focus()
                Return False
            End If
        End If
        ' Within the same month this compares only the days. Equal dates pass, because only a
        ' strictly earlier Fecha2 is rejected.
        If (Me.Fecha2.FechaDate < Me.Fecha1.FechaDate) Then
            mensaje("La fecha debe ser mayor", Nothing)
            Me.Fecha2.Focus()
            Return False
        End If
        If Me.Fecha4.FechaCadena = "" Then
            mensaje("Ingrese la Fecha de Proceso", Nothing)
            Me.Fecha4.Focus()
            Return False
        ElseIf Me.Fecha3.FechaCadena = "" Then
            mensaje("Ingresela fecha de Acreditación", Nothing)
            Me.Fecha3.Focus()
            Return False
        ElseIf CDate(Me.Fecha3.FechaCadena) < CDate(Me.Fecha4.FechaCadena) Then
            mensaje("La fecha de Acreditación debe ser mayor o igual a la Fecha de Proceso", Nothing)
            Me.Fecha3.Focus()
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' The bank export additionally needs the working-days row and a bank number. The account box
    ''' is not checked here, and its text is passed on as typed.
    ''' </summary>
    Private Sub cmdbanco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdbanco.Click
        If Validaciones() = True Then
            Dim resp As String
            resp = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Fecha2.FechaCadena & "') AND ANUAL", CDate(Fecha2.FechaCadena).Year, EmpCodigo)
            If resp = "" Or resp = "0" Then
                mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha", Nothing)
                Exit Sub
            End If
            If TextBox1.Text = "" Then
                mensaje("Ingrese un Banco", Nothing)
                Exit Sub
            End If
            infVacacionesBancoIxbevo()
        End If
    End Sub
    Private Sub infSueldosJornalesSemestrales()
        Ver = New VerInformes
        ' Decimals come from the currency MONEDA1. A DECIMALES value of 0 gives 0, and any other
        ' value gives CANDECIMALESIMPORTE.
        If CDbl(funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo)) = 0 Then canDecimales = 0 Else canDecimales = CANDECIMALESIMPORTE
        InformeExcel()
    End Sub
    ''' <summary>
    ''' Same steps as infSueldosJornalesSemestrales: sets canDecimales from MONEDA1, then builds the
    ''' bank workbook through InformeExcel.
    ''' </summary>
    Private Sub infVacacionesBancoIxbevo()
        Ver = New VerInformes
        If CDbl(funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo)) = 0 Then canDecimales = 0 Else canDecimales = CANDECIMALESIMPORTE
        InformeExcel()
    End Sub

    ''' <summary>
    ''' Builds the employee range filter from the two number boxes. Single quotes are doubled so a
    ''' typed quote stays inside the SQL literal. With "100" and "200" the result is "AND
    ''' E.NUMEMPLEADO &gt;= '100' AND E.NUMEMPLEADO &lt;= '200' ". With only the lower box filled,
    ''' the result is the &gt;= part alone.
    ''' </summary>
    Private Sub ArmarCondicion()
        condicion = ""
        ' The three conditions are mutually exclusive, so at most one branch adds text. The &= in
        ' the later branches therefore appends to an empty string.
        If TextBox3.Text.Length <> 0 And Me.TextBox2.Text.Length <> 0 Then
            condicion = "AND E.NUMEMPLEADO >= '" & Replace(TextBox3.Text, "'", "''") & "' AND E.NUMEMPLEADO <= '" & Replace(TextBox2.Text, "'", "''") & "' "
        End If
        If TextBox3.Text.Length <> 0 And TextBox2.Text.Length = 0 Then
            condicion &= "AND E.NUMEMPLEADO >= '" & Replace(TextBox3.Text, "'", "''") & "'"
        End If
        If TextBox3.Text.Length = 0 And TextBox2.Text.Length <> 0 Then
            condicion &= "AND E.NUMEMPLEADO <= '" & Replace(TextBox2.Text, "'", "''") & "' "
        End If
    End Sub

    ''' <summary>
    ''' Resolves rates, checks working days, asks for the output file, builds the filter, fetches
    ''' the detail DataSet and writes the workbook. MonedaCotizacion runs with whatever codmoneda
    ''' holds at that moment, 0 if no earlier call set it. codmoneda becomes 1 only afterwards.
    ''' </summary>
    Private Sub InformeExcel()
        Dim rta As String
        Dim dsEx As DataSet
        Dim desdefecha As Date
        Dim pathArc As String
        Dim nomArc As String
        Dim dialogo As FolderBrowserDialog
        desdefecha = CDate(Fecha2.FechaCadena)
        MonedaCotizacion()
        If errorMoneda Then Exit Sub
        rta = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Fecha2.FechaCadena & "') AND ANUAL", CStr(desdefecha.Year), EmpCodigo)
        If rta = "" Or rta = "0" Then
            mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha", Nothing)
            Exit Sub
        End If

        nomArc = ""
        dsEx = New DataSet
        Dim i As Integer = 0
        ' cotizacion1 is replaced by the highest FACTORVENTA stored for currency 1. cotizacion2
        ' keeps the value set by MonedaCotizacion.
        cotizacion1 = funcion.Descripcion_Tabla("MAX(FACTORVENTA)", "COTIZACION", "CODMONEDA", "1", EmpCodigo)
        codmoneda = 1

        dialogo = New FolderBrowserDialog()
        dialogo.Description = "Seleccione una carpeta para exportar el Archivo"
        dialogo.RootFolder = Environment.SpecialFolder.MyComputer
        pathArc = ""
        ' dlExportar supplies a full file path through FileName. That path is what CreaObjetoExcel
        ' passes to SaveAs.
        If dlExportar.ShowDialog() = DialogResult.OK Then
            pathArc = dlExportar.FileName
        End If
        ' Cancelling the dialog leaves pathArc empty, and the export stops before any data is
        ' queried.
        If pathArc Is Nothing Or pathArc = "" Then
            mensaje("No ha Seleccionado directorio para exportar", Nothing)
            Exit Sub
        End If
        ArmarCondicion()
        ' The bank is passed both as the typed number and as the code in TextBox1.Tag, together
        ' with the account text, working days, decimals, currency, both rates, user and employee
        ' filter.
        dsEx = informe.InfPagoVacacionesIXBEVO(Me.Fecha1.FechaCadena, Me.Fecha2.FechaCadena, Me.Fecha3.FechaCadena, Me.Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, CStr(HORASLABORALES), HORASLABORALES, CStr(DIASLABORALES), INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox1.Tag, CDec(rta), canDecimales, codmoneda, cotizacion1, cotizacion2, UsuCodigo, SUELDO, condicion, PAGOVACACIONES)
        CreaObjetoExcel(dsEx, pathArc)
    End Sub
    ''' <summary>
    ''' Performs the same sequence as InformeExcel: rates, working-days check, file choice, employee
    ''' filter, detail query and workbook creation.
    ''' </summary>
    Private Sub InformeExcel_VacacionesIxbevo()
        Dim rta As String
        Dim dsEx As DataSet
        Dim desdefecha As Date
        Dim pathArc As String
        Dim nomArc As String
        Dim dialogo As FolderBrowserDialog
        desdefecha = CDate(Fecha2.FechaCadena)
        MonedaCotizacion()
        If errorMoneda Then Exit Sub
        rta = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Fecha2.FechaCadena & "') AND ANUAL", CStr(desdefecha.Year), EmpCodigo)
        If rta = "" Or rta = "0" Then
            mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha", Nothing)
            Exit Sub
        End If

        nomArc = ""
        dsEx = New DataSet
        Dim i As Integer = 0
        cotizacion1 = funcion.Descripcion_Tabla("MAX(FACTORVENTA)", "COTIZACION", "CODMONEDA", "1", EmpCodigo)
        codmoneda = 1

        dialogo = New FolderBrowserDialog()
        dialogo.Description = "Seleccione una carpeta para exportar el Archivo"
        dialogo.RootFolder = Environment.SpecialFolder.MyComputer
        pathArc = ""
        If dlExportar.ShowDialog() = DialogResult.OK Then
            pathArc = dlExportar.FileName
        End If
        If pathArc Is Nothing Or pathArc = "" Then
            mensaje("No ha Seleccionado directorio para exportar", Nothing)
            Exit Sub
        End If
        ArmarCondicion()
        dsEx = informe.InfPagoVacacionesIXBEVO(Me.Fecha1.FechaCadena, Me.Fecha2.FechaCadena, Me.Fecha3.FechaCadena, Me.Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, CStr(HORASLABORALES), HORASLABORALES, CStr(DIASLABORALES), INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox1.Tag, CDec(rta), canDecimales, codmoneda, cotizacion1, cotizacion2, UsuCodigo, SUELDO, condicion, PAGOVACACIONES)
        CreaObjetoExcel(dsEx, pathArc)
    End Sub

    ''' <summary>
    ''' Starts Excel late-bound, adds a workbook and fills its first sheet. Row 1 holds the headers
    ''' NRO_CTA, IMPORTE, NOMBRE, NRO_DOC and CARGO, and each row of the "Detalle" view follows from
    ''' row 2. Excel is then made visible and the workbook is saved under fileName. The header cells
    ''' are written inside the loop, so with zero rows the saved sheet is empty.
    ''' </summary>
    Public Sub CreaObjetoExcel(ByVal dsEx As DataSet, ByVal fileName As String)
        Dim dt As New DataTable
        Dim i As Long
        Dim oExcel As Object
        Dim oBook As Object
        oExcel = CreateObject("Excel.Application")
        oBook = oExcel.Workbooks.Add
        Dim oSheet As Excel.Worksheet = CType(oBook.Worksheets(1), Excel.Worksheet)
        i = 0
        Dim fila As Long = 1
        For i = 0 To dsEx.Tables("Detalle").DefaultView.Count - 1
            ' fila starts at 1 and grows before any data cell is written, so view row i lands on
            ' sheet row i + 2. For example, i = 0 goes to row 2.
            fila = fila + 1
            oSheet.Cells(1, 1) = "NRO_CTA"
            oSheet.Cells(1, 1).Font.Bold = False
            oSheet.Cells(1, 1).Font.Size = 11
            oSheet.Cells(1, 1).Font.Name = "Arial"
            oSheet.Range("A1", "A1").MergeCells = True
            oSheet.Range("A1", "A1").MergeCells = True
            oSheet.Range("A1", "A1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("A1", "A1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            ' Of the two horizontal alignments set on each header, the later one wins, so headers
            ' end up left-aligned.
            oSheet.Range("A1", "A1").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            oSheet.Cells(1, 2) = "IMPORTE"
            oSheet.Cells(1, 2).Font.Bold = False
            oSheet.Cells(1, 2).Font.Name = "Arial"
            oSheet.Cells(1, 2).Font.Size = 11
            oSheet.Range("B1", "B1").MergeCells = True
            oSheet.Range("B1", "B1").MergeCells = True
            oSheet.Range("B1", "B1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("B1", "B1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("B1", "B1").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            oSheet.Cells(1, 3) = "NOMBRE"
            oSheet.Cells(1, 3).Font.Bold = False
            oSheet.Cells(1, 3).Font.Name = "Arial"
            oSheet.Cells(1, 3).Font.Size = 11
            oSheet.Range("C1", "C1").MergeCells = True
            oSheet.Range("C1", "C1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("C1", "C1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("C1", "C1").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            oSheet.Cells(1, 4) = "NRO_DOC"
            oSheet.Cells(1, 4).Font.Bold = False
            oSheet.Cells(1, 4).Font.Name = "Arial"
            oSheet.Cells(1, 4).Font.Size = 11
            oSheet.Range("D1", "D1").MergeCells = True
            oSheet.Range("D1", "D1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("D1", "D1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("D1", "D1").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            oSheet.Cells(1, 5) = "CARGO"
            oSheet.Cells(1, 5).Font.Bold = False
            oSheet.Cells(1, 5).Font.Name = "Arial"
            oSheet.Cells(1, 5).Font.Size = 11
            oSheet.Range("E1", "E1").MergeCells = True
            oSheet.Range("E1", "E1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("E1", "E1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("E1", "E1").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            ' Tables("detalle") finds the "Detalle" table because DataSet table lookup falls back
            ' to a case-insensitive match. Column mapping is Campo1 for the account, Numero2 for
            ' the amount, then Campo3, Campo4 and Campo5.
            oSheet.Cells(fila, 1) = dsEx.Tables("detalle").DefaultView(i).Item("Campo1")
            oSheet.Cells(fila, 1).Font.Name = "Arial"
            oSheet.Cells(fila, 1).Font.Size = 8
            oSheet.Cells(fila, 1).HorizontalAlignment = Excel.Constants.xlLeft
            oSheet.Cells(fila, 2) = dsEx.Tables("detalle").DefaultView(i).Item("Numero2")
            oSheet.Cells(fila, 2).Font.Name = "Arial"
            oSheet.Cells(fila, 2).Font.Size = 8
            oSheet.Cells(fila, 2).HorizontalAlignment = Excel.Constants.xlLeft
            oSheet.Cells(fila, 3) = dsEx.Tables("detalle").DefaultView(i).Item("Campo3")
            oSheet.Cells(fila, 3).Font.Name = "Arial"
            oSheet.Cells(fila, 3).Font.Size = 8
            oSheet.Cells(fila, 3).HorizontalAlignment = Excel.Constants.xlLeft
            oSheet.Cells(fila, 4) = dsEx.Tables("detalle").DefaultView(i).Item("Campo4")
            oSheet.Cells(fila, 4).Font.Name = "Arial"
            oSheet.Cells(fila, 4).Font.Size = 8
            oSheet.Cells(fila, 4).HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Cells(fila, 4).VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Cells(fila, 4).HorizontalAlignment = Excel.Constants.xlLeft
            oSheet.Cells(fila, 5) = dsEx.Tables("detalle").DefaultView(i).Item("Campo5")
            oSheet.Cells(fila, 5).Font.Name = "Arial"
            oSheet.Cells(fila, 5).Font.Size = 8
            oSheet.Cells(fila, 5).HorizontalAlignment = Excel.Constants.xlLeft
        Next
        ' Excel is shown before saving and left open for the user. SaveAs writes the file in the
        ' format Excel chooses for that name.
        oExcel.Visible = True
        oBook.SaveAs(fileName)

    End Sub
    ''' <summary>
    ''' Builds the control report for the period and shows it maximised in a new VerInformes window
    ''' without blocking this form. canDecimales is set before the data is fetched, because the
    ''' report query receives it.
    ''' </summary>
    Private Sub infControlPagoSueldo()
        Dim rta As String
        Dim desdefecha As Date
        desdefecha = CDate(Fecha2.FechaCadena)
        Ver = New VerInformes
        reporte = New Reportes.InfControlPagoSueldo
        DecimalMoneda()
        rta = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Fecha2.FechaCadena & "') AND ANUAL", CStr(desdefecha.Year), EmpCodigo)
        If rta = "" Or rta = "0" Then
            mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha", Nothing)
            Exit Sub
        End If
        ' The query takes the period, process and crediting dates, movement codes, the bank and
        ' account texts, the working days and the decimals. It does not take the employee filter
        ' or currency rates.
        reporte.SetDataSource(informe.InfControlPagoSueldo(Fecha1.FechaCadena, Fecha2.FechaCadena, Me.Fecha3.FechaCadena, Me.Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, CStr(HORASLABORALES), HORASLABORALES, CStr(DIASLABORALES), INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, Me.TextBox1.Text, Me.TextBox10.Text, CDec(rta), canDecimales))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()

    End Sub
    ''' <summary>
    ''' Same pattern as infControlPagoSueldo, using the bank request report and InfSolicitud. Unlike
    ''' the control report, the SUELDO code is not passed.
    ''' </summary>
    Private Sub InfSolicitud()
        Dim rta As String
        Dim desdefecha As Date
        desdefecha = CDate(Fecha2.FechaCadena)
        Ver = New VerInformes
        reporte = New Reportes.InfSolicitudBanco
        DecimalMoneda()
        rta = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Fecha2.FechaCadena & "') AND ANUAL", CStr(desdefecha.Year), EmpCodigo)
        If rta = "" Or rta = "0" Then
            mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha", Nothing)
            Exit Sub
        End If
        reporte.SetDataSource(informe.InfSolicitud(Fecha1.FechaCadena, Fecha2.FechaCadena, Me.Fecha3.FechaCadena, Me.Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, CStr(HORASLABORALES), HORASLABORALES, CStr(DIASLABORALES), INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, Me.TextBox1.Text, Me.TextBox10.Text, CDec(rta), canDecimales))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()

    End Sub

    Private Sub cmdlimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdlimpiar.Click
        Limpiar()
    End Sub

    ''' <summary>
    ''' Builds the control report without a viewer, asks for a folder and a file name, exports it as
    ''' Excel to "&lt;folder&gt;\&lt;name&gt;.xls" and opens the file. Cancelling the folder dialog
    ''' ends the method with nothing exported.
    ''' </summary>
    Private Sub ExportarExcelDetalle()
        Dim rta As String
        Dim dialogo As FolderBrowserDialog
        Dim rptControl As Reportes.InfControlPagoSueldo
        Dim ubica As String
        Dim archivo As String
        Dim partes As String()
        Dim direc As String
        Dim arch As String
        Dim proceso As System.Diagnostics.Process
        Dim desdefecha As Date
        desdefecha = CDate(Fecha2.FechaCadena)
        rta = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Fecha2.FechaCadena & "') AND ANUAL", CStr(desdefecha.Year), EmpCodigo)
        If rta = "" Or rta = "0" Then
            mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha", Nothing)
            Exit Sub
        End If
        rptControl = New Reportes.InfControlPagoSueldo
        rptControl.SetDataSource(informe.InfControlPagoSueldo(Fecha1.FechaCadena, Fecha2.FechaCadena, Me.Fecha3.FechaCadena, Me.Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, CStr(HORASLABORALES), HORASLABORALES, CStr(DIASLABORALES), INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, Me.TextBox1.Text, Me.TextBox10.Text, CDec(rta), canDecimales))
        dialogo = New FolderBrowserDialog
        dialogo.ShowNewFolderButton = True
        dialogo.RootFolder = Environment.SpecialFolder.Desktop
        If dialogo.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ubica = dialogo.SelectedPath
            archivo = InputBox("Ingrese Nombre del Archivo", "Exportar a Excel")
            If archivo = "" Then
                ' With no name entered, the name is today's ddMMyyyy text, then the month number
                ' without padding, then the same ddMMyyyy text again.
                archivo = Today.ToString("ddMMyyyy") & Now.Month & Today.ToString("ddMMyyyy")
            End If
            rptControl.ExportToDisk(CrystalDecisions.[Shared].ExportFormatType.Excel, System.IO.Path.Combine(ubica, archivo & ".xls"))
            proceso = New System.Diagnostics.Process
            ' For a local path the part before the first colon plus ":" gives the drive, for
            ' example "C:". A path with no colon yields the whole path followed by ":".
            partes = ubica.Split(":"c)
            direc = partes(0) & ":"
            arch = System.IO.Path.Combine(ubica, archivo & ".xls")
            proceso.StartInfo.WorkingDirectory = direc
            proceso.StartInfo.FileName = arch
            ' Opens the exported file with the program associated with .xls.
            proceso.Start()
            ' Close only releases this Process component; the program that opened the file keeps
            ' running.
            proceso.Close()
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Right-clicking asks for the report type. Only the answer "2" selects export (tipo 1). Any
    ''' other answer, including an empty one from Cancel, selects the viewer.
    ''' </summary>
    Private Sub cmdcontrol_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdcontrol.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim resp As String
            resp = InputBox("Ingrese el tipo de reporte" & vbCrLf & "1 Visualizar " & vbCrLf & "2 Exportar a Excell")
            If resp = "2" Then
                tipo = 1
            Else
                tipo = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Takes the first row of the default currency list ordered by PRIORIDAD, stores its code, sets
    ''' decimals and loads that currency's rates. An empty list only shows a message; errorMoneda
    ''' stays False, so cmdcontrol_Click continues with the previous codmoneda.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Try
            errorMoneda = False
            Dim dtMoneda As New DataTable
            dtMoneda = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
            If dtMoneda.Rows.Count <> 0 Then
                ' Takes the first row returned by Predeterminado. Any exception is shown and
                ' sets errorMoneda, so that the callers stop.
                codmoneda = CLng(dtMoneda.Rows(0).Item("CODMONEDA"))
                DecimalMoneda()
                ' MonedaCotizacion resets errorMoneda itself, so after this call the flag reflects
                ' only the rate lookup, unless a later exception here sets it again.
                MonedaCotizacion()

            Else

                mensaje("No existe una moneda predeterminada", Nothing)

            End If
        Catch ex As Exception
            errorMoneda = True
            mensaje(ex.Message, Nothing)
        Finally

        End Try

    End Sub
    ''' <summary>
    ''' Decimals follow currency MONEDA1, not codmoneda. A DECIMALES value of 0 gives 0 decimals,
    ''' and any other value gives CANDECIMALESIMPORTE.
    ''' </summary>
    Private Sub DecimalMoneda()
        If CDbl(funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo)) = 0 Then canDecimales = 0 Else canDecimales = CANDECIMALESIMPORTE
    End Sub
    ''' <summary>
    ''' Reads the sell rates for codmoneda on Fecha2's date from the first returned row. No row
    ''' leaves both rates unchanged and errorMoneda False. A conversion or query exception shows its
    ''' message and sets errorMoneda.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Dim dtMoneda As New DataTable

        Try
            errorMoneda = False
            dtMoneda = funcion.Moneda_Cotizacion(EmpCodigo, codmoneda, Fecha2.FechaCadena).Tables("Table")
            If dtMoneda.Rows.Count <> 0 Then
                ' Rates are read as Decimal but stored in String fields, so they become text in
                ' the current culture. Exceptions are shown and set errorMoneda.
                cotizacion1 = CDec(dtMoneda.Rows(0).Item("COTIZACION1VENTA"))
                cotizacion2 = CDec(dtMoneda.Rows(0).Item("COTIZACION2VENTA"))
            Else
                mensaje("No existe una cotización cargada para la fecha " & Fecha1.Text & "", Nothing)

            End If
        Catch ex As Exception
            errorMoneda = True
            mensaje(ex.Message, Nothing)
        Finally
            ' The table is disposed in Finally so it is released on every path, including the
            ' error path.
            dtMoneda.Dispose()
        End Try
    End Sub

    Private Sub Fecha3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha3.TextChanged

    End Sub


    ''' <summary>
    ''' Part of the same Up/Down focus ring: Up goes to Fecha2 and Down to TextBox2.
    ''' </summary>
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Lower bound of the employee range. Characters outside StringCadena are dropped. '*' opens an
    ''' employee search that can also filter by name, document and IPS number, then puts the number
    ''' in Text and the trimmed surname and name in Label7.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        End If
        If key = 13 Then
            Me.TextBox2.Focus()
        End If
        If key = 42 Then
            Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
            If Not Campo_clave_tablas = 0 Then
                Me.TextBox3.Tag = Campo_clave_tablas
                Me.TextBox3.Text = Campo_numero_tablas
                ' The name is looked up again by the chosen code, so Label7 shows surname and name
                ' rather than the lookup's own description field.
                Me.Label7.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
            End If
            key = 0
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub

    ''' <summary>
    ''' Fills Label7 from the typed number and shows any returned message. The Tag is not updated
    ''' here; ArmarCondicion reads only the Text.
    ''' </summary>
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        mensaje(funcion.descripcion_rango(TextBox3, Label7, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo), Nothing)
    End Sub

    ''' <summary>
    ''' Up returns to TextBox3 and Down continues to the bank box, keeping the ring order.
    ''' </summary>
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox3.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Upper bound of the employee range, handled like TextBox3. The chosen employee's number and
    ''' name go to TextBox2 and Label4.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim key As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        End If
        If key = 13 Then
            Me.TextBox1.Focus()
        End If
        If key = 42 Then

            Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
            If Not Campo_clave_tablas = 0 Then
                Me.TextBox2.Tag = Campo_clave_tablas
                Me.TextBox2.Text = Campo_numero_tablas
                Me.Label4.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
            End If
            key = 0
        End If
        If key = 0 Then
            e.Handled = True
        End If

    End Sub


    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged

    End Sub

    ''' <summary>
    ''' Fills Label4 from the typed upper-bound number and shows any message the lookup returns.
    ''' </summary>
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        mensaje(funcion.descripcion_rango(TextBox2, Label4, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo), Nothing)
    End Sub

    Private Sub Fecha2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha2.TextChanged

    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub
End Class
