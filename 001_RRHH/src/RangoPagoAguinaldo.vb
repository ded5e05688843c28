' Form that collects a movement date, process and credit dates, a bank, a bank account and payment
' text, then turns them into payment output. The output is either one of two Crystal Reports shown
' in a viewer or one of two text files written to a folder the user picks. Every output button
' first passes Validaciones. The two file exports also resolve the default currency and its rates
' through MonedaPredeterminada and MonedaCotizacion, and stop when those set monedaError. Window
' state and gradient colours are read from an XML file beside the assembly on Load and written
' back to it on Closing.
Imports System.ComponentModel
Imports System.Xml
Imports System.Reflection
Imports System.IO

Public Class RangoPagoAguinaldo
    Dim condicion As String
    ''' <summary>
    ''' Receive the colour names on every change of either picker.
    ''' </summary>
    Dim Color1, Color2 As String
    ''' <summary>
    ''' Decimal count handed to the report and export queries; DecimalMoneda sets it.
    ''' </summary>
    Dim canDecimales As Integer
    Dim porcentaje, importe As Decimal
    Dim tipo As Integer
    ''' <summary>
    ''' Rows returned for the bank file export; the last row and the other rows are written
    ''' differently.
    ''' </summary>
    Dim dtBanco As DataTable
    ''' <summary>
    ''' Never shown on screen; it serves as a text buffer that each export clears, fills line by
    ''' line and saves as plain text.
    ''' </summary>
    Dim archivo As New RichTextBox
    ''' <summary>
    ''' Shared loop index for both export routines.
    ''' </summary>
    Dim i As Integer
    ''' <summary>
    ''' Currency key found by MonedaPredeterminada and passed to the export queries.
    ''' </summary>
    Dim codmoneda As Long
    ''' <summary>
    ''' Exchange rates for the movement date, filled by MonedaCotizacion. They keep their old values
    ''' when no rate row is found.
    ''' </summary>
    Dim cotizacion1 As String
    Dim cotizacion2 As String
    ''' <summary>
    ''' Set by MonedaPredeterminada when the currency or rate lookup throws; the export handlers
    ''' check it right after the call and exit.
    ''' </summary>
    Dim monedaError As Boolean

    'Atributos para establecer colores de formulario
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Repaints at once so the gradient in OnPaintBackground shows the new colours.
        Me.Refresh()
        ' Keeps the names of the last change.
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Paints the whole client area with a diagonal gradient from TopLeftColor to BottomRightColor
    ''' instead of a flat background.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        Dim brush As System.Drawing.Brush
        ' Any exception while building or using the brush is ignored so painting goes on; Finally
        ' disposes the brush only if it was created.
        Try
            brush = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, Me.TopLeftColor.Color, Me.BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(brush, Me.ClientRectangle)
        Catch ex As Exception
        Finally
            If Not brush Is Nothing Then
                brush.Dispose()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' A resize changes ClientRectangle, so the gradient has to be repainted to cover the new size.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Runs on Load and applies saved settings from the XML file in the executing assembly's
    ''' folder. It only reads entries whose key is the form name, or the form name plus "Color1" or
    ''' "Color2".
    ''' </summary>
    Private Sub Configuraciones()
        'Donde está la dll con los parámetros de configuración?
        Dim _EXE As Assembly = Assembly.GetExecutingAssembly
        Dim _Resultado As String = _EXE.Location

        Dim s As String
        s = Path.GetDirectoryName(_Resultado)

        'Lee archivo de Configuraciones
        Dim archivoXml As New FileInfo(s + "\ElriVo.xml")
        Dim doc As New XmlDocument
        ' With no resolver, the document loads without fetching any external resources it
        ' references.
        doc.XmlResolver = Nothing

        doc.Load(archivoXml.FullName)
        ' Walks the children of configuration/Usuario; only "add" elements count, and each carries
        ' key and value attributes.
        For Each _Nodo As XmlNode In doc("configuration")("Usuario")
            If _Nodo.Name = "add" Then
                If _Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' A stored "1" means maximized; any other value gives a normal window.
                    If _Nodo.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If _Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    TopLeftColor.Color = ColorDesdeNombre(_Nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If _Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(_Nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If

        Next

    End Sub
    ''' <summary>
    ''' Mirror of Configuraciones. It rewrites the value of the same three keys from the current
    ''' window state and colours, then saves the file. Keys missing from the file are not added, so
    ''' a setting without an entry is never saved.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        'Donde está la dll con los parámetros de configuración?
        Dim _EXE As Assembly = Assembly.GetExecutingAssembly
        Dim _Resultado As String = _EXE.Location

        Dim s As String
        s = Path.GetDirectoryName(_Resultado)

        'Lee archivo de Configuraciones
        Dim archivoXml As New FileInfo(s + "\ElriVo.xml")
        Dim doc As New XmlDocument
        doc.XmlResolver = Nothing
        doc.Load(archivoXml.FullName)

        For Each _Nodo As XmlNode In doc("configuration")("Usuario")
            If _Nodo.Name = "add" Then
                If _Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        _Nodo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        _Nodo.Attributes.GetNamedItem("value").Value = "0"
                    End If

                End If
                If _Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    ' Color.Name is the text ColorDesdeNombre reads back on the next Load.
                    _Nodo.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If _Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    _Nodo.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If

            End If

        Next
        doc.Save(archivoXml.FullName)
    End Sub

    ''' <summary>
    ''' Attached to the form's KeyPress in Texto; character 27 (Escape) closes the form.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        Dim key As Short
        key = Asc(e.KeyChar)
        If key = 27 Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Empties every input and description label and resets the three date controls, ready for a
    ''' new request.
    ''' </summary>
    Private Sub Limpiar()
        condicion = ""
        Fecha1.ResetText()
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

    End Sub
    ''' <summary>
    ''' Sets captions and tooltips in code, and attaches the Escape handler. Because it runs on
    ''' Load, it is attached once per form instance.
    ''' </summary>
    Private Sub Texto()
        Label14.Text = "Fecha Movimiento"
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
    ''' Order on Load: shared event wiring first, then empty fields, captions, and finally the saved
    ''' window state and colours.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Call Principal.AsignarEventos(Me)
        Limpiar()
        Call Texto()
        Call Configuraciones()

    End Sub
    ''' <summary>
    ''' Request report; it only runs after all date and text checks pass.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
        If Validaciones() Then
            InfSolicitud()
        End If
    End Sub

    ''' <summary>
    ''' Control listing; it uses the same validation gate as the request report.
    ''' </summary>
    Private Sub cmdcontrol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdcontrol.Click
        If Validaciones() Then
            infControlPagoSueldo()
        End If
    End Sub
    ''' <summary>
    ''' Enter moves on to the bank field, and '*' (42) shows the date control's own message. The
    ''' Enter order across the form is Fecha1, TextBox1, TextBox10, Fecha4, Fecha3, TextBox3 through
    ''' TextBox8, then cmdGenerar.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim key As Short
        key = Asc(e.KeyChar)
        If key = 13 Then
            TextBox1.Focus()
        End If
        If key = 42 Then
            Call Principal.Mensaje(Fecha1.Mensaje)
        End If
    End Sub
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim key As Short
        key = Asc(e.KeyChar)


        ' Any character not in StringCadena is swallowed by marking the event handled (key = 0),
        ' so only those characters can be typed.
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = 13 Then
                TextBox10.Focus()
            End If
            ' '*' opens the bank lookup. When a record is picked (key not 0), its key goes into
            ' Tag, its number into the box and its description into Label1. The '*' itself is then
            ' swallowed.
            If key = 42 Then
                MdBuscador.Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Cuenta Bancaria")
                If MdBuscador.Campo_clave_tablas <> 0 Then
                    TextBox1.Tag = MdBuscador.Campo_clave_tablas
                    TextBox1.Text = MdBuscador.Campo_numero_tablas
                    Label1.Text = MdBuscador.Campo_descripcion_tablas
                End If
                key = 0
            End If
        End If

        If (key = 0) Then e.Handled = True
    End Sub

    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim key As Short
        key = Asc(e.KeyChar)

        ' Same character filter as the bank box.
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = 13 Then
                Fecha4.Focus()
            End If
            If key = 42 Then
                ' The account lookup is filtered by the bank key held in TextBox1.Tag, so a bank
                ' must be chosen first. Val turns an empty Tag into 0.
                MdBuscador.Buscar_Tabla("CUENTABANCARIA", "DESCRIPCION", "CODBANCO", "NUMCUENTA", "Buscar Cuenta Bancaria", "CODBANCO = " & Val(TextBox1.Tag) & " AND CODEMPRESA = ")
                If MdBuscador.Campo_clave_tablas <> 0 Then
                    TextBox10.Tag = MdBuscador.Campo_clave_tablas
                    TextBox10.Text = MdBuscador.Campo_numero_tablas
                    Label22.Text = MdBuscador.Campo_descripcion_tablas
                End If
                key = 0
            End If
        End If

        If (key = 0) Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Enter goes to the credit date next; '*' shows this control's message.
    ''' </summary>
    Private Sub Fecha4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha4.KeyPress
        Dim key As Short
        key = Asc(e.KeyChar)
        If key = 13 Then
            Fecha3.Focus()
        End If
        If key = 42 Then
            Call Principal.Mensaje(Fecha4.Mensaje)
        End If
    End Sub

    Private Sub Fecha3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim key As Short
        key = Asc(e.KeyChar)
        If key = 13 Then
            TextBox3.Focus()
        End If
        If key = 42 Then
            Call Principal.Mensaje(Fecha3.Mensaje)
        End If
    End Sub

    Private Sub Textbox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim key As Short
        key = Asc(e.KeyChar)
        If key = 13 Then
            TextBox4.Focus()
        End If
    End Sub

    Private Sub Textbox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim key As Short
        key = Asc(e.KeyChar)
        If key = 13 Then
            TextBox5.Focus()
        End If
    End Sub

    Private Sub Textbox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim key As Short
        key = Asc(e.KeyChar)
        If key = 13 Then
            TextBox6.Focus()
        End If
    End Sub

    Private Sub Textbox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim key As Short
        key = Asc(e.KeyChar)
        If key = 13 Then
            TextBox7.Focus()
        End If
    End Sub

    Private Sub Textbox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress
        Dim key As Short
        key = Asc(e.KeyChar)
        If key = 13 Then
            TextBox8.Focus()
        End If
    End Sub

    Private Sub Textbox8_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox8.KeyPress
        Dim key As Short
        key = Asc(e.KeyChar)
        If key = 13 Then
            cmdGenerar.Focus()
        End If
    End Sub

    'Funciones de la Flecha ARRIBA y ABAJO para moverse en las cajas de texto
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha3.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Texbox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha1.Focus()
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
    ''' Down from the last text box wraps back to the movement date, closing the ring.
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
    ''' After the date control shows its own message, an empty date sends focus back here. The user
    ''' stays on the field until a date is entered.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Call Principal.Mensaje(Fecha1.Mensaje)
        If Fecha1.FechaCadena = "" Then
            Call Principal.Mensaje("Por favor ingrese la Fecha del Movimento para continuar")
            Fecha1.Focus()
        End If
    End Sub

    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        ' Fills Label1 with the bank's description through the shared range helper, and shows
        ' whatever message it returns.
        Call Principal.Mensaje(Principal.funcion.descripcion_rango(TextBox1, Label1, "NUMBANCO", "BANCO", "DESBANCO", EmpCodigo))
        ' Tag holds the bank key for the typed number. TextBox10's lookup and validation and the
        ' bank export read it from here.
        TextBox1.Tag = Principal.funcion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo)
        ' The bank's number must match a fixed code. Any other bank gets a message, and focus
        ' returns to the bank box.
        If funcion.Descripcion_Tabla("NUMBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo) <> "CONTI" Then
            Call Principal.Mensaje("El tipo de Banco elegido no corresponde a esta pantalla. Favor verificar, Continental")
            TextBox1.Focus()
        End If
    End Sub

    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        ' The account counts only if it exists under the bank key in TextBox1.Tag. A 0 result
        ' sends focus back to the bank box, not the account box.
        If Principal.funcion.Validar_Tabla("CODBANCO", "CUENTABANCARIA", "CODBANCO = " & TextBox1.Tag & " AND NUMCUENTA", TextBox10.Text, EmpCodigo) = 0 Then
            Call Principal.Mensaje("Este Banco no tiene una cuenta Asignada. Verifique.....")
            TextBox1.Focus()
        End If
    End Sub
    Private Sub Fecha4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha4.Validated
        Call Principal.Mensaje(Fecha4.Mensaje)
    End Sub

    Private Sub Fecha3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.Validated
        Call Principal.Mensaje(Fecha3.Mensaje)
    End Sub

    ''' <summary>
    ''' Checked in this order, stopping at the first failure with a message and focus on the bad
    ''' field. The movement, process and credit dates must be present and non-decreasing, and the
    ''' payment concept must not be empty.
    ''' </summary>
    Function Validaciones() As Boolean

        If Fecha1.FechaCadena = "" Then
            Call Principal.Mensaje("Ingrese una fecha")
            Fecha1.Focus()
            Return False
        End If

        If Fecha4.FechaCadena = "" Then
            Call Principal.Mensaje("Ingrese la Fecha de Proceso")
            Fecha4.Focus()
            Return False
        End If

        ' Example: movement 01/12, process 15/12, credit 20/12 passes. Credit 10/12 would fail at
        ' the next date check. CDate parses using the current culture.
        If CDate(Fecha4.FechaCadena) < CDate(Fecha1.FechaCadena) Then
            Call Principal.Mensaje("La fecha de Proceso debe ser mayor o igual a fecha de Liquidación")
            Fecha4.Focus()
            Return False
        End If

        If Fecha3.FechaCadena = "" Then
            Call Principal.Mensaje("Ingresela fecha de Acreditación")
            Fecha3.Focus()
            Return False
        End If

        If CDate(Fecha3.FechaCadena) < CDate(Fecha4.FechaCadena) Then
            Call Principal.Mensaje("La fecha de Acreditación debe ser mayor o igual a la Fecha de Proceso")
            Fecha3.Focus()
            Return False
        End If

        If TextBox4.Text = "" Then
            Call Principal.Mensaje("Por favor ingrese el Concepto de Pago")
            TextBox4.Focus()
            Return False
        End If

        Return True
    End Function


    ''' <summary>
    ''' A zero DECIMALES for MONEDA1 makes amounts whole numbers; otherwise the global importe
    ''' decimal count is used.
    ''' </summary>
    Private Sub DecimalMoneda()
        If Principal.funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub

    ''' <summary>
    ''' Builds the bank payment text file from the query result. The last row gives one debit line
    ''' written first. Every other row gives a credit line carrying both the credit and debit
    ''' account fields.
    ''' </summary>
    Private Sub cmdbanco_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdbanco.Click
        If Validaciones() = True Then
            Dim com As Integer = 0
            Dim folderDlg As New FolderBrowserDialog
            folderDlg.Description = "Seleccione una carpeta para exportar el Archivo"
            folderDlg.RootFolder = Environment.SpecialFolder.Desktop
            Dim direccion As String

            ' Cancelling the dialog only shows a prompt; nothing is queried or written.
            If folderDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                direccion = folderDlg.SelectedPath
                folderDlg.Dispose()
                ' The buffer is a form field, so it must be emptied or a second export would
                ' append to the first.
                archivo.Clear()
                Call MonedaPredeterminada()
                ' The currency lookup must run before the query, because codmoneda, canDecimales
                ' and both rates are arguments to it.
                If monedaError Then Exit Sub
                dtBanco = informe.InfPagoAguinaldoTorvelix(Fecha1.FechaCadena, Fecha1.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, CLng(TextBox1.Tag), canDecimales, UsuCodigo, codmoneda, cotizacion1, cotizacion2, com)
                ' Runs exactly once for the last row when rows exist, and not at all when the
                ' table is empty. Example: with 5 rows this writes row 4 only.
                For i = Math.Max(dtBanco.Rows.Count - 1, 0) To dtBanco.Rows.Count - 1
                    archivo.AppendText(dtBanco.Rows(i).Item("SUCURSALDEBE") & dtBanco.Rows(i).Item("MONCUENTADEBE") & dtBanco.Rows(i).Item("NROCUENTADEBE") & dtBanco.Rows(i).Item("SUBCUENTADEBE") & dtBanco.Rows(i).Item("RUC") & dtBanco.Rows(i).Item("MONTO") & dtBanco.Rows(i).Item("FECHA") & dtBanco.Rows(i).Item("CANTREGISTROS") & dtBanco.Rows(i).Item("ESPACIO") & dtBanco.Rows(i).Item("TIPOCUENTADEBE") & dtBanco.Rows(i).Item("INDICADOR") & dtBanco.Rows(i).Item("CONCEPTO") & dtBanco.Rows(i).Item("CEROS") & vbCrLf)
                Next
                ' Writes every row except the last. With 5 rows that is rows 0 to 3; with 1 row
                ' nothing is written here.
                For i = 0 To dtBanco.Rows.Count - 2
                    archivo.AppendText(dtBanco.Rows(i).Item("SUCURSALCRED") & dtBanco.Rows(i).Item("MONCUENTACRED") & dtBanco.Rows(i).Item("NROCUENTACRED") & dtBanco.Rows(i).Item("SUBCUENTACRED") & dtBanco.Rows(i).Item("RUC") & dtBanco.Rows(i).Item("DOCUMENTO") & dtBanco.Rows(i).Item("MONTO") & dtBanco.Rows(i).Item("NROREGISTRO") & dtBanco.Rows(i).Item("TIPOCUENTACRED") & dtBanco.Rows(i).Item("INDICADORCRED") & dtBanco.Rows(i).Item("CONCEPTO") & dtBanco.Rows(i).Item("SUCURSALDEBE") & dtBanco.Rows(i).Item("MONCUENTADEBE") & dtBanco.Rows(i).Item("NROCUENTADEBE") & dtBanco.Rows(i).Item("SUBCUENTADEBE") & dtBanco.Rows(i).Item("TIPOCUENTADEBE") & dtBanco.Rows(i).Item("INDICADOR") & vbCrLf)
                Next
                ' SelectedPath already ends with a backslash for a drive root such as "C:\", so no
                ' second separator is added.
                If direccion.EndsWith("\") Then
                    archivo.SaveFile(direccion + "Aplipago.txt", RichTextBoxStreamType.PlainText)
                Else
                    archivo.SaveFile(direccion + "\Aplipago.txt", RichTextBoxStreamType.PlainText)
                End If
                Call Principal.Mensaje("Exportación finalizada")
            Else
                folderDlg.Dispose()
                Call Principal.Mensaje("Seleccione una carpeta para exportar el Archivo")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shows the control report in a maximized viewer. EMPLEADO "0" and BancoOSucursal 0 are passed
    ''' as fixed arguments. The decimal count comes from MONEDA1, not from the default-currency
    ''' lookup.
    ''' </summary>
    Private Sub infControlPagoSueldo()

        Dim EMPLEADO As String

        EMPLEADO = "0"
        Dim Fdesde As Date = Fecha1.FechaCadena

        ' Ver and reporte are shared across the program, so each call replaces the previous viewer
        ' and report objects.
        Ver = New VerInformes
        reporte = New Reportes.infControlPagoAguinaldoTorvelix

        DecimalMoneda()

        Dim BancoOSucursal As Integer = 0
        reporte.SetDataSource(informe.InfControlPagoAguinaldoTorvelix(Fecha1.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, TextBox1.Text, TextBox10.Text, EMPLEADO, canDecimales, BancoOSucursal))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

    ''' <summary>
    ''' Shows the bank request report. It has the same flow as the control report but adds the
    ''' process text and the four extra text boxes as report parameters.
    ''' </summary>
    Private Sub InfSolicitud()

        Ver = New VerInformes
        reporte = New Reportes.InfSolicitudBanco

        DecimalMoneda()

        Dim BancoOSucursal As Integer = 0

        reporte.SetDataSource(informe.InfSolicitudAguinaldo(Fecha1.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox3.Text, TextBox4.Text, canDecimales, BancoOSucursal, TextBox5.Text, TextBox6.Text, TextBox7.Text, TextBox8.Text))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()

    End Sub

    Private Sub cmdlimpiar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdlimpiar.Click
        Limpiar()
    End Sub

    ''' <summary>
    ''' Clears monedaError, then takes the first row of the currency list ordered by PRIORIDAD as
    ''' the default. With a row it sets canDecimales and loads the rates. With no row only a message
    ''' is shown: monedaError stays False, so the export still runs with whatever codmoneda and
    ''' rates the fields already hold.
    ''' </summary>
    Private Sub MonedaPredeterminada()

        Dim dt As DataTable
        monedaError = False
        Try
            dt = New DataTable
            dt = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
            If dt.Rows.Count <> 0 Then
                codmoneda = dt.Rows(0).Item("CODMONEDA")
                DecimalMoneda()
                Call MonedaCotizacion()
            Else
                Call Principal.Mensaje("No existe una moneda predeterminada")
            End If

        Catch ex As Exception
            monedaError = True
            Call Principal.Mensaje("No se pudo obtener la moneda o la cotización: " & ex.Message)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Reads the selling rates of the default currency for the movement date. An empty result
    ''' leaves both rate fields unchanged. Exceptions propagate to MonedaPredeterminada, and Finally
    ''' disposes the table either way.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Dim dt As New DataTable
        Try

            dt = funcion.Moneda_Cotizacion(EmpCodigo, codmoneda, Fecha1.FechaCadena).Tables("Table")

            If dt.Rows.Count <> 0 Then
                cotizacion1 = CDec(dt.Rows(0).Item("COTIZACION1VENTA"))
                cotizacion2 = CDec(dt.Rows(0).Item("COTIZACION2VENTA"))
            Else
                Dim Msj As String
                Msj = "No existe una cotización cargada para la fecha " & Fecha1.Text
                Call Principal.Mensaje(Msj)
            End If

        Catch ex As Exception
            Throw
        Finally
            dt.Dispose()
        End Try


    End Sub

    ''' <summary>
    ''' Second export, with one quoted comma-separated line for every row, none skipped. It uses the
    ''' same validation, folder choice and currency steps as the bank file.
    ''' </summary>
    Private Sub cmdWeb_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdWeb.Click

        If Validaciones() = True Then
            Dim com As Integer = 0
            Dim folderDlg As New FolderBrowserDialog
            folderDlg.Description = "Seleccione una carpeta para exportar el Archivo"
            folderDlg.RootFolder = Environment.SpecialFolder.Desktop
            Dim direccion As String

            If folderDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                direccion = folderDlg.SelectedPath
                folderDlg.Dispose()
                archivo.Clear()
                Call MonedaPredeterminada()
                If monedaError Then Exit Sub
                dtBanco = informe.InfPagoAguinaldoTorvelixWeb(Fecha1.FechaCadena, Fecha1.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, CLng(TextBox1.Tag), canDecimales, UsuCodigo, codmoneda, cotizacion1, cotizacion2, com)
                For i = 0 To dtBanco.Rows.Count - 1
                    ' Field order: CI; an account made of SUCURSALDEBE, the literal "23",
                    ' NROCUENTADEBE and SUBCUENTADEBE; CONCEPTO; MONTO with ".00" appended; and a
                    ' fixed "SI". Example: an amount of 1500 is written as "1500.00".
                    archivo.AppendText(ControlChars.Quote & dtBanco.Rows(i)("CI") & ControlChars.Quote & "," & ControlChars.Quote & dtBanco.Rows(i)("SUCURSALDEBE") & "23" & dtBanco.Rows(i)("NROCUENTADEBE") & dtBanco.Rows(i)("SUBCUENTADEBE") & ControlChars.Quote & "," & ControlChars.Quote & dtBanco.Rows(i)("CONCEPTO") & ControlChars.Quote & "," & ControlChars.Quote & dtBanco.Rows(i)("MONTO") & ".00" & ControlChars.Quote & "," & ControlChars.Quote & "SI" & ControlChars.Quote & vbCrLf)
                Next
                ' Same separator rule as the bank file; only the file name differs.
                If direccion.EndsWith("\") Then
                    archivo.SaveFile(direccion + "Webpago.txt", RichTextBoxStreamType.PlainText)
                Else
                    archivo.SaveFile(direccion + "\Webpago.txt", RichTextBoxStreamType.PlainText)
                End If
                Call Principal.Mensaje("Exportación finalizada")
            Else
                folderDlg.Dispose()
                Call Principal.Mensaje("Seleccione una carpeta para exportar el Archivo")
            End If
        End If

    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub
End Class
