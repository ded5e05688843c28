' Drives a Windows Forms screen that collects a liquidation period, a liquidation-type range, a
' bank and account, process and credit dates and payment texts, and turns them into bank payment
' output. The generate and export buttons run Validaciones and then ArmarCondicion. The form's
' dates and the shared condicion filter then feed the informe data calls, whose results go to
' Crystal report viewers, an Excel file, or fixed-name text files written through the archivo
' buffer. The two text exports call MonedaPredeterminada first, which fills codmoneda,
' canDecimales and the two rate fields those calls receive. Window state and gradient colours are
' read from an XML settings file at Load and written back on Closing, while Enter and the arrow
' keys walk the fields in a fixed order.
Imports Funcion
Imports System.ComponentModel
Imports Microsoft.Office.Interop.Excel
Imports System.Xml
Imports System.IO


Public Class RangoPagoComplemento

    ''' <summary>
    ''' Extra SQL filter on the liquidation-type number. ArmarCondicion builds it and every report
    ''' and export query receives it; an empty value means no range filter.
    ''' </summary>
    Private condicion As String
    Private Color1, Color2 As String
    ''' <summary>
    ''' Decimal places handed to the queries. DecimalMoneda sets it to 0 or to CANDECIMALESIMPORTE.
    ''' </summary>
    Private canDecimales As Integer
    Private porcentaje, importe As Decimal
    ''' <summary>
    ''' Chooses what the control button produces: 0 shows the control report, and any other value
    ''' exports the detail to Excel instead.
    ''' </summary>
    Private tipo As Integer
    ''' <summary>
    ''' Rows from the latest bank or web export query, read by index while the text file is written.
    ''' </summary>
    Private dtBanco As DataTable
    ''' <summary>
    ''' Serves as a text buffer for the export files: it is cleared, lines are appended one at a
    ''' time, and SaveFile then writes it as plain text.
    ''' </summary>
    Dim archivo As New RichTextBox
    ''' <summary>
    ''' Field used as the loop counter in both export loops, written as For Me.i.
    ''' </summary>
    Dim i As Integer
    ''' <summary>
    ''' Code of the default currency. MonedaPredeterminada sets it, and MonedaCotizacion and the
    ''' export queries read it.
    ''' </summary>
    Private codmoneda As Long
    ''' <summary>
    ''' Selling rates from MonedaCotizacion, held as text converted from Decimal with the current
    ''' culture and passed on to the export queries.
    ''' </summary>
    Dim cotizacion1 As String
    Dim cotizacion2 As String

    ''' <summary>
    ''' Refresh repaints the gradient right away. The color names of the last change are kept.
    ''' </summary>
    Private Sub ColorChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        Me.Refresh()
        Me.Color1 = Me.TopLeftColor.Color.Name.ToString
        Me.Color2 = Me.BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Paints the whole client area with a diagonal gradient running from TopLeftColor to
    ''' BottomRightColor. A zero-sized client area, as when minimized, makes the brush constructor
    ''' throw; the empty Catch drops that so nothing is painted. Finally disposes the brush whenever
    ''' one was created.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim RRHH As System.Drawing.Brush = Nothing
        Try
            RRHH = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, Me.TopLeftColor.Color, Me.BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(RRHH, Me.ClientRectangle)
        Catch
        Finally
            If Not RRHH Is Nothing Then RRHH.Dispose()
        End Try
    End Sub

    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' A resize changes ClientRectangle, so the whole gradient must be repainted over the new
        ' area and not only over the newly exposed strip.
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' This reads ElriVo.xml next to the executing assembly. Load throws if the file is missing.
    ''' </summary>
    Private Sub Configuraciones()
        Dim RRHH As System.Reflection.Assembly
        Dim strLocation As String
        Dim carpeta As String
        ' The settings file is found from the executing assembly's Location rather than the
        ' current directory, so the same file is used whatever folder the program was started
        ' from.
        RRHH = Reflection.Assembly.GetExecutingAssembly
        strLocation = RRHH.Location
        carpeta = System.IO.Path.GetDirectoryName(strLocation)
        Dim archivoXml As New IO.FileInfo(carpeta & "\ElriVo.xml")
        Dim xdocument As New System.Xml.XmlDocument
        ' With no resolver, Load fetches no external DTDs or entities that the file may reference.
        xdocument.XmlResolver = Nothing
        xdocument.Load(archivoXml.FullName)
        Dim xnode As System.Xml.XmlNode
        ' Only add children of configuration/Usuario are read, and each one needs both key and
        ' value attributes. The key is the form's Name for the window state, or Name plus Color1
        ' or Color2 for the two gradient ends. If Usuario is absent the indexer yields Nothing and
        ' the loop throws.
        For Each xnode In xdocument("configuration")("Usuario")
            If xnode.Name = "add" Then
                If xnode.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' '1' means maximized; any other value, including '0', restores Normal.
                    If xnode.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If

                If xnode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' ColorDesdeNombre turns the stored text back into a Color. That text is what
                    ' _Closing wrote from Color.Name.
                    Me.TopLeftColor.Color = ColorDesdeNombre(xnode.Attributes.GetNamedItem("value").Value.ToString)
                End If

                If xnode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(xnode.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' This writes back only keys that already exist in the file; missing keys are not added.
    ''' The pickers' current colours are written.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim RRHH As System.Reflection.Assembly
        Dim strLocation As String
        Dim carpeta As String
        ' The file is located in the same way as in Configuraciones, so loading and saving agree
        ' on where the settings live.
        RRHH = Reflection.Assembly.GetExecutingAssembly
        strLocation = RRHH.Location
        carpeta = System.IO.Path.GetDirectoryName(strLocation)
        Dim archivoXml As New IO.FileInfo(carpeta & "\ElriVo.xml")
        Dim xdocument As New System.Xml.XmlDocument
        xdocument.XmlResolver = Nothing
        xdocument.Load(archivoXml.FullName)
        Dim xnode As System.Xml.XmlNode
        For Each xnode In xdocument("configuration")("Usuario")
            If xnode.Name = "add" Then
                If xnode.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Any state other than Maximized, Minimized included, is saved as '0' and is
                    ' restored as Normal next time.
                    If Me.WindowState = FormWindowState.Maximized Then
                        xnode.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        xnode.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If

                If xnode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' Color.Name gives a known colour's name, or for other colours the ARGB hex
                    ' text. ColorDesdeNombre has to accept either form on the next load.
                    xnode.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If

                If xnode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    xnode.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' Save overwrites the whole file with the edited document on every close, including a
        ' close triggered by Escape.
        xdocument.Save(archivoXml.FullName)
    End Sub

    ''' <summary>
    ''' Registered on the form's KeyPress by Texto rather than through Handles. Escape (27) closes
    ''' the form, and the close runs _Closing, which saves the settings.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Select Case KeyAscii
            Case 27
                Me.Close()
        End Select
    End Sub

    Private Sub Limpiar()
        condicion = ""
        Fecha1.ResetText()
        Fecha2.ResetText()
        Fecha3.ResetText()
        Fecha4.ResetText()
        TextBox1.Text = ""
        TextBox10.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox2.Text = ""
        TextBox5.Text = ""
        Label7.Text = ""
        Label11.Text = ""
        Label1.Text = ""
        TextBox6.Text = ""
        TextBox7.Text = ""
        TextBox8.Text = ""
        TextBox9.Text = ""
        Label22.Text = ""
        ' Defaults the period to the current month: the first day here and the last day below,
        ' found through DaysInMonth. Both are built as day/month/year text, parsed by CDate with
        ' the current culture and shown in short date form. For a leap-year February, DaysInMonth
        ' gives 29, so the text becomes '29/2/' followed by the year.
        Fecha1.Text = CDate("01/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString
        Fecha2.Text = CDate(DateTime.DaysInMonth(Now.Year, Now.Month) & "/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString
    End Sub

    Private Sub Texto()
        Label14.Text = "Desde Fecha"
        Label9.Text = "Hasta Fecha"
        Label10.Text = "Desde Tipo Liquidación"
        Label12.Text = "Hasta Tipo Liquidación"
        Label5.Text = "Fecha de Proceso"
        Label6.Text = "Fecha de Acreditación"
        Label2.Text = "Banco"
        Label3.Text = "Cuenta Bancaria"
        Label8.Text = "Atención de "
        Label4.Text = "Concepto de Pago"
        ' The & marks the Alt accelerator letter in each caption.
        cmdGenerar.Text = "&Generar Solicitud"
        cmdlimpiar.Text = "&Limpiar"
        cmdcontrol.Text = "&Generar Listado Control"
        cmdbanco.Text = "&Generar Banco Txt"
        Tool1.SetToolTip(Me.cmdGenerar, "Inicia la Generación del Movimiento")
        Tool1.SetToolTip(Me.cmdlimpiar, "Limpia los criterios del informe")
        ' Texto must run only once per form instance, because each call attaches one more Salir
        ' handler.
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub


    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Order matters: Limpiar sets the default dates first, Texto wires up Escape, and
        ' Configuraciones runs last so that the saved window state and colours take effect.
        AsignarEventos(Me)
        Limpiar()
        Call Texto()
        Configuraciones()
    End Sub

    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
        ' Validation comes first. ArmarCondicion must then rebuild condicion, because InfSolicitud
        ' passes it to the query.
        If Validaciones() Then
            ArmarCondicion()
            InfSolicitud()
        End If
    End Sub

    Private Sub cmdcontrol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdcontrol.Click
        If Validaciones() Then
            ArmarCondicion()
            ' The report path refreshes canDecimales through DecimalMoneda; the Excel path uses
            ' canDecimales as it already stands.
            If tipo = 0 Then
                infControlPagoSueldo()
            Else
                ExportarExcelDetalle()
            End If
        End If
    End Sub

    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' Enter (13) moves to the next field in the entry order, and '*' (42) shows the text held
        ' in the date control's Mensaje property.
        If KeyAscii = 13 Then
            Fecha2.Focus()
        End If
        If KeyAscii = 42 Then
            Mensaje(Fecha1.Mensaje)
        End If
    End Sub

    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            TextBox2.Focus()
        End If
        If KeyAscii = 42 Then
            Mensaje(Fecha2.Mensaje)
        End If
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' Characters missing from StringCadena are cancelled by zeroing KeyAscii and then setting
        ' Handled below. Enter and '*' take effect only if StringCadena contains them, because
        ' this filter runs first.
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox5.Focus()
            End If
            If KeyAscii = 42 Then
                ' Buscar_Tabla hands the choice back through the shared Campo_ variables. A key of
                ' 0 means nothing was picked, so the field keeps its value. The asterisk is then
                ' swallowed so it is never typed into the box.
                Buscar_Tabla("TIPOLIQUIDACION", "DESLIQUIDACION", "CODLIQUIDACION", "NUMLIQUIDACION", "Buscar Tipo de Liquidación")
                If Not (Campo_clave_tablas = 0) Then
                    TextBox2.Tag = Campo_clave_tablas
                    TextBox2.Text = Campo_numero_tablas
                    Label7.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub


    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox1.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("TIPOLIQUIDACION", "DESLIQUIDACION", "CODLIQUIDACION", "NUMLIQUIDACION", "Buscar Tipo de Liquidación")
                If Not (Campo_clave_tablas = 0) Then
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


    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox10.Focus()
            End If
            If KeyAscii = 42 Then
                ' Same lookup pattern on BANCO. The chosen key goes into Tag, which the account
                ' lookup, the account validation and the export queries read later.
                Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Cuenta Bancaria")
                If Not (Campo_clave_tablas = 0) Then
                    TextBox1.Tag = Campo_clave_tablas
                    TextBox1.Text = Campo_numero_tablas
                    Label1.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                Fecha4.Focus()
            End If
            If KeyAscii = 42 Then
                ' The account lookup is limited to the bank held in TextBox1.Tag. Val turns an
                ' empty or non-numeric Tag into 0, so with no bank chosen the filter reads
                ' CODBANCO = 0.
                Buscar_Tabla("CUENTABANCARIA", "DESCRIPCION", "CODBANCO", "NUMCUENTA", "Buscar Cuenta Bancaria", "CODBANCO = " & CStr(Val(TextBox1.Tag)) & " AND CODEMPRESA = ")
                If Not (Campo_clave_tablas = 0) Then
                    TextBox10.Tag = Campo_clave_tablas
                    TextBox10.Text = Campo_numero_tablas
                    Label22.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub Fecha4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha4.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            Fecha3.Focus()
        End If
        If KeyAscii = 42 Then
            Mensaje(Fecha4.Mensaje)
        End If
    End Sub

    Private Sub Fecha3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            TextBox3.Focus()
        End If
        If KeyAscii = 42 Then
            Mensaje(Fecha3.Mensaje)
        End If
    End Sub

    Private Sub Textbox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' The free-text fields from here on have no character filter; Enter only moves focus, and
        ' the chain ends on cmdGenerar after TextBox8.
        If KeyAscii = 13 Then
            TextBox4.Focus()
        End If
    End Sub

    Private Sub Textbox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            TextBox9.Focus()
        End If
    End Sub

    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            TextBox6.Focus()
        End If
    End Sub

    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            TextBox7.Focus()
        End If
    End Sub

    Private Sub TextBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            TextBox8.Focus()
        End If
    End Sub

    Private Sub TextBox8_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox8.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            cmdGenerar.Focus()
        End If
    End Sub

    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        ' Up and Down walk the same order as Enter. Down from TextBox8 wraps around to Fecha1,
        ' while Up from Fecha1 goes to Fecha3. Handled stops the control from acting on the arrow
        ' key as well.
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
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Texbox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox5.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Texbox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Texbox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox5.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox10.Focus()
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
                TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Textbox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha3.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox4.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Textbox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox9.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Textbox9_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox9.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox6.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Textbox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox9.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox7.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Textbox7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox7.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox6.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox8.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Textbox8_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox8.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox7.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        ' Shows whatever the date control's Mensaje property holds once the field has been
        ' validated.
        Mensaje(Fecha1.Mensaje)
    End Sub

    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)
    End Sub

    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        ' descripcion_rango receives the box together with its paired label and the
        ' TIPOLIQUIDACION columns; whatever text it returns is shown through Mensaje.
        Mensaje(funcion.descripcion_rango(TextBox2, Label7, "NUMLIQUIDACION", "TIPOLIQUIDACION", "DESLIQUIDACION", EmpCodigo))
    End Sub


    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        Mensaje(funcion.descripcion_rango(TextBox5, Label11, "NUMLIQUIDACION", "TIPOLIQUIDACION", "DESLIQUIDACION", EmpCodigo))
    End Sub

    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Mensaje(funcion.descripcion_rango(TextBox1, Label1, "NUMBANCO", "BANCO", "DESBANCO", EmpCodigo))
        ' Tag is derived again from the typed number here, so a bank number typed by hand ends up
        ' with the same key as one picked with '*'.
        TextBox1.Tag = funcion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo)

        ' The value Descripcion_Tabla returns for the entered bank number must match a fixed code.
        ' Otherwise a message is shown and focus goes back to the bank field.
        If funcion.Descripcion_Tabla("NUMBANCO", "BANCO", "NUMBANCO", Me.TextBox1.Text, EmpCodigo) <> "CONTI" Then
            Mensaje("El tipo de Banco elegido no corresponde a esta pantalla. Favor verificar, Continental")
            TextBox1.Focus()
        End If
    End Sub

    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        ' Validar_Tabla receives a where-fragment built from TextBox1.Tag and the account number.
        ' A result of 0 means no such account exists for that bank, and focus then goes to the
        ' bank field rather than to the account field.
        If funcion.Validar_Tabla("CODBANCO", "CUENTABANCARIA", "CODBANCO = " & Me.TextBox1.Tag & " AND NUMCUENTA", Me.TextBox10.Text, EmpCodigo) = 0 Then
            Mensaje("Este Banco no tiene una cuenta Asignada. Verifique.....")
            Me.TextBox1.Focus()
        Else
        End If
    End Sub
    Private Sub Fecha4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha4.Validated
        Mensaje(Fecha4.Mensaje)
    End Sub

    Private Sub Fecha3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.Validated
        Mensaje(Fecha3.Mensaje)
    End Sub

    ''' <summary>
    ''' The checks run in a fixed order and stop at the first failure, showing a message and
    ''' focusing the offending field. The function returns True only if every check passes, and
    ''' callers build output only in that case.
    ''' </summary>
    Function Validaciones() As Boolean
        Dim fechahasta As String
        If Fecha1.FechaCadena = "" Then
            Mensaje("Ingrese una fecha")
            Fecha1.Focus()
            Return False
        End If
        If Fecha2.FechaCadena = "" Then
            Mensaje("Ingrese una fecha")
            Fecha2.Focus()
            Return False
        End If
        ' Last day of Fecha2's month, built as day/month/year text in the same way Limpiar does.
        ' For example, if Fecha2 is the 15th of a 30-day month this gives the 30th, and the check
        ' below rejects the date; only the month's last day passes.
        fechahasta = CDate(DateTime.DaysInMonth(CDate(Fecha2.FechaCadena).Year, CDate(Fecha2.FechaCadena).Month) & "/" & CDate(Fecha2.FechaCadena).Month.ToString & "/" & CDate(Fecha2.FechaCadena).Year.ToString).ToShortDateString
        If (CDate(Fecha2.Text) <> CDate(CDate(fechahasta))) Then
            Mensaje("La fecha Hasta debe ser el ultimo dia del mes del Periodo de Liquidación")
            Fecha2.Focus()
            Return False
        End If

        If Fecha1.FechaCadena <> "" Then
            ' Both dates must fall in the same month of the same year. On a mismatch, Fecha2 is
            ' cleared and Fecha1 is kept.
            If (Not (Fecha1.FechaDate.Month = Fecha2.FechaDate.Month)) Or (Not (Fecha1.FechaDate.Year = Fecha2.FechaDate.Year)) Then
                Mensaje("La Fecha desde debe ser del mismo mes y del mismo año que la Fecha hasta")
                Fecha2.ResetText()
                Fecha2.Focus()
                Return False
            End If
        End If

        If Fecha2.FechaDate < Fecha1.FechaDate Then
            Mensaje("La fecha debe ser mayor")
            Fecha2.Focus()
            Return False
        End If

        If Me.Fecha4.FechaCadena = "" Then
            Mensaje("Ingrese la Fecha de Proceso")
            Fecha4.Focus()
            Return False
        End If

        ' Together with the check below, this enforces the order Fecha1 <= Fecha4 (process date)
        ' <= Fecha3 (credit date).
        If (CDate(Me.Fecha4.FechaCadena) < CDate(Me.Fecha1.FechaCadena)) Then
            Mensaje("La fecha de Proceso debe ser mayor o igual a fecha de Liquidación")
            Fecha4.Focus()
            Return False
        End If


        If Me.Fecha3.FechaCadena = "" Then
            Mensaje("Ingresela fecha de Acreditación")
            Fecha3.Focus()
            Return False
        End If

        If (CDate(Me.Fecha3.FechaCadena) < CDate(Me.Fecha4.FechaCadena)) Then
            Mensaje("La fecha de Acreditación debe ser mayor o igual a la Fecha de Proceso")
            Fecha3.Focus()
            Return False
        End If

        If Me.TextBox2.Text.Length <> 0 And Me.TextBox5.Text.Length <> 0 Then
            ' The range is compared as text, which matches ArmarCondicion putting the numbers in
            ' quotes. Numbers of equal length order as digits, so '05' comes before '12'. The
            ' check applies only when both ends are filled.
            If Me.TextBox5.Text < Me.TextBox2.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                Me.TextBox5.Focus()
                Return False
            End If
        End If


        ' TextBox4 is the only required free-text field; TextBox3 and TextBox6 to TextBox9 may
        ' stay empty.
        If Me.TextBox4.Text = "" Then
            Mensaje("Por favor ingrese el Concepto de Pago")
            TextBox4.Focus()
            Return False
        End If

        Return True
    End Function

    Private Sub cmdbanco_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdbanco.Click
        Dim fecha As Date
        Dim FOLDERBROWSER As FolderBrowserDialog
        Dim Directorio As String
        Dim decvencimiento As String
        ' Ahead of Validaciones, the export is blocked if PROCESOCIERRE has a row with TIPOCIERRE
        ' 1 for this company whose FECHADESDE to FECHAHASTA span contains Fecha2's text.
        If funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE", " '" & Fecha2.FechaCadena & "' BETWEEN FECHADESDE AND FECHAHASTA AND TIPOCIERRE = 1 AND CODEMPRESA", EmpCodigo, EmpCodigo) > 0 Then
            MsgBox("Verifique la Fecha Ingresada, Pertenece a un Liquidacion cerrada." & vbCrLf & " NO es posible Generar el archivo..", MsgBoxStyle.Information, Nothing)
            Exit Sub
        End If
        If validaciones() Then
            ArmarCondicion()
            fecha = CDate(Fecha2.FechaCadena)
            FOLDERBROWSER = New FolderBrowserDialog
            FOLDERBROWSER.Description = "Seleccione una carpeta para exportar el Archivo"
            FOLDERBROWSER.RootFolder = Environment.SpecialFolder.Desktop

            If FOLDERBROWSER.ShowDialog = DialogResult.OK Then
                Directorio = FOLDERBROWSER.SelectedPath
                FOLDERBROWSER.Dispose()
                ' The shared buffer is cleared so that lines from an earlier export are not
                ' written again.
                archivo.Clear()

                ' This must run before the data call, because it sets codmoneda, canDecimales,
                ' cotizacion1 and cotizacion2, which are passed in. If it fails, no file is
                ' written.
                Try
                    MonedaPredeterminada()
                Catch ex As Exception
                    Mensaje(ex.Message)
                    Exit Sub
                End Try
                ' The call receives the form dates, the payroll constants, the bank number and
                ' account, the bank key in Tag, the currency data set by MonedaPredeterminada and
                ' condicion.
                dtBanco = informe.InfPagoSalario(Fecha1.FechaCadena, Fecha2.FechaCadena, Me.Fecha3.FechaCadena, Me.Fecha4.FechaCadena, _
                AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, _
                VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, _
                HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS,
                MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, Me.TextBox1.Tag, decvencimiento, Me.canDecimales, Me.codmoneda, Me.cotizacion1, Me.cotizacion2,
                UsuCodigo, Me.condicion, 3)

                ' The header line comes from the table's last row alone, so this loop runs once,
                ' for index Count - 1. Fields are joined with no separator, so any fixed widths
                ' must already be present in the values.
                For Me.i = dtBanco.Rows.Count - 1 To dtBanco.Rows.Count - 1
                    archivo.AppendText(dtBanco.Rows(i).Item("SUCURSALDEBE") & dtBanco.Rows(i).Item("MONCUENTADEBE") & dtBanco.Rows(i).Item("NROCUENTADEBE") & _
                     dtBanco.Rows(i).Item("SUBCUENTADEBE") & dtBanco.Rows(i).Item("RUC") & dtBanco.Rows(i).Item("MONTO") & dtBanco.Rows(i).Item("FECHA") & _
                     dtBanco.Rows(i).Item("CANTREGISTROS") & dtBanco.Rows(i).Item("ESPACIO") & dtBanco.Rows(i).Item("TIPOCUENTADEBE") & _
                     dtBanco.Rows(i).Item("INDICADOR") & dtBanco.Rows(i).Item("CONCEPTO") & dtBanco.Rows(i).Item("CEROS") & vbNewLine)
                Next
                ' Every other row, from 0 to Count - 2, becomes one credit line holding that row's
                ' credit account followed by the debit account. For example, with 5 rows, row 4 is
                ' the header and rows 0 to 3 follow it.
                For Me.i = 0 To dtBanco.Rows.Count - 2
                    archivo.AppendText(dtBanco.Rows(i).Item("SUCURSALCRED") & dtBanco.Rows(i).Item("MONCUENTACRED") & dtBanco.Rows(i).Item("NROCUENTACRED") _
                    & dtBanco.Rows(i).Item("SUBCUENTACRED") & dtBanco.Rows(i).Item("RUC") & dtBanco.Rows(i).Item("DOCUMENTO") & dtBanco.Rows(i).Item("MONTO") & _
                    dtBanco.Rows(i).Item("NROREGISTRO") & dtBanco.Rows(i).Item("TIPOCUENTACRED") & dtBanco.Rows(i).Item("INDICADORCRED") & _
                    dtBanco.Rows(i).Item("CONCEPTO") & dtBanco.Rows(i).Item("SUCURSALDEBE") & dtBanco.Rows(i).Item("MONCUENTADEBE") & dtBanco.Rows(i).Item("NROCUENTADEBE") & _
                    dtBanco.Rows(i).Item("SUBCUENTADEBE") & dtBanco.Rows(i).Item("TIPOCUENTADEBE") & dtBanco.Rows(i).Item("INDICADOR") & vbNewLine)
                Next
                ' A selected drive root already ends in a backslash, so no extra one is added. The
                ' fixed file name Aplipago.txt is overwritten on each export.
                If Directorio.EndsWith("\") Then
                    archivo.SaveFile(Directorio & "Aplipago.txt", RichTextBoxStreamType.PlainText)
                Else
                    archivo.SaveFile(Directorio & "\" & "Aplipago.txt", RichTextBoxStreamType.PlainText)
                End If

                Mensaje("Exportación finalizada")
            Else
                Mensaje("Seleccione una carpeta para exportar el Archivo")
            End If

        End If
    End Sub


    ''' <summary>
    ''' DecimalMoneda runs first so canDecimales is current for the query; the table is then bound
    ''' to the report and shown in a new maximized viewer. ver and reporte are shared variables
    ''' replaced on each call, and Show is non-modal, so earlier viewers stay open.
    ''' </summary>
    Private Sub infControlPagoSueldo()
        Dim fecha As Date
        Dim decvencimiento As String
        fecha = CDate(Fecha2.FechaCadena)
        ver = New VerInformes
        reporte = New Reportes.InfControlPagoSueldoTorvelix

        DecimalMoneda()

        reporte.SetDataSource(informe.InfControlPagoSueldo(Fecha1.FechaCadena, Fecha2.FechaCadena, Me.Fecha3.FechaCadena, Me.Fecha4.FechaCadena, _
                AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, _
                VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, _
                HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS,
                MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, TextBox1.Text, TextBox10.Text, decvencimiento, Me.canDecimales, Me.condicion, 3, Me.TextBox1.Tag))
        ver.MyCrystalReportViewer1.DisplayGroupTree = False
        ver.MyCrystalReportViewer1.ReportSource = reporte
        ver.WindowState = FormWindowState.Maximized
        ver.Show()
    End Sub


    ''' <summary>
    ''' Same pattern for the bank request report, which also receives the free-text fields TextBox3,
    ''' TextBox4, TextBox9, TextBox6, TextBox7 and TextBox8. This path has no closed-period check.
    ''' </summary>
    Private Sub InfSolicitud()
        Dim fecha As Date
        Dim decvencimiento As String
        fecha = CDate(Fecha2.FechaCadena)
        ver = New VerInformes
        reporte = New Reportes.InfSolicitudBanco

        DecimalMoneda()

        reporte.SetDataSource(informe.InfSolicitud(Fecha1.FechaCadena, Fecha2.FechaCadena, Me.Fecha3.FechaCadena, Me.Fecha4.FechaCadena, _
                AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, _
                VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, _
                HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS,
                MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox3.Text, _
                TextBox4.Text, decvencimiento, Me.canDecimales, Me.condicion, 3, TextBox9.Text, TextBox6.Text, TextBox7.Text, TextBox8.Text, Me.TextBox1.Tag))
        ver.MyCrystalReportViewer1.DisplayGroupTree = False
        ver.MyCrystalReportViewer1.ReportSource = reporte
        ver.WindowState = FormWindowState.Maximized
        ver.Show()
    End Sub


    ''' <summary>
    ''' Each clause starts with AND so the query can append it to an existing WHERE, and single
    ''' quotes are doubled so a typed quote stays inside the string literal. For example, from '01'
    ''' with no upper bound gives AND TL.NUMLIQUIDACION &gt;= '01'. Leaving both ends empty leaves
    ''' condicion empty.
    ''' </summary>
    Private Sub ArmarCondicion()
        condicion = ""
        If Me.TextBox2.Text.Length <> 0 And Me.TextBox5.Text.Length <> 0 Then
            condicion = condicion + "AND TL.NUMLIQUIDACION >= '" & Replace(Me.TextBox2.Text, "'", "''") & "' AND TL.NUMLIQUIDACION <= '" & Replace(Me.TextBox5.Text, "'", "''") & "' "
        End If
        If Me.TextBox2.Text.Length <> 0 And Me.TextBox5.Text.Length = 0 Then
            condicion = condicion + "AND TL.NUMLIQUIDACION >= '" & Replace(Me.TextBox2.Text, "'", "''") & "'"
        End If
        If Me.TextBox2.Text.Length = 0 And Me.TextBox5.Text.Length <> 0 Then
            condicion = condicion + "AND TL.NUMLIQUIDACION <= '" & Replace(Me.TextBox5.Text, "'", "''") & "' "
        End If
    End Sub

    Private Sub cmdlimpiar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdlimpiar.Click
        Call Limpiar()
    End Sub


    Private Sub ExportarExcelDetalle()
        Dim fecha As Date
        Dim dias As String
        fecha = CDate(Fecha2.FechaCadena)
        ' Reads the working-day count for Fecha2's month and year from DIASHABILESPORMES; an empty
        ' or '0' result stops the export. The count is passed in the position where the report
        ' call in infControlPagoSueldo passes decvencimiento.
        dias = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Fecha2.FechaCadena & "') AND ANUAL", CStr(fecha.Year), EmpCodigo)
        If dias = "" Or dias = "0" Then
            Mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha")
            Exit Sub
        End If
        Dim reporteExcel As New Reportes.InfControlPagoSueldo
        ' canDecimales is not refreshed here: it holds whatever the last DecimalMoneda call left,
        ' or 0 if none has run yet.
        reporteExcel.SetDataSource(informe.InfControlPagoSueldo(Fecha1.FechaCadena, Fecha2.FechaCadena, Me.Fecha3.FechaCadena, Me.Fecha4.FechaCadena, _
                AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, _
                VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, _
                HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, _
                MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, TextBox1.Text, TextBox10.Text, dias, Me.canDecimales, Me.condicion, 3, TextBox1.Tag))
        Dim fb As New FolderBrowserDialog
        fb.ShowNewFolderButton = True
        fb.RootFolder = Environment.SpecialFolder.Desktop
        If fb.ShowDialog() = DialogResult.OK Then
            Dim ruta As String = fb.SelectedPath
            Dim nombreArchivo As String = InputBox("Ingrese Nombre del Archivo", "Exportar a Excel")
            ' If no name is entered, the default is today's date as ddMMyyyy, then the month
            ' number, then ddMMyyyy again. Cancelling the InputBox also returns an empty string
            ' and ends up here.
            If nombreArchivo = "" Then nombreArchivo = Date.Today.ToString("ddMMyyyy") & Now.Month & Date.Today.ToString("ddMMyyyy")
            reporteExcel.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.Excel, IO.Path.Combine(ruta, nombreArchivo & ".xls"))
            Dim p As New Process
            Dim strDirectorio() As String
            ' The working directory is the drive part of the path: 'D:\Exportes' splits at ':'
            ' into 'D', which gives 'D:'.
            strDirectorio = ruta.Split(":")
            p.StartInfo.WorkingDirectory = strDirectorio(0) & ":"
            p.StartInfo.FileName = IO.Path.Combine(ruta, nombreArchivo & ".xls")
            p.Start()
            ' Close releases the Process object and leaves the started program running.
            p.Close()
        End If
    End Sub

    Private Sub MonedaPredeterminada()
        Try
            ' When no default currency row exists, the method only shows a message and returns
            ' normally. The caller then goes on with the codmoneda and rate values left from
            ' earlier.
            Dim dt As New DataTable
            ' The first row returned is taken as the default currency. Any exception in this
            ' method is passed on to the caller.
            dt = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
            If dt.Rows.Count <> 0 Then
                ' codmoneda must be set before MonedaCotizacion runs, because that method reads
                ' it.
                Me.codmoneda = dt.Rows(0).Item("CODMONEDA")
                DecimalMoneda()
                MonedaCotizacion()
            Else
                Mensaje("No existe una moneda predeterminada")
            End If

        Catch
            ' Throw with no operand rethrows the same exception with its stack intact, so the
            ' caller's Catch can show ex.Message.
            Throw
        Finally
        End Try
    End Sub

    Private Sub DecimalMoneda()
        ' The currency is chosen by MONEDA1, not by codmoneda. A result of 0 means no decimals;
        ' any other value uses CANDECIMALESIMPORTE.
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            Me.canDecimales = 0
        Else
            Me.canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub

    Private Sub MonedaCotizacion()
        Dim dt As New DataTable
        Dim ex As Exception
        Try
            ' Rates are looked up for codmoneda on Fecha2's date, and the first row's selling
            ' rates are kept. If no row comes back, a message is shown and both rate fields keep
            ' their earlier values.
            dt = funcion.Moneda_Cotizacion(EmpCodigo, Me.codmoneda, Fecha2.FechaCadena).Tables("Table")
            If dt.Rows.Count <> 0 Then
                cotizacion1 = CDec(dt.Rows(0).Item("COTIZACION1VENTA"))
                cotizacion2 = CDec(dt.Rows(0).Item("COTIZACION2VENTA"))
            Else
                Mensaje("No existe una cotización cargada para la fecha " + Me.Fecha1.Text)
            End If
        Catch ex
            Throw
        Finally
            ' dt is created before the Try, so Finally still has an object to dispose if the
            ' lookup throws before dt is reassigned.
            dt.Dispose()
        End Try
    End Sub


    ''' <summary>
    ''' Follows the same closed-period check, validation, folder choice and currency setup as
    ''' cmdbanco. The difference is that every row of InfPagoSalarioWeb is written as one
    ''' comma-separated line of five quoted fields into Webpago.txt.
    ''' </summary>
    Private Sub cmdWeb_Click(sender As Object, e As EventArgs) Handles cmdWeb.Click
        Dim fecha As Date
        Dim FOLDERBROWSER As FolderBrowserDialog
        Dim Directorio As String
        Dim decvencimiento As String
        If funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE", " '" & Fecha2.FechaCadena & "' BETWEEN FECHADESDE AND FECHAHASTA AND TIPOCIERRE = 1 AND CODEMPRESA", EmpCodigo, EmpCodigo) > 0 Then
            MsgBox("Verifique la Fecha Ingresada, Pertenece a un Liquidacion cerrada." & vbCrLf & " NO es posible Generar el archivo..", MsgBoxStyle.Information, Nothing)
            Exit Sub
        End If
        If validaciones() Then
            ArmarCondicion()
            fecha = CDate(Fecha2.FechaCadena)
            FOLDERBROWSER = New FolderBrowserDialog
            FOLDERBROWSER.Description = "Seleccione una carpeta para exportar el Archivo"
            FOLDERBROWSER.RootFolder = Environment.SpecialFolder.Desktop

            If FOLDERBROWSER.ShowDialog = DialogResult.OK Then
                Directorio = FOLDERBROWSER.SelectedPath
                FOLDERBROWSER.Dispose()
                archivo.Clear()

                Try
                    MonedaPredeterminada()
                Catch ex As Exception
                    Mensaje(ex.Message)
                    Exit Sub
                End Try
                dtBanco = informe.InfPagoSalarioWeb(Fecha1.FechaCadena, Fecha2.FechaCadena, Me.Fecha3.FechaCadena, Me.Fecha4.FechaCadena, _
                AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, _
                VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, _
                HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS,
                MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, Me.TextBox1.Tag, decvencimiento, Me.canDecimales, Me.codmoneda, Me.cotizacion1, Me.cotizacion2,
                UsuCodigo, Me.condicion, 3)

                For Me.i = 0 To dtBanco.Rows.Count - 1
                    ' Chr(34) is a double quote and Chr(44) a comma, so each line reads
                    ' "CI","SUCURSALDEBE 23 NROCUENTADEBE
                    ' SUBCUENTADEBE","CONCEPTO","MONTO.00","NO", with the second field written as
                    ' one run of characters. The literal 23 sits between the branch and the
                    ' account number. Because '.00' is appended to MONTO, the value must come back
                    ' as a whole number.
                    archivo.AppendText(Chr(34) & dtBanco.Rows(i).Item("CI") & Chr(34) & Chr(44) & Chr(34) & dtBanco.Rows(i).Item("SUCURSALDEBE") & "23" & dtBanco.Rows(i).Item("NROCUENTADEBE") & dtBanco.Rows(i).Item("SUBCUENTADEBE") & Chr(34) & Chr(44) & Chr(34) & _
                    dtBanco.Rows(i).Item("CONCEPTO") & Chr(34) & Chr(44) & Chr(34) & dtBanco.Rows(i).Item("MONTO") & ".00" & Chr(34) & Chr(44) & Chr(34) & "NO" & Chr(34) & vbNewLine)
                Next
                If Directorio.EndsWith("\") Then
                    archivo.SaveFile(Directorio & "Webpago.txt", RichTextBoxStreamType.PlainText)
                Else
                    archivo.SaveFile(Directorio & "\" & "Webpago.txt", RichTextBoxStreamType.PlainText)
                End If

                Mensaje("Exportación finalizada")
            Else
                Mensaje("Seleccione una carpeta para exportar el Archivo")
            End If
        End If
    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged

    End Sub
End Class
