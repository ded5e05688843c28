' A Windows form that collects a movement date, process and credit dates, a liquidation type, a
' bank and bank account, a time and payment texts, and then shows one of two reports or writes one
' of two bank payment text files. Validaciones gates all four actions. The two export buttons
' first call MonedaPredeterminada, which loads the default currency code, its decimals and its
' exchange rates into fields that are then passed to the export query. Query results come from the
' shared informe and funcion objects, and each export is assembled in an off-screen RichTextBox
' before it is saved to a folder the user picks. Window state and the two gradient background
' colours are read from ElriVo.xml on load and written back on close, while the key handlers move
' focus with Enter and the arrow keys and open lookups with the asterisk.
Imports Reportes
Imports System.IO
Imports System.Xml
Imports System.Reflection
Imports System.Drawing.Drawing2D
Imports SentInformesSueldos
Imports ClassLibrary1
Imports System.Data.OleDb
Imports System.Data.SqlClient
Public Class RangoPagoAguinaldoItau
    Inherits System.Windows.Forms.Form
    Private condicion As String
    ''' <summary>
    ''' Holds the colour name last seen by ColorChanged; _Closing reads the pickers directly rather
    ''' than these fields.
    ''' </summary>
    Private Color1 As String
    Private Color2 As String
    ''' <summary>
    ''' Set by DecimalMoneda before every report and export, and passed to the queries as the number
    ''' of decimals to use.
    ''' </summary>
    Dim canDecimales As Integer
    Dim porcentaje As Decimal
    Dim importe As Decimal
    Dim tipo As Integer
    ''' <summary>
    ''' Result of the most recent export query, replaced on each export and read row by row to build
    ''' the text file.
    ''' </summary>
    Dim dtBanco As DataTable
    ''' <summary>
    ''' Never placed on the form; it serves only as a text buffer whose content SaveFile writes out
    ''' as plain text.
    ''' </summary>
    Private archivo As New RichTextBox
    ''' <summary>
    ''' Shared loop counter used by both export loops.
    ''' </summary>
    Dim i As Integer
    ''' <summary>
    ''' Filled from the default currency's first row by MonedaPredeterminada and kept between
    ''' exports until the next successful lookup.
    ''' </summary>
    Dim codmoneda As Long
    ''' <summary>
    ''' Stored as strings because MonedaCotizacion converts the decimal rates to text, which uses
    ''' the current culture's decimal separator.
    ''' </summary>
    Dim cotizacion1 As String
    Dim cotizacion2 As String
    Dim SentInforme2 As SentInformesSueldos.Informes

    ''' <summary>
    ''' InitializeComponent must run before any handler touches the controls; everything else is set
    ''' up later in _Load.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

    ''' <summary>
    ''' Repaints the gradient and keeps the colour names of the last change.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        ' Both names are re-read from the pickers on either event, so Color1 and Color2 stay
        ' paired even when only one picker changed.
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Replaces the default background fill with a diagonal gradient that runs from TopLeftColor at
    ''' the top-left corner to BottomRightColor at the bottom-right, computed over the current
    ''' client area.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim br As Brush = Nothing
        Try
            ' A zero-width or zero-height client area, as when the form is minimized, makes the
            ' brush constructor throw; the empty Catch swallows that and nothing is painted.
            br = New LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(br, Me.ClientRectangle)
        Catch
        Finally
            ' br starts as Nothing, so if the constructor failed there is nothing to dispose;
            ' otherwise the GDI+ brush is released even when FillRectangle throws.
            If Not br Is Nothing Then br.Dispose()
        End Try
    End Sub
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The gradient depends on ClientRectangle, so the whole form is repainted for the new size
        ' rather than only the newly exposed strip.
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Reads ElriVo.xml from the assembly's folder. The file and its configuration/Usuario element
    ''' must exist, or loading fails. An add entry whose key is the form name sets the window state
    ''' ("1" means maximized). Keys made of the form name plus Color1 or Color2 set the two gradient
    ''' colours by colour name.
    ''' </summary>
    Private Sub Configuraciones()

        Dim root As String
        Dim archivoXml As FileInfo
        Dim fileDoc As XmlDocument
        Dim unNodo As XmlNode

        Dim myAss As Assembly

        ' The file is looked up next to the running assembly, not in the current working
        ' directory.
        myAss = System.Reflection.Assembly.GetExecutingAssembly
        root = myAss.Location
        root = Path.GetDirectoryName(root)

        archivoXml = New FileInfo(root & "\ElriVo.xml")

        fileDoc = New XmlDocument()
        ' With no resolver, external references such as a DTD are not fetched while the document
        ' loads.
        fileDoc.XmlResolver = Nothing
        fileDoc.Load(archivoXml.FullName)

        ' The indexer returns the first child element with that name; if either element is absent
        ' it yields Nothing and the For Each throws.
        For Each unNodo In fileDoc("configuration")("Usuario")
            If unNodo.Name = "add" Then
                ' Every add element needs a key attribute, since GetNamedItem returns Nothing for
                ' a missing one and reading Value then throws.
                If unNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If unNodo.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If

                End If
                ' The three checks are independent; for a form named Abc the keys are "Abc",
                ' "AbcColor1" and "AbcColor2", so one entry can match at most one of them.
                If unNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    TopLeftColor.Color = ColorDesdeNombre(unNodo.Attributes.GetNamedItem("value").Value.ToString)

                End If
                If unNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(unNodo.Attributes.GetNamedItem("value").Value.ToString)

                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Rewrites ElriVo.xml on every close. Only add entries that already exist are updated, and
    ''' none are created. A maximized window is saved as "1"; every other state, minimized included,
    ''' is saved as "0".
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim root As String
        Dim archivoXml As FileInfo
        Dim fileDoc As XmlDocument
        Dim unNodo As XmlNode

        Dim myAss As Assembly

        myAss = System.Reflection.Assembly.GetExecutingAssembly
        root = myAss.Location
        root = Path.GetDirectoryName(root)

        archivoXml = New FileInfo(root & "\ElriVo.xml")

        fileDoc = New XmlDocument()
        fileDoc.XmlResolver = Nothing
        fileDoc.Load(archivoXml.FullName)

        ' The lookup follows the same rules as Configuraciones, so an entry absent from the file
        ' is simply not saved.
        For Each unNodo In fileDoc("configuration")("Usuario")
            If unNodo.Name = "add" Then
                If unNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        unNodo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        unNodo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If unNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' The colours that the pickers show now are written.
                    unNodo.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString

                End If
                If unNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    unNodo.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString

                End If
            End If
        Next

        ' The whole document is written back to the same path on every close, even when no value
        ' changed.
        fileDoc.Save(archivoXml.FullName)
    End Sub
    ''' <summary>
    ''' Attached in Texto rather than through Handles; the character code of Escape is 27, the same
    ''' value as Keys.Escape, so the comparison works on KeyChar.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim key As Short = Asc(e.KeyChar)
        If key = System.Windows.Forms.Keys.Escape Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Clears every input and label and returns the time picker to its unset state.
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

        ' The unchecked picker set to midnight is the state that DateTimePicker1_Validated
        ' refuses, so the user has to check it and pick an hour.
        DateTimePicker1.Tag = 0
        ' The string is converted at run time with the current culture; day and month are both 01,
        ' so either date order reads the same.
        DateTimePicker1.Value = "01/01/1900 00:00:00"
        DateTimePicker1.Checked = False
        Fuente()
    End Sub
    ''' <summary>
    ''' Besides setting captions and tooltips, this is the only place Salir is attached, so it must
    ''' run once per form instance or the handler would be attached twice.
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

        Tool1.SetToolTip(cmdGenerar, "Inicia la Generación del Movimiento")
        Tool1.SetToolTip(cmdlimpiar, "Limpia los criterios del informe")

        AddHandler KeyPress, AddressOf Salir

    End Sub
    ''' <summary>
    ''' Limpiar and Texto run before Configuraciones, so if ElriVo.xml is missing and
    ''' Configuraciones throws, the fields are already reset and labelled.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Texto()

        Configuraciones()
    End Sub
    ''' <summary>
    ''' Builds the request report only when every check in Validaciones passes.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
        If Validaciones() = True Then
            InfSolicitud()
        End If
    End Sub
    ''' <summary>
    ''' Builds the payroll control report under the same checks.
    ''' </summary>
    Private Sub cmdcontrol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdcontrol.Click
        If Validaciones() = True Then
            infControlPagoSueldoITAU()
        End If
    End Sub
    ''' <summary>
    ''' Enter moves to TextBox2 and the asterisk (code 42) shows the control's own message; other
    ''' keys reach the control unfiltered.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim key As Short = Asc(e.KeyChar)

        If key = Keys.Enter Then
            TextBox2.Focus()
        End If
        If key = 42 Then
            Mensaje(Fecha1.Mensaje)
        End If
    End Sub
    ''' <summary>
    ''' Characters absent from StringCadena are swallowed through key = 0; Enter and the asterisk
    ''' only act if StringCadena contains them, because they are tested in the Else branch.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = Keys.Enter Then
                TextBox10.Focus()
            End If
            If key = 42 Then
                ' Buscar_Tabla reports the choice through the shared Campo_* values; a key of 0
                ' means nothing was chosen, and the box then keeps its current content.
                Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Cuenta Bancaria")
                If Not Campo_clave_tablas = 0 Then
                    ' Tag keeps the bank key that the account lookup and the export query use,
                    ' while Text shows the bank number.
                    TextBox1.Tag = Campo_clave_tablas
                    TextBox1.Text = Campo_numero_tablas
                    Label1.Text = Campo_descripcion_tablas
                End If

                ' Setting key to 0 makes the asterisk itself not be typed into the box.
                key = 0
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else

            If key = Keys.Enter Then
                Fecha4.Focus()
            End If
            If key = 42 Then
                ' The list is limited to the accounts of the bank whose key is in TextBox1.Tag, so
                ' the bank has to be chosen first.
                Buscar_Tabla("CUENTABANCARIA", "DESCRIPCION", "CODBANCO", "NUMCUENTA", "Buscar Cuenta Bancaria", "CODBANCO = " & Val(TextBox1.Tag) & " AND CODEMPRESA = ")
                If Not Campo_clave_tablas = 0 Then
                    ' As with the bank, Tag holds the key and Text holds the account number.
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

        If key = Keys.Enter Then
            Fecha3.Focus()
        End If
        If key = 42 Then
            Mensaje(Fecha4.Mensaje)
        End If
    End Sub
    Private Sub Fecha3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim key As Short = Asc(e.KeyChar)

        If key = Keys.Enter Then
            ' Fuente is applied before focus moves so the picker's font reflects whether a time is
            ' set when it is reached.
            Fuente()
            DateTimePicker1.Focus()
        End If
        If key = 42 Then
            Mensaje(Fecha3.Mensaje)
        End If
    End Sub
    ''' <summary>
    ''' Enter walks TextBox3 to TextBox8 in order and then on to cmdGenerar; these boxes accept
    ''' every character.
    ''' </summary>
    Private Sub Textbox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim key As Short = Asc(e.KeyChar)

        If key = Keys.Enter Then
            TextBox4.Focus()
        End If
    End Sub
    Private Sub Textbox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim key As Short = Asc(e.KeyChar)

        If key = Keys.Enter Then
            TextBox5.Focus()
        End If
    End Sub
    Private Sub Textbox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim key As Short = Asc(e.KeyChar)

        If key = Keys.Enter Then
            TextBox6.Focus()
        End If
    End Sub
    Private Sub Textbox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim key As Short = Asc(e.KeyChar)

        If key = Keys.Enter Then
            TextBox7.Focus()
        End If
    End Sub
    Private Sub Textbox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress
        Dim key As Short = Asc(e.KeyChar)

        If key = Keys.Enter Then
            TextBox8.Focus()
        End If
    End Sub
    Private Sub Textbox8_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox8.KeyPress
        Dim key As Short = Asc(e.KeyChar)

        If key = Keys.Enter Then
            cmdGenerar.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Down moves through Fecha1, TextBox2, TextBox1, TextBox10, Fecha4, Fecha3, DateTimePicker1,
    ''' TextBox3 to TextBox8 and back to Fecha1; Up reverses that order, except that Up from Fecha1
    ''' goes to Fecha3.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha3.Focus()
                ' Marking the key handled keeps the control from acting on the arrow as well.
                e.Handled = True
            Case Keys.Down
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Texbox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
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
                ' Fuente runs before focus enters the picker, matching the Enter path in
                ' Fecha3_KeyPress.
                Fuente()
                DateTimePicker1.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Textbox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                ' Up from TextBox3 goes back to the time picker after refreshing its font.
                Fuente()
                DateTimePicker1.Focus()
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
    ''' The control's own message is shown first; an empty date then adds a second prompt and
    ''' returns focus to the field.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje)
        If Fecha1.FechaCadena = "" Then
            Mensaje("Por favor ingrese la Fecha del Movimento para continuar")
            Fecha1.Focus()
        End If
    End Sub
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        ' descripcion_rango returns the message text passed to Mensaje, and Validar_Tabla then
        ' turns the typed bank number into its key, so a number typed by hand also fills Tag for
        ' TextBox10 and the export.
        Mensaje(funcion.descripcion_rango(TextBox1, Label1, "NUMBANCO", "BANCO", "DESBANCO", EmpCodigo))
        TextBox1.Tag = funcion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo)
    End Sub
    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated

        ' The bank key is folded into the column argument, so with a Tag of 5 it reads "CODBANCO =
        ' 5 AND NUMCUENTA"; a result of 0 means the account number is not found for that bank, and
        ' focus returns to the bank field.
        If funcion.Validar_Tabla("CODBANCO", "CUENTABANCARIA", "CODBANCO = " & TextBox1.Tag & " AND NUMCUENTA", TextBox10.Text, EmpCodigo) = 0 Then
            Mensaje("Este Banco no tiene una cuenta Asignada. Verifique.....")
            TextBox1.Focus()
        End If
    End Sub
    Private Sub Fecha4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha4.Validated
        Mensaje(Fecha4.Mensaje)
    End Sub
    Private Sub Fecha3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.Validated
        Mensaje(Fecha3.Mensaje)
    End Sub
    ''' <summary>
    ''' Checks run in order and stop at the first failure, which shows a message, focuses the field
    ''' and returns False. The dates must satisfy Fecha1 ≤ Fecha4 ≤ Fecha3, equal dates passing:
    ''' with Fecha1 15/12, Fecha4 14/12 and Fecha3 20/12 it stops at the process-date comparison.
    ''' Bank, account, time and liquidation type are not checked here.
    ''' </summary>
    Function Validaciones() As Boolean
        If Fecha1.FechaCadena = "" Then
            Mensaje("Ingrese una fecha")
            Fecha1.Focus()
            Return False
        ElseIf Fecha4.FechaCadena = "" Then
            Mensaje("Ingrese la Fecha de Proceso")
            Fecha4.Focus()
            Return False
        ElseIf CDate(Fecha4.FechaCadena) < CDate(Fecha1.FechaCadena) Then
            Mensaje("La fecha de Proceso debe ser mayor o igual a fecha de Liquidación")
            Fecha4.Focus()
            Return False
        ElseIf Fecha3.FechaCadena = "" Then
            Mensaje("Ingresela fecha de Acreditación")
            Fecha3.Focus()
            Return False

        ElseIf CDate(Fecha3.FechaCadena) < CDate(Fecha4.FechaCadena) Then
            Mensaje("La fecha de Acreditación debe ser mayor o igual a la Fecha de Proceso")
            Fecha3.Focus()
            Return False
        ElseIf TextBox4.Text = "" Then
            Mensaje("Por favor ingrese el Concepto de Pago")
            TextBox4.Focus()
            Return False
        Else
            Return True
        End If

    End Function
    ''' <summary>
    ''' The lookup is made for MONEDA1, not for codmoneda; a result of 0 gives no decimals, and any
    ''' other result uses CANDECIMALESIMPORTE rather than the value returned, so a lookup of 2 still
    ''' yields CANDECIMALESIMPORTE.
    ''' </summary>
    Private Sub DecimalMoneda()
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub
    ''' <summary>
    ''' After validation and a folder choice it loads the default currency, runs the bank query and
    ''' writes one line per row to TRANSFER.txt in the chosen folder.
    ''' </summary>
    Private Sub cmdbanco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdbanco.Click
        If Validaciones() = True Then
            ' Dia is not assigned before the query, so it is passed as 0.
            Dim Dia As Integer

            Dim Selector As New FolderBrowserDialog()
            Dim CarpetaElegida As String
            Selector.Description = "Seleccione una carpeta para exportar el Archivo"
            ' With the desktop as root, the dialog only browses folders beneath the desktop tree.
            Selector.RootFolder = Environment.SpecialFolder.Desktop

            If Selector.ShowDialog = Windows.Forms.DialogResult.OK Then
                CarpetaElegida = Selector.SelectedPath()
                Selector.Dispose()
                ' Clearing first keeps lines from an earlier export out of this file.
                archivo.Clear()
                ' This must run before the query, because it sets codmoneda, canDecimales,
                ' cotizacion1 and cotizacion2, which are passed to it. If there is no default
                ' currency, those fields keep their earlier values and the export still goes
                ' ahead. If the lookup throws, the export stops.
                Try
                    MonedaPredeterminada()
                Catch ex As Exception
                    Exit Sub
                End Try

                ' Fecha1 is passed as both the first and the second date; TextBox1.Tag carries the
                ' bank key, TextBox2.Tag the liquidation key, and the time goes as
                ' ToLongTimeString text in the current culture's format.
                dtBanco = informe.InfPagoAguiITAU123(Fecha1.FechaCadena, Fecha1.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, _
                                                       AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, _
                                                      VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, _
                                                       DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, _
                                                      TextBox1.Text, TextBox10.Text, TextBox1.Tag, canDecimales, UsuCodigo, codmoneda, cotizacion1, cotizacion2, Dia, DateTimePicker1.Value.ToLongTimeString, TextBox2.Text, Label4.Text, TextBox2.Tag, CODEMPRESABANCO, CODCONTRATOEMPRESA, CODEMPRESABANCOOTROS)

                ' This loop covers rows 0 to Count - 2, and the loop below writes the last one, so
                ' every row is written once and in order: with 3 rows, rows 0 and 1 are written
                ' here and row 2 below. The 22 columns are joined with no separator, each line
                ' ending in a newline.
                For i = 0 To dtBanco.Rows.Count - 2
                    archivo.AppendText(dtBanco.Rows(i)("ITIREG") & dtBanco.Rows(i)("ITITRA") & dtBanco.Rows(i)("ICDSRV") & _
                                       dtBanco.Rows(i)("ICTDEB") & dtBanco.Rows(i)("IBCOCR") & dtBanco.Rows(i)("ICTCRE") & _
                                       dtBanco.Rows(i)("ITCRDB") & dtBanco.Rows(i)("IORDEN") & dtBanco.Rows(i)("IMONED") & _
                                       dtBanco.Rows(i)("IMTOTR") & dtBanco.Rows(i)("IMTOT2") & dtBanco.Rows(i)("INRODO") & _
                                       dtBanco.Rows(i)("ITIFAC") & dtBanco.Rows(i)("INRFAC") & dtBanco.Rows(i)("INRCUO") & _
                                       dtBanco.Rows(i)("IFCHCR") & dtBanco.Rows(i)("IFCHC2") & dtBanco.Rows(i)("ICEPTO") & _
                                       dtBanco.Rows(i)("INRREF") & dtBanco.Rows(i)("IFECCA") & dtBanco.Rows(i)("IHORCA") & _
                                       dtBanco.Rows(i)("IUSUCA") & vbNewLine)
                Next
                ' j and finals are both the last row index, so this loop runs exactly once when
                ' there is at least one row, and not at all when there are none.
                Dim j As Integer = Math.Max(dtBanco.Rows.Count - 1, 0)
                Dim finals As Integer = dtBanco.Rows.Count() - 1
                For i = j To finals Step 1
                    archivo.AppendText(dtBanco.Rows(i)("ITIREG") & dtBanco.Rows(i)("ITITRA") & dtBanco.Rows(i)("ICDSRV") & _
                                       dtBanco.Rows(i)("ICTDEB") & dtBanco.Rows(i)("IBCOCR") & dtBanco.Rows(i)("ICTCRE") & _
                                       dtBanco.Rows(i)("ITCRDB") & dtBanco.Rows(i)("IORDEN") & dtBanco.Rows(i)("IMONED") & _
                                       dtBanco.Rows(i)("IMTOTR") & dtBanco.Rows(i)("IMTOT2") & dtBanco.Rows(i)("INRODO") & _
                                       dtBanco.Rows(i)("ITIFAC") & dtBanco.Rows(i)("INRFAC") & dtBanco.Rows(i)("INRCUO") & _
                                       dtBanco.Rows(i)("IFCHCR") & dtBanco.Rows(i)("IFCHC2") & dtBanco.Rows(i)("ICEPTO") & _
                                       dtBanco.Rows(i)("INRREF") & dtBanco.Rows(i)("IFECCA") & dtBanco.Rows(i)("IHORCA") & _
                                       dtBanco.Rows(i)("IUSUCA") & vbNewLine)
                Next

                ' Avoids a doubled backslash: a chosen root such as C:\ already ends with one and
                ' gives C:\TRANSFER.txt, while C:\Datos gives C:\Datos\TRANSFER.txt.
                If CarpetaElegida.EndsWith("\") Then
                    archivo.SaveFile(CarpetaElegida & ("TRANSFER.txt"), RichTextBoxStreamType.PlainText)
                Else
                    archivo.SaveFile(CarpetaElegida & "\TRANSFER.txt", RichTextBoxStreamType.PlainText)
                End If
                Mensaje("Exportación finalizada")
            Else
                Mensaje("Seleccione una carpeta para exportar el Archivo")
            End If
        End If
    End Sub
    ''' <summary>
    ''' A new viewer and report are created on every call and shown without blocking, so several
    ''' reports can stay open; DecimalMoneda must run first because canDecimales is passed to the
    ''' query.
    ''' </summary>
    Private Sub infControlPagoSueldoITAU()
        Dim valor As String = "0"
        Dim fechaPago As Date = Fecha1.FechaCadena
        Ver = New VerInformes
        reporte = New Reportes.RangoPlanillaAguinaldoItau
        DecimalMoneda()
        Dim canCoeficiente As Integer = 0
        ' valor and canCoeficiente are both passed as 0, and TextBox4 supplies the payment
        ' concept.
        reporte.SetDataSource(informe.InfControlPagoAguinaldoTorvelixItau(Fecha1.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, TextBox1.Text, TextBox10.Text, CDec(valor), canDecimales, canCoeficiente, TextBox4.Text, DateTimePicker1.Value.ToLongTimeString, TextBox2.Text, Label4.Text, CODEMPRESABANCO, CODCONTRATOEMPRESA, CODEMPRESABANCOOTROS))

        ' Hides the group tree so the report uses the full width of the maximized viewer.
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()


    End Sub
    ''' <summary>
    ''' Builds the request report, passing the six free-text fields TextBox3 to TextBox8 and a fixed
    ''' CenCodigo of 0; DecimalMoneda again runs before the query.
    ''' </summary>
    Private Sub InfSolicitud()


        Ver = New VerInformes
        reporte = New Reportes.InfSolicitudBanco
        DecimalMoneda()
        Dim CenCodigo As Integer = 0
        reporte.SetDataSource(informe.InfSolicitudAguinaldo(Fecha1.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox3.Text, TextBox4.Text, canDecimales, CenCodigo, TextBox5.Text, TextBox6.Text, TextBox7.Text, TextBox8.Text))

        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()

    End Sub

    Private Sub cmdlimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdlimpiar.Click
        Limpiar()
    End Sub

    ''' <summary>
    ''' Takes CODMONEDA from the first row of the default-currency lookup, then sets the decimals
    ''' and the exchange rates. An empty result only shows a message, without throwing. Any
    ''' exception shows its message and is rethrown, and the export buttons catch it and stop, so
    ''' the user sees one message.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Try
            Dim Tabla As New DataTable
            Tabla = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
            If Tabla.Rows.Count <> 0 Then
                Me.codmoneda = Tabla.Rows(0)("CODMONEDA")
                DecimalMoneda()
                ' MonedaCotizacion reads the codmoneda just stored, so it has to come after that
                ' assignment.
                MonedaCotizacion()
            Else
                Mensaje("No existe una moneda predeterminada")
            End If
        Catch ex As Exception
            Mensaje(ex.Message)
            Throw
        Finally

        End Try

    End Sub
    ''' <summary>
    ''' Reads the rates of codmoneda for the date in Fecha1 and keeps the two sale rates from the
    ''' first row; a rate of 7350.5 is stored as text using the current culture's decimal separator.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Dim dtcotizacion As New DataTable
        Try

            dtcotizacion = funcion.Moneda_Cotizacion(EmpCodigo, Me.codmoneda, Me.Fecha1.FechaCadena).Tables("Table")
            If dtcotizacion.Rows.Count <> 0 Then
                Me.cotizacion1 = (CDec(dtcotizacion.Rows(0)("COTIZACION1VENTA")))
                Me.cotizacion2 = (CDec(dtcotizacion.Rows(0)("COTIZACION2VENTA")))

            Else
                ' With no rate for that date only a message appears; the two rate fields keep
                ' their previous values and the export continues.
                Mensaje("No existe una cotización cargada para la fecha " & Me.Fecha1.Text)
            End If

        Catch ex As Exception
            ' A bare Throw keeps the original stack, and MonedaPredeterminada's handler is what
            ' shows the message.
            Throw
        Finally
            ' The table is disposed whether or not the lookup succeeded.
            dtcotizacion.Dispose()
        End Try
    End Sub


    ''' <summary>
    ''' Same sequence as cmdbanco_Click, but it uses a different query and writes quoted,
    ''' comma-separated lines to Webpago.txt.
    ''' </summary>
    Private Sub cmdWeb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdWeb.Click
        If Validaciones() = True Then
            Dim dia As Integer
            Dim Selector As New FolderBrowserDialog()
            Dim CarpetaElegida As String
            Selector.Description = "Seleccione una carpeta para exportar el Archivo"
            Selector.RootFolder = Environment.SpecialFolder.Desktop

            If Selector.ShowDialog = Windows.Forms.DialogResult.OK Then
                CarpetaElegida = Selector.SelectedPath()
                Selector.Dispose()
                archivo.Clear()
                Try
                    MonedaPredeterminada()
                Catch ex As Exception
                    Exit Sub
                End Try

                dtBanco = informe.InfPagoAguinaldoTorvelixWeb(Fecha1.FechaCadena, Fecha1.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, _
                                                      AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, _
                                                      VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, _
                                                      DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, _
                                                      TextBox1.Text, TextBox10.Text, TextBox1.Tag, canDecimales, UsuCodigo, codmoneda, cotizacion1, cotizacion2, dia)
                ' One pass covers every row; with no rows the saved file is empty.
                For i = 0 To dtBanco.Rows.Count - 1
                    ' Each line holds five quoted fields: CI, the debit account made of
                    ' SUCURSALDEBE, a fixed "23", NROCUENTADEBE and SUBCUENTADEBE run together,
                    ' CONCEPTO, MONTO followed by ".00", and the literal SI; a MONTO of 250000 is
                    ' written as "250000.00".
                    archivo.AppendText(""""c & dtBanco.Rows(i)("CI") & """"c & "," & """"c & dtBanco.Rows(i)("SUCURSALDEBE") & "23" & dtBanco.Rows(i)("NROCUENTADEBE") & dtBanco.Rows(i)("SUBCUENTADEBE") & """"c & "," & """"c & dtBanco.Rows(i)("CONCEPTO") & """"c & "," & """"c & dtBanco.Rows(i)("MONTO") & ".00" & """"c & "," & """"c & "SI" & """"c & vbNewLine)
                Next

                If CarpetaElegida.EndsWith("\") Then
                    archivo.SaveFile(CarpetaElegida & ("Webpago.txt"), RichTextBoxStreamType.PlainText)
                Else
                    archivo.SaveFile(CarpetaElegida & "\Webpago.txt", RichTextBoxStreamType.PlainText)
                End If
                Mensaje("Exportación finalizada")
            Else
                Mensaje("Seleccione una carpeta para exportar el Archivo")
            End If
        End If

    End Sub
    Private Sub TextBox1_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    ''' <summary>
    ''' Keeps the picker's font in step with its checked state whenever the value changes.
    ''' </summary>
    Private Sub DateTimePicker1_ValueChanged(sender As System.Object, e As System.EventArgs) Handles DateTimePicker1.ValueChanged
        Fuente()
    End Sub
    ''' <summary>
    ''' Strikeout marks an unchecked, unset time; the size is TAMANO1 + 0.25 converted to Single, so
    ''' a TAMANO1 of 8 gives 8.25, and a new Font is created on each call.
    ''' </summary>
    Private Sub Fuente()
        If Not DateTimePicker1.Checked Then
            DateTimePicker1.Font = New Font("Microsoft Sans Serif", CSng(TAMANO1 + 0.25), FontStyle.Strikeout)
        Else
            DateTimePicker1.Font = New Font("Microsoft Sans Serif", CSng(TAMANO1 + 0.25), FontStyle.Regular)
        End If
    End Sub
    ''' <summary>
    ''' An unchecked picker is refused with a prompt, its font is refreshed and focus is kept on it.
    ''' </summary>
    Private Sub DateTimePicker1_Validated(sender As System.Object, e As System.EventArgs) Handles DateTimePicker1.Validated
        If Not DateTimePicker1.Checked Then


            MsgBox("Debe ingresar la hora. Por favor")
            Fuente()
            DateTimePicker1.Focus()
        ElseIf DateTimePicker1.Checked Then
            ' A checked picker whose displayed text starts with "00" is also refused, for example
            ' a time of 00:15 when the format begins with a two-digit 24-hour hour.
            If DateTimePicker1.Text.Substring(0, 2) = "00" Then
                MsgBox("Debe ingresar la hora. Por favor")
                Fuente()
                DateTimePicker1.Focus()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Fits the picker into the arrow-key order between Fecha3 and TextBox3.
    ''' </summary>
    Private Sub DateTimePicker1_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles DateTimePicker1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha3.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub DateTimePicker1_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DateTimePicker1.KeyPress
        Dim key As Short = Asc(e.KeyChar)

        ' Enter moves on to TextBox3.
        If key = Keys.Enter Then
            TextBox3.Focus()
        End If
    End Sub
    Private Sub Fecha3_TextChanged(sender As System.Object, e As System.EventArgs) Handles Fecha3.TextChanged

    End Sub

    Private Sub TextBox3_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub

    Private Sub TextBox10_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox10.TextChanged

    End Sub

    Private Sub TextBox2_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox2.TextChanged

    End Sub

    ''' <summary>
    ''' Up from TextBox2 goes to Fecha1 and Down goes to TextBox1.
    ''' </summary>
    Private Sub TextBox2_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Same filtering and asterisk lookup as TextBox1, here against liquidation types; the key
    ''' stored in Tag is what the bank export receives.
    ''' </summary>
    Private Sub TextBox2_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = Keys.Enter Then
                TextBox1.Focus()
            End If
            If key = 42 Then
                Buscar_Tabla("TIPOLIQUIDACION", "DESLIQUIDACION", "CODLIQUIDACION", "NUMLIQUIDACION", "Buscar Tipo de Liquidación")
                If Not Campo_clave_tablas = 0 Then
                    TextBox2.Tag = Campo_clave_tablas
                    TextBox2.Text = Campo_numero_tablas
                    Label4.Text = Campo_descripcion_tablas

                End If
                key = 0
            End If
        End If
        ' Swallows filtered characters and the asterisk alike.
        If key = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox2_Validated(sender As System.Object, e As System.EventArgs) Handles TextBox2.Validated
        ' Only the description is refreshed here; unlike TextBox1, Tag is not recomputed, so
        ' TextBox2.Tag changes only through the asterisk lookup.
        Mensaje(funcion.descripcion_rango(TextBox2, Label4, "NUMLIQUIDACION", "TIPOLIQUIDACION", "DESLIQUIDACION", EmpCodigo))
    End Sub

    Private Sub Fecha1_TextChanged(sender As Object, e As EventArgs) Handles Fecha1.TextChanged

    End Sub
End Class
