Imports CrystalDecisions.CrystalReports.Engine
Imports Microsoft.Office.Interop
Public Class RangoPagoAdelantoBancoFamiliar
    Dim condicion As String
    ''' <summary>
    ''' Color1 and Color2 hold the names of the two gradient colors and are refreshed by
    ''' ColorChanged. _Closing reads the pickers directly rather than these fields.
    ''' </summary>
    Dim Color1 As String
    Dim Color2 As String
    ' ----Config---
    Dim canDecimales As Integer
    Dim porcentaje As Decimal
    Dim importe As Decimal
    ''' <summary>
    ''' tipo gates cmdcontrol_Click: the control listing is produced only while it is 0.
    ''' </summary>
    Dim tipo As Integer

    ''' <summary>
    ''' dtBanco holds the rows returned for the text export in cmdWeb_Click, which reads them by
    ''' column name.
    ''' </summary>
    Dim dtBanco As DataTable
    ''' <summary>
    ''' archivo is a RichTextBox that is never shown and serves as a text buffer. cmdWeb_Click
    ''' clears it, appends one line per payment and saves it as plain text.
    ''' </summary>
    Dim archivo As New RichTextBox
    ''' <summary>
    ''' i is a class-level counter used by the export loop in cmdWeb_Click.
    ''' </summary>
    Dim i As Integer
    ''' <summary>
    ''' codmoneda is set by MonedaPredeterminada. When no default currency exists it keeps its
    ''' previous value, 0 on first use, and the exports still receive it.
    ''' </summary>
    Dim codmoneda As Long
    ''' <summary>
    ''' These hold the sell rates for Fecha1's date, filled by MonedaCotizacion. Like codmoneda,
    ''' they are left unchanged when no rate row is found.
    ''' </summary>
    Dim cotizacion1, cotizacion2 As String

    ''' <summary>
    ''' Both pickers share this handler. Refresh repaints through OnPaintBackground, and the new
    ''' color names are copied into Color1 and Color2.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        Call Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Paints the whole client area with a diagonal gradient from the top-left picker's color to
    ''' the bottom-right one, in place of the default background fill.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim aBrush As Brush
        ' LinearGradientBrush throws on an empty rectangle, for example when the form is
        ' minimized. The empty Catch lets painting be skipped in that case.
        Try
            aBrush = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(aBrush, ClientRectangle)
        Catch
        Finally
            ' The brush stays Nothing if its constructor threw, so it is disposed only when it was
            ' actually created.
            If Not Nothing Is aBrush Then
                aBrush.Dispose()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' The gradient depends on the client size, so every resize forces a full repaint. Otherwise
    ''' only the newly exposed strips would be redrawn.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Refresh()
    End Sub
    ''' <summary>
    ''' Configuraciones applies the saved window state and gradient colors for this form. _Closing
    ''' writes the same keys back.
    ''' </summary>
    Private Sub Configuraciones()

        Dim Ejecucion As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim CamEje As String = Ejecucion.Location
        CamEje = System.IO.Path.GetDirectoryName(CamEje)
        ' The settings file ElriVo.xml is looked up in the folder of the running assembly, not the
        ' current directory, so it moves with the executable.
        Dim objfile As New IO.FileInfo(CamEje & "\ElriVo.xml")
        Dim Arch As New Xml.XmlDocument
        Arch.Load(objfile.FullName)

        ' Only add elements under configuration/Usuario count. For this form the matched keys are
        ' its Name, its Name followed by Color1, and its Name followed by Color2. The file and
        ' both elements must exist, or Load or the loop throws. Keys that are absent leave the
        ' designer defaults in place.
        For Each NodUsu As Xml.XmlNode In Arch("configuration")("Usuario")
            If NodUsu.Name = "add" Then
                If NodUsu.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' A stored value of 1 means maximized. Any other text restores the window as
                    ' Normal.
                    If NodUsu.Attributes.GetNamedItem("value").Value = "1" Then
                        WindowState = FormWindowState.Maximized
                    Else
                        WindowState = FormWindowState.Normal
                    End If
                End If
                If NodUsu.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' Assigning a picker's color raises ColorChanged, which repaints the gradient
                    ' and updates Color1 and Color2.
                    TopLeftColor.Color = ColorDesdeNombre(NodUsu.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If NodUsu.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(NodUsu.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the current window state and gradient colors back into ElriVo.xml, mirroring
    ''' Configuraciones. Only add entries that already exist are updated. A missing key is never
    ''' created, so that setting is not kept. The whole file is loaded and saved again, which leaves
    ''' other forms' entries as they were.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim Ejecucion As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim CamEje As String = Ejecucion.Location
        CamEje = System.IO.Path.GetDirectoryName(CamEje)
        Dim objfile As New IO.FileInfo(CamEje & "\ElriVo.xml")
        Dim Arch As New Xml.XmlDocument
        Arch.Load(objfile.FullName)

        For Each NodUsu As Xml.XmlNode In Arch("configuration")("Usuario")
            If NodUsu.Name = "add" Then
                If NodUsu.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If WindowState = FormWindowState.Maximized Then
                        ' Maximized is stored as 1. Every other state, minimized included, is
                        ' stored as 0, which Configuraciones restores as Normal.
                        NodUsu.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        NodUsu.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If

                If NodUsu.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' Color.Name gives a known color's name, or a hex ARGB string for custom
                    ' colors. ColorDesdeNombre receives exactly this text on the next load.
                    NodUsu.Attributes.GetNamedItem("value").Value = TopLeftColor.Color.Name.ToString
                End If

                If NodUsu.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    NodUsu.Attributes.GetNamedItem("value").Value = BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' The file is saved even when no key matched.
        Arch.Save(objfile.FullName)
    End Sub
    ''' <summary>
    ''' Closes the form on Escape (ASCII 27). Texto attaches this with AddHandler instead of a
    ''' Handles clause.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 27 Then
            Close()
        End If
    End Sub
    ''' <summary>
    ''' Empties the inputs and description labels for a new run. The Tag values holding looked-up
    ''' codes for the bank, account and liquidation type are not reset here.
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

        ' Checking CheckBox1 raises CheckedChanged only if the box was unchecked. The explicit
        ' ReadOnly = False covers the case where it was already checked.
        CheckBox1.Checked = True
        TextBox2.ReadOnly = False
    End Sub
    ''' <summary>
    ''' Sets the captions, button texts and tooltips. The captions marked * belong to the movement,
    ''' bank and account boxes, where typing * opens a lookup.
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
        Label16.Text = "Tipo Liquidación"

        cmdGenerar.Text = "&Generar Solicitud"
        cmdlimpiar.Text = "&Limpiar"
        cmdcontrol.Text = "&Generar Listado Control"
        cmdbanco.Text = "&Generar Excel"

        Tool1.SetToolTip(cmdGenerar, "Inicia la Generación del Movimiento")
        Tool1.SetToolTip(cmdlimpiar, "Limpia los criterios del informe")
        ' Each call of Texto attaches Salir again, so Texto must run once per form instance.
        AddHandler KeyPress, AddressOf Salir
    End Sub
    ''' <summary>
    ''' AsignarEventos runs first. Limpiar then resets the inputs and Texto sets the captions and
    ''' the Escape handler. Configuraciones comes last, so the saved window state and colors apply
    ''' after everything else is set.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Call AsignarEventos(Me)
        Call Limpiar()
        Call Texto()
        Call Configuraciones()
    End Sub
    ''' <summary>
    ''' Validation must pass before the bank request report is built. The movement number is
    ''' rechecked inside InfSolicitud.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
        If Validaciones() Then
            InfSolicitud()
        End If
    End Sub
    ''' <summary>
    ''' With tipo other than 0 the button does nothing after validation succeeds.
    ''' </summary>
    Private Sub cmdcontrol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdcontrol.Click
        If Validaciones() Then
            If tipo = 0 Then
                infControlPagoSueldo()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Enter (13) moves on to TextBox9, the next box in the Enter chain. Asterisk (42) passes the
    ''' date control's own Mensaje text to Mensaje. Neither key is marked handled, so the control
    ''' still receives it.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            TextBox9.Focus()
        End If
        If KeyAscii = 42 Then
            Mensaje(Fecha1.Mensaje)
        End If
    End Sub
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' Any character missing from the global StringCadena is swallowed by zeroing KeyAscii and
        ' setting Handled. Enter and * therefore work here only if StringCadena contains them.
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox1.Focus()
            End If
            ' The lookup is offered only once Fecha1 holds a date. Without one, a typed * is not
            ' handled and goes into the text.
            If Fecha1.FechaCadena <> "" Then
                If KeyAscii = 42 Then
                    ' Lists anticipo movements (CODTIPOMOV = ANTICIPO) dated Fecha1, showing
                    ' number and type description, keyed by CODMOVI. The filter ends with an open
                    ' CODEMPRESA = comparison and is passed to Buscar_Tabla as it stands.
                    Buscar_Tabla("MOVISUELDO M INNER JOIN TIPOMOVIMIENTOSUELDO T ON M.CODTIPOMOV = T.CODTIPOMOV", "CAST(M.NUMMOVI AS VARCHAR) + ' - ' + T.DESTIPOMOV", "M.CODMOVI", "CONVERT(VARCHAR(10),M.FECHAMOVI,103)", "Buscar Adelantos ", "M.CODTIPOMOV = " & ANTICIPO & " AND M.FECHAMOVI = '" & Fecha1.FechaCadena & "' AND M.CODEMPRESA = ")
                    ' A zero Campo_clave_tablas means nothing was picked and leaves the box
                    ' unchanged. On a pick, Tag holds CODMOVI and the box shows the NUMMOVI read
                    ' back for that key.
                    If Campo_clave_tablas <> 0 Then
                        TextBox2.Tag = Campo_clave_tablas
                        TextBox2.Text = funcion.Descripcion_Tabla("NUMMOVI", "MOVISUELDO", "CODMOVI", Campo_clave_tablas, EmpCodigo)
                        Label4.Text = Campo_descripcion_tablas
                    End If
                    ' Zeroing KeyAscii after the lookup keeps the * out of the text.
                    KeyAscii = 0
                End If
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same character filtering as TextBox2. Enter moves on to the account box.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox10.Focus()
            End If
            If KeyAscii = 42 Then
                ' The bank lookup has no extra filter. On a pick, Tag gets CODBANCO, the box gets
                ' NUMBANCO and Label1 gets the bank name.
                Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Cuenta Bancaria")
                If Campo_clave_tablas <> 0 Then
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
    ''' <summary>
    ''' Same filtering. Enter moves on to the process date, Fecha4.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                Fecha4.Focus()
            End If
            If KeyAscii = 42 Then
                ' Restricts accounts to the bank whose code is in TextBox1.Tag; Val turns an empty
                ' Tag into 0. The key column given is CODBANCO, so on a pick the Tag receives a
                ' bank code, the box the account number and Label22 the description.
                Buscar_Tabla("CUENTABANCARIA", "DESCRIPCION", "CODBANCO", "NUMCUENTA", "Buscar Cuenta Bancaria", "CODBANCO = " & Val(TextBox1.Tag) & " AND CODEMPRESA = ")
                If Campo_clave_tablas <> 0 Then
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
    ''' <summary>
    ''' Enter moves from the process date to the crediting date, Fecha3. Asterisk passes the
    ''' control's message to Mensaje.
    ''' </summary>
    Private Sub Fecha4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha4.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            Fecha3.Focus()
        End If
        If KeyAscii = 42 Then
            Mensaje(Fecha4.Mensaje)
        End If
    End Sub
    ''' <summary>
    ''' Enter moves from the crediting date on to TextBox3.
    ''' </summary>
    Private Sub Fecha3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            TextBox3.Focus()
        End If
        If KeyAscii = 42 Then
            Mensaje(Fecha3.Mensaje)
        End If
    End Sub
    ''' <summary>
    ''' TextBox3 to TextBox8 only react to Enter, each moving focus to the next box in order.
    ''' </summary>
    Private Sub Textbox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            TextBox4.Focus()
        End If
    End Sub
    Private Sub Textbox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            TextBox5.Focus()
        End If
    End Sub
    Private Sub Textbox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            TextBox6.Focus()
        End If
    End Sub
    Private Sub Textbox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            TextBox7.Focus()
        End If
    End Sub
    Private Sub Textbox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            TextBox8.Focus()
        End If
    End Sub
    Private Sub Textbox8_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox8.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            ' The last text box hands focus to cmdGenerar, so a further Enter presses it and runs
            ' the request.
            cmdGenerar.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Arrow keys follow the same field order as Enter: Down goes to TextBox9 and Up jumps to
    ''' Fecha3. Setting Handled marks the arrow as consumed by this navigation.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha3.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox9.Focus()
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Up returns to the liquidation type box and Down goes on to the bank box.
    ''' </summary>
    Private Sub Texbox2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox9.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' From the bank box, Up goes back to the movement number and Down to the account.
    ''' </summary>
    Private Sub Texbox1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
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
    ''' From the account box, Up goes back to the bank and Down to the process date.
    ''' </summary>
    Private Sub Texbox10_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha4.Focus()
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' From the process date, Up goes back to the account and Down to the crediting date.
    ''' </summary>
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
    ''' <summary>
    ''' From the crediting date, Up goes back to the process date and Down to TextBox3.
    ''' </summary>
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
                TextBox5.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Textbox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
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
                TextBox5.Focus()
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
    ''' <summary>
    ''' Down from the last text box wraps around to the movement date, Fecha1.
    ''' </summary>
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
    ''' Runs each time focus leaves the movement date. The control's message is passed on first;
    ''' then an empty date sends focus back, so the user keeps returning here until a date is
    ''' entered.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje)
        If Fecha1.FechaCadena = "" Then
            Mensaje("Por favor ingrese la Fecha del Movimento para continuar")
            Fecha1.Focus()
        End If
    End Sub
    ''' <summary>
    ''' descripcion_rango fills Label1 for the typed bank number and returns text for Mensaje. Tag
    ''' is then set to the CODBANCO that matches NUMBANCO.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Mensaje(funcion.descripcion_rango(TextBox1, Label1, "NUMBANCO", "BANCO", "DESBANCO", EmpCodigo))
        TextBox1.Tag = funcion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo)

        ' Descripcion_Tabla looks up NUMBANCO by NUMBANCO, which returns the typed number itself.
        ' Only a bank whose number is exactly FAMI is accepted; any other shows the message and
        ' returns focus to the box.
        If funcion.Descripcion_Tabla("NUMBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo) <> "FAMI" Then
            Mensaje("El tipo de Banco elegido no corresponde a esta pantalla. Favor verificar, Continental")
            TextBox1.Focus()
        End If
    End Sub
    ''' <summary>
    ''' An empty number is allowed, since the movement is optional when CheckBox1 is cleared.
    ''' Otherwise it must be an anticipo movement dated Fecha1.
    ''' </summary>
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        If TextBox2.Text <> "" Then
            ' The third argument carries the date and type conditions, so the lookup's filter ends
            ' with NUMMOVI equal to the typed text. A result of 0 is treated as no such movement.
            TextBox2.Text = funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI = ' " & Fecha1.FechaCadena & "' AND  CODTIPOMOV = " & ANTICIPO & " AND NUMMOVI", TextBox2.Text, EmpCodigo)

            ' The text is compared with 0 through VB's implicit conversion. On 0 the box and
            ' Label4 are cleared and focus returns.
            If TextBox2.Text = 0 Then
                Mensaje("Verifique no exite ningun movimiento de Anticipo. En la Fecha Ingresada..")
                TextBox2.Text = ""
                Label4.Text = ""
                TextBox2.Focus()
            Else
                ' Tag receives the CODMOVI for this NUMMOVI, the movement key that
                ' InfSolicitudLiquidacion and both exports send. Label4 shows the anticipo type's
                ' description.
                TextBox2.Tag = funcion.Validar_Tabla("CODMOVI", "MOVISUELDO", "NUMMOVI", TextBox2.Text, EmpCodigo)
                Label4.Text = funcion.Descripcion_Tabla("DESTIPOMOV", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", ANTICIPO, EmpCodigo)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Checks that the typed account belongs to the bank in TextBox1.Tag. A 0 result sends focus
    ''' back to the bank box, not to the account box.
    ''' </summary>
    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        If funcion.Validar_Tabla("CODBANCO", "CUENTABANCARIA", "CODBANCO = " & TextBox1.Tag & " AND NUMCUENTA", TextBox10.Text, EmpCodigo) = 0 Then
            Mensaje("Este Banco no tiene una cuenta Asignada. Verifique.....")
            TextBox1.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Only shows the control's message. An empty process or crediting date is caught later by
    ''' Validaciones.
    ''' </summary>
    Private Sub Fecha4_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha4.Validated
        Mensaje(Fecha4.Mensaje)
    End Sub
    Private Sub Fecha3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.Validated
        Mensaje(Fecha3.Mensaje)
    End Sub
    ''' <summary>
    ''' Checks run in a fixed order and stop at the first failure, focusing the field concerned. The
    ''' order is: movement date, process date (Fecha4) not before it, crediting date (Fecha3) not
    ''' before the process date, then a payment concept in TextBox4. Equal dates pass. For example,
    ''' with Fecha1 on the 15th and Fecha4 on the 14th, the second comparison fails before an empty
    ''' Fecha3 is even noticed. Bank, account and movement are not checked here.
    ''' </summary>
    Public Function Validaciones() As Boolean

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

        ' Both dates go through CDate the same way, so only their order decides the outcome.
        If CDate(Fecha4.FechaCadena) < CDate(Fecha1.FechaCadena) Then
            Mensaje("La fecha de Proceso debe ser mayor o igual a fecha de Liquidación")
            Fecha4.Focus()
            Return False
        End If

        If Fecha3.FechaCadena = "" Then
            Mensaje("Ingresela fecha de Acreditación")
            Fecha3.Focus()
            Return False
        End If

        If CDate(Fecha3.FechaCadena) < CDate(Fecha4.FechaCadena) Then
            Mensaje("La fecha de Acreditación debe ser mayor o igual a la Fecha de Proceso")
            Fecha3.Focus()
            Return False
        End If

        If TextBox4.Text = "" Then
            Mensaje("Por favor ingrese el Concepto de Pago")
            TextBox4.Focus()
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Chooses the decimal places from the MONEDA row whose NUMMONEDA is MONEDA1, not from
    ''' codmoneda. A DECIMALES of 0 gives 0; any other value gives the global CANDECIMALESIMPORTE
    ''' rather than the stored count. For example, DECIMALES 2 yields CANDECIMALESIMPORTE, not 2.
    ''' </summary>
    Private Sub DecimalMoneda()

        If CDbl(funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo)) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub
    ''' <summary>
    ''' MonedaPredeterminada has to run before InformeExcel, because the export passes the
    ''' codmoneda, rates and canDecimales that it sets.
    ''' </summary>
    Private Sub cmdbanco_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdbanco.Click
        If Validaciones() Then
            Call MonedaPredeterminada()
            InformeExcel()
        End If
    End Sub
    ''' <summary>
    ''' Builds the payment control report in a new viewer. When CheckBox1 is ticked, paramSelect is
    ''' 1 and the typed movement must exist for Fecha1 as an anticipo, or the method stops before
    ''' any data is fetched. When it is cleared, paramSelect is 0 and TextBox2 is empty.
    ''' </summary>
    Private Sub infControlPagoSueldo()
        Dim valor As String
        Dim fecha As Date
        ' valor is fixed at "0", so the amount argument is CDec("0"), which is 0.
        valor = "0"
        fecha = CDate(Fecha1.FechaCadena)
        ' Ver and reporte are replaced on each call, so each run opens a new viewer.
        Ver = New VerInformes
        reporte = New Reportes.InfControlPagoSueldoTorvelix

        Call DecimalMoneda()
        Dim paramSelect As Integer = 0
        If CheckBox1.Checked = True Then
            paramSelect = 1
            If funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI = ' " & Fecha1.FechaCadena & "' AND  CODTIPOMOV = " & ANTICIPO & " AND NUMMOVI", TextBox2.Text, EmpCodigo) = 0 Then
                Mensaje("Verifique el Nro del Movimiento y la Fecha .. NO existe el movimiento en esta fecha")
                TextBox2.Focus()
                Exit Sub
            End If
        End If
        ' Arguments are positional. Here the movement number comes before Fecha4, unlike
        ' InfSolicitud, so each call must match its own informe method's parameter order.
        reporte.SetDataSource(informe.InfControlPagoAnticipoSueldoTorvelix(Fecha1.FechaCadena, Fecha3.FechaCadena, TextBox2.Text, Fecha4.FechaCadena, _
                                                            AUSENCIAS, HORASEXTRASNORMALES, _
                                                            HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, _
                                                            VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, CStr(HORASLABORALES), HORASLABORALES, CStr(DIASLABORALES), _
                                                            INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, _
                                                            MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, TextBox1.Text, TextBox10.Text, CDec(valor), canDecimales, paramSelect))
        ' The viewer hides the group tree and opens maximized.
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub
    ''' <summary>
    ''' Builds the bank request report. The movement check mirrors infControlPagoSueldo.
    ''' </summary>
    Private Sub InfSolicitud()
        Ver = New VerInformes
        reporte = New Reportes.infSolicitudBancoFamiliar

        Call DecimalMoneda()

        Dim paramSelect As Integer = 0
        If CheckBox1.Checked = True Then
            paramSelect = 1
            If funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI = ' " & Fecha1.FechaCadena & "' AND  CODTIPOMOV = " & ANTICIPO & " AND NUMMOVI", TextBox2.Text, EmpCodigo) = 0 Then
                Mensaje("Verifique el Nro del Movimiento y la Fecha .. NO existe el movimiento en esta fecha")
                TextBox2.Focus()
                Exit Sub
            End If
        End If
        ' Besides the dates and the movement, this passes the bank and account numbers, TextBox3
        ' to TextBox9, and the liquidation type description in Label15, all in the positions the
        ' informe method expects.
        reporte.SetDataSource(informe.InfSolicitudAdelantoBancoFamiliar(Fecha1.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, TextBox2.Text, AUSENCIAS, HORASEXTRASNORMALES, _
                                                           HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, _
                                                           VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, CStr(HORASLABORALES), HORASLABORALES, CStr(DIASLABORALES), _
                                                           INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, _
                                                           MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, _
                                                           TextBox1.Text, TextBox10.Text, TextBox3.Text, TextBox4.Text, canDecimales, paramSelect, TextBox5.Text, TextBox6.Text, TextBox7.Text, TextBox8.Text, TextBox9.Text, Label15.Text))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub
    ''' <summary>
    ''' A variant of the request that skips the CheckBox1 movement check. It sends TextBox2.Tag, the
    ''' CODMOVI set by validation or lookup, instead of paramSelect.
    ''' </summary>
    Private Sub InfSolicitudLiquidacion()
        Ver = New VerInformes
        reporte = New Reportes.InfSolicitudBanco

        Call DecimalMoneda()

        reporte.SetDataSource(informe.InfSolicitudAdelantoLiquidacion(Fecha1.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, TextBox2.Text, AUSENCIAS, HORASEXTRASNORMALES, _
                                                          HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, _
                                                          VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, CStr(HORASLABORALES), HORASLABORALES, CStr(DIASLABORALES), _
                                                          INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, _
                                                          MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, _
                                                          TextBox1.Text, TextBox10.Text, TextBox2.Tag, canDecimales))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()

    End Sub
    Private Sub cmdlimpiar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdlimpiar.Click
        Call Limpiar()
    End Sub
    ''' <summary>
    ''' Takes CODMONEDA from the first row returned by funcion.Predeterminado. DecimalMoneda then
    ''' resets canDecimales and MonedaCotizacion loads the rates for Fecha1. With no row, only a
    ''' message appears and the earlier codmoneda and rates remain. Any exception is passed to
    ''' Mensaje and not rethrown, so callers carry on exporting.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Try
            Dim dtMoneda As New DataTable
            dtMoneda = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
            If dtMoneda.Rows.Count <> 0 Then
                codmoneda = dtMoneda.Rows(0)("CODMONEDA")
                Call DecimalMoneda()
                MonedaCotizacion()
            Else
                Mensaje("No existe una moneda predeterminada")
            End If
        Catch ex As Exception
            Mensaje(ex.Message)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Reads the sell rates of codmoneda on Fecha1's date into cotizacion1 and cotizacion2,
    ''' converted with CDec and stored in the String fields. With no row for that date, the message
    ''' quotes Fecha1's text and the old rates are kept.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Dim dtCotizacion As New DataTable
        Try
            dtCotizacion = funcion.Moneda_Cotizacion(EmpCodigo, codmoneda, Fecha1.FechaCadena).Tables("Table")
            If dtCotizacion.Rows.Count <> 0 Then
                cotizacion1 = CDec(dtCotizacion.Rows(0)("COTIZACION1VENTA"))
                cotizacion2 = CDec(dtCotizacion.Rows(0)("COTIZACION2VENTA"))
            Else
                Mensaje("No existe una cotización cargada para la fecha " & Fecha1.Text)
            End If
        Catch ex As Exception
            Mensaje(ex.Message)
        Finally
            ' The table is disposed in Finally on every path, including after an exception.
            dtCotizacion.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' When ticked, the movement number is editable and reports filter by it (paramSelect 1). When
    ''' cleared, the box becomes read-only and is emptied, Tag is set to 0 and Label4 is cleared, so
    ''' reports run with paramSelect 0 and no number.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked = True Then
            TextBox2.ReadOnly = False
        Else
            TextBox2.ReadOnly = True
            TextBox2.Text = ""
            TextBox2.Tag = 0
            Label4.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Produces the plain-text payment file Webpago.txt. It validates, rechecks the movement when
    ''' CheckBox1 is ticked, asks for a folder, loads the default currency and rates, then requests
    ''' the rows. Each row becomes one line of five quoted, comma-separated fields. Cancelling the
    ''' folder dialog only shows a message.
    ''' </summary>
    Private Sub cmdWeb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdWeb.Click

        If Validaciones() Then
            Dim paramSelect As Integer = 0
            If CheckBox1.Checked = True Then
                paramSelect = 1
                If funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI = ' " & Fecha1.FechaCadena & "' AND  CODTIPOMOV = " & ANTICIPO & " AND NUMMOVI", TextBox2.Text, EmpCodigo) = 0 Then
                    Mensaje("Verifique el Nro del Movimiento y la Fecha .. NO existe el movimiento en esta fecha")
                    TextBox2.Focus()
                    Exit Sub
                End If
            End If
            Dim OpcionBuscaCarpeta As New FolderBrowserDialog
            Dim Result As DialogResult
            Dim FilePathDestiny As String
            OpcionBuscaCarpeta.Description = "Seleccione una carpeta para exportar el Archivo"
            ' establece el directorio raíz, si no
            ' establece la propiedad Raíz, el valor predeterminado es la
            ' carpeta de escritorio
            OpcionBuscaCarpeta.RootFolder = System.Environment.SpecialFolder.Desktop
            ' muestra el cuadro de diálogo.
            Result = OpcionBuscaCarpeta.ShowDialog

            If Result = DialogResult.OK Then
                FilePathDestiny = OpcionBuscaCarpeta.SelectedPath
                OpcionBuscaCarpeta.Dispose()

                ' Clearing the buffer keeps lines from an earlier export out of this file.
                archivo.Clear()
                'Obtiene Cotización y Moneda
                Call MonedaPredeterminada()
                ' Fecha1 fills both of the first two arguments. TextBox1.Tag and TextBox2.Tag
                ' carry the bank and movement codes found earlier, together with the currency and
                ' rates just loaded.
                dtBanco = informe.InfPagoAdelantoTorvelixWeb(Fecha1.FechaCadena, Fecha1.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, TextBox2.Text, AUSENCIAS, HORASEXTRASNORMALES, _
                                                           HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, _
                                                           VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, CStr(HORASLABORALES), HORASLABORALES, CStr(DIASLABORALES), _
                                                           INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, _
                                                           MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, _
                                                            TextBox1.Text, TextBox10.Text, TextBox1.Tag, TextBox2.Tag, canDecimales, UsuCodigo, codmoneda, cotizacion1, cotizacion2, paramSelect)

                ' Worked example: CI 1234567, SUCURSALDEBE 01, NROCUENTADEBE 456, SUBCUENTADEBE 0,
                ' CONCEPTO ANTICIPO and MONTO 500000 give
                ' "1234567","01234560","ANTICIPO","500000.00","NO". The literal 23 always sits
                ' between branch and account, .00 is appended as text rather than by number
                ' formatting, and the last field is always NO.
                For i = 0 To dtBanco.Rows.Count - 1
                    'AppendText() agrega texto al final de un control de formulario de Windows Form.
                    archivo.AppendText(CStr("""" & dtBanco.Rows(i)("CI") & """" & "," & """" & dtBanco.Rows(i)("SUCURSALDEBE") & "23" & dtBanco.Rows(i)("NROCUENTADEBE") & dtBanco.Rows(i)("SUBCUENTADEBE") & """" & "," & """" & dtBanco.Rows(i)("CONCEPTO") & """" & "," & """" & dtBanco.Rows(i)("MONTO") & ".00" & """" & "," & """" & "NO" & """" & "" & vbNewLine))
                Next
                ' A chosen drive root already ends with a backslash, so the separator is added
                ' only when missing. An existing Webpago.txt in that folder is overwritten.
                If FilePathDestiny.EndsWith("\") Then
                    archivo.SaveFile(FilePathDestiny & "Webpago.txt", RichTextBoxStreamType.PlainText)
                Else
                    archivo.SaveFile(FilePathDestiny & "\Webpago.txt", RichTextBoxStreamType.PlainText)
                End If
                Mensaje("Exportación finalizada")
            Else
                Mensaje("Seleccione una carpeta para exportar el Archivo")
            End If
        End If
    End Sub
    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged

    End Sub
    ''' <summary>
    ''' Asks for the target file first. An empty name, as after a cancelled dialog, ends with a
    ''' message. The movement check runs only after a file is chosen; then the rows are requested
    ''' and handed to CreaObjetoExcel. It uses codmoneda, the rates and canDecimales exactly as left
    ''' by the caller.
    ''' </summary>
    Private Sub InformeExcel()

        Dim valor As String

        Dim fecha As Date
        fecha = CDate(Fecha1.FechaCadena)

        Dim fileName As String = ""

        If dlExportar.ShowDialog() = Windows.Forms.DialogResult.OK Then
            fileName = dlExportar.FileName
        End If
        If fileName = "" Then
            Mensaje("No ha Seleccionado directorio para exportar")
        Else

            Dim dsExcel As New DataSet
            Dim paramSelect As Integer = 0
            If CheckBox1.Checked = True Then
                paramSelect = 1
                If funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI = ' " & Fecha1.FechaCadena & "' AND  CODTIPOMOV = " & ANTICIPO & " AND NUMMOVI", TextBox2.Text, EmpCodigo) = 0 Then
                    Mensaje("Verifique el Nro del Movimiento y la Fecha .. NO existe el movimiento en esta fecha")
                    TextBox2.Focus()
                    Exit Sub
                End If
            End If
            ' valor is Nothing here, and CDec of Nothing gives 0, the same amount argument
            ' infControlPagoSueldo sends. The Tags, currency, rates, user, TextBox9 and Label15
            ' follow the positional order of the informe method.
            dsExcel = informe.InfControlPagoAnticipoSueldoTorvelixBancoFamiliar(Fecha1.FechaCadena, Fecha1.FechaCadena, Fecha3.FechaCadena, TextBox2.Text, Fecha4.FechaCadena, _
                                                            AUSENCIAS, HORASEXTRASNORMALES, _
                                                            HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, _
                                                            VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, CStr(HORASLABORALES), HORASLABORALES, CStr(DIASLABORALES), _
                                                            INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, _
                                                            MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, TextBox1.Text, TextBox10.Text, CDec(valor), canDecimales, paramSelect, TextBox2.Tag, TextBox1.Tag, cotizacion1, cotizacion2, codmoneda, UsuCodigo, TextBox9.Text, Label15.Text)
            CreaObjetoExcel(dsExcel, fileName)

        End If
    End Sub
    ''' <summary>
    ''' Writes the payment sheet through Excel automation: a new workbook, its first sheet, and the
    ''' Detalle rows sorted by campo3. The title and header block in rows 1 to 13 is rewritten on
    ''' every pass with the same values, except E12, which ends up holding the last row's Numero3.
    ''' The last sorted row is treated as the total row and gets authorization text below it instead
    ''' of an amount. With an empty table the loop never runs and a blank sheet is shown and saved.
    ''' </summary>
    Public Sub CreaObjetoExcel(ByVal dsEx As DataSet, ByVal fileName As String)
        Dim dt As New DataTable
        ' CreateObject starts Excel through COM, so Excel must be installed where this runs.
        Dim objExcel As Excel.Application = CreateObject("Excel.Application")
        Dim objLibro As Excel.Workbook = objExcel.Workbooks.Add
        Dim objHoja As Excel.Worksheet = objLibro.Worksheets(1)

        Dim nIndice As Long = 0
        Dim nTotal As Long = 0


        ' fila starts at 13, the header row, and is incremented before use, so data begins on row
        ' 14. With three rows they fill rows 14 to 16 and the text lines go to 17, 18 and 19.
        Dim fila As Long = 13

        ' Sorting the view by campo3 decides which row is last. The layout relies on the row
        ' carrying the total and the amount in words sorting last.
        dsEx.Tables("Detalle").DefaultView.Sort = "campo3"
        For nIndice = 0 To dsEx.Tables("Detalle").DefaultView.Count - 1


            fila = fila + 1
            objHoja.Cells(1, 2) = "PLANILLA DE PAGOS DE SALARIO"
            objHoja.Cells(1, 2).Font.Bold = True
            objHoja.Cells(1, 2).Font.Size = 18
            objHoja.Cells(1, 2).Font.Name = "ARIAL"

            objHoja.Range("A1", "E1").MergeCells = True
            objHoja.Range("A1", "A2").MergeCells = True
            ' -4108 is Excel's xlCenter alignment constant; -4131 further down is xlLeft.
            objHoja.Range("A1", "E1").HorizontalAlignment = -4108
            objHoja.Range("A1", "A2").VerticalAlignment = -4108

            ' The company's NOMFANTASIA comes from the EMPRESA row for the current EmpCodigo.
            objHoja.Cells(3, 2) = "EMPRESA: " & funcion.Descripcion_Tabla("NOMFANTASIA", "EMPRESA", "CODEMPRESA", EmpCodigo, EmpCodigo)
            objHoja.Cells(3, 2).Font.Bold = True
            objHoja.Cells(3, 2).Font.Size = 14
            objHoja.Cells(3, 2).Font.Name = "ARIAL"

            objHoja.Range("A3", "E3").MergeCells = True
            objHoja.Range("A3", "A4").MergeCells = True
            objHoja.Range("A3", "E3").HorizontalAlignment = -4108
            objHoja.Range("A3", "A4").VerticalAlignment = -4108

            objHoja.Cells(11, 1) = "Numero: "
            objHoja.Cells(11, 1).Font.Size = 10
            objHoja.Cells(11, 1).Font.Name = "Arial Rounded MT Bold"
            objHoja.Range("A11", "A11").MergeCells = True
            objHoja.Range("A11", "A11").HorizontalAlignment = -4108

            objHoja.Cells(12, 1) = TextBox2.Text
            objHoja.Cells(12, 1).Font.Size = 10
            objHoja.Cells(12, 1).Font.Name = "Arial"
            objHoja.Range("A12", "A12").MergeCells = True
            objHoja.Range("A12", "A12").HorizontalAlignment = -4108

            objHoja.Cells(11, 2) = "Fecha de acreditación"
            objHoja.Cells(11, 2).Font.Size = 10
            objHoja.Cells(11, 2).Font.Name = "ARIAL ROUNDED MT BOLD"

            objHoja.Cells(12, 2) = Fecha3.FechaCadena
            objHoja.Cells(12, 2).Font.Size = 10
            objHoja.Cells(12, 2).Font.Name = "ARIAL"

            objHoja.Cells(11, 3) = "Tipo de Liquidación"
            objHoja.Cells(11, 3).Font.Size = 10
            objHoja.Cells(11, 3).Font.Name = "ARIAL ROUNDED MT BOLD"

            objHoja.Cells(12, 3) = "Anticipos"
            objHoja.Cells(12, 3).Font.Size = 10
            objHoja.Cells(12, 3).Font.Name = "ARIAL"

            objHoja.Cells(11, 4) = "Nota:"
            objHoja.Cells(11, 4).Font.Size = 10
            objHoja.Cells(11, 4).Font.Name = "ARIAL ROUNDED MT BOLD"

            objHoja.Cells(12, 4) = ""
            objHoja.Cells(12, 4).Font.Size = 10
            objHoja.Cells(12, 4).Font.Name = "ARIAL ROUNDED MT BOLD"

            objHoja.Cells(11, 5) = "Total:"
            objHoja.Cells(11, 5).Font.Size = 10
            objHoja.Cells(11, 5).Font.Name = "ARIAL ROUNDED MT BOLD"

            ' This cell is overwritten on every pass, so after the loop E12 shows the last sorted
            ' row's Numero3, the total.
            objHoja.Cells(12, 5) = dsEx.Tables("detalle").DefaultView(nIndice)("Numero3")
            objHoja.Cells(12, 5).Font.Size = 10
            objHoja.Cells(12, 5).Font.Name = "ARIAL"

            objHoja.Cells(11, 6) = "Moneda"
            objHoja.Cells(11, 6).Font.Size = 10
            objHoja.Cells(11, 6).Font.Name = "ARIAL ROUNDED MT BOLD"

            ' The currency label is fixed as PYG, whatever codmoneda holds.
            objHoja.Cells(12, 6) = "PYG"
            objHoja.Cells(12, 6).Font.Size = 10
            objHoja.Cells(12, 6).Font.Name = "ARIAL"

            ' ColumnWidth applies to the whole column, so these lines set the widths of columns A
            ' to E.
            objHoja.Cells(12, 1).ColumnWidth = 15
            objHoja.Cells(12, 2).ColumnWidth = 22
            objHoja.Cells(12, 3).ColumnWidth = 50
            objHoja.Cells(12, 4).ColumnWidth = 20
            objHoja.Cells(12, 5).ColumnWidth = 20

            objHoja.Cells(13, 1) = "Tipo Documento"
            objHoja.Cells(13, 1).Font.Bold = True
            objHoja.Cells(13, 1).Font.Size = 10
            objHoja.Cells(13, 1).Font.Name = "ARIAL"
            objHoja.Range("A13", "A13").MergeCells = True
            objHoja.Range("A13", "A13").HorizontalAlignment = -4108
            ' BorderAround draws a continuous line around the single header cell, and the same is
            ' done for B13 to E13.
            objHoja.Range("A13:A13", System.Reflection.Missing.Value).BorderAround(Excel.XlLineStyle.xlContinuous, 2)

            objHoja.Cells(13, 2) = "Nro. Documento"
            objHoja.Cells(13, 2).Font.Bold = True
            objHoja.Cells(13, 2).Font.Size = 10
            objHoja.Cells(13, 2).Font.Name = "ARIAL"
            objHoja.Range("B13", "B13").MergeCells = True
            objHoja.Range("B13", "B13").HorizontalAlignment = -4108
            objHoja.Range("B13:B13", System.Reflection.Missing.Value).BorderAround(Excel.XlLineStyle.xlContinuous, 2)

            objHoja.Cells(13, 3) = "Nombre"
            objHoja.Cells(13, 3).Font.Bold = True
            objHoja.Cells(13, 3).Font.Size = 10
            objHoja.Cells(13, 3).Font.Name = "ARIAL"
            objHoja.Range("C13", "C13").HorizontalAlignment = -4108
            objHoja.Range("C13:C13", System.Reflection.Missing.Value).BorderAround(Excel.XlLineStyle.xlContinuous, 2)

            objHoja.Cells(13, 4) = "Monto"
            objHoja.Cells(13, 4).Font.Bold = True
            objHoja.Cells(13, 4).Font.Size = 10
            objHoja.Cells(13, 4).Font.Name = "ARIAL"
            objHoja.Range("D13", "D13").HorizontalAlignment = -4108
            objHoja.Range("D13:D13", System.Reflection.Missing.Value).BorderAround(Excel.XlLineStyle.xlContinuous, 2)

            objHoja.Cells(13, 5) = "Notas"
            objHoja.Cells(13, 5).Font.Bold = True
            objHoja.Cells(13, 5).Font.Size = 10
            objHoja.Cells(13, 5).Font.Name = "ARIAL"
            objHoja.Range("E13", "E13").HorizontalAlignment = -4108
            objHoja.Range("E13:E13", System.Reflection.Missing.Value).BorderAround(Excel.XlLineStyle.xlContinuous, 2)

            ' Column A of every data row holds the fixed document type CI. Column B gets Campo10
            ' and column C gets Campo8.
            objHoja.Cells(fila, 1) = "CI"
            objHoja.Cells(fila, 1).Font.Size = 10
            objHoja.Cells(fila, 1).Font.Name = "ARIAL"

            objHoja.Cells(fila, 2) = dsEx.Tables("detalle").DefaultView(nIndice)("Campo10")
            objHoja.Cells(fila, 2).Font.Size = 10
            objHoja.Cells(fila, 2).Font.Name = "ARIAL"
            objHoja.Range("B" & fila, "B" & fila).MergeCells = True
            objHoja.Range("B" & fila, "B" & fila).HorizontalAlignment = -4131

            objHoja.Cells(fila, 3) = dsEx.Tables("detalle").DefaultView(nIndice)("Campo8")
            objHoja.Cells(fila, 3).Font.Size = 10
            objHoja.Cells(fila, 3).Font.Name = "ARIAL"
            ' On the last sorted row no amount goes into column D. Instead, three lines of
            ' authorization text go below it, quoting the debit account from TextBox10, the total
            ' Numero3 with Campo3 in words, and the concept from TextBox4.
            If nIndice = dsEx.Tables("Detalle").DefaultView.Count - 1 Then

                objHoja.Cells(fila + 1, 2) = "Autorizamos a Banco Familiar S.A.E.C.A a debitar de nuestra cuenta Nro. " & TextBox10.Text
                objHoja.Cells(fila + 1, 2).Font.Size = 10
                objHoja.Cells(fila + 1, 2).Font.Name = "ARIAL"

                objHoja.Cells(fila + 2, 2) = "la suma de Gs.  " & dsEx.Tables("detalle").DefaultView.Item(nIndice)("Numero3") & "  (Son Guaranies: " & dsEx.Tables("detalle").DefaultView.Item(nIndice)("Campo3") & ")"
                objHoja.Cells(fila + 2, 2).Font.Size = 10
                objHoja.Cells(fila + 2, 2).Font.Name = "ARIAL"

                objHoja.Cells(fila + 3, 2) = "y acreditar a las cuentas según detalle, en concepto de " & TextBox4.Text.Trim & " "
                objHoja.Cells(fila + 3, 2).Font.Size = 10
                objHoja.Cells(fila + 3, 2).Font.Name = "ARIAL"
            Else
                ' Every other row shows its own Numero3 as the amount in column D.
                objHoja.Cells(fila, 4) = dsEx.Tables("detalle").DefaultView(nIndice)("Numero3")
                objHoja.Cells(fila, 4).Font.Size = 10
                objHoja.Cells(fila, 4).Font.Name = "ARIAL"
            End If
            objHoja.Cells(fila, 5) = ""
            objHoja.Cells(fila, 5).Font.Size = 10
            objHoja.Cells(fila, 5).Font.Name = "ARIAL"

        Next

        ' Excel is made visible before SaveAs, so the user sees the sheet and the Excel instance
        ' keeps running after the method returns.
        objHoja.Application.Visible = True
        objHoja.SaveAs(fileName)

    End Sub
    ''' <summary>
    ''' An alternative layout of the same sheet. The authorization text sits in rows 8 to 10 above
    ''' the table, and the CI header is merged across A and B. Each row shows Campo10, Campo8, the
    ''' account Campo5 and the amount Numero3 formatted #,##0.
    ''' </summary>
    Public Sub CreaObjetoExcelANTICIPOANTESDELCAMBIO30052014(ByVal dsEx As DataSet, ByVal fileName As String)
        Dim dt As New DataTable


        Dim objExcel As Excel.Application = CreateObject("Excel.Application")
        Dim objLibro As Excel.Workbook = objExcel.Workbooks.Add
        Dim objHoja As Excel.Worksheet = objLibro.Worksheets(1)

        Dim nIndice As Long = 0
        Dim nTotal As Long = 0


        Dim fila As Long = 13

        ' As in CreaObjetoExcel, the total row is expected to sort last by campo3.
        dsEx.Tables("Detalle").DefaultView.Sort = "campo3"
        For nIndice = 0 To dsEx.Tables("Detalle").DefaultView.Count - 1


            fila = fila + 1
            objHoja.Cells(1, 2) = "PLANILLA DE PAGOS DE ANTICIPO"
            objHoja.Cells(1, 2).Font.Bold = True
            objHoja.Cells(1, 2).Font.Size = 18
            objHoja.Cells(1, 2).Font.Name = "ARIAL"

            objHoja.Range("A1", "E1").MergeCells = True
            objHoja.Range("A1", "A2").MergeCells = True
            objHoja.Range("A1", "E1").HorizontalAlignment = -4108
            objHoja.Range("A1", "A2").VerticalAlignment = -4108

            objHoja.Cells(3, 2) = "EMPRESA: " & funcion.Descripcion_Tabla("NOMFANTASIA", "EMPRESA", "CODEMPRESA", EmpCodigo, EmpCodigo)
            objHoja.Cells(3, 2).Font.Bold = True
            objHoja.Cells(3, 2).Font.Size = 14
            objHoja.Cells(3, 2).Font.Name = "ARIAL"

            objHoja.Range("A3", "E3").MergeCells = True
            objHoja.Range("A3", "A4").MergeCells = True
            objHoja.Range("A3", "E3").HorizontalAlignment = -4108
            objHoja.Range("A3", "A4").VerticalAlignment = -4108

            objHoja.Cells(5, 2) = "La fecha de acreditación es: " & Fecha3.FechaCadena
            objHoja.Cells(5, 2).Font.Size = 12
            objHoja.Cells(5, 2).Font.Name = "Arial Rounded MT Bold"
            objHoja.Range("A5", "C5").MergeCells = True
            objHoja.Range("A5", "C5").HorizontalAlignment = -4108


            objHoja.Cells(6, 1) = "Concepto de: Pagos de Anticipo"
            objHoja.Cells(6, 1).Font.Size = 12
            objHoja.Cells(6, 1).Font.Name = "ARIAL ROUNDED MT BOLD"

            objHoja.Cells(8, 1) = "Autorizamos a Banco Familiar S.A.E.C.A a debitar de nuestra cuenta Nro. " & TextBox10.Text
            objHoja.Cells(8, 1).Font.Size = 10
            objHoja.Cells(8, 1).Font.Name = "ARIAL ROUNDED MT BOLD"

            objHoja.Cells(9, 1) = "la suma de Gs. "
            objHoja.Cells(9, 1).Font.Size = 10
            objHoja.Cells(9, 1).Font.Name = "ARIAL ROUNDED MT BOLD"

            objHoja.Cells(10, 1) = "y acreditar a las cuentas según detalle"
            objHoja.Cells(10, 1).Font.Size = 10
            objHoja.Cells(10, 1).Font.Name = "ARIAL ROUNDED MT BOLD"

            objHoja.Cells(12, 1).ColumnWidth = 15
            objHoja.Cells(12, 3).ColumnWidth = 50
            objHoja.Cells(12, 4).ColumnWidth = 20
            objHoja.Cells(12, 5).ColumnWidth = 20

            objHoja.Cells(13, 1) = "CI"
            objHoja.Cells(13, 1).Font.Bold = True
            objHoja.Cells(13, 1).Font.Size = 10
            objHoja.Cells(13, 1).Font.Name = "ARIAL"
            objHoja.Range("A13", "B13").MergeCells = True
            objHoja.Range("A13", "B13").HorizontalAlignment = -4108
            objHoja.Range("A13:B13", System.Reflection.Missing.Value).BorderAround(Excel.XlLineStyle.xlContinuous, 2)

            objHoja.Cells(13, 3) = "NOMBRE"
            objHoja.Cells(13, 3).Font.Bold = True
            objHoja.Cells(13, 3).Font.Size = 10
            objHoja.Cells(13, 3).Font.Name = "ARIAL"
            objHoja.Range("C13", "C13").HorizontalAlignment = -4108
            objHoja.Range("C13:C13", System.Reflection.Missing.Value).BorderAround(Excel.XlLineStyle.xlContinuous, 2)

            objHoja.Cells(13, 4) = "NROCUENTA"
            objHoja.Cells(13, 4).Font.Bold = True
            objHoja.Cells(13, 4).Font.Size = 10
            objHoja.Cells(13, 4).Font.Name = "ARIAL"
            objHoja.Range("D13", "D13").HorizontalAlignment = -4108
            objHoja.Range("D13:D13", System.Reflection.Missing.Value).BorderAround(Excel.XlLineStyle.xlContinuous, 2)

            objHoja.Cells(13, 5) = "GUARANIES"
            objHoja.Cells(13, 5).Font.Bold = True
            objHoja.Cells(13, 5).Font.Size = 10
            objHoja.Cells(13, 5).Font.Name = "ARIAL"
            objHoja.Range("E13", "E13").HorizontalAlignment = -4108
            objHoja.Range("E13:E13", System.Reflection.Missing.Value).BorderAround(Excel.XlLineStyle.xlContinuous, 2)

            objHoja.Cells(fila, 1) = dsEx.Tables("detalle").DefaultView(nIndice)("Campo10")
            objHoja.Cells(fila, 1).Font.Size = 10
            objHoja.Cells(fila, 1).Font.Name = "ARIAL"
            objHoja.Range("A" & fila, "B" & fila).MergeCells = True
            objHoja.Range("A" & fila, "B" & fila).HorizontalAlignment = -4131

            objHoja.Cells(fila, 3) = dsEx.Tables("detalle").DefaultView(nIndice)("Campo8")
            objHoja.Cells(fila, 3).Font.Size = 10
            objHoja.Cells(fila, 3).Font.Name = "ARIAL"

            objHoja.Cells(fila, 4) = dsEx.Tables("detalle").DefaultView(nIndice)("Campo5")
            objHoja.Cells(fila, 4).Font.Size = 10
            objHoja.Cells(fila, 4).Font.Name = "ARIAL"

            ' Unlike CreaObjetoExcel, the last row keeps its amount in column E, written in bold.
            ' Its Numero3 and its Campo3 in words are also copied into B9 and C9, completing the
            ' sentence on row 9.
            If nIndice = dsEx.Tables("Detalle").DefaultView.Count - 1 Then

                objHoja.Cells(fila, 5) = dsEx.Tables("detalle").DefaultView(nIndice)("Numero3")
                objHoja.Cells(fila, 5).Font.Bold = True
                objHoja.Cells(fila, 5).Font.Size = 10
                objHoja.Cells(fila, 5).Font.Name = "ARIAL"
                objHoja.Range("E" & fila, "E" & fila).NumberFormat = "#,##0"

                objHoja.Cells(9, 2) = dsEx.Tables("detalle").DefaultView(nIndice)("Numero3")
                objHoja.Cells(9, 2).ColumnWidth = 10
                objHoja.Cells(9, 2).Font.Bold = True
                objHoja.Cells(9, 2).Font.Size = 10
                objHoja.Cells(9, 2).Font.Name = "ARIAL"
                objHoja.Range("B9", "B9").NumberFormat = "#,##0"

                objHoja.Cells(9, 3) = "  (Son Guaranies " & dsEx.Tables("detalle").DefaultView.Item(nIndice)("Campo3") & ")"
                objHoja.Cells(9, 3).Font.Bold = True
                objHoja.Cells(9, 3).Font.Size = 10
                objHoja.Cells(9, 3).Font.Name = "ARIAL"

            Else

                objHoja.Cells(fila, 5) = dsEx.Tables("detalle").DefaultView(nIndice)("Numero3")
                objHoja.Cells(fila, 5).Font.Size = 10
                objHoja.Cells(fila, 5).Font.Name = "ARIAL"
                objHoja.Range("E" & fila, "E" & fila).NumberFormat = "#,##0"
            End If

        Next

        objHoja.Application.Visible = True
        objHoja.SaveAs(fileName)

    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    ''' <summary>
    ''' Fills Label15 with the liquidation type description for the typed number. InfSolicitud and
    ''' InformeExcel pass Label15 on.
    ''' </summary>
    Private Sub TextBox9_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.Validated
        Mensaje(funcion.descripcion_rango(TextBox9, Label15, "NUMLIQUIDACION", "TIPOLIQUIDACION", "DESLIQUIDACION", EmpCodigo))
    End Sub
    ''' <summary>
    ''' Up returns to Fecha1 and Down goes to the movement box, matching the Enter order.
    ''' </summary>
    Private Sub TextBox9_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox9.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Same character filtering as the other lookup boxes. Asterisk opens the liquidation type
    ''' lookup, storing CODLIQUIDACION in Tag, NUMLIQUIDACION in the box and the description in
    ''' Label15.
    ''' </summary>
    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox2.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("TIPOLIQUIDACION", "DESLIQUIDACION", "CODLIQUIDACION", "NUMLIQUIDACION", "Buscar Tipo de Liquidación")
                If Campo_clave_tablas <> 0 Then
                    TextBox9.Tag = Campo_clave_tablas
                    TextBox9.Text = Campo_numero_tablas
                    Label15.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

End Class
