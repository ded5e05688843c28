' Drives a Windows Forms screen that checks payment dates and a Sudameris bank account, then
' either opens a payment report or writes a bank transfer text file for the aguinaldo run. Load
' runs Limpiar, Texto and Configuraciones in that order, and closing writes the window state and
' gradient colours back to the same XML file. Each report or export button first passes
' Validaciones. The two file exports also load the default currency and its rates into class
' fields before asking informe for the row table. The RichTextBox field archivo collects the lines
' and is then saved as plain text. Enter and the arrow keys move focus along a fixed chain of
' fields.
Imports System.IO
Imports System.Management
Imports System.Reflection
Imports System.Xml

Public Class RangoPagoAguinaldoSudameris
    Inherits System.Windows.Forms.Form
    Dim condicion As String
    Dim Color1 As String
    Dim Color2 As String
    ''' <summary>
    ''' Decimal places passed to the report and export queries, set by DecimalMoneda to 0 or to
    ''' CANDECIMALESIMPORTE.
    ''' </summary>
    Dim canDecimales As Integer
    'agregado campo fecha hora desde sueldo22
    Dim porcentaje As Decimal
    Dim importe As Decimal
    Dim tipo As Integer
    ''' <summary>
    ''' Rows of the latest file export; cmdbanco_Click and cmdWeb_Click each replace it before
    ''' reading it.
    ''' </summary>
    Dim dtBanco As DataTable
    ''' <summary>
    ''' Used as a text buffer: each export clears it, appends one line per row, and saves it with
    ''' RichTextBoxStreamType.PlainText.
    ''' </summary>
    Dim archivo As New RichTextBox

    ''' <summary>
    ''' Class-level loop index shared by the export loops in cmdbanco_Click and cmdWeb_Click.
    ''' </summary>
    Dim i As Integer
    ''' <summary>
    ''' Key of the default currency, filled by MonedaPredeterminada and passed to the rate lookup
    ''' and the export queries.
    ''' </summary>
    Dim codmoneda As Long
    ''' <summary>
    ''' Set by MonedaPredeterminada or MonedaCotizacion when a lookup throws; the export handlers
    ''' stop when it is True.
    ''' </summary>
    Dim errorMoneda As Boolean
    ''' <summary>
    ''' This keeps the colour names of the last change, and repaints the gradient.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        Me.Refresh()
        Color1 = (TopLeftColor.Color.Name).ToString()
        Color2 = (BottomRightColor.Color.Name).ToString()
    End Sub

    ''' <summary>
    ''' Paints the whole client area with a diagonal gradient from the top-left picker colour to the
    ''' bottom-right one, instead of the default background. Any exception while building or filling
    ''' the brush is swallowed and that paint is skipped. The Finally block disposes the brush
    ''' whether or not the fill succeeded.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim t As Brush = Nothing
        Try
            t = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, _
            BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(t, Me.ClientRectangle)
        Catch
        Finally
            If Not t Is Nothing Then
                t.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The gradient brush is sized from ClientRectangle, so a resize must repaint everything;
    ''' otherwise stretched areas would keep the old gradient.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Reads ElriVo.xml from the folder of the executing assembly and applies the add entries under
    ''' configuration/Usuario whose key is built from this form's Name. The bare Name key picks the
    ''' window state: "1" maximizes, and any other value gives Normal. For a form named Form1, the
    ''' key Form1Color1 sets the top-left colour and Form1Color2 sets the bottom-right one. Entries
    ''' with other keys are ignored. A missing file, section or key attribute is not caught here, so
    ''' the exception reaches the Load handler.
    ''' </summary>
    Private Sub Configuraciones()
        Dim entry As Assembly = Assembly.GetExecutingAssembly()
        'Leo el archivo de configuracion
        Dim archivoXml As FileInfo
        Dim ruta As String = entry.Location
        Dim carpeta As String = Path.GetDirectoryName(ruta)
        Dim objDocument As XmlDocument
        Dim objnode As XmlNode
        archivoXml = New FileInfo(carpeta + "\ElriVo.xml")
        objDocument = New XmlDocument
        objDocument.Load(archivoXml.FullName)
        For Each objnode In objDocument("configuration")("Usuario")
            If objnode.Name = "add" Then
                If objnode.Attributes.GetNamedItem("key").Value = Me.Name.ToString() Then
                    If objnode.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If objnode.Attributes.GetNamedItem("key").Value = Me.Name.ToString() + "Color1" Then
                    ' The stored value is a colour name, resolved with ColorDesdeNombre.
                    Me.TopLeftColor.Color = ColorDesdeNombre(objnode.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If objnode.Attributes.GetNamedItem("key").Value = Me.Name.ToString() + "Color2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(objnode.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Mirrors Configuraciones on close. It loads the same XML, rewrites the value attribute of
    ''' this form's three keys, and saves the file. Only entries that already exist are updated; no
    ''' node is added, so a key missing from the file stays missing. The state is saved as "1" only
    ''' when the form is maximized, so a minimized form is stored as "0" and reopens Normal.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        'Guardo el estado y los colores del formulario
        Dim entry As Assembly = Assembly.GetExecutingAssembly()
        Dim archivoXml As FileInfo
        Dim ruta As String = entry.Location
        Dim carpeta As String = Path.GetDirectoryName(ruta)
        Dim objDocument As XmlDocument
        Dim objnode As XmlNode
        archivoXml = New FileInfo(carpeta + "\ElriVo.xml")
        objDocument = New XmlDocument
        objDocument.Load(archivoXml.FullName)
        For Each objnode In objDocument("configuration")("Usuario")
            If objnode.Name = "add" Then
                If objnode.Attributes.GetNamedItem("key").Value = Me.Name.ToString() Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        objnode.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        objnode.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If objnode.Attributes.GetNamedItem("key").Value = Me.Name.ToString() + "Color1" Then
                    ' The colours that the pickers show now are written.
                    objnode.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If objnode.Attributes.GetNamedItem("key").Value = Me.Name.ToString() + "Color2" Then
                    objnode.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        objDocument.Save(archivoXml.FullName)
    End Sub

    ''' <summary>
    ''' KeyPress reports a character code, and the code of the Escape character equals the numeric
    ''' value of Keys.Escape, which is why the comparison works. Texto attaches this handler to the
    ''' form's own KeyPress.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim key As Short = Asc(e.KeyChar)
        If key = System.Windows.Forms.Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Resets every input and description label to blank, then restores the time picker. Tag 0 and
    ''' an unchecked value at midnight of 01/01/1900 mark the time as not entered. "01/01/1900"
    ''' reads the same under day-first and month-first culture rules. Fuente is called last so the
    ''' unchecked picker is drawn struck through.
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
        Label4.Text = ""
        TextBox2.Text = ""
        'agregado para tipoliquidacion vistasueldo22
        DateTimePicker1.Tag = 0
        DateTimePicker1.Value = "01/01/1900 00:00:00"
        DateTimePicker1.Checked = False
        Fuente()
    End Sub

    ''' <summary>
    ''' Sets captions and tooltips at run time. It also adds Salir as a KeyPress handler, so it must
    ''' run only once per form instance or Escape would be handled more than once.
    ''' </summary>
    Private Sub Texto()
        Label14.Text = "Fecha Movimiento"
        Label5.Text = "Fecha de Proceso"
        Label6.Text = "Fecha de Acreditación"
        Label2.Text = "Banco*"
        Label3.Text = "Cuenta Bancaria*"
        Label8.Text = "Atención de "
        Label9.Text = "Concepto de Pago"
        Label18.Text = "Hora"
        Label7.Text = "Tipo Liquidación"
        cmdGenerar.Text = "&Generar Solicitud"
        cmdlimpiar.Text = "&Limpiar"
        cmdcontrol.Text = "&Planilla"
        cmdbanco.Text = "&Generar Banco Txt"
        Tool1.SetToolTip(Me.cmdGenerar, "Inicia la Generación del Movimiento")
        Tool1.SetToolTip(Me.cmdlimpiar, "Limpia los criterios del informe")
        AddHandler KeyPress, AddressOf Salir
    End Sub

    ''' <summary>
    ''' AsignarEventos runs before Limpiar and Texto, and Configuraciones runs last so the saved
    ''' window state and colours override any designer defaults.
    ''' </summary>
    Private Sub _Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()
    End Sub

    ''' <summary>
    ''' Builds the bank request report only when every date and the payment concept pass
    ''' Validaciones.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
        If validaciones() Then
            Call InfSolicitud()
        End If
    End Sub

    Private Sub cmdcontrol_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdcontrol.Click

        If validaciones() Then
            Call infControlPagoSueldo()
        End If

    End Sub

    ''' <summary>
    ''' Enter moves to the liquidation type box. Key code 42 shows the date control's own Mensaje
    ''' text.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If key = System.Windows.Forms.Keys.Enter Then
            TextBox2.Focus()
        End If
        If key = 42 Then
            Mensaje(Fecha1.Mensaje, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' A character that InStr cannot find in StringCadena gets key 0 and is swallowed through
    ''' e.Handled. Key code 42 opens the BANCO lookup. When Campo_clave_tablas comes back nonzero,
    ''' the bank key goes into Tag, its number into the text and its description into Label1. The
    ''' lookup key itself is never typed into the box.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = System.Windows.Forms.Keys.Enter Then
                TextBox10.Focus()
            End If
            If key = 42 Then
                Call Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Cuenta Bancaria", "", "", "", "", "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0.0# Then
                    TextBox1.Tag = Campo_clave_tablas
                    TextBox1.Text = Campo_numero_tablas
                    Label1.Text = Campo_descripcion_tablas
                End If
                key = 0
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Works like the bank box but searches CUENTABANCARIA, with a filter that starts from the bank
    ''' key already stored in TextBox1.Tag. The account list therefore depends on choosing the bank
    ''' first.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = System.Windows.Forms.Keys.Enter Then
                Fecha4.Focus()
            End If
            If key = 42 Then
                Call Buscar_Tabla("CUENTABANCARIA", "DESCRIPCION", "CODBANCO", "NUMCUENTA", "Buscar Cuenta Bancaria", "CODBANCO = " + CStr(Val(TextBox1.Tag)) + " AND CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0.0# Then
                    TextBox10.Tag = Campo_clave_tablas
                    TextBox10.Text = Campo_numero_tablas
                    Label22.Text = Campo_descripcion_tablas
                End If
                key = 0
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub Fecha4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha4.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If key = System.Windows.Forms.Keys.Enter Then
            Fecha3.Focus()
        End If
        If key = 42 Then
            Mensaje(Fecha4.Mensaje, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Enter here also refreshes the time picker's font before focusing it, so its struck-through
    ''' or regular style is current on arrival.
    ''' </summary>
    Private Sub Fecha3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If key = System.Windows.Forms.Keys.Enter Then
            Fuente()
            DateTimePicker1.Focus()
        End If
        If key = 42 Then
            Mensaje(Fecha3.Mensaje, Nothing)
        End If
    End Sub

    Private Sub Textbox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If key = System.Windows.Forms.Keys.Enter Then
            TextBox4.Focus()
        End If
    End Sub

    Private Sub Textbox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If key = System.Windows.Forms.Keys.Enter Then
            TextBox5.Focus()
        End If
    End Sub

    Private Sub Textbox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If key = System.Windows.Forms.Keys.Enter Then
            TextBox6.Focus()
        End If
    End Sub

    Private Sub Textbox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If key = System.Windows.Forms.Keys.Enter Then
            TextBox7.Focus()
        End If
    End Sub

    Private Sub Textbox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If key = System.Windows.Forms.Keys.Enter Then
            TextBox8.Focus()
        End If
    End Sub

    Private Sub Textbox8_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox8.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If key = System.Windows.Forms.Keys.Enter Then
            cmdGenerar.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Up and Down follow the same field chain as Enter: Fecha1, TextBox2, TextBox1, TextBox10,
    ''' Fecha4, Fecha3, DateTimePicker1, then TextBox3 to TextBox8. Down from TextBox8 wraps back to
    ''' Fecha1. Setting e.Handled keeps the control from also acting on the arrow key.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        If e.KeyCode = Keys.Up Then
            Fecha3.Focus()
            e.Handled = True
        End If
        If e.KeyCode = Keys.Down Then
            TextBox2.Focus()
            e.Handled = True
        End If
    End Sub

    Private Sub Texbox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        If e.KeyCode = Keys.Up Then
            TextBox2.Focus()
            e.Handled = True
        End If
        If e.KeyCode = Keys.Down Then
            TextBox10.Focus()
            e.Handled = True
        End If
    End Sub

    Private Sub Texbox10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown
        If e.KeyCode = Keys.Up Then
            TextBox1.Focus()
            e.Handled = True
        End If
        If e.KeyCode = Keys.Down Then
            Fecha4.Focus()
            e.Handled = True
        End If
    End Sub

    Private Sub Fecha4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha4.KeyDown
        If e.KeyCode = Keys.Up Then
            TextBox10.Focus()
            e.Handled = True
        End If
        If e.KeyCode = Keys.Down Then
            Fecha3.Focus()
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Down to the time picker calls Fuente first, matching what Enter does from Fecha3.
    ''' </summary>
    Private Sub Fecha3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha3.KeyDown
        If e.KeyCode = Keys.Up Then
            Fecha4.Focus()
            e.Handled = True
        End If
        If e.KeyCode = Keys.Down Then
            Fuente()
            DateTimePicker1.Focus()
            e.Handled = True
        End If
    End Sub

    Private Sub Textbox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        If e.KeyCode = Keys.Up Then
            Fuente()
            DateTimePicker1.Focus()
            e.Handled = True
        End If
        If e.KeyCode = Keys.Down Then
            TextBox4.Focus()
            e.Handled = True
        End If
    End Sub

    Private Sub Textbox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        If e.KeyCode = Keys.Up Then
            TextBox3.Focus()
            e.Handled = True
        End If
        If e.KeyCode = Keys.Down Then
            TextBox5.Focus()
            e.Handled = True
        End If
    End Sub

    Private Sub Textbox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        If e.KeyCode = Keys.Up Then
            TextBox4.Focus()
            e.Handled = True
        End If
        If e.KeyCode = Keys.Down Then
            TextBox6.Focus()
            e.Handled = True
        End If
    End Sub

    Private Sub Textbox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        If e.KeyCode = Keys.Up Then
            TextBox5.Focus()
            e.Handled = True
        End If
        If e.KeyCode = Keys.Down Then
            TextBox7.Focus()
            e.Handled = True
        End If
    End Sub

    Private Sub Textbox7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox7.KeyDown
        If e.KeyCode = Keys.Up Then
            TextBox6.Focus()
            e.Handled = True
        End If
        If e.KeyCode = Keys.Down Then
            TextBox8.Focus()
            e.Handled = True
        End If
    End Sub

    Private Sub Textbox8_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox8.KeyDown
        If e.KeyCode = Keys.Up Then
            TextBox7.Focus()
            e.Handled = True
        End If
        If e.KeyCode = Keys.Down Then
            Fecha1.Focus()
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Shows the date control's message first. While FechaCadena is empty, focus is forced back so
    ''' the movement date cannot be skipped.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje, Nothing)
        If Fecha1.FechaCadena = "" Then
            Mensaje("Por favor ingrese la Fecha del Movimento para continuar", Nothing)
            Fecha1.Focus()
        Else

        End If
    End Sub

    ''' <summary>
    ''' Fills Label1 through descripcion_rango and stores the bank key from Validar_Tabla in Tag.
    ''' The later account lookups and the file export read that Tag. If the entered number does not
    ''' resolve to NUMBANCO "SUDA", focus returns to the bank box.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Mensaje(funcion.descripcion_rango(TextBox1, Label1, "NUMBANCO", "BANCO", "DESBANCO", EmpCodigo))
        TextBox1.Tag = funcion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo)
        If funcion.Descripcion_Tabla("NUMBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo) <> "SUDA" Then
            Mensaje("El tipo de Banco elegido no corresponde a esta pantalla. Favor verificar, Sudameris")
            TextBox1.Focus()
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' The key-column argument is built as "CODBANCO = &lt;bank tag&gt; AND NUMCUENTA", so the
    ''' typed account is matched only within the chosen bank. A result of 0 sends focus back to the
    ''' bank box, not the account box.
    ''' </summary>
    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        Dim w As Long
        w = funcion.Validar_Tabla("CODBANCO", "CUENTABANCARIA", "CODBANCO = " & TextBox1.Tag & " AND NUMCUENTA", TextBox10.Text, EmpCodigo)
        If w = 0 Then
            Mensaje("Este Banco no tiene una cuenta Asignada. Verifique.....", Nothing)
            TextBox1.Focus()
        Else

        End If
    End Sub

    Private Sub Fecha4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha4.Validated
        Mensaje(Fecha4.Mensaje, Nothing)
    End Sub

    Private Sub Fecha3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.Validated
        Mensaje(Fecha3.Mensaje, Nothing)
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and stop at the first failure, focusing the offending field.
    ''' Dates must satisfy movement &lt;= process &lt;= credit. For example, movement 01/12, process
    ''' 15/12 and credit 20/12 pass, while a credit date of 10/12 fails the last date check. CDate
    ''' parses FechaCadena with the current culture. Bank, account and time are not checked here;
    ''' only their Validated handlers check them.
    ''' </summary>
    Public Function Validaciones() As Boolean

        If Fecha1.FechaCadena = "" Then
            Mensaje("Ingrese una fecha", Nothing)
            Fecha1.Focus()
            Return False
        End If
        If Fecha4.FechaCadena = "" Then
            Mensaje("Ingrese la Fecha de Proceso", Nothing)
            Fecha4.Focus()
            Return False
        End If
        If CDate(Fecha4.FechaCadena) < CDate(Fecha1.FechaCadena) Then
            Mensaje("La fecha de Proceso debe ser mayor o igual a fecha de Liquidación", Nothing)
            Fecha4.Focus()
            Return False
        End If
        If Fecha3.FechaCadena = "" Then
            Mensaje("Ingresela fecha de Acreditación", Nothing)
            Fecha3.Focus()
            Return False
        End If
        If CDate(Fecha3.FechaCadena) < CDate(Fecha4.FechaCadena) Then
            Mensaje("La fecha de Acreditación debe ser mayor o igual a la Fecha de Proceso", Nothing)
            Fecha3.Focus()
            Return False
        End If
        If TextBox4.Text = "" Then
            Mensaje("Por favor ingrese el Concepto de Pago", Nothing)
            TextBox4.Focus()
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Uses the DECIMALES column of the MONEDA row for MONEDA1. A value of 0 means amounts without
    ''' decimals; any other value falls back to the global CANDECIMALESIMPORTE.
    ''' </summary>
    Private Sub DecimalMoneda()
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub

    ''' <summary>
    ''' Exports the Sudameris payment file. The query's last row carries the company header fields
    ''' and the other rows are one line per employee. For example, with three rows, row 2 becomes
    ''' the first line and rows 0 and 1 follow. With a single row, only the header line is written,
    ''' because the detail loop runs from 0 to -1. Amounts get ".00" appended to the value as it
    ''' comes from the table. Fields are joined with ";".
    ''' </summary>
    Private Sub cmdbanco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdbanco.Click
        If validaciones() Then
            Dim salareyo As Integer = 0
            Dim dlgCarpeta As New FolderBrowserDialog
            dlgCarpeta.Description = "Seleccione una carpeta para exportar el Archivo"
            dlgCarpeta.RootFolder = Environment.SpecialFolder.Desktop
            If dlgCarpeta.ShowDialog = DialogResult.OK Then
                Dim ruta As String = dlgCarpeta.SelectedPath
                dlgCarpeta.Dispose()
                archivo.Clear()
                'Me limpia los datos que encuentra
                Call MonedaPredeterminada()
                If errorMoneda Then Exit Sub
                dtBanco = informe.InfPagoAguinaldoTorvelixSudameris(Fecha1.FechaCadena, Fecha1.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox1.Tag, canDecimales, UsuCodigo, codmoneda, cotizacion1, cotizacion2, salareyo, DateTimePicker1.Value.ToLongTimeString, TextBox2.Text, Label4.Text, TextBox2.Tag, CODEMPRESABANCO, CODCONTRATOEMPRESA, CODEMPRESABANCOOTROS)
                If dtBanco.Rows.Count = 0 Then
                    Mensaje("No existen datos para las fechas y el banco seleccionados", Nothing)
                    Exit Sub
                End If
                Dim _documento As String = ""
                ' This loop runs exactly once, on the last row. That row's REFERENCIA becomes part
                ' of the file name.
                For i = dtBanco.Rows.Count - 1 To dtBanco.Rows.Count - 1
                    archivo.AppendText(dtBanco.Rows(i)("MARCARH") & ";" & dtBanco.Rows(i)("CODIGOCONTRATO") & ";" & dtBanco.Rows(i)("EMAIL") & ";" & dtBanco.Rows(i)("MONEDA") & ";" & dtBanco.Rows(i)("IMPORTE") & ".00" & ";" & dtBanco.Rows(i)("CANTIDADDOC") & ";" & dtBanco.Rows(i)("FECHAPAGO") & ";" & dtBanco.Rows(i)("REFERENCIA") & ";" & dtBanco.Rows(i)("TIPOCOBRO") & ";" & dtBanco.Rows(i)("DEBITOCREDITO") & ";" & dtBanco.Rows(i)("CUENTADEBITO") & ";" & dtBanco.Rows(i)("SUCURSALDEBITO") & ";" & dtBanco.Rows(i)("MODULODEBITO") & ";" & dtBanco.Rows(i)("MONEDADEBITO") & ";" & dtBanco.Rows(i)("OPERACIONDEBITO") & ";" & dtBanco.Rows(i)("SUBOPERACIONDEBITO") & ";" & dtBanco.Rows(i)("TIPOOPERACIONDEBITO") & vbCrLf)
                    _documento = dtBanco.Rows(i)("REFERENCIA")
                Next


                For i = 0 To dtBanco.Rows.Count - 2

                    archivo.AppendText(dtBanco.Rows(i)("MARCAD") & ";" & dtBanco.Rows(i)("CONCEPTO") & ";" & dtBanco.Rows(i)("PRIMERAPELLIDO") & ";" & dtBanco.Rows(i)("SEGUNDOAPELLIDO") & ";" & dtBanco.Rows(i)("PRIMERNOMBRE") & ";" & dtBanco.Rows(i)("SEGUNDONOMBRE") & ";" & dtBanco.Rows(i)("PAIS") & ";" & dtBanco.Rows(i)("TIPODEDOCUMENTO") & ";" & dtBanco.Rows(i)("NUMERODOCUMENTO") & ";" & dtBanco.Rows(i)("MONEDAEMPRESA") & ";" & dtBanco.Rows(i)("IMPORTEEMPLEADO") & ".00" & ";" & dtBanco.Rows(i)("FECHAPAGOEM") & ";" & dtBanco.Rows(i)("MODALIDADPAGO") & ";" & dtBanco.Rows(i)("NUMERODECUENTA") & ";" & dtBanco.Rows(i)("SUCURSALEMPLEADO") & ";" & dtBanco.Rows(i)("MONEDAEMPLEADO") & ";" & dtBanco.Rows(i)("OPERACIONEMPLEADO") & ";" & dtBanco.Rows(i)("TIPOOPERACIONEMPLEADO") & ";" & dtBanco.Rows(i)("SUBOPERACIONEMPLEADO") & ";" & dtBanco.Rows(i)("REFERENCIAEMPRESA") & ";" & dtBanco.Rows(i)("TIPODECONTRATO") & ";" & dtBanco.Rows(i)("SUELDOBRUTO") & ".00;//" & ";" & dtBanco.Rows(i)("FECHAFINCONTRATO") & vbCrLf)
                Next
                ' Joins folder and file name without doubling the separator. A drive root such as
                ' "C:\" already ends with "\", giving "C:\AGUINALDO<ref>.txt". A folder "C:\Pagos"
                ' gives "C:\Pagos\AGUINALDO<ref>.txt".
                If ruta.EndsWith("\") Then
                    archivo.SaveFile(ruta + "AGUINALDO" + _documento + ".txt", RichTextBoxStreamType.PlainText)
                Else
                    archivo.SaveFile(ruta + "\AGUINALDO" + _documento + ".txt", RichTextBoxStreamType.PlainText)
                End If
                Mensaje("Exportación finalizada", Nothing)
            Else
                Mensaje("Seleccione una carpeta para exportar el Archivo", Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the control sheet report in a new maximized VerInformes window. It replaces the
    ''' current Ver and reporte. DecimalMoneda runs first so canDecimales is current. Unlike the
    ''' file exports, it does not reload the default currency or rates.
    ''' </summary>
    Private Sub infControlPagoSueldo()
        Dim vacio As String = "0"
        Dim fechaEvaluacion As Date = Fecha1.FechaCadena
        Ver = New VerInformes
        reporte = New Reportes.infPlanillaControlAguinalBancoSudameris
        Call DecimalMoneda()
        Dim Salareyo2 As Integer = 0
        reporte.SetDataSource(informe.InfControlPagoAguinaldoTorvelixSudameris(Fecha1.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, TextBox1.Text, TextBox10.Text, vacio, canDecimales, Salareyo2, TextBox4.Text, DateTimePicker1.Value.ToLongTimeString, TextBox2.Text, Label4.Text, CODEMPRESABANCO, CODCONTRATOEMPRESA, CODEMPRESABANCOOTROS))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

    ''' <summary>
    ''' Opens the bank request report. Along with the dates and account, the query receives the
    ''' free-text boxes TextBox3 to TextBox8, and TextBox4 is the payment concept that Validaciones
    ''' requires.
    ''' </summary>
    Private Sub InfSolicitud()
        Ver = New VerInformes
        reporte = New Reportes.InfSolicitudBanco
        Call DecimalMoneda()
        Dim salareyo As Integer = 0

        reporte.SetDataSource(informe.InfSolicitudAguinaldo(Fecha1.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox3.Text, TextBox4.Text, canDecimales, salareyo, TextBox5.Text, TextBox6.Text, TextBox7.Text, TextBox8.Text))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

    Private Sub cmdlimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdlimpiar.Click
        Limpiar()
    End Sub

    ''' <summary>
    ''' This loads the highest-priority currency, then its decimals and rates. If no row is found,
    ''' codmoneda and the rates keep the values from the previous run. An exception is shown and
    ''' sets errorMoneda.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        errorMoneda = False
        Try
            Dim dtmoneda As New DataTable
            dtmoneda = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
            If dtmoneda.Rows.Count <> 0 Then
                codmoneda = dtmoneda.Rows(0)("CODMONEDA")
                Call DecimalMoneda()
                Call MonedaCotizacion()
            Else
                Mensaje("No existe una moneda predeterminada", Nothing)
            End If
        Catch ex As Exception
            errorMoneda = True
            Mensaje("Error al cargar la moneda predeterminada: " & ex.Message, Nothing)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Sell rates for the currency and movement date. They are held as String, so the CDec results
    ''' are converted to text with the current culture's format before being passed to the export
    ''' queries.
    ''' </summary>
    Dim cotizacion1 As String
    Dim cotizacion2 As String
    ''' <summary>
    ''' Looks up the rates for codmoneda on the movement date. Finding no row only shows a message
    ''' and leaves errorMoneda False, so an export continues with the rates already in the fields.
    ''' The table returned by the call replaces the one created at declaration, and Finally disposes
    ''' it.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Dim dt As New DataTable
        Try
            dt = funcion.Moneda_Cotizacion(EmpCodigo, codmoneda, Fecha1.FechaCadena).Tables("Table")
            If dt.Rows.Count <> 0 Then
                cotizacion1 = CDec(dt.Rows(0)("COTIZACION1VENTA"))
                cotizacion2 = CDec(dt.Rows(0)("COTIZACION2VENTA"))
            Else
                Mensaje("No existe una cotización cargada para la fecha " + Me.Fecha1.Text, Nothing)
            End If
        Catch ex As Exception
            errorMoneda = True
            Mensaje("Error al cargar la cotización: " & ex.Message, Nothing)
        Finally
            dt.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Writes Webpago.txt with one quoted, comma-separated line per row, with no header line and no
    ''' empty-table message. The second field joins SUCURSALDEBE, the literal "23", NROCUENTADEBE
    ''' and SUBCUENTADEBE without separators. MONTO gets ".00" appended and every line ends with
    ''' "SI". Currency preparation and folder handling match cmdbanco_Click.
    ''' </summary>
    Private Sub cmdWeb_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdWeb.Click

        If validaciones() Then
            Dim salareyo As Integer = 0

            Dim dlgCarpeta As New FolderBrowserDialog
            dlgCarpeta.Description = "Seleccione una carpeta para exportar el Archivo"
            dlgCarpeta.RootFolder = Environment.SpecialFolder.Desktop
            If dlgCarpeta.ShowDialog = DialogResult.OK Then
                Dim ruta As String = dlgCarpeta.SelectedPath
                dlgCarpeta.Dispose()
                archivo.Clear()
                'Me limpia los datos que encuentra
                Call MonedaPredeterminada()
                If errorMoneda Then Exit Sub
                dtBanco = informe.InfPagoAguinaldoTorvelixWeb(Fecha1.FechaCadena, Fecha1.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox1.Tag, canDecimales, UsuCodigo, codmoneda, cotizacion1, cotizacion2, salareyo)

                For i = 0 To dtBanco.Rows.Count - 1
                    archivo.AppendText("""" & dtBanco.Rows(i)("CI") & """" & "," & """" & dtBanco.Rows(i)("SUCURSALDEBE") & "23" & dtBanco.Rows(i)("NROCUENTADEBE") & dtBanco.Rows(i)("SUBCUENTADEBE") & """" & "," & """" & dtBanco.Rows(i)("CONCEPTO") & """" & "," & """" & dtBanco.Rows(i)("MONTO") & ".00" & """" & "," & """" & "SI" & """" & vbCrLf)
                Next

                If ruta.EndsWith("\") Then
                    archivo.SaveFile(ruta + "Webpago.txt", RichTextBoxStreamType.PlainText)
                Else
                    archivo.SaveFile(ruta + "\Webpago.txt", RichTextBoxStreamType.PlainText)
                End If
                Mensaje("Exportación finalizada", Nothing)
            Else
                Mensaje("Seleccione una carpeta para exportar el Archivo", Nothing)
            End If
        End If

    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    Private Sub DateTimePicker1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker1.ValueChanged
        Fuente()
    End Sub

    ''' <summary>
    ''' Shows whether a time was entered: an unchecked picker is drawn with strikeout. The size is
    ''' TAMANO1 plus 0.25, so a TAMANO1 of 8 gives 8.25 points. A new Font object is created on
    ''' every call.
    ''' </summary>
    Private Sub Fuente()
        If DateTimePicker1.Checked = False Then
            DateTimePicker1.Font = New System.Drawing.Font("Microsoft Sans Serif", CSng(CDbl(TAMANO1) + 0.25), System.Drawing.FontStyle.Strikeout)
        Else
            DateTimePicker1.Font = New System.Drawing.Font("Microsoft Sans Serif", CSng(CDbl(TAMANO1) + 0.25), System.Drawing.FontStyle.Regular)
        End If
    End Sub

    ''' <summary>
    ''' Rejects leaving the time unset. An unchecked picker, or a checked one whose text starts with
    ''' "00", shows a message, restyles the font and takes focus back.
    ''' </summary>
    Private Sub DateTimePicker1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker1.Validated
        If DateTimePicker1.Checked = False Then
            MsgBox("Debe ingresar la hora. Por favor")
            Call Fuente()
            DateTimePicker1.Focus()
        ElseIf DateTimePicker1.Checked = True Then
            If DateTimePicker1.Text.Substring(0, 2) = "00" Then
                MsgBox("Debe ingresar la hora. Por favor")
                Call Fuente()
                DateTimePicker1.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Up returns to the credit date and Down goes on to TextBox3, keeping the picker inside the
    ''' same navigation chain.
    ''' </summary>
    Private Sub DateTimePicker1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DateTimePicker1.KeyDown
        If e.KeyCode = Keys.Up Then
            Fecha3.Focus()
            e.Handled = True
        End If
        If e.KeyCode = Keys.Down Then
            TextBox3.Focus()
            e.Handled = True
        End If
    End Sub

    Private Sub DateTimePicker1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DateTimePicker1.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If key = System.Windows.Forms.Keys.Enter Then
            TextBox3.Focus()
        End If
    End Sub

    Private Sub Fecha3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha3.TextChanged

    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub

    Private Sub TextBox10_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged

    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged

    End Sub

    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        If e.KeyCode = Keys.Up Then
            Fecha1.Focus()
            e.Handled = True
        End If
        If e.KeyCode = Keys.Down Then
            TextBox1.Focus()
            e.Handled = True
        End If
    End Sub

    'agregado el tipo de liquidaciones para el aguinaldo vistosueldo22
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = System.Windows.Forms.Keys.Enter Then
                TextBox1.Focus()
            End If
            If key = 42 Then
                Call Buscar_Tabla("TIPOLIQUIDACION", "DESLIQUIDACION", "CODLIQUIDACION", "NUMLIQUIDACION", "Buscar Tipo de Liquidación", "", "", "", "", "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0.0# Then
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

    ''' <summary>
    ''' Only refreshes the description in Label4 from the typed number. Unlike the bank box, it does
    ''' not force focus back.
    ''' </summary>
    Private Sub TextBox2_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Mensaje(funcion.descripcion_rango(TextBox2, Label4, "NUMLIQUIDACION", "TIPOLIQUIDACION", "DESLIQUIDACION", EmpCodigo))
    End Sub

    Private Sub Fecha1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha1.TextChanged

    End Sub
End Class
