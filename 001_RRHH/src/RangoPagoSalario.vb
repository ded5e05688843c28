Imports Funcion

''' <summary>
''' Form that collects a settlement period, a range of settlement types, a bank and account, process
''' and credit dates and payment text, then turns them into a bank request report, a control report
''' or Excel sheet, or the text files Aplipago.txt and Webpago.txt. Every output path runs
''' Validaciones first and then ArmarCondicion, which refreshes the shared condicion filter.
''' </summary>
Public Class RangoPagoSalario
    ''' <summary>
    ''' Color1 and Color2 hold the gradient colors' names as last set by ColorChanged. condicion is
    ''' rebuilt by ArmarCondicion before each report or export and passed as its extra filter.
    ''' </summary>
    Dim condicion, Color1, Color2 As String
    ''' <summary>
    ''' Set by DecimalMoneda: 0 when the currency has no decimals, otherwise CANDECIMALESIMPORTE.
    ''' Every report and export receives it.
    ''' </summary>
    Dim canDecimales As Integer
    Dim porcentaje As Decimal
    Dim importe As Decimal
    ''' <summary>
    ''' Read only in cmdcontrol_Click: 0 opens the control report in the viewer, and any other value
    ''' exports it to Excel.
    ''' </summary>
    Dim tipo As Integer
    ''' <summary>
    ''' Rows returned for the last bank file export. Kept between clicks but overwritten by each
    ''' export.
    ''' </summary>
    Dim dtBanco As DataTable
    ''' <summary>
    ''' Off-screen RichTextBox used as a text buffer. Each export clears it, appends one line per
    ''' record, then writes it out with SaveFile as plain text.
    ''' </summary>
    Dim archivo As New RichTextBox
    ''' <summary>
    ''' Shared loop index for both file exports, so those loops must not call each other.
    ''' </summary>
    Dim i As Integer
    ''' <summary>
    ''' Currency code chosen by MonedaPredeterminada. MonedaCotizacion reads it right after it is
    ''' set.
    ''' </summary>
    Dim codmoneda As Long
    ''' <summary>
    ''' Selling rates filled by MonedaCotizacion and passed to the bank file queries. They keep
    ''' their last values if no rate is found.
    ''' </summary>
    Dim cotizacion1, cotizacion2 As String

#Region " Dibuja el fondo del Formulario "
    ''' <summary>
    ''' Refreshes so the background gradient is repainted with the picked colors. It also keeps the
    ''' color names, in the same form that _Closing writes to the settings file.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Replaces the default background with a diagonal gradient from TopLeftColor to
    ''' BottomRightColor across the whole client area.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)

        Dim _Brush As Drawing.Brush
        ' LinearGradientBrush throws on a zero-sized rectangle, as when the form is minimized. The
        ' empty Catch skips painting in that case instead of failing.
        Try
            _Brush = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(_Brush, Me.ClientRectangle)
        Catch

        Finally

            ' The brush is only assigned if its constructor succeeded, so it is checked before
            ' Dispose.
            If Not (_Brush Is Nothing) Then

                _Brush.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' A gradient depends on the client size, so the form is repainted after every resize.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Refresh()
    End Sub
#End Region

#Region " Metodos del Formulario "

    ''' <summary>
    ''' Restores window state and gradient colors from ElriVo.xml, which sits in the folder of the
    ''' executing assembly. It reads the add nodes under configuration/Usuario whose key is the
    ''' form's Name, or that Name followed by Color1 or Color2.
    ''' </summary>
    Private Sub Configuraciones()

        Dim ensamblado As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
        Dim archi As String
        Dim carpeta As String

        archi = ensamblado.Location

        carpeta = System.IO.Path.GetDirectoryName(archi)

        Dim InfoConfiguraciones As New IO.FileInfo(carpeta + "\ElriVo.xml")

        Dim Lector As New Xml.XmlDocument
        ' Load throws if the file is missing or is not valid XML. Nothing here catches that, so
        ' the exception leaves _Load.
        Lector.Load(InfoConfiguraciones.FullName)

        Dim Nodos As Xml.XmlNode

        For Each Nodos In Lector.Item("configuration").Item("Usuario")


            If Nodos.Name = "add" Then
                ' A value of "1" means the form was saved maximized. Any other value opens it in
                ' normal state.
                If Nodos.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Nodos.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If Nodos.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    ' ColorDesdeNombre receives the stored color name, in the form that Color.Name
                    ' produced when _Closing saved it.
                    Me.TopLeftColor.Color = ColorDesdeNombre(Nodos.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If Nodos.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(Nodos.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If

        Next

    End Sub

    ''' <summary>
    ''' Mirror of Configuraciones that writes the current window state and gradient color names back
    ''' into ElriVo.xml when the form closes. Only existing add nodes with matching keys are
    ''' updated; missing keys are not created.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Dim ensamblado As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
        Dim archi As String
        Dim carpeta As String

        archi = ensamblado.Location

        carpeta = System.IO.Path.GetDirectoryName(archi)

        Dim InfoConfiguraciones As New IO.FileInfo(carpeta + "\ElriVo.xml")

        Dim Lector As New Xml.XmlDocument
        Lector.Load(InfoConfiguraciones.FullName)

        Dim Nodos As Xml.XmlNode

        For Each Nodos In Lector.Item("configuration").Item("Usuario")


            If Nodos.Name = "add" Then
                If Nodos.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Maximized is stored as "1" and any other state as "0", matching how
                    ' Configuraciones reads it back.
                    If WindowState = FormWindowState.Maximized Then
                        Nodos.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        Nodos.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If Nodos.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    Nodos.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If Nodos.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    Nodos.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If

            End If

        Next

        ' The whole document is saved back to disk, including the nodes of other forms, which are
        ' left unchanged.
        Lector.Save(InfoConfiguraciones.FullName)

    End Sub
#Region "Codigo Estandar"

    ''' <summary>
    ''' Closes the form on Escape (character 27). It is wired to the form's KeyPress in Texto, not
    ''' through Handles.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim caracter As Short = Asc(e.KeyChar)
        If caracter = 27 Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Resets every criterion, clears the description labels and the filter, then sets the period
    ''' to the current month. On any day in March 2024, Fecha1 becomes 01/03/2024 and Fecha2 becomes
    ''' 31/03/2024.
    ''' </summary>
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

        TextBox9.Text = ""
        TextBox6.Text = ""
        TextBox7.Text = ""
        TextBox8.Text = ""
        Label22.Text = ""
        ' The string is built as day/month/year and read by CDate with the current culture's date
        ' order.
        Fecha1.Text = CDate("01/" + Now.Month.ToString + "/" + Now.Year.ToString).ToShortDateString
        ' DaysInMonth gives the last day, for example 29 for February 2024. This gives Fecha2 the
        ' month-end value that Validaciones requires.
        Fecha2.Text = CDate(CStr(DateTime.DaysInMonth(Now.Year, Now.Month)) + "/" + Now.Month.ToString + "/" + Now.Year.ToString).ToShortDateString
    End Sub

#End Region

    ''' <summary>
    ''' Sets captions and tooltips in code. It also attaches Salir, so Escape closes the form.
    ''' </summary>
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

        cmdGenerar.Text = "&Generar Solicitud"
        cmdlimpiar.Text = "&Limpiar"
        cmdcontrol.Text = "&Generar Listado Control"
        cmdbanco.Text = "&Generar Banco Txt"


        Tool1.SetToolTip(cmdGenerar, "Inicia la Generación del Movimiento")
        Tool1.SetToolTip(cmdlimpiar, "Limpia los criterios del informe")


        AddHandler Me.KeyPress, AddressOf Salir
    End Sub

    ''' <summary>
    ''' Order on load: events are wired, fields cleared with default dates, captions set, and saved
    ''' window state and colors applied last.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()

    End Sub

#End Region

#Region " Metodos y Funciones "

    ''' <summary>
    ''' Validation must pass before ArmarCondicion runs, so the report is built from checked dates
    ''' and a fresh filter.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click

        If Validaciones() Then

            Call ArmarCondicion()
            Call InfSolicitud()
        End If


    End Sub


    ''' <summary>
    ''' Same validation and filter step as cmdGenerar_Click. tipo then chooses between the on-screen
    ''' control report and the Excel export.
    ''' </summary>
    Private Sub cmdcontrol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdcontrol.Click

        If Validaciones() Then

            Call ArmarCondicion()

            If tipo = 0 Then
                Call infControlPagoSueldo()
            Else
                ExportarExcelDetalle()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Enter (13) moves focus along the entry chain. An asterisk (42) shows the date control's own
    ''' message through Mensaje.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim caracter As Short = Asc(e.KeyChar)

        If caracter = 13 Then
            Fecha2.Focus()
        End If

        If caracter = 42 Then
            Mensaje(Fecha1.Mensaje)
        End If
    End Sub
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim caracter As Short = Asc(e.KeyChar)

        If caracter = 13 Then
            TextBox2.Focus()
        End If

        If caracter = 42 Then
            Mensaje(Fecha2.Mensaje)
        End If
    End Sub
    ''' <summary>
    ''' Start of the settlement type range. Characters not found in StringCadena are swallowed.
    ''' Enter moves on, and an asterisk opens the TIPOLIQUIDACION lookup.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim caracter As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(caracter)) = 0 Then
            caracter = 0
        Else
            If caracter = 13 Then
                TextBox5.Focus()
            End If

            If caracter = 42 Then
                Buscar_Tabla("TIPOLIQUIDACION", "DESLIQUIDACION", "CODLIQUIDACION", "NUMLIQUIDACION", _
                                                                   "Buscar Tipo de Liquidación")

                ' A zero key means the lookup returned no choice, so the field keeps its previous
                ' value. Otherwise the code goes in Tag, the number in Text and the description in
                ' Label7.
                If Campo_clave_tablas <> 0 Then
                    TextBox2.Tag = Campo_clave_tablas
                    TextBox2.Text = Campo_numero_tablas
                    Label7.Text = Campo_descripcion_tablas
                End If

                ' Zeroing the character marks the asterisk as handled, so it is never typed into
                ' the box.
                caracter = 0
            End If
        End If
        If caracter = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' End of the settlement type range. It works the same way as TextBox2, with the description
    ''' shown in Label11.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim caracter As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(caracter)) = 0 Then
            caracter = 0
        Else
            If caracter = 13 Then
                TextBox1.Focus()
            End If

            If caracter = 42 Then
                Buscar_Tabla("TIPOLIQUIDACION", "DESLIQUIDACION", "CODLIQUIDACION", "NUMLIQUIDACION", _
                                                                   "Buscar Tipo de Liquidación")

                If Campo_clave_tablas <> 0 Then
                    TextBox5.Tag = Campo_clave_tablas
                    TextBox5.Text = Campo_numero_tablas
                    Label11.Text = Campo_descripcion_tablas
                End If

                caracter = 0
            End If
        End If
        If caracter = 0 Then

            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Bank number field. The lookup fills Tag with the bank code, which TextBox10 then uses to
    ''' filter accounts.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim caracter As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(caracter)) = 0 Then
            caracter = 0
        Else
            If caracter = 13 Then
                TextBox10.Focus()
            End If

            If caracter = 42 Then
                Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", _
                                                                "Buscar Cuenta Bancaria")

                If Campo_clave_tablas <> 0 Then
                    TextBox1.Tag = Campo_clave_tablas
                    TextBox1.Text = Campo_numero_tablas
                    Label1.Text = Campo_descripcion_tablas
                End If

                caracter = 0
            End If
        End If
        If caracter = 0 Then
            e.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' Bank account field. The asterisk lookup is restricted to accounts of the bank code in
    ''' TextBox1.Tag.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim caracter As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(caracter)) = 0 Then
            caracter = 0
        Else
            If caracter = 13 Then
                Fecha4.Focus()
            End If

            If caracter = 42 Then
                ' Val turns an empty or non-numeric Tag into 0, so the filter text is still well
                ' formed before a bank is chosen.
                Buscar_Tabla("CUENTABANCARIA", "DESCRIPCION", "CODBANCO", "NUMCUENTA", _
                                                                    "Buscar Cuenta Bancaria", "CODBANCO = " + CStr(Val(TextBox1.Tag)) + " AND CODEMPRESA = ")

                If Campo_clave_tablas <> 0 Then
                    TextBox10.Tag = Campo_clave_tablas
                    TextBox10.Text = Campo_numero_tablas
                    Label22.Text = Campo_descripcion_tablas
                End If

                caracter = 0
            End If
        End If
        If caracter = 0 Then
            e.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' Process date. Enter continues to Fecha3, the credit date, so the entry chain does not follow
    ''' the control numbering.
    ''' </summary>
    Private Sub Fecha4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha4.KeyPress
        Dim caracter As Short = Asc(e.KeyChar)

        If caracter = 13 Then
            Fecha3.Focus()
        End If

        If caracter = 42 Then
            Mensaje(Fecha4.Mensaje)
        End If
    End Sub
    Private Sub Fecha3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim caracter As Short = Asc(e.KeyChar)

        If caracter = 13 Then
            TextBox3.Focus()
        End If

        If caracter = 42 Then
            Mensaje(Fecha3.Mensaje)
        End If
    End Sub
    ''' <summary>
    ''' Free-text fields only handle Enter and accept any other character. The chain ends at
    ''' TextBox8, which sends focus to cmdGenerar.
    ''' </summary>
    Private Sub Textbox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim caracter As Short = Asc(e.KeyChar)

        If caracter = 13 Then
            TextBox4.Focus()
        End If


    End Sub
    Private Sub Textbox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim caracter As Short = Asc(e.KeyChar)

        If caracter = 13 Then
            TextBox9.Focus()
        End If
    End Sub
    Private Sub Textbox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        Dim caracter As Short = Asc(e.KeyChar)

        If caracter = 13 Then
            TextBox6.Focus()
        End If
    End Sub
    Private Sub Textbox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim caracter As Short = Asc(e.KeyChar)

        If caracter = 13 Then
            TextBox7.Focus()
        End If
    End Sub
    Private Sub Textbox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress
        Dim caracter As Short = Asc(e.KeyChar)

        If caracter = 13 Then
            TextBox8.Focus()
        End If
    End Sub
    Private Sub Textbox8_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox8.KeyPress
        Dim caracter As Short = Asc(e.KeyChar)

        If caracter = 13 Then
            cmdGenerar.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Arrow keys walk the same chain as Enter. Up from Fecha1 jumps to Fecha3 and Down from
    ''' TextBox8 wraps to Fecha1. Handled stops the control from also acting on the arrow.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown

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
    ''' <summary>
    ''' On leaving a date control, whatever message that control holds is passed to Mensaje.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje)
    End Sub
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)
    End Sub


    ''' <summary>
    ''' descripcion_rango looks up the typed settlement type number for this company. It fills
    ''' Label7, and its result is passed to Mensaje.
    ''' </summary>
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Mensaje(funcion.descripcion_rango(TextBox2, Label7, "NUMLIQUIDACION", "TIPOLIQUIDACION", "DESLIQUIDACION", EmpCodigo))
    End Sub
    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        Mensaje(funcion.descripcion_rango(TextBox5, Label11, "NUMLIQUIDACION", "TIPOLIQUIDACION", "DESLIQUIDACION", EmpCodigo))
    End Sub
    ''' <summary>
    ''' Besides the description, this resolves the typed bank number into its code in Tag. The bank
    ''' must also pass a check against the value "CONTI".
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Mensaje(funcion.descripcion_rango(TextBox1, Label1, "NUMBANCO", "BANCO", "DESBANCO", EmpCodigo))
        TextBox1.Tag = funcion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo)
        ' If the value returned for this bank is anything other than "CONTI", the user is told the
        ' bank does not belong to this screen and focus goes back to TextBox1.
        If funcion.Descripcion_Tabla("NUMBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo) <> "CONTI" Then
            Mensaje("El tipo de Banco elegido no corresponde a esta pantalla. Favor verificar, Continental")
            TextBox1.Focus()
        End If

    End Sub
    ''' <summary>
    ''' A result of 0 means no account matches the chosen bank code and typed account number, and
    ''' focus returns to the bank field.
    ''' </summary>
    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        If funcion.Validar_Tabla("CODBANCO", "CUENTABANCARIA", "CODBANCO = " & TextBox1.Tag & " AND NUMCUENTA", TextBox10.Text, EmpCodigo) = 0 Then
            Mensaje("Este Banco no tiene una cuenta Asignada. Verifique.....")
            TextBox1.Focus()
        Else
        End If

    End Sub
    Private Sub Fecha4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha4.Validated
        Mensaje(Fecha4.Mensaje)
    End Sub
    Private Sub Fecha3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.Validated
        Mensaje(Fecha3.Mensaje)
    End Sub

#End Region

    ''' <summary>
    ''' Checks every entry rule in screen order and stops at the first failure, moving focus to the
    ''' faulty field. Return Nothing in a Boolean function yields False, so every early exit reports
    ''' failure.
    ''' </summary>
    Function Validaciones() As Boolean
        Dim fechaDiasMes As String

        If Fecha1.FechaCadena = "" Then
            Mensaje("Ingrese una fecha")
            Fecha1.Focus()
            Return Nothing
        End If
        If Fecha2.FechaCadena = "" Then
            Mensaje("Ingrese una fecha")
            Fecha2.Focus()
            Return Nothing
        End If
        fechaDiasMes = CDate(CStr(DateTime.DaysInMonth(CDate(Fecha2.FechaCadena).Year, CDate(Fecha2.FechaCadena).Month)) + "/" + CDate(Fecha2.FechaCadena).Month.ToString + "/" + CDate(Fecha2.FechaCadena).Year.ToString).ToShortDateString

        ' Fecha2 must be the last day of its own month. For example, 15/02/2024 is rejected
        ' because the expected value is 29/02/2024.
        If CDate(Fecha2.Text) <> CDate(CDate(CStr(DateTime.DaysInMonth(CDate(Fecha2.FechaCadena).Year, CDate(Fecha2.FechaCadena).Month)) + "/" + CDate(Fecha2.FechaCadena).Month.ToString + "/" + CDate(Fecha2.FechaCadena).Year.ToString).ToShortDateString) Then
            Mensaje("La fecha Hasta debe ser el ultimo dia del mes del Periodo de Liquidación")
            Fecha2.Focus()
            Return Nothing
        End If

        If Fecha1.FechaCadena <> "" Then
            ' Both ends must fall in the same month and year. For example, 01/01/2024 to
            ' 31/01/2024 passes. On failure, Fecha2 is also cleared.
            If Not (Fecha1.FechaDate.Month = Fecha2.FechaDate.Month) Or Not (Fecha1.FechaDate.Year = Fecha2.FechaDate.Year) Then
                Mensaje("La Fecha desde debe ser del mismo mes y del mismo año que la Fecha hasta")
                Fecha2.ResetText()
                Fecha2.Focus()
                Return False
            End If
        End If
        If Fecha2.FechaDate < Fecha1.FechaDate Then
            Mensaje("La fecha debe ser mayor")
            Fecha2.Focus()
            Return Nothing
        End If

        If Fecha4.FechaCadena = "" Then
            Mensaje("Ingrese la Fecha de Proceso")
            Fecha4.Focus()
            Return Nothing
        Else

            ' Process date must not be before the period start, and the credit date checked next
            ' must not be before the process date.
            If CDate(Fecha4.FechaCadena) < CDate(Fecha1.FechaCadena) Then
                Mensaje("La fecha de Proceso debe ser mayor o igual a fecha de Liquidación")
                Fecha4.Focus()
                Return Nothing
            End If
        End If

        If Fecha3.FechaCadena = "" Then
            Mensaje("Ingresela fecha de Acreditación")
            Fecha3.Focus()
            Return Nothing
        Else
            If CDate(Fecha3.FechaCadena) < CDate(Fecha4.FechaCadena) Then
                Mensaje("La fecha de Acreditación debe ser mayor o igual a la Fecha de Proceso")
                Fecha3.Focus()
                Return Nothing
            End If
        End If
        If TextBox2.Text.Length <> 0 And TextBox5.Text.Length <> 0 Then
            ' The range ends are compared as text, so "10" counts as less than "9" and would be
            ' rejected as an inverted range.
            If TextBox5.Text < TextBox2.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox5.Focus()
                Return Nothing
            End If
        End If
        ' The payment concept is the only free-text field that is required.
        If TextBox4.Text = "" Then
            Mensaje("Por favor ingrese el Concepto de Pago")
            TextBox4.Focus()
            Return Nothing
        End If

        Return True

    End Function

    ''' <summary>
    ''' Builds Aplipago.txt for the bank. If Fecha2 falls inside a closed settlement of type 1,
    ''' nothing is generated. Otherwise it validates, builds the filter, asks for a folder, loads
    ''' currency data and writes the rows.
    ''' </summary>
    Private Sub cmdbanco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdbanco.Click
        Dim Montofinal As String
        Dim FechaFormato As Date
        Dim dlgCarpeta As FolderBrowserDialog
        Dim ruta As String

        ' The closure check passes a where-clause fragment in which Fecha2 is tested against each
        ' closing's FECHADESDE and FECHAHASTA for this company.
        If funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE", " '" & Fecha2.FechaCadena & "' " & "BETWEEN FECHADESDE AND FECHAHASTA AND TIPOCIERRE = 1 AND CODEMPRESA", EmpCodigo, EmpCodigo) > 0 Then
            MsgBox("Verifique la Fecha Ingresada, Pertenece a un Liquidacion cerrada." & vbCrLf & " NO es posible Generar el archivo..", MsgBoxStyle.Information)
        Else
            If Validaciones() Then


                Call ArmarCondicion()

                FechaFormato = CDate(Fecha2.FechaCadena)

                dlgCarpeta = New FolderBrowserDialog()
                dlgCarpeta.Description = "Seleccione una carpeta para exportar el Archivo"
                dlgCarpeta.RootFolder = Environment.SpecialFolder.Desktop
                If dlgCarpeta.ShowDialog = Windows.Forms.DialogResult.OK Then
                    ruta = dlgCarpeta.SelectedPath
                    dlgCarpeta.Dispose()
                    ' The shared buffer is cleared so the file holds only this export's lines.
                    archivo.Clear()
                    Try
                        ' MonedaPredeterminada rethrows errors from its lookups. Here they are
                        ' shown and the export stops before any query or file write.
                        Call MonedaPredeterminada()
                    Catch ex As Exception
                        Mensaje(ex.Message)
                        Exit Sub
                    End Try
                    dtBanco = informe.InfPagoSalario(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, _
                                                            AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, _
                                                            VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, _
                                                            HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, _
                                                            MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, _
                                                             TextBox1.Tag, Montofinal, canDecimales, codmoneda, cotizacion1, cotizacion2, UsuCodigo, condicion, 1)
                    ' This loop runs exactly once, on the last row, which supplies the debit-side
                    ' line written first. With five rows, row 4 comes first and rows 0 to 3
                    ' follow.
                    For i = dtBanco.Rows.Count - 1 To dtBanco.Rows.Count - 1
                        archivo.AppendText(dtBanco.Rows(i)("SUCURSALDEBE") & dtBanco.Rows(i)("MONCUENTADEBE") & dtBanco.Rows(i)("NROCUENTADEBE") & _
                                            dtBanco.Rows(i)("SUBCUENTADEBE") & dtBanco.Rows(i)("RUC") & dtBanco.Rows(i)("MONTO") & _
                                            dtBanco.Rows(i)("FECHA") & dtBanco.Rows(i)("CANTREGISTROS") & dtBanco.Rows(i)("ESPACIO") & _
                                            dtBanco.Rows(i)("TIPOCUENTADEBE") & dtBanco.Rows(i)("INDICADOR") & dtBanco.Rows(i)("CONCEPTO") & _
                                            dtBanco.Rows(i)("CEROS") & vbCrLf)
                    Next

                    ' Each row except the last gives one credit line with the credit account
                    ' fields, the amount and record number, and the debit account repeated.
                    For i = 0 To dtBanco.Rows.Count - 2
                        archivo.AppendText(dtBanco.Rows(i)("SUCURSALCRED") & dtBanco.Rows(i)("MONCUENTACRED") & dtBanco.Rows(i)("NROCUENTACRED") & _
                                            dtBanco.Rows(i)("SUBCUENTACRED") & dtBanco.Rows(i)("RUC") & dtBanco.Rows(i)("DOCUMENTO") & dtBanco.Rows(i)("MONTO") & _
                                            dtBanco.Rows(i)("NROREGISTRO") & _
                                            dtBanco.Rows(i)("TIPOCUENTACRED") & dtBanco.Rows(i)("INDICADORCRED") & dtBanco.Rows(i)("CONCEPTO") & _
                                            dtBanco.Rows(i)("SUCURSALDEBE") & dtBanco.Rows(i)("MONCUENTADEBE") & dtBanco.Rows(i)("NROCUENTADEBE") & _
                                            dtBanco.Rows(i)("SUBCUENTADEBE") & dtBanco.Rows(i)("TIPOCUENTADEBE") & dtBanco.Rows(i)("INDICADOR") & vbCrLf)
                    Next
                    ' SelectedPath only ends in a backslash for a drive root such as C:\, so the
                    ' separator is added only when missing.
                    If ruta.EndsWith("\") Then
                        archivo.SaveFile(ruta & "Aplipago.txt", RichTextBoxStreamType.PlainText)
                    Else
                        archivo.SaveFile(ruta & "\Aplipago.txt", RichTextBoxStreamType.PlainText)
                    End If

                    Mensaje("Exportación finalizada")
                Else
                    Mensaje("Seleccione una carpeta para exportar el Archivo")
                End If
            End If
        End If
    End Sub
#Region "Informes"
    ''' <summary>
    ''' Opens the control report in a maximized viewer. DecimalMoneda runs first so canDecimales is
    ''' current when the report data is built.
    ''' </summary>
    Private Sub infControlPagoSueldo()
        Dim importeFinal As String
        Dim FechaFormato As Date

        FechaFormato = CDate(Fecha2.FechaCadena)

        Ver = New VerInformes
        reporte = New Reportes.InfControlPagoSueldoTorvelix
        DecimalMoneda()

        reporte.SetDataSource(informe.InfControlPagoSueldo(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, _
                                                           AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, _
                                                           VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, _
                                                          HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, _
                                                          MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, TextBox1.Text, TextBox10.Text, importeFinal, canDecimales, _
                                                          condicion, 1, TextBox1.Tag))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()

    End Sub
    ''' <summary>
    ''' Opens the bank request report. It takes the same criteria as the control report plus the
    ''' free-text fields TextBox3, TextBox4 and TextBox9 to TextBox8, and DecimalMoneda runs first.
    ''' </summary>
    Private Sub InfSolicitud()
        Dim importeFinal As String
        Dim FechaFormato As Date

        FechaFormato = CDate(Fecha2.FechaCadena)

        Ver = New VerInformes
        reporte = New Reportes.InfSolicitudBanco
        DecimalMoneda()
        reporte.SetDataSource(informe.InfSolicitud(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, _
                                                   AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, _
                                                   VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, _
                                                    HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, _
                                                    MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, _
                                                     TextBox1.Text, TextBox10.Text, _
                                                    TextBox3.Text, TextBox4.Text, _
                                                    importeFinal, canDecimales, condicion, 1, TextBox9.Text, TextBox6.Text, _
                                                    TextBox7.Text, TextBox8.Text, _
                                                    TextBox1.Tag))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()

    End Sub

#End Region

    ''' <summary>
    ''' Turns the settlement type range into an SQL fragment on TL.NUMLIQUIDACION. Each piece starts
    ''' with AND and is empty when both ends are blank. For ends "1" and "3" the result is "AND
    ''' TL.NUMLIQUIDACION &gt;= '1' AND TL.NUMLIQUIDACION &lt;= '3' ".
    ''' </summary>
    Private Sub ArmarCondicion()

        condicion = ""

        ' Doubling single quotes keeps a typed quote inside the SQL literal. For example, O'B
        ' becomes O''B.
        If TextBox2.Text.Length <> 0 And TextBox5.Text.Length <> 0 Then condicion = condicion & "AND TL.NUMLIQUIDACION >= '" & TextBox2.Text.Replace("'", "''") & "' AND TL.NUMLIQUIDACION <= '" & TextBox5.Text.Replace("'", "''") & "' "
        If TextBox2.Text.Length <> 0 And TextBox5.Text.Length = 0 Then condicion = condicion & "AND TL.NUMLIQUIDACION >= '" & TextBox2.Text.Replace("'", "''") & "'"
        If TextBox2.Text.Length = 0 And TextBox5.Text.Length <> 0 Then condicion = condicion & "AND TL.NUMLIQUIDACION <= '" & TextBox5.Text.Replace("'", "''") & "' "

    End Sub

    Private Sub cmdlimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdlimpiar.Click
        Limpiar()

    End Sub

    ''' <summary>
    ''' Exports the control report to an .xls file in a chosen folder and opens it. It first
    ''' requires a working-day count for Fecha2's month and year, which is passed to the query.
    ''' </summary>
    Private Sub ExportarExcelDetalle()
        Dim dias As String
        Dim informeRecibo As Reportes.InfControlPagoSueldo
        Dim FechaFormato As Date

        FechaFormato = CDate(Fecha2.FechaCadena)

        dias = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Fecha2.FechaCadena & "') AND ANUAL", FechaFormato.Year, EmpCodigo)
        ' An empty result or "0" means no working days are recorded for the period, so nothing is
        ' exported.
        If dias = "" Or dias = "0" Then
            Mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha")
            Exit Sub
        End If

        informeRecibo = New Reportes.InfControlPagoSueldo
        informeRecibo.SetDataSource(informe.InfControlPagoSueldo(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, _
                                                                 AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, _
                                                                    VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, _
                                                                    HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, _
                                                                    MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, TextBox1.Text, TextBox10.Text, dias, canDecimales, _
                                                                    condicion, 1, TextBox1.Tag))


        'Exportamos reporte a Excel
        Dim FDialog As FolderBrowserDialog
        Dim ruta, archivoRuta As String
        Dim Proceso As Process
        Dim p As String()


        FDialog = New FolderBrowserDialog
        FDialog.ShowNewFolderButton = True
        FDialog.RootFolder = Environment.SpecialFolder.Desktop

        If FDialog.ShowDialog = Windows.Forms.DialogResult.OK Then

            ruta = FDialog.SelectedPath
            ' A trailing backslash is added so the folder and file name can be joined directly.
            If Not ruta.EndsWith("\") Then ruta = ruta & "\"
            archivoRuta = InputBox("Ingrese Nombre del Archivo", "Exportar a Excel")

            If archivoRuta = "" Then
                ' With no name typed, the name is built from today's date, the month and the date
                ' again. On 05/03/2024 that gives 05032024305032024.
                archivoRuta = Date.Today.ToString("ddMMyyyy") & Now.Month & Date.Today.ToString("ddMMyyyy")
            End If

            informeRecibo.ExportToDisk(CrystalDecisions.[Shared].ExportFormatType.Excel, ruta + archivoRuta + ".xls")

            Proceso = New Process


            ' Splitting on the colon keeps the drive letter. D:\Informes\ gives the working
            ' directory D:.
            p = ruta.Split(":")

            Proceso.StartInfo.WorkingDirectory = p(0) + ":"

            Proceso.StartInfo.FileName = ruta + archivoRuta + ".xls"

            ' Starting the .xls path opens it through the shell with the program set for that file
            ' type. Close only frees the Process object and leaves that program running.
            Proceso.Start()
            Proceso.Close()
        End If
    End Sub


#Region "Variables Globales"


    ''' <summary>
    ''' Takes the first row returned for the company's default currency and stores its code. It then
    ''' refreshes decimals and rates, and MonedaCotizacion must run after codmoneda is set. With no
    ''' row, only a message is shown and the earlier values stay.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Dim dt As New DataTable

        Try
            dt = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
            If dt.Rows.Count <> 0 Then
                codmoneda = dt.Rows(0)("CODMONEDA")
                DecimalMoneda()
                MonedaCotizacion()
            Else
                Mensaje("No existe una moneda predeterminada")
            End If
        Catch ex As Exception
            ' The exception is rethrown, so callers such as cmdbanco_Click decide how to report it
            ' and stop.
            Throw
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' A returned decimal count of 0 for MONEDA1 means whole amounts. Any other count uses the
    ''' global CANDECIMALESIMPORTE.
    ''' </summary>
    Private Sub DecimalMoneda()
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If


    End Sub
    ''' <summary>
    ''' Reads the selling rates of codmoneda for the date in Fecha2. If no row exists, a message is
    ''' shown and the previous rates stay in cotizacion1 and cotizacion2.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Dim dt As New DataTable
        Try
            dt = funcion.Moneda_Cotizacion(EmpCodigo, codmoneda, Fecha2.FechaCadena).Tables("Table")
            If dt.Rows.Count <> 0 Then
                cotizacion1 = CDec(dt.Rows(0)("COTIZACION1VENTA"))
                cotizacion2 = CDec(dt.Rows(0)("COTIZACION2VENTA"))

            Else
                Mensaje("No existe una cotización cargada para la fecha " + Fecha1.Text)
            End If
        Catch ex As Exception
            Throw
        Finally
            dt.Dispose()
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Builds Webpago.txt. It uses the same closure check, validation, folder prompt and currency
    ''' steps as cmdbanco_Click, but writes one quoted, comma-separated line for every returned row.
    ''' </summary>
    Private Sub cmdWeb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdWeb.Click
        Dim Montofinal As String
        Dim FechaFormato As Date
        Dim dlgCarpeta As FolderBrowserDialog
        Dim ruta As String

        If funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE", " '" & Fecha2.FechaCadena & "' " & "BETWEEN FECHADESDE AND FECHAHASTA AND TIPOCIERRE = 1 AND CODEMPRESA", EmpCodigo, EmpCodigo) > 0 Then
            MsgBox("Verifique la Fecha Ingresada, Pertenece a un Liquidacion cerrada." & vbCrLf & " NO es posible Generar el archivo..", MsgBoxStyle.Information)
        Else

            If Validaciones() Then


                Call ArmarCondicion()

                FechaFormato = CDate(Fecha2.FechaCadena)

                dlgCarpeta = New FolderBrowserDialog()
                dlgCarpeta.Description = "Seleccione una carpeta para exportar el Archivo"
                dlgCarpeta.RootFolder = Environment.SpecialFolder.Desktop
                If dlgCarpeta.ShowDialog = Windows.Forms.DialogResult.OK Then
                    ruta = dlgCarpeta.SelectedPath
                    dlgCarpeta.Dispose()
                    archivo.Clear()
                    Try
                        Call MonedaPredeterminada()
                    Catch ex As Exception
                        Mensaje(ex.Message)
                        Exit Sub
                    End Try

                    dtBanco = informe.InfPagoSalarioWeb(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, _
                                                                    AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, _
                                                                    VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, _
                                                                    HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, _
                                                                    MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox1.Tag, Montofinal, _
                                                                    canDecimales, codmoneda, cotizacion1, cotizacion2, UsuCodigo, condicion, 1)

                    For i = 0 To dtBanco.Rows.Count - 1
                        ' Each line has the shape
                        ' "CI","<SUCURSALDEBE>23<NROCUENTADEBE><SUBCUENTADEBE>","CONCEPTO","MONTO.00","NO".
                        ' The account is joined around the literal 23, and .00 is appended to the
                        ' amount as text.
                        archivo.AppendText(Chr(34) & dtBanco.Rows(i)("CI") & Chr(34) & "," & Chr(34) & dtBanco.Rows(i)("SUCURSALDEBE") & "23" & dtBanco.Rows(i)("NROCUENTADEBE") & _
                                           dtBanco.Rows(i)("SUBCUENTADEBE") & Chr(34) & "," & Chr(34) & dtBanco.Rows(i)("CONCEPTO") & Chr(34) & "," & Chr(34) & dtBanco.Rows(i)("MONTO") & ".00" & Chr(34) & "," & Chr(34) & "NO" & Chr(34) & vbCrLf)


                    Next


                    ' As in the Aplipago export, a separator is added only when the chosen path
                    ' lacks one.
                    If ruta.EndsWith("\") Then
                        archivo.SaveFile(ruta & "Webpago.txt", RichTextBoxStreamType.PlainText)
                    Else
                        archivo.SaveFile(ruta & "\Webpago.txt", RichTextBoxStreamType.PlainText)
                    End If
                    Mensaje("Exportación finalizada")
                Else
                    Mensaje("Seleccione una carpeta para exportar el Archivo")
                End If
            End If
        End If
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub
End Class
