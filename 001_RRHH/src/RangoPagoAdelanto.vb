Option Explicit On


''' <summary>
''' Form that builds bank-payment output for a salary-advance movement: a bank text file, a quoted
''' comma-separated web file, a request report and a control report. It paints its background with a
''' two-colour gradient, and it loads and saves its window state and colours in an XML file.
''' </summary>
Public Class RangoPagoAdelanto

    Dim condicion As String
    ''' <summary>
    ''' Color1 and Color2 receive the Color.Name text of the two gradient colour controls each time
    ''' either colour changes.
    ''' </summary>
    Dim Color1, Color2 As String
    ''' <summary>
    ''' Number of decimal places handed to every report and export builder. DecimalMoneda sets it to
    ''' 0 or to CANDECIMALESIMPORTE, so DecimalMoneda has to run before those builders read it.
    ''' </summary>
    Dim canDecimales As Integer
    Private porcentaje, importe As Decimal
    ''' <summary>
    ''' tipo is never assigned in this class, so it keeps its default of 0 and cmdcontrol always
    ''' takes the control-report branch.
    ''' </summary>
    Dim tipo As Integer
    ''' <summary>
    ''' Rows returned for the bank and web exports, read by column name while the file lines are
    ''' built. Each export run replaces it.
    ''' </summary>
    Dim dtBanco As DataTable
    ''' <summary>
    ''' archivo is never shown on the form. It serves as a text buffer: AppendText collects the
    ''' export lines and SaveFile with PlainText writes them to disk, so it must be cleared before
    ''' each export.
    ''' </summary>
    Dim archivo As New RichTextBox
    ''' <summary>
    ''' Class-level loop index shared by both export loops.
    ''' </summary>
    Dim i As Integer
    ''' <summary>
    ''' Key of the default currency set by MonedaPredeterminada. MonedaCotizacion reads it and it is
    ''' passed to the export builders. It stays 0 until a default currency is found.
    ''' </summary>
    Private codmoneda As Long
    ''' <summary>
    ''' Exchange rates kept as text, filled by MonedaCotizacion and passed unchanged to the export
    ''' builders. They keep their previous values when no rate exists for the date.
    ''' </summary>
    Private cotizacion1, cotizacion2 As String

    ''' <summary>
    ''' Fires for either gradient colour control, repaints the form and records the new colour
    ''' names.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, _
            BottomRightColor.ColorChanged

        ' Refresh repaints immediately, so OnPaintBackground redraws the gradient with the colour
        ' just chosen.
        Me.Refresh()

        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString

    End Sub
    ''' <summary>
    ''' Replaces the default background with a diagonal gradient: TopLeftColor at the top-left
    ''' corner, BottomRightColor at the bottom-right, stretched over the whole client area.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)

        Dim b As Brush

        ' Any failure while creating or using the brush is swallowed, for example a zero-size
        ' client area when the form is minimized. b stays Nothing if the constructor throws, which
        ' is why Finally tests it before disposing.
        Try
            b = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, _
                TopLeftColor.Color, _
                BottomRightColor.Color, _
                Drawing2D.LinearGradientMode.ForwardDiagonal)

            e.Graphics.FillRectangle(b, Me.ClientRectangle)


        Catch ex As Exception
        Finally
            If Not b Is Nothing Then b.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' The gradient depends on ClientRectangle, so every size change repaints the whole form.
    ''' Otherwise only the newly exposed strips would be drawn, and they would not match the rest of
    ''' the gradient.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles MyBase.Resize

        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Reads the saved window state and gradient colours for this form from the XML file beside the
    ''' running assembly. There is no error handling here, so a missing file, a missing element or
    ''' an "add" node without a key attribute raises an error out of _Load.
    ''' </summary>
    Private Sub Configuraciones()

        Dim mAssembly As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
        Dim mModulename As String = mAssembly.Location
        Dim RutaArchivoXML As String = IO.Path.GetDirectoryName(mModulename)

        ' The settings file is looked up in the folder of the executing assembly, not in the
        ' current directory.
        Dim mArchivoXML As New IO.FileInfo(RutaArchivoXML & "\ElriVo.xml")
        Dim mDocumento As New Xml.XmlDocument

        mDocumento.Load(mArchivoXML.FullName)

        Dim node As Xml.XmlNode

        ' Walks the child nodes of the Usuario element under configuration. If either element is
        ' absent, the indexer returns Nothing and the loop throws.
        For Each node In mDocumento("configuration") _
                            ("Usuario")
            ' Only "add" elements are considered, and each of them must carry key and value
            ' attributes, because .Value is read straight off GetNamedItem.
            If node.Name = "add" Then
                ' Keys are built from the form's Name. If Name is RangoPagoAdelanto, the keys
                ' matched are "RangoPagoAdelanto" for the window state and
                ' "RangoPagoAdelantoColor1" and "RangoPagoAdelantoColor2" for the colours.
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then

                    ' Only the exact text "1" maximizes. Any other value restores Normal.
                    If node.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If

                End If

                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    Me.TopLeftColor.Color = ColorDesdeNombre(node.Attributes.GetNamedItem("value").Value.ToString)
                End If

                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(node.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next node

    End Sub

    ''' <summary>
    ''' Mirrors Configuraciones on close: it writes the current window state and colour names into
    ''' the matching "add" nodes. Only nodes already present in the file are updated, because no
    ''' node is ever created, so a key missing from the file is never saved.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, _
            ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Dim mAssembly As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
        Dim mModulename As String = mAssembly.Location
        Dim RutaArchivoXML As String = IO.Path.GetDirectoryName(mModulename)

        Dim mArchivoXML As New IO.FileInfo(RutaArchivoXML & "\ElriVo.xml")
        Dim mDocumento As New Xml.XmlDocument

        mDocumento.Load(mArchivoXML.FullName)

        Dim node As Xml.XmlNode

        For Each node In mDocumento("configuration") _
                            ("Usuario")
            If node.Name = "add" Then
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then

                    ' Minimized is not told apart: anything other than Maximized is stored as "0".
                    If Me.WindowState = FormWindowState.Maximized Then
                        node.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        node.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If

                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' Colours are stored as Color.Name, the same text that Configuraciones later
                    ' passes to ColorDesdeNombre.
                    node.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If

                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    node.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next node
        ' Overwrites the whole file on every close, even when nothing changed.
        mDocumento.Save(mArchivoXML.FullName)
    End Sub

    ''' <summary>
    ''' Attached to the form's KeyPress in Texto. Escape, character code 27, closes the form.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim keyAscii As Short = CShort(Asc(e.KeyChar))
        If keyAscii = 27 Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Resets every input to its starting state and returns to the mode where a movement number is
    ''' required.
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
        Label22.Text = ""
        ' CheckedChanged fires only when the value actually changes, so TextBox2 is also made
        ' editable explicitly for the case where the box was already checked.
        CheckBox1.Checked = True
        TextBox2.ReadOnly = False

    End Sub

    ''' <summary>
    ''' Sets captions and tooltips and attaches the Escape handler. Each call adds another Salir
    ''' subscription, so it must run only once per form instance.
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

        cmdGenerar.Text = "&Generar Solicitud"
        cmdlimpiar.Text = "&Limpiar"
        cmdcontrol.Text = "&Generar Listado Control"
        cmdbanco.Text = "&Generar Banco Txt"

        Tool1.SetToolTip(cmdGenerar, "Inicia la Generación del Movimiento")
        Tool1.SetToolTip(cmdlimpiar, "Limpia los criterios del informe")
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub

    ''' <summary>
    ''' The order matters. Limpiar resets the fields before Texto labels them. Configuraciones runs
    ''' last, so the saved window state and colours override the designer defaults.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call Principal.AsignarEventos(Me)
        Call Limpiar()
        Call Texto()
        Call Configuraciones()
    End Sub
    ''' <summary>
    ''' The request report is produced only after all date and concept checks pass.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click


        If Validaciones() = True Then
            Call InfSolicitud()
        End If
    End Sub

    Private Sub cmdcontrol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdcontrol.Click
        If Validaciones() = True Then
            ' tipo is always 0 here, so the control report is the only branch that runs.
            If (tipo = 0) Then
                Call infControlPagoSueldo()
            Else
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter moves to the movement number. '*' (code 42) shows whatever message the date control
    ''' holds.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress

        Dim Keyascii As Short = CShort(Asc(e.KeyChar))

        If Keyascii = 13 Then
            Me.TextBox2.Focus()
        End If

        If Keyascii = 42 Then
            Call Mensaje(Fecha1.Mensaje, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Movement-number box. Characters are filtered, Enter moves on, and '*' opens a lookup of
    ''' advance movements for the date in Fecha1.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))

        ' Any character not found in StringCadena is dropped: Keyascii becomes 0 and control jumps
        ' to Salto, which marks the key handled.
        If InStr(StringCadena, Chr(Keyascii)) = 0 Then Keyascii = 0 : GoTo Salto

        If Keyascii = 13 Then
            Me.TextBox1.Focus()
        End If

        ' The lookup is offered only once a movement date exists, because the lookup filter is
        ' built from that date.
        If Fecha1.FechaCadena <> "" Then

            If Keyascii = 42 Then
                ' Joins movements to their types. It lists "number - type description" with the
                ' date in dd/mm/yyyy form (SQL Server style 103) and returns CODMOVI as the key.
                ' It is restricted to the ANTICIPO type and to the exact date in Fecha1, and the
                ' filter ends with an open comparison on M.CODEMPRESA.
                Call Buscar_Tabla("MOVISUELDO M INNER JOIN TIPOMOVIMIENTOSUELDO T ON M.CODTIPOMOV = T.CODTIPOMOV", _
                                  "CAST(M.NUMMOVI AS VARCHAR) + ' - ' + T.DESTIPOMOV", _
                                  "M.CODMOVI", _
                                  "CONVERT(VARCHAR(10),M.FECHAMOVI,103)", _
                                  "Buscar Adelantos ", "M.CODTIPOMOV = " & Principal.ANTICIPO & "" & " AND M.FECHAMOVI = " & "'" & Fecha1.FechaCadena & "'" & " AND M.CODEMPRESA = ", _
                                  "", "", "", "", "", "", "", "", "", "", "")
                ' A key of 0 means nothing was picked, so the current values are left untouched.
                If Campo_clave_tablas = 0 Then
                Else
                    Me.TextBox2.Tag = Campo_clave_tablas
                    ' The box receives the movement number read back by CODMOVI rather than the
                    ' display text. Tag keeps CODMOVI for the exports.
                    Me.TextBox2.Text = funcion.Descripcion_Tabla("NUMMOVI", "MOVISUELDO", "CODMOVI", Campo_clave_tablas, EmpCodigo)
                    Me.Label4.Text = Campo_descripcion_tablas
                End If
                ' Clearing the code keeps the '*' itself out of the box.
                Keyascii = 0
            End If


        End If

' Shared exit. Keyascii is a local copy, so changing it does not alter e.KeyChar; setting
' e.Handled is what actually stops the character.
Salto:
        If Keyascii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Bank box. It uses the same filtering and Enter handling, and '*' opens a bank lookup.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))

        If InStr(StringCadena, Chr(Keyascii)) = 0 Then Keyascii = 0 : GoTo Salto

        If Keyascii = 13 Then
            Me.TextBox10.Focus()
        End If

        If Keyascii = 42 Then
            Call Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Cuenta Bancaria", "", _
                              "", "", "", "", "", "", "", "", "", "", "")
            If Campo_clave_tablas = 0 Then
            Else
                ' Tag holds the bank key that TextBox10 later uses to filter accounts. The box
                ' shows the bank number, and Label1 shows the name.
                Me.TextBox1.Tag = Campo_clave_tablas
                Me.TextBox1.Text = Campo_numero_tablas
                Me.Label1.Text = Campo_descripcion_tablas
            End If
            Keyascii = 0
        End If

Salto:
        If Keyascii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Account box. '*' lists only the accounts of the bank chosen in TextBox1.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))

        If InStr(StringCadena, Chr(Keyascii)) = 0 Then Keyascii = 0 : GoTo Salto

        If Keyascii = 13 Then
            Me.Fecha4.Focus()
        End If

        If Keyascii = 42 Then
            ' Val turns an empty bank Tag into 0, so with no bank chosen the filter reads CODBANCO
            ' = 0.
            Call Buscar_Tabla("CUENTABANCARIA", "DESCRIPCION", "CODBANCO", "NUMCUENTA", "Buscar Cuenta Bancaria", "CODBANCO = " _
                              & Val(Me.TextBox1.Tag) & " AND CODEMPRESA = ", _
                              "", "", "", "", "", "", "", "", "", "", "")
            If Campo_clave_tablas = 0 Then
            Else
                ' The key column requested is CODBANCO, so this Tag receives a bank code, not an
                ' account key. The box receives NUMCUENTA.
                Me.TextBox10.Tag = Campo_clave_tablas
                Me.TextBox10.Text = Campo_numero_tablas
                Me.Label22.Text = Campo_descripcion_tablas

            End If
            Keyascii = 0
        End If

Salto:
        If Keyascii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Enter order continues from the process date to the crediting date, and '*' shows the
    ''' control's message.
    ''' </summary>
    Private Sub Fecha4_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha4.KeyPress

        Dim Keyascii As Short = CShort(Asc(e.KeyChar))

        If Keyascii = 13 Then
            Me.Fecha3.Focus()
        End If

        If Keyascii = 42 Then
            Call Mensaje(Fecha4.Mensaje, Nothing)
        End If
    End Sub

    Private Sub Fecha3_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress

        Dim Keyascii As Short = CShort(Asc(e.KeyChar))

        If Keyascii = 13 Then
            Me.TextBox3.Focus()
        End If

        If Keyascii = 42 Then
            Call Mensaje(Fecha3.Mensaje, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Enter moves through TextBox3 to TextBox8 in turn and finally to cmdGenerar. This gives the
    ''' keyboard order Fecha1, TextBox2, TextBox1, TextBox10, Fecha4, Fecha3, TextBox3 to TextBox8.
    ''' </summary>
    Private Sub Textbox3_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim keyAscii As Short = CShort(Asc(e.KeyChar))

        If keyAscii = 13 Then
            Me.TextBox4.Focus()
        End If
    End Sub
    Private Sub Textbox4_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim keyAscii As Short = CShort(Asc(e.KeyChar))

        If keyAscii = 13 Then
            Me.TextBox5.Focus()
        End If
    End Sub

    Private Sub Textbox5_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim keyAscii As Short = CShort(Asc(e.KeyChar))

        If keyAscii = 13 Then
            Me.TextBox6.Focus()
        End If
    End Sub
    Private Sub Textbox6_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim keyAscii As Short = CShort(Asc(e.KeyChar))

        If keyAscii = 13 Then
            Me.TextBox7.Focus()
        End If
    End Sub
    Private Sub Textbox7_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress
        Dim keyAscii As Short = CShort(Asc(e.KeyChar))

        If keyAscii = 13 Then
            Me.TextBox8.Focus()
        End If
    End Sub
    Private Sub Textbox8_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox8.KeyPress
        Dim keyAscii As Short = CShort(Asc(e.KeyChar))

        If keyAscii = 13 Then
            Me.cmdGenerar.Focus()
        End If
    End Sub


    ''' <summary>
    ''' The arrow handlers follow the same order as Enter. Down from TextBox8 wraps to Fecha1, and
    ''' Up from Fecha1 goes to Fecha3. Handled keeps each control from acting on the arrow itself.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.Fecha3.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox2.Focus()
                e.Handled = True
        End Select

    End Sub
    Private Sub Texbox2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.Fecha1.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox1.Focus()
                e.Handled = True
        End Select

    End Sub
    Private Sub Texbox1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox2.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox10.Focus()
                e.Handled = True
        End Select

    End Sub
    Private Sub Texbox10_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox1.Focus()
                e.Handled = True
            Case Keys.Down
                Me.Fecha4.Focus()
                e.Handled = True
        End Select

    End Sub
    Private Sub Fecha4_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox10.Focus()
                e.Handled = True
            Case Keys.Down
                Me.Fecha3.Focus()
                e.Handled = True
        End Select

    End Sub
    Private Sub Fecha3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.Fecha4.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox3.Focus()
                e.Handled = True
        End Select

    End Sub
    Private Sub Textbox3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.Fecha3.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox4.Focus()
                e.Handled = True
        End Select

    End Sub
    Private Sub Textbox4_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox3.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox5.Focus()
                e.Handled = True
        End Select

    End Sub
    Private Sub Textbox5_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox4.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox6.Focus()
                e.Handled = True
        End Select

    End Sub
    Private Sub Textbox6_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox5.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox7.Focus()
                e.Handled = True
        End Select

    End Sub
    Private Sub Textbox7_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox7.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox6.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox8.Focus()
                e.Handled = True
        End Select

    End Sub
    Private Sub Textbox8_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox8.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox7.Focus()
                e.Handled = True
            Case Keys.Down
                Me.Fecha1.Focus()
                e.Handled = True
        End Select

    End Sub
    ''' <summary>
    ''' After showing the date control's message, an empty movement date sends focus back, so the
    ''' user cannot leave the first field blank.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Call Mensaje(Fecha1.Mensaje, Nothing)
        If Fecha1.FechaCadena = "" Then
            Call Mensaje("Por favor ingrese la Fecha del Movimento para continuar", Nothing)
            Fecha1.Focus()
        Else
        End If
    End Sub
    ''' <summary>
    ''' Fills Label1 for the typed bank number and stores the bank code in Tag, which the account
    ''' lookup and account check then read.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Call Mensaje(funcion.descripcion_rango(Me.TextBox1, Me.Label1, "NUMBANCO", "BANCO", "DESBANCO", EmpCodigo))
        Me.TextBox1.Tag = funcion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo)

        ' Looking up NUMBANCO by NUMBANCO returns the typed number only if it exists. The check
        ' therefore passes only when the entered number is found and equals "CONTI".
        If funcion.Descripcion_Tabla("NUMBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo) <> "CONTI" Then
            Call Mensaje("El tipo de Banco elegido no corresponde a esta pantalla. Favor verificar, Continental")
            TextBox1.Focus()
        End If
    End Sub
    ''' <summary>
    ''' A typed movement number is replaced by the number found for that date and the ANTICIPO type,
    ''' or by 0 through ISNULL when there is no match. On 0 the field is cleared. An empty box is
    ''' left alone.
    ''' </summary>
    Private Sub TextBox2_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        If TextBox2.Text <> "" Then
            TextBox2.Text = funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI = ' " & Fecha1.FechaCadena & "' AND  CODTIPOMOV = " & Principal.ANTICIPO & " AND NUMMOVI", TextBox2.Text, EmpCodigo)
            If TextBox2.Text = 0 Then
                Call Mensaje("Verifique no exite ningun movimiento de Anticipo. En la Fecha Ingresada..", Nothing)
                TextBox2.Text = ""
                Label4.Text = ""
                TextBox2.Focus()
            Else
                ' Tag receives CODMOVI so the exports can pass the movement key. Label4 shows the
                ' ANTICIPO type description.
                TextBox2.Tag = funcion.Validar_Tabla("CODMOVI", "MOVISUELDO", "NUMMOVI", TextBox2.Text, EmpCodigo)
                Label4.Text = funcion.Descripcion_Tabla("DESTIPOMOV", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", Principal.ANTICIPO, EmpCodigo)
            End If
        Else
        End If
    End Sub
    ''' <summary>
    ''' Confirms that the typed account exists for the bank code in TextBox1.Tag.
    ''' </summary>
    Private Sub TextBox10_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.Validated

        If funcion.Validar_Tabla("CODBANCO", "CUENTABANCARIA", "CODBANCO = " & TextBox1.Tag & " AND NUMCUENTA", TextBox10.Text, EmpCodigo) = 0 Then
            Call Mensaje("Este Banco no tiene una cuenta Asignada. Verifique.....", Nothing)
            ' Focus returns to the bank, because the bank choice decides which accounts are valid.
            TextBox1.Focus()
        Else
        End If
    End Sub

    Private Sub Fecha4_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha4.Validated
        Call Mensaje(Fecha4.Mensaje, Nothing)

    End Sub

    Private Sub Fecha3_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha3.Validated
        Call Mensaje(Fecha3.Mensaje, Nothing)
    End Sub

    ''' <summary>
    ''' Checks run in order and the first failure focuses its field and returns False. Required
    ''' fields are the movement date, the process date, the crediting date and the concept. Bank,
    ''' account and movement number are not checked here.
    ''' </summary>
    Public Function Validaciones() As Boolean
        If Fecha1.FechaCadena = "" Then
            Call Mensaje("Ingrese una fecha", Nothing)
            Fecha1.Focus()
            Return False
        Else

            If Fecha4.FechaCadena = "" Then
                Call Mensaje("Ingrese la Fecha de Proceso", Nothing)
                Fecha4.Focus()
                Return False
            Else

                ' The comparison is strict, so equal dates pass. A movement date of 10/03 with a
                ' process date of 09/03 fails, while 10/03 and 10/03 succeed.
                If CDate(Fecha4.FechaCadena) < CDate(Fecha1.FechaCadena) Then
                    Call Mensaje("La fecha de Proceso debe ser mayor o igual a fecha de Liquidación", Nothing)
                    Fecha4.Focus()
                    Return False
                End If

                If Fecha3.FechaCadena = "" Then
                    Call Mensaje("Ingresela fecha de Acreditación", Nothing)
                    Fecha3.Focus()
                    Return False
                Else
                    ' The same rule applies one step later: the crediting date must not be earlier
                    ' than the process date.
                    If CDate(Fecha3.FechaCadena) < CDate(Fecha4.FechaCadena) Then
                        Call Mensaje("La fecha de Acreditación debe ser mayor o igual a la Fecha de Proceso", Nothing)
                        Fecha3.Focus()
                        Return False
                    Else
                        If TextBox4.Text = "" Then
                            Call Mensaje("Por favor ingrese el Concepto de Pago", Nothing)
                            TextBox4.Focus()
                            Return False
                        End If
                    End If
                End If
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Reads DECIMALES for currency MONEDA1. A result of 0 gives whole amounts; anything else uses
    ''' the shared CANDECIMALESIMPORTE.
    ''' </summary>
    Private Sub DecimalMoneda()
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub

    ''' <summary>
    ''' Bank text export. It validates the inputs, confirms the movement, warns about a closed
    ''' period, asks for a folder, loads the currency and rate, fetches the rows and writes
    ''' Aplipago.txt.
    ''' </summary>
    Private Sub cmdbanco_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdbanco.Click

        If Validaciones() = True Then

            Dim liquidacion As Integer = 0
            ' A checked box sets liquidacion to 1 and requires the typed movement number to exist
            ' on the movement date. An unchecked box sends 0 and skips this check.
            If Me.CheckBox1.Checked = True Then
                liquidacion = 1
                If funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI = ' " & Fecha1.FechaCadena & "' AND  CODTIPOMOV = " & Principal.ANTICIPO & " AND NUMMOVI", TextBox2.Text, EmpCodigo) = 0 Then
                    Call Mensaje("Verifique el Nro del Movimiento y la Fecha .. NO existe el movimiento en esta fecha", Nothing)
                    TextBox2.Focus()
                    Return
                End If

            End If

            ' Any PROCESOCIERRE row whose FECHADESDE to FECHAHASTA range contains the movement
            ' date counts as a closed period. The user may still go on after confirming.
            If funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE", " '" & Fecha1.FechaCadena & "' BETWEEN FECHADESDE AND FECHAHASTA AND CODEMPRESA", EmpCodigo, EmpCodigo) > 0 Then
                If MsgBox("Esta Generación forma parte de un Periodo de Liquidación que ya fue cerrado." & Chr(13) & Chr(10) _
                          & " Esta Seguro que desea Continuar..", MsgBoxStyle.YesNo + MsgBoxStyle.Information) = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If

            Dim folder As New FolderBrowserDialog
            folder.Description = "Seleccione una carpeta para exportar el Archivo"
            folder.RootFolder = Environment.SpecialFolder.Desktop
            If folder.ShowDialog() = DialogResult.OK Then
                Dim dir As String = folder.SelectedPath
                folder.Dispose()

                ' Cleared first, so a second export from the same form does not repeat the
                ' previous file's lines.
                archivo.Clear()
                ' MonedaPredeterminada shows its own message and rethrows, so any failure here
                ' simply stops the export. A missing default currency raises nothing, and the
                ' export continues with the earlier codmoneda and rates.
                Try
                    Call MonedaPredeterminada()
                Catch
                    Return
                End Try

                dtBanco = informe.InfPagoAdelantoTorvelix(Me.Fecha1.FechaCadena, Me.Fecha1.FechaCadena, Me.Fecha3.FechaCadena, Me.Fecha4.FechaCadena, Me.TextBox2.Text, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, _
                                                        aguinaldo, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, _
                                                        TextBox1.Text, TextBox10.Text, TextBox1.Tag, TextBox2.Tag, _
                                                        canDecimales, UsuCodigo, codmoneda, cotizacion1, cotizacion2, liquidacion)


                ' The last row supplies the single leading line built from the debit columns, with
                ' totals such as CANTREGISTROS.
                If Me.dtBanco.Rows.Count > 0 Then
                ' The range starts and ends at the last index, so the body runs exactly once, for
                ' that last row.
                For i = Me.dtBanco.Rows.Count - 1 To Me.dtBanco.Rows.Count - 1
                    archivo.AppendText(dtBanco.Rows(i)("SUCURSALDEBE") & dtBanco.Rows(i)("MONCUENTADEBE") & dtBanco.Rows(i)("NROCUENTADEBE") & _
                                       dtBanco.Rows(i)("SUBCUENTADEBE") & dtBanco.Rows(i)("RUC") & dtBanco.Rows(i)("MONTO") & dtBanco.Rows(i)("FECHA") & _
                                       dtBanco.Rows(i)("CANTREGISTROS") & dtBanco.Rows(i)("ESPACIO") & dtBanco.Rows(i)("TIPOCUENTADEBE") & dtBanco.Rows(i)("INDICADOR") & _
                                       dtBanco.Rows(i)("CONCEPTO") & dtBanco.Rows(i)("CEROS") & ControlChars.NewLine)


                Next
                End If

                ' Every row except the last becomes one credit line. With 5 rows, the file is row
                ' 4 as the leading line and then rows 0 to 3. With 0 rows, neither part writes
                ' anything and an empty file is saved.
                For i = 0 To Me.dtBanco.Rows.Count - 2
                    archivo.AppendText(dtBanco.Rows(i)("SUCURSALCRED") & dtBanco.Rows(i)("MONCUENTACRED") & dtBanco.Rows(i)("NROCUENTACRED") & _
                                       dtBanco.Rows(i)("SUBCUENTACRED") & dtBanco.Rows(i)("RUC") & dtBanco.Rows(i)("DOCUMENTO") & dtBanco.Rows(i)("MONTO") & _
                                       dtBanco.Rows(i)("NROREGISTRO") & dtBanco.Rows(i)("TIPOCUENTACRED") & dtBanco.Rows(i)("INDICADORCRED") & dtBanco.Rows(i)("CONCEPTO") & _
                                       dtBanco.Rows(i)("SUCURSALDEBE") & dtBanco.Rows(i)("MONCUENTADEBE") & dtBanco.Rows(i)("NROCUENTADEBE") & dtBanco.Rows(i)("SUBCUENTADEBE") & _
                                       dtBanco.Rows(i)("TIPOCUENTADEBE") & dtBanco.Rows(i)("INDICADOR") & ControlChars.NewLine)
                Next

                ' A folder such as a drive root already ends in a backslash, so no second
                ' separator is added.
                If dir.EndsWith("\") Then
                    archivo.SaveFile(dir & "Aplipago.txt", RichTextBoxStreamType.PlainText)
                Else
                    archivo.SaveFile(dir & "\Aplipago.txt", RichTextBoxStreamType.PlainText)
                End If

                Call Mensaje("Exportación finalizada", Nothing)
            Else
                Call Mensaje("Seleccione una carpeta para exportar el Archivo", Nothing)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Builds the control report for the advance and opens it maximized in a new VerInformes
    ''' window, using the shared Ver and reporte.
    ''' </summary>
    Private Sub infControlPagoSueldo()

        Dim sueldoCero As String = "0"
        Dim fechaMovimiento As Date = CDate(Me.Fecha1.FechaCadena)

        Ver = New VerInformes
        reporte = New Reportes.InfControlPagoSueldoTorvelix

        ' DecimalMoneda must run before the data call, because canDecimales is one of its
        ' arguments.
        Call DecimalMoneda()
        Dim liquidacion As Integer = 0
        If Me.CheckBox1.Checked = True Then
            liquidacion = 1
            If funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI = ' " & Fecha1.FechaCadena & "' AND  CODTIPOMOV = " & Principal.ANTICIPO & " AND NUMMOVI", TextBox2.Text, EmpCodigo) = 0 Then
                Call Mensaje("Verifique el Nro del Movimiento y la Fecha .. NO existe el movimiento en esta fecha", Nothing)
                TextBox2.Focus()
                ' This exit happens after Ver and reporte are created, but no window is shown.
                Return
            End If

        End If

        ' The value passed at the sueldoCero position is 0, converted from the text "0" with CDec.
        reporte.SetDataSource(informe.InfControlPagoAnticipoSueldoTorvelix(Me.Fecha1.FechaCadena, Me.Fecha3.FechaCadena, Me.TextBox2.Text, Me.Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, _
                                                                         BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, aguinaldo, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, _
                                                                         PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, TextBox1.Text, TextBox10.Text, CDec(sueldoCero), _
                                                                         canDecimales, liquidacion))

        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized

        Ver.Show()
    End Sub


    ''' <summary>
    ''' Builds the bank request report. It follows the same movement check as the exports and opens
    ''' the report maximized.
    ''' </summary>
    Private Sub InfSolicitud()
        Ver = New VerInformes
        reporte = New Reportes.InfSolicitudBanco
        Call DecimalMoneda()

        Dim liquidacion As Integer = 0
        If Me.CheckBox1.Checked = True Then
            liquidacion = 1
            If funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI = ' " & Fecha1.FechaCadena & "' AND  CODTIPOMOV = " & Principal.ANTICIPO & " AND NUMMOVI", TextBox2.Text, EmpCodigo) = 0 Then
                Call Mensaje("Verifique el Nro del Movimiento y la Fecha .. NO existe el movimiento en esta fecha", Nothing)
                TextBox2.Focus()
                Return
            End If

        End If

        ' In addition to the dates, bank and account, it passes the text of TextBox3 to TextBox8,
        ' which includes the required concept in TextBox4.
        reporte.SetDataSource(informe.InfSolicitudAdelanto(Me.Fecha1.FechaCadena, Me.Fecha3.FechaCadena, Me.Fecha4.FechaCadena, Me.TextBox2.Text, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, _
                                                       BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, aguinaldo, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, _
                                                       LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox3.Text, TextBox4.Text, _
                                                       canDecimales, liquidacion, TextBox5.Text, TextBox6.Text, _
                                                       TextBox7.Text, TextBox8.Text))


        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized

        Ver.Show()


    End Sub

    ''' <summary>
    ''' A variant of the request report that passes the movement key in TextBox2.Tag instead of the
    ''' liquidacion flag and does no movement check.
    ''' </summary>
    Private Sub InfSolicitudLiquidacion()

        Ver = New VerInformes
        reporte = New Reportes.InfSolicitudBanco
        Call DecimalMoneda()
        reporte.SetDataSource(informe.InfSolicitudAdelantoLiquidacion(Me.Fecha1.FechaCadena, Me.Fecha3.FechaCadena, Me.Fecha4.FechaCadena, Me.TextBox2.Text, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, _
                                                       BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, aguinaldo, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, _
                                                       LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox2.Tag, _
                                                       canDecimales))

        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized

        Ver.Show()
    End Sub

    Private Sub cmdlimpiar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdlimpiar.Click
        Call Limpiar()
    End Sub

    ''' <summary>
    ''' Takes the first row returned for the default currency, stores its key, then sets decimals
    ''' and loads the rate in that order. MonedaCotizacion needs codmoneda already set.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Try
            Dim dtMoneda As New DataTable
            dtMoneda = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
            ' With no rows, only a message is shown and no exception is raised, so callers go on
            ' with whatever codmoneda and rates they already had.
            If dtMoneda.Rows.Count <> 0 Then
                codmoneda = CLng(dtMoneda.Rows(0)("CODMONEDA"))
                Call DecimalMoneda()
                Call MonedaCotizacion()
            Else
                Call Mensaje("No existe una moneda predeterminada", Nothing)
            End If
        Catch ex As Exception
            Call Mensaje(ex.Message, Nothing)
            Throw
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Reads the selling rates for codmoneda on the movement date into cotizacion1 and cotizacion2.
    ''' Any error is rethrown to MonedaPredeterminada.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Dim dtCotizacion As New DataTable
        Try
            dtCotizacion = funcion.Moneda_Cotizacion(EmpCodigo, codmoneda, Me.Fecha1.FechaCadena).Tables("Table")
            If dtCotizacion.Rows.Count <> 0 Then
                ' CDec followed by CStr formats the rate with the current culture's decimal
                ' separator.
                cotizacion1 = CStr(CDec(dtCotizacion.Rows(0)("COTIZACION1VENTA")))
                cotizacion2 = CStr(CDec(dtCotizacion.Rows(0)("COTIZACION2VENTA")))
            Else
                Call Mensaje("No existe una cotización cargada para la fecha " & Me.Fecha1.Text, Nothing)
            End If
        Catch ex As Exception
            Throw
        Finally
            ' The table is disposed whether or not the lookup succeeded.
            dtCotizacion.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Unchecking turns off the movement-number mode. The box becomes read-only, and the text,
    ''' label and Tag are reset, so the exports send an empty number, a key of 0 and liquidacion 0.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked = True Then
            Me.TextBox2.ReadOnly = False
        Else
            Me.TextBox2.ReadOnly = True
            TextBox2.Text = ""
            TextBox2.Tag = 0
            Label4.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' Web export. It runs the same validation, movement check and currency loading as
    ''' cmdbanco_Click, but without the closed-period prompt, and writes one quoted comma-separated
    ''' line per row into Webpago.txt.
    ''' </summary>
    Private Sub cmdWeb_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdWeb.Click

        If Validaciones() = True Then

            Dim liquidacion As Integer = 0
            If Me.CheckBox1.Checked = True Then
                liquidacion = 1
                If funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI = ' " & Fecha1.FechaCadena & "' AND  CODTIPOMOV = " & Principal.ANTICIPO & " AND NUMMOVI", TextBox2.Text, EmpCodigo) = 0 Then
                    Call Mensaje("Verifique el Nro del Movimiento y la Fecha .. NO existe el movimiento en esta fecha", Nothing)
                    TextBox2.Focus()
                    Return
                End If

            End If


            Dim folder As New FolderBrowserDialog
            folder.Description = "Seleccione una carpeta para exportar el Archivo"
            folder.RootFolder = Environment.SpecialFolder.Desktop
            If folder.ShowDialog() = DialogResult.OK Then
                Dim dir As String = folder.SelectedPath
                folder.Dispose()

                archivo.Clear()
                Try
                    Call MonedaPredeterminada()
                Catch
                    Return
                End Try

                dtBanco = informe.InfPagoAdelantoTorvelixWeb(Me.Fecha1.FechaCadena, Me.Fecha1.FechaCadena, Me.Fecha3.FechaCadena, Me.Fecha4.FechaCadena, Me.TextBox2.Text, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, _
                                                        aguinaldo, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, _
                                                        TextBox1.Text, TextBox10.Text, TextBox1.Tag, TextBox2.Tag, _
                                                        canDecimales, UsuCodigo, codmoneda, cotizacion1, cotizacion2, liquidacion)


                ' Unlike the bank file there is no leading line, so every row, including the last,
                ' becomes a line.
                For i = 0 To Me.dtBanco.Rows.Count - 1

                    ' Fields are CI, the account text, the concept, the amount with ".00"
                    ' appended, and "NO". A row with CI 123, SUCURSALDEBE 01, NROCUENTADEBE 456,
                    ' SUBCUENTADEBE 7, CONCEPTO ANTICIPO and MONTO 150000 gives
                    ' "123","01234567","ANTICIPO","150000.00","NO", with the literal "23" placed
                    ' after the branch.
                    archivo.AppendText("" & """" & dtBanco.Rows(i)("CI") & """" & "," & """" & dtBanco.Rows(i)("SUCURSALDEBE") & "23" & dtBanco.Rows(i)("NROCUENTADEBE") & dtBanco.Rows(i)("SUBCUENTADEBE") & """" & "," & """" & dtBanco.Rows(i)("CONCEPTO") & """" & "," & """" & dtBanco.Rows(i)("MONTO") & ".00" & """" & "," & """" & "NO" & """" & ControlChars.NewLine)
                Next

                ' The same separator handling as the bank file: a backslash is added only when the
                ' chosen folder does not already end with one.
                If dir.EndsWith("\") Then
                    archivo.SaveFile(dir & "Webpago.txt", RichTextBoxStreamType.PlainText)
                Else
                    archivo.SaveFile(dir & "\Webpago.txt", RichTextBoxStreamType.PlainText)
                End If

                Call Mensaje("Exportación finalizada", Nothing)
            Else
                Call Mensaje("Seleccione una carpeta para exportar el Archivo", Nothing)
            End If

        End If

    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub
End Class
