' Windows form that takes a liquidation period, a range of liquidation types, a bank account,
' process and credit dates and a payment time, then shows Crystal payroll reports or writes bank
' payment text files. Every output first runs Validaciones and then ArmarCondicion, and the SQL
' fragment left in condicion goes with the typed values to the informe data methods. The file
' exports also stop for periods recorded as closed in PROCESOCIERRE, and they load the currency
' settings through MonedaPredeterminada. Form-level fields carry state between these steps:
' condicion, canDecimales, codmoneda, the two rate strings, the dtBanco rows and the archivo
' buffer that holds the file text. Window state and gradient colours are read from ElriVo.xml on
' load and written back on closing, and key handlers move focus through the fields in a fixed
' order.
Imports System.Data.OleDb
Imports WinPopup
Imports System.IO
Imports Reportes
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Drawing.Printing
Imports Microsoft.Office.Interop
Public Class RangoPagoSalarioSudameris
    ''' <summary>
    ''' Extra SQL filter built by ArmarCondicion. It starts with "AND" so it can be appended to a
    ''' WHERE clause, and it is empty when neither liquidation-type box has text.
    ''' </summary>
    Dim condicion As String
    ''' <summary>
    ''' Colour names copied from the gradient pickers each time either colour changes.
    ''' </summary>
    Dim Color1 As String
    Dim Color2 As String
    ''' <summary>
    ''' Number of decimals for amounts. DecimalMoneda sets it to 0 or to CANDECIMALESIMPORTE before
    ''' the reports and exports read it.
    ''' </summary>
    Dim canDecimales As Integer
    Dim porcentaje, importe As Decimal
    ''' <summary>
    ''' Read by cmdcontrol_Click, which opens the planilla report only while this is 0.
    ''' </summary>
    Dim tipo As Integer
    ''' <summary>
    ''' Rows for the bank file. GenerarTxtparaSudameris treats the last row as the header record and
    ''' all the others as employee records.
    ''' </summary>
    Dim dtBanco As DataTable
    ''' <summary>
    ''' Off-screen text buffer shared by both file exports. Each export clears it before use, and
    ''' SaveFile with PlainText writes its contents to disk.
    ''' </summary>
    Dim archivo As New RichTextBox
    ''' <summary>
    ''' Form-level counter used by the export loops.
    ''' </summary>
    Dim i As Integer
    ''' <summary>
    ''' Default currency code set by MonedaPredeterminada and used by MonedaCotizacion for the rate
    ''' lookup.
    ''' </summary>
    Dim codmoneda As Long
    ''' <summary>
    ''' Sale rates filled by MonedaCotizacion. Because the fields are strings, they keep the text
    ''' form of the decimal values.
    ''' </summary>
    Dim cotizacion1, cotizacion2 As String

    ''' <summary>
    ''' InitializeComponent must run here, before any handler uses the designer controls.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Repaints with the new colours and keeps their names.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString

    End Sub


    ''' <summary>
    ''' Fills the whole client area with a diagonal gradient from TopLeftColor to BottomRightColor
    ''' instead of the plain background colour.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim brush As System.Drawing.Brush

        ' LinearGradientBrush throws for a rectangle of zero width or height, as when the form is
        ' minimised. The empty Catch skips that paint, and the Finally still frees any brush that
        ' was created.
        Try
            brush = New System.Drawing.Drawing2D.LinearGradientBrush( _
            Me.ClientRectangle, _
            Me.TopLeftColor.Color, _
            Me.BottomRightColor.Color, _
            System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)

            e.Graphics.FillRectangle(brush, Me.ClientRectangle)

        Catch
        Finally
            If Not brush Is Nothing Then brush.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Repaints on every resize so the gradient is rebuilt across the new client rectangle.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Reads ElriVo.xml beside the executable. Under configuration/Usuario, "add" keys equal to
    ''' the form name set the window state ("1" means maximized), and keys with the Color1 or Color2
    ''' suffix set the gradient colours by name. Doc.Load throws if the file is missing.
    ''' </summary>
    Private Sub Configuraciones()
        ' ElriVo.xml is looked for in the folder of the running assembly, not in the current
        ' working directory.
        Dim Actual As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim Path As String = Actual.Location
        Dim InfoArch As System.IO.FileInfo = New System.IO.FileInfo(System.IO.Path.GetDirectoryName(Path) & "\ElriVo.xml")
        Dim Doc As New System.Xml.XmlDocument
        Doc.Load(InfoArch.FullName)
        '''''''''''''''Lee las configuraciones del Formulario
        Dim NodoAux As System.Xml.XmlNode
        ' Item returns Nothing when configuration or Usuario is absent, so both elements must
        ' exist. Each add node needs key and value attributes, because the GetNamedItem results
        ' are read without checks.
        For Each NodoAux In Doc.Item("configuration").Item("Usuario")
            If NodoAux.Name = "add" Then
                ' The three key tests are independent, so a single pass picks up the window state
                ' and both colours whatever order the nodes are in.
                If NodoAux.Attributes.GetNamedItem("key").Value = Me.Name.ToString() Then
                    If NodoAux.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If NodoAux.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    Me.TopLeftColor.Color = ColorDesdeNombre(NodoAux.Attributes.GetNamedItem("value").Value.ToString())
                End If
                If NodoAux.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(NodoAux.Attributes.GetNamedItem("value").Value.ToString())
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Mirrors Configuraciones. It writes the current window state ("1" when maximised, "0"
    ''' otherwise) and both colour names into the existing keys for this form, then saves the file.
    ''' Keys not already present are not added, so a form with no entries in ElriVo.xml keeps no
    ''' settings.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim Actual As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim Path As String = Actual.Location
        Dim InfoArch As System.IO.FileInfo = New System.IO.FileInfo(System.IO.Path.GetDirectoryName(Path) & "\ElriVo.xml")
        Dim Doc As New System.Xml.XmlDocument
        Doc.Load(InfoArch.FullName)
        '''''''''''''''Actualiza las configuraciones del Formulario
        Dim NodoAux As System.Xml.XmlNode

        For Each NodoAux In Doc.Item("configuration").Item("Usuario")
            If NodoAux.Name = "add" Then
                If NodoAux.Attributes.GetNamedItem("key").Value = Me.Name.ToString() Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        NodoAux.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        NodoAux.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If NodoAux.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    NodoAux.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If NodoAux.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    NodoAux.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next

        Doc.Save(InfoArch.FullName)
    End Sub
    ''' <summary>
    ''' Attached to the form's KeyPress in Texto; character 27 is Escape, which closes the form.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 27 Then   'según la tecla presionada
            Me.Close()
        End If

    End Sub
    ''' <summary>
    ''' Returns every criterion to its start state: blank boxes and labels, an empty condition, the
    ''' period set to the current month and the payment time unset.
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
        ' The strings are built as day/month/year, so CDate reads them as intended only under a
        ' day-first culture. In a 30-day month, Fecha1 becomes day 1 and Fecha2 day 30 of the
        ' current month and year.
        Fecha1.Text = CDate("01/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString
        Fecha2.Text = CDate(CStr(System.DateTime.DaysInMonth(Now.Year, Now.Month)) & "/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString
        ' The picker is reset to midnight and unchecked, which DateTimePicker1_Validated treats as
        ' no time given. Fuente then strikes its text out.
        DateTimePicker1.Tag = 0
        DateTimePicker1.Value = "01/01/1900 00:00:00"
        DateTimePicker1.Checked = False
        Fuente()
    End Sub
    ''' <summary>
    ''' Shows the time picker struck out while it is unchecked and in regular style once checked.
    ''' The font size is Principal.TAMANO1 plus a quarter point.
    ''' </summary>
    Private Sub Fuente()
        If DateTimePicker1.Checked = False Then
            DateTimePicker1.Font = New Font("Microsoft Sans Serif", CSng(CDbl(Principal.TAMANO1) + 0.25), FontStyle.Strikeout)
        Else
            DateTimePicker1.Font = New Font("Microsoft Sans Serif", CSng(CDbl(Principal.TAMANO1) + 0.25), FontStyle.Regular)
        End If
    End Sub
    ''' <summary>
    ''' Sets the captions and attaches the Escape handler. Load runs once, so Salir is attached only
    ''' once.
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
        Label18.Text = "Hora"


        cmdlimpiar.Text = "&Limpiar"
        cmdcontrol.Text = "&Planilla"
        cmdbanco.Text = "&Generar Banco Txt"
        Tool1.SetToolTip(Me.cmdlimpiar, "Limpia los criterios del informe")
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub
    ''' <summary>
    ''' Principal.AsignarEventos runs first on the whole form. Then come the default criteria and
    ''' the captions, and last the saved window state and gradient colours from ElriVo.xml.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Principal.AsignarEventos(Me)
        Limpiar()
        Me.Texto()
        Configuraciones()
    End Sub

    ''' <summary>
    ''' Validates, rebuilds condicion from the current range and opens the bank request report.
    ''' ArmarCondicion runs after validation so the filter matches the checked values.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Validaciones() = True Then
            ArmarCondicion()
            InfSolicitud()
        End If
    End Sub

    ''' <summary>
    ''' Same validation and filter steps as the other outputs, then the payroll control report for
    ''' the bank, but only when tipo is 0.
    ''' </summary>
    Private Sub cmdcontrol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdcontrol.Click
        If Validaciones() = True Then
            ArmarCondicion()
            If tipo = 0 Then
                infControlPagoSueldo()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Enter (13) moves to Fecha2. An asterisk (42) shows the date control's own Mensaje through
    ''' Principal.Mensaje.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then
            Fecha2.Focus()   'cambia el foco del control
        End If
        If tecla = 42 Then
            Principal.Mensaje(Fecha1.Mensaje(), Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Enter moves from the period end to the lower liquidation type; an asterisk shows the
    ''' control's message.
    ''' </summary>
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then
            TextBox2.Focus()   'cambia el foco del control
        End If
        If tecla = 42 Then
            Principal.Mensaje(Fecha2.Mensaje(), Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Characters not found in Principal.StringCadena are swallowed by marking the event handled.
    ''' Enter moves to TextBox5. An asterisk opens the TIPOLIQUIDACION lookup; when a row is picked
    ''' (non-zero key), the key goes to Tag, the number to the box and the description to Label7.
    ''' The asterisk itself is never typed.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If InStr(Principal.StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            If tecla = 13 Then
                TextBox5.Focus()

            End If
            If tecla = 42 Then
                MdBuscador.Buscar_Tabla("TIPOLIQUIDACION", "DESLIQUIDACION", "CODLIQUIDACION", "NUMLIQUIDACION", "Buscar Tipo de Liquidación", "", "", "", "", "", "", "", "", "", "", "", "")
                If Not MdBuscador.Campo_clave_tablas = 0 Then
                    TextBox2.Tag = MdBuscador.Campo_clave_tablas
                    TextBox2.Text = MdBuscador.Campo_numero_tablas
                    Label7.Text = MdBuscador.Campo_descripcion_tablas
                End If
                tecla = 0
            End If
        End If
        If tecla = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Same filtering and lookup as TextBox2, for the upper end of the liquidation-type range. The
    ''' choice goes to TextBox5 and Label11, and Enter moves to TextBox1.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If InStr(Principal.StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            If tecla = 13 Then
                TextBox1.Focus()
            End If
            If tecla = 42 Then
                MdBuscador.Buscar_Tabla("TIPOLIQUIDACION", "DESLIQUIDACION", "CODLIQUIDACION", "NUMLIQUIDACION", "Buscar Tipo de Liquidación", "", "", "", "", "", "", "", "", "", "", "", "")
                If Not MdBuscador.Campo_clave_tablas = 0 Then
                    TextBox5.Tag = MdBuscador.Campo_clave_tablas
                    TextBox5.Text = MdBuscador.Campo_numero_tablas
                    Label11.Text = MdBuscador.Campo_descripcion_tablas
                End If
                tecla = 0
            End If
        End If
        If tecla = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Bank box, with the same key filter. An asterisk looks up BANCO and stores the picked key in
    ''' Tag, which the account lookup and the report and export calls read later.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If InStr(Principal.StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            If tecla = 13 Then
                TextBox10.Focus()   'cambia el foco del control
            End If
            If tecla = 42 Then
                MdBuscador.Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Cuenta Bancaria", "", "", "", "", "", "", "", "", "", "", "", "")
                If Not MdBuscador.Campo_clave_tablas = 0 Then
                    TextBox1.Tag = MdBuscador.Campo_clave_tablas
                    TextBox1.Text = MdBuscador.Campo_numero_tablas
                    Label1.Text = MdBuscador.Campo_descripcion_tablas
                End If
                tecla = 0
            End If
        End If
        If tecla = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Account box. The lookup is limited by "CODBANCO = &lt;TextBox1.Tag&gt; AND CODEMPRESA = ",
    ''' so a bank should be chosen first. Val turns an empty Tag into 0, which gives "CODBANCO = 0".
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If InStr(Principal.StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            If tecla = 13 Then
                Fecha4.Focus()
            End If
            If tecla = 42 Then
                MdBuscador.Buscar_Tabla("CUENTABANCARIA", "DESCRIPCION", "CODBANCO", "NUMCUENTA", "Buscar Cuenta Bancaria", "CODBANCO = " & Val(TextBox1.Tag) & " AND CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
                If Not MdBuscador.Campo_clave_tablas = 0 Then
                    TextBox10.Tag = MdBuscador.Campo_clave_tablas
                    TextBox10.Text = MdBuscador.Campo_numero_tablas
                    Label22.Text = MdBuscador.Campo_descripcion_tablas
                End If
                tecla = 0
            End If
        End If
        If tecla = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Enter moves from the process date Fecha4 to the credit date Fecha3.
    ''' </summary>
    Private Sub Fecha4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha4.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then
            Fecha3.Focus()
        End If
        If tecla = 42 Then
            Principal.Mensaje(Fecha4.Mensaje(), Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the time picker's font before focusing it, so its struck-out look matches Checked.
    ''' </summary>
    Private Sub Fecha3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then
            Fuente()
            DateTimePicker1.Focus()
        End If
        If tecla = 42 Then
            Principal.Mensaje(Fecha3.Mensaje(), Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Enter walks the text fields in the order TextBox3, TextBox4, TextBox9, TextBox6, TextBox7,
    ''' TextBox8 and then the planilla button.
    ''' </summary>
    Private Sub Textbox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then
            TextBox4.Focus()
        End If
    End Sub
    Private Sub Textbox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then
            TextBox9.Focus()
        End If
    End Sub

    Private Sub Textbox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then
            TextBox6.Focus()
        End If
    End Sub
    Private Sub Textbox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then
            TextBox7.Focus()
        End If
    End Sub

    Private Sub Textbox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then
            TextBox8.Focus()
        End If
    End Sub

    Private Sub Textbox8_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox8.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then
            cmdcontrol.Focus()
        End If
    End Sub


    ''' <summary>
    ''' Up and Down mirror the Enter order, with two exceptions: Up from Fecha1 goes to Fecha3, and
    ''' Down from TextBox8 wraps to Fecha1. Setting Handled keeps the arrow key from also acting on
    ''' the control.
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
    ''' <summary>
    ''' Down leaves the dates for the time picker and refreshes its font, as Enter does.
    ''' </summary>
    Private Sub Fecha3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha4.Focus()
                e.Handled = True
            Case Keys.Down
                Fuente()
                DateTimePicker1.Focus()
                e.Handled = True
        End Select
    End Sub


    ''' <summary>
    ''' Up from the first concept box goes back to the time picker and refreshes its font first.
    ''' </summary>
    Private Sub Textbox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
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
    ''' Each date control shows its own Mensaje once the user leaves it.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Principal.Mensaje(Fecha1.Mensaje, Nothing)
    End Sub

    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Principal.Mensaje(Fecha2.Mensaje, Nothing)
    End Sub

    ''' <summary>
    ''' descripcion_rango receives the box, its label, the TIPOLIQUIDACION columns and the company
    ''' code. The text it returns is shown through Principal.Mensaje.
    ''' </summary>
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Principal.Mensaje(Principal.funcion.descripcion_rango(TextBox2, Label7, "NUMLIQUIDACION", "TIPOLIQUIDACION", "DESLIQUIDACION", Principal.EmpCodigo), Nothing)
    End Sub

    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        Principal.Mensaje(Principal.funcion.descripcion_rango(TextBox5, Label11, "NUMLIQUIDACION", "TIPOLIQUIDACION", "DESLIQUIDACION", Principal.EmpCodigo), Nothing)
    End Sub

    ''' <summary>
    ''' On leaving the bank box, shows the range message and replaces Tag with the CODBANCO found
    ''' for the typed number. It then requires the NUMBANCO lookup for that number to return "SUDA";
    ''' otherwise it shows a message and moves focus back. Validated cannot cancel the move, so the
    ''' check only prompts the user.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Principal.Mensaje(Principal.funcion.descripcion_rango(TextBox1, Label1, "NUMBANCO", "BANCO", "DESBANCO", Principal.EmpCodigo), Nothing)
        TextBox1.Tag = Principal.funcion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox1.Text, Principal.EmpCodigo)

        If (Principal.funcion.Descripcion_Tabla("NUMBANCO", "BANCO", "NUMBANCO", TextBox1.Text, Principal.EmpCodigo)) <> "SUDA" Then
            Principal.Mensaje("El tipo de Banco elegido no corresponde a esta pantalla. Favor verificar, Sudameris", Nothing)
            TextBox1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The column argument is given as "CODBANCO = &lt;bank tag&gt; AND NUMCUENTA", so the account
    ''' number is matched only within the chosen bank. A result of 0 means the account is not
    ''' registered under that bank.
    ''' </summary>
    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        If Principal.funcion.Validar_Tabla("CODBANCO", "CUENTABANCARIA", "CODBANCO = " & TextBox1.Tag & " AND NUMCUENTA", TextBox10.Text, Principal.EmpCodigo) = 0 Then
            Principal.Mensaje("Este Banco no tiene una cuenta Asignada. Verifique.....", Nothing)
            TextBox1.Focus()
            Exit Sub
        End If
    End Sub

    Private Sub Fecha4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha4.Validated
        Principal.Mensaje(Fecha4.Mensaje, Nothing)
    End Sub

    Private Sub Fecha3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.Validated
        Principal.Mensaje(Fecha3.Mensaje, Nothing)
    End Sub
    ''' <summary>
    ''' Checks the criteria in a fixed order and stops at the first failure; it shows a message,
    ''' focuses that control and returns False. The period dates come first, then the process and
    ''' credit dates, then the liquidation-type range and the payment concept.
    ''' </summary>
    Function Validaciones() As Boolean
        Dim fecha As String

        If Fecha1.FechaCadena = "" Then
            Principal.Mensaje("Ingrese una fecha", Nothing)
            Fecha1.Focus()
            Return False
        End If
        If Fecha2.FechaCadena = "" Then
            Principal.Mensaje("Ingrese una fecha", Nothing)
            Fecha2.Focus()
            Return False
        End If
        fecha = CDate(CStr(System.DateTime.DaysInMonth(CDate(Fecha2.FechaCadena).Year, CDate(Fecha2.FechaCadena).Month)) & "/" & CDate(Fecha2.FechaCadena).Month.ToString & "/" & CDate(Fecha2.FechaCadena).Year.ToString).ToShortDateString
        ' Fecha2 must be the last day of its own month. The day count from DaysInMonth is rebuilt
        ' into a day/month/year string and compared with it, so in a 31-day month day 30 fails and
        ' day 31 passes.
        If Not CDate(Fecha2.Text) = CDate(CDate(CStr(System.DateTime.DaysInMonth(CDate(Fecha2.FechaCadena).Year, CDate(Fecha2.FechaCadena).Month)) & "/" & CDate(Fecha2.FechaCadena).Month.ToString & "/" & CDate(Fecha2.FechaCadena).Year.ToString).ToShortDateString) Then
            Principal.Mensaje("La fecha Hasta debe ser el ultimo dia del mes del Periodo de Liquidación", Nothing)
            Fecha2.Focus()
            Return False
        End If
        If Not Fecha1.FechaCadena = "" Then
            ' The period may not span months. A different month or a different year fails, and
            ' Fecha2 is cleared.
            If Not Fecha1.FechaDate.Month = Fecha2.FechaDate.Month Or Not Fecha1.FechaDate.Year = Fecha2.FechaDate.Year Then
                Principal.Mensaje("La Fecha desde debe ser del mismo mes y del mismo año que la Fecha hasta", Nothing)
                Fecha2.ResetText()
                Fecha2.Focus()
                Return False
            End If
        End If
        ' With both dates in one month, this rejects a Fecha1 later than Fecha2; equal dates pass.
        If Not Fecha2.FechaDate >= Fecha1.FechaDate Then
            Principal.Mensaje("La fecha debe ser mayor", Nothing)
            Fecha2.Focus()
            Return False

        End If
        If Fecha4.FechaCadena = "" Then
            Principal.Mensaje("Ingrese la Fecha de Proceso", Nothing)
            Fecha4.Focus()
            Return False
        End If
        ' The dates must run in order: period start, then process date Fecha4, then credit date
        ' Fecha3. Equal dates are allowed at each step.
        If Not CDate(Fecha4.FechaCadena) >= CDate(Fecha1.FechaCadena) Then

            Principal.Mensaje("La fecha de Proceso debe ser mayor o igual a fecha de Liquidación", Nothing)
            Fecha4.Focus()
            Return False


        End If
        If Fecha3.FechaCadena = "" Then
            Principal.Mensaje("Ingresela fecha de Acreditación", Nothing)
            Fecha3.Focus()
            Return False
        End If
        If Not CDate(Fecha3.FechaCadena) >= CDate(Fecha4.FechaCadena) Then

            Principal.Mensaje("La fecha de Acreditación debe ser mayor o igual a la Fecha de Proceso", Nothing)
            Fecha3.Focus()
            Return False


        End If
        ' The two ends are compared as text, not as numbers, and only when both are filled; one
        ' end on its own is accepted.
        If TextBox2.Text.Length <> 0 And TextBox5.Text.Length <> 0 Then
            If TextBox5.Text < TextBox2.Text Then
                Principal.Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                TextBox5.Focus()
                Return False
            End If

        End If
        ' The payment concept in TextBox4 is the only required free-text field.
        If TextBox4.Text = "" Then
            Principal.Mensaje("Por favor ingrese el Concepto de Pago", Nothing)
            TextBox4.Focus()
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Writes the semicolon-separated bank salary file. A period inside a closed liquidation stops
    ''' the export before any validation. After validation and the folder choice, the currency and
    ''' rates are loaded and the rows are fetched and written. The file is saved as SUELDOS plus the
    ''' header row's REFERENCIA.
    ''' </summary>
    Private Sub GenerarTxtparaSudameris()
        Dim fecha As Date
        Dim path As String
        Dim importe As String
        ' Looks for a PROCESOCIERRE row with TIPOCIERRE 1 whose FECHADESDE to FECHAHASTA span
        ' contains Fecha2. A result above 0 means the period is closed and no file is written.
        If Principal.funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE", " '" & Fecha2.FechaCadena & "' BETWEEN FECHADESDE AND FECHAHASTA AND TIPOCIERRE = 1 AND CODEMPRESA", Principal.EmpCodigo, Principal.EmpCodigo) > 0 Then
            MsgBox("Verifique la Fecha Ingresada, Pertenece a un Liquidacion cerrada." & vbNewLine & " NO es posible Generar el archivo..", MsgBoxStyle.Information)
            Exit Sub
        End If

        If Validaciones() = True Then


            ArmarCondicion()
            fecha = CDate(Fecha2.FechaCadena)
            Dim fid As New FolderBrowserDialog
            fid.Description = "Seleccione una carpeta para exportar el Archivo"
            fid.RootFolder = Environment.SpecialFolder.Desktop
            If fid.ShowDialog() = DialogResult.OK Then
                path = fid.SelectedPath

                fid.Dispose()

                ' Clearing is needed because archivo lives as long as the form and still holds the
                ' text of any earlier export.
                archivo.Clear()
                ' Errors raised while loading the currency are shown and end the export. A missing
                ' default currency only shows a message, and the export goes on with the current
                ' field values.
                Try
                    MonedaPredeterminada()
                Catch ex As Exception
                    Principal.Mensaje(ex.Message, Nothing)
                    Exit Sub
                End Try
                ' The table comes back with the form criteria, the currency fields, the bank key
                ' and the liquidation range with its labels and tags, all passed as they stand.
                dtBanco = informe.InfPagoSalarioSUDAMERIS(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, _
     VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, CStr(HORASLABORALES), HORASLABORALES, CStr(DIASLABORALES), INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox1.Tag, importe, canDecimales, codmoneda, cotizacion1, cotizacion2, UsuCodigo, condicion, 1, DateTimePicker1.Value.ToLongTimeString(), TextBox2.Text, TextBox5.Text, Label7.Text, Label11.Text, TextBox2.Tag, TextBox5.Tag, CODEMPRESABANCO, CODCONTRATOEMPRESA, CODEMPRESABANCOOTROS)


                Dim REFERENCIA As String = ""
                If dtBanco.Rows.Count > 0 Then
                    ' This loop runs once, on the last row, which carries the header record. It is
                    ' written first and supplies REFERENCIA for the file name. With three rows,
                    ' row 2 becomes the header and rows 0 and 1 become the detail lines.
                    For i = dtBanco.Rows.Count - 1 To dtBanco.Rows.Count - 1
                        ' Amounts get a literal ".00" suffix, so IMPORTE has to be a whole number
                        ' in the table. Fields are joined with semicolons, and each line ends with
                        ' CR LF.
                        archivo.AppendText(dtBanco.Rows(i).Item("MARCARH") & ";" & dtBanco.Rows(i).Item("CODIGOCONTRATO") & ";" & dtBanco.Rows(i).Item("EMAIL") & ";" & dtBanco.Rows(i).Item("MONEDA") & ";" & dtBanco.Rows(i).Item("IMPORTE") & ".00" & ";" & dtBanco.Rows(i).Item("CANTIDADDOC") & ";" & dtBanco.Rows(i).Item("FECHAPAGO") & ";" & dtBanco.Rows(i).Item("REFERENCIA") & ";" & dtBanco.Rows(i).Item("TIPOCOBRO") & ";" & dtBanco.Rows(i).Item("DEBITOCREDITO") & ";" & dtBanco.Rows(i).Item("CUENTADEBITO") & ";" & dtBanco.Rows(i).Item("SUCURSALDEBITO") & ";" & dtBanco.Rows(i).Item("MODULODEBITO") & ";" & dtBanco.Rows(i).Item("MONEDADEBITO") & ";" & dtBanco.Rows(i).Item("OPERACIONDEBITO") & ";" & dtBanco.Rows(i).Item("SUBOPERACIONDEBITO") & ";" & dtBanco.Rows(i).Item("TIPOOPERACIONDEBITO") & vbCrLf)
                        REFERENCIA = dtBanco.Rows(i).Item("REFERENCIA")
                    Next i

                    ' Every row except the last becomes an employee line; with a single row this
                    ' loop does not run and the file has only the header. IMPORTEEMPLEADO and
                    ' SUELDOBRUTO both get ".00", and SUELDOBRUTO is followed by a field holding
                    ' "//".
                    For i = 0 To dtBanco.Rows.Count - 2
                        archivo.AppendText(dtBanco.Rows(i).Item("MARCAD") & ";" & dtBanco.Rows(i).Item("CONCEPTO") & ";" & dtBanco.Rows(i).Item("PRIMERAPELLIDO") & ";" & dtBanco.Rows(i).Item("SEGUNDOAPELLIDO") & ";" & dtBanco.Rows(i).Item("PRIMERNOMBRE") & ";" & dtBanco.Rows(i).Item("SEGUNDONOMBRE") & ";" & dtBanco.Rows(i).Item("PAIS") & ";" & dtBanco.Rows(i).Item("TIPODEDOCUMENTO") & ";" & dtBanco.Rows(i).Item("NUMERODOCUMENTO") & ";" & dtBanco.Rows(i).Item("MONEDAEMPRESA") & ";" & dtBanco.Rows(i).Item("IMPORTEEMPLEADO") & ".00" & ";" & dtBanco.Rows(i).Item("FECHAPAGOEM") & ";" & dtBanco.Rows(i).Item("MODALIDADPAGO") & ";" & dtBanco.Rows(i).Item("NUMERODECUENTA") & ";" & dtBanco.Rows(i).Item("SUCURSALEMPLEADO") & ";" & dtBanco.Rows(i).Item("MONEDAEMPLEADO") & ";" & dtBanco.Rows(i).Item("OPERACIONEMPLEADO") & ";" & dtBanco.Rows(i).Item("TIPOOPERACIONEMPLEADO") & ";" & dtBanco.Rows(i).Item("SUBOPERACIONEMPLEADO") & ";" & dtBanco.Rows(i).Item("REFERENCIAEMPRESA") & ";" & dtBanco.Rows(i).Item("TIPODECONTRATO") & ";" & dtBanco.Rows(i).Item("SUELDOBRUTO") & ".00;//" & ";" & dtBanco.Rows(i).Item("FECHAFINCONTRATO") & vbCrLf)
                    Next

                    ' A drive root already ends in a backslash, so one is added only when it is
                    ' missing. For example, "D:\" gives "D:\SUELDOS<ref>.txt" and "D:\pagos" gives
                    ' "D:\pagos\SUELDOS<ref>.txt". SaveFile replaces any file of that name.
                    If path.EndsWith("\") Then
                        archivo.SaveFile(path & "SUELDOS" & REFERENCIA & ".txt", RichTextBoxStreamType.PlainText)
                    Else
                        archivo.SaveFile(path & "\" & "SUELDOS" & REFERENCIA & ".txt", RichTextBoxStreamType.PlainText)
                    End If

                    Principal.Mensaje("Exportación finalizada", Nothing)

                Else
                    MsgBox("No existen datos para generar el archivo", MsgBoxStyle.OkOnly)

                End If
            Else
                Principal.Mensaje("Seleccione una carpeta para exportar el Archivo", Nothing)
            End If

        End If

    End Sub
    ''' <summary>
    ''' The only handler that writes the semicolon bank file.
    ''' </summary>
    Private Sub cmdbanco_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdbanco.Click
        GenerarTxtparaSudameris()
    End Sub
    ''' <summary>
    ''' Builds the payroll control report for the bank. DecimalMoneda sets canDecimales first, and
    ''' the data from informe.InfControlPagoSueldoSUDAMERIS then feed infPlanillaBancoSudameris. The
    ''' report opens maximised in a new VerInformes window with the group tree hidden. Ver and
    ''' reporte are replaced on every call.
    ''' </summary>
    Private Sub infControlPagoSueldo()
        Dim fecha As Date
        Dim importe As String

        fecha = CDate(Fecha2.FechaCadena)
        Ver = New VerInformes
        reporte = New Reportes.infPlanillaBancoSudameris
        DecimalMoneda()
        reporte.SetDataSource(informe.InfControlPagoSueldoSUDAMERIS(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, _
    VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, CStr(HORASLABORALES), HORASLABORALES, CStr(DIASLABORALES), INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, TextBox1.Text, TextBox10.Text, _
    CDec(importe), canDecimales, condicion, 1, TextBox1.Tag, TextBox4.Text, DateTimePicker1.Value.ToLongTimeString(), TextBox2.Text, TextBox5.Text, Label7.Text, Label11.Text, CODEMPRESABANCO, CODCONTRATOEMPRESA, CODEMPRESABANCOOTROS))

        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()

    End Sub
    ''' <summary>
    ''' Same viewer steps as infControlPagoSueldo but with the bank request report. Besides the
    ''' criteria, it passes the concept texts in TextBox3 and TextBox4 and the four boxes TextBox9,
    ''' TextBox6, TextBox7 and TextBox8.
    ''' </summary>
    Private Sub InfSolicitud()
        Dim fecha As Date
        Dim importe As String

        fecha = CDate(Fecha2.FechaCadena)
        Ver = New VerInformes
        reporte = New Reportes.InfSolicitudBanco
        DecimalMoneda()
        reporte.SetDataSource(informe.InfSolicitud(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, _
    VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, CStr(HORASLABORALES), HORASLABORALES, CStr(DIASLABORALES), INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, _
    TextBox3.Text, TextBox4.Text, CDec(importe), canDecimales, condicion, 1, TextBox9.Text, TextBox6.Text, TextBox7.Text, TextBox8.Text, TextBox1.Tag)) ' Agrego los 4 txbox de Concepto. jefe deptopersona, gte adm y referencia

        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()

    End Sub
    ''' <summary>
    ''' Turns the liquidation-type range into a SQL fragment on TL.NUMLIQUIDACION. Values are quoted
    ''' as text with single quotes doubled, so a'b becomes 'a''b'. With "1" and "3" the result is
    ''' "AND TL.NUMLIQUIDACION &gt;= '1' AND TL.NUMLIQUIDACION &lt;= '3' "; with only one end, only
    ''' that comparison is added; with neither, the result is empty.
    ''' </summary>
    Private Sub ArmarCondicion()

        condicion = ""


        If TextBox2.Text.Length <> 0 And TextBox5.Text.Length <> 0 Then
            condicion = condicion & "AND TL.NUMLIQUIDACION >= '" & TextBox2.Text.Replace("'", "''") & "' AND TL.NUMLIQUIDACION <= '" & TextBox5.Text.Replace("'", "''") & "' "
        End If
        If TextBox2.Text.Length <> 0 And TextBox5.Text.Length = 0 Then
            condicion = condicion & "AND TL.NUMLIQUIDACION >= '" & TextBox2.Text.Replace("'", "''") & "'"
        End If
        If TextBox2.Text.Length = 0 And TextBox5.Text.Length <> 0 Then
            condicion = condicion & "AND TL.NUMLIQUIDACION <= '" & TextBox5.Text.Replace("'", "''") & "' "
        End If

    End Sub

    ''' <summary>
    ''' Restores the start state of every criterion through Limpiar.
    ''' </summary>
    Private Sub cmdlimpiar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdlimpiar.Click
        Limpiar()
    End Sub
    ''' <summary>
    ''' Exports the general payroll control report to an Excel file and opens it. It first needs a
    ''' business-day count in DIASHABILESPORMES for Fecha2's month and year, and it stops when that
    ''' count is empty or "0". The filter used is whatever condicion holds from the last
    ''' ArmarCondicion.
    ''' </summary>
    Private Sub ExportarExcelDetalle()
        Dim fecha As Date
        Dim cantdiashabiles As String


        fecha = CDate(Fecha2.FechaCadena)
        cantdiashabiles = Principal.funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Fecha2.FechaCadena & "') AND ANUAL", CStr(fecha.Year), Principal.EmpCodigo)
        If cantdiashabiles = "" Or cantdiashabiles = "0" Then
            Principal.Mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha", Nothing)
            Exit Sub

        Else

            Dim reportec As New Reportes.InfControlPagoSueldo
            reportec.SetDataSource(informe.InfControlPagoSueldo(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, _
           VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, CStr(HORASLABORALES), HORASLABORALES, CStr(DIASLABORALES), INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, TextBox1.Text, TextBox10.Text, _
           CDec(cantdiashabiles), canDecimales, condicion, 1, TextBox1.Tag))

            Dim fid As New FolderBrowserDialog
            fid.ShowNewFolderButton = True
            fid.RootFolder = Environment.SpecialFolder.Desktop
            If fid.ShowDialog() = DialogResult.OK Then
                Dim path As String = fid.SelectedPath
                Dim input As String = InputBox("Ingrese Nombre del Archivo", "Exportar a Excel")
                If input = "" Then
                    ' Default name when the box is left empty: today's date as ddMMyyyy, then the
                    ' month number, then the date again.
                    input = Date.Today.ToString("ddMMyyyy") & Now.Month & Date.Today.ToString("ddMMyyyy")
                End If
                ' ExportToDisk writes the .xls into the chosen folder. The name is joined with
                ' Path.Combine, so a trailing backslash does not matter here.
                reportec.ExportToDisk(CrystalDecisions.[Shared].ExportFormatType.Excel, IO.Path.Combine(path, input & ".xls"))
                Dim process As New System.Diagnostics.Process()
                ' The working directory becomes the drive of the chosen folder: "D:\x" splits at
                ' the colon into "D", which gives "D:". Starting the .xls opens it in whatever
                ' application the system associates with that type. Close frees only this Process
                ' object, not the application it started.
                Dim ruta() As String = path.Split(":")
                process.StartInfo.WorkingDirectory = ruta(0) & ":"
                process.StartInfo.FileName = IO.Path.Combine(path, input & ".xls")
                process.Start()
                process.Close()

            End If
        End If
    End Sub
    ''' <summary>
    ''' Takes the first row returned as the default currency. Any error is passed on to the
    ''' caller.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Dim dt As New DataTable

        Try
            ' The currency list is read from the result table named "Table". The arguments give
            ' the code, number and description columns, the MONEDA table, the company and
            ' PRIORIDAD.
            dt = Principal.funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", Principal.EmpCodigo, "PRIORIDAD").Tables("Table")

            ' codmoneda must be set before MonedaCotizacion, which looks up rates for it, and
            ' DecimalMoneda runs here so canDecimales is ready before the export. When no row
            ' exists, only a message is shown and the currency fields keep their earlier values.
            If dt.Rows.Count <> 0 Then
                codmoneda = dt.Rows(0).Item("CODMONEDA")
                DecimalMoneda()
                MonedaCotizacion()

            Else
                Principal.Mensaje("No existe una moneda predeterminada", Nothing)
            End If
        Catch
            ' Throw without an argument rethrows the original exception with its stack; the export
            ' handlers catch it and show its message.
            Throw
        Finally
        End Try

    End Sub
    ''' <summary>
    ''' Sets canDecimales to 0 when the DECIMALES value stored for currency MONEDA1 is 0, and to
    ''' CANDECIMALESIMPORTE otherwise.
    ''' </summary>
    Private Sub DecimalMoneda()
        If Principal.funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, Principal.EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE

        End If
    End Sub

    ''' <summary>
    ''' Loads the sale rates of codmoneda for Fecha2. The message quotes Fecha1 although the lookup
    ''' uses Fecha2. Errors are passed on and dt is always disposed.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Dim dt As New DataTable

        Try
            ' Rates are looked up for the company, the currency in codmoneda and the period end
            ' date Fecha2.
            dt = Principal.funcion.Moneda_Cotizacion(Principal.EmpCodigo, codmoneda, Fecha2.FechaCadena).Tables("Table")

            If dt.Rows.Count <> 0 Then
                ' Only the first row is used. CDec converts each rate to Decimal, and assigning it
                ' to a String field stores its text in the current culture's format. When no row
                ' exists, only a message appears and the earlier rates stay.
                cotizacion1 = CDec(dt.Rows(0).Item("COTIZACION1VENTA"))
                cotizacion2 = CDec(dt.Rows(0).Item("COTIZACION2VENTA"))

            Else
                Principal.Mensaje("No existe una cotización cargada para la fecha " & Fecha1.Text, Nothing)
            End If
        Catch ex As Exception
            Throw
        Finally
            dt.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Writes Webpago.txt with one comma-separated line per row and every field in double quotes.
    ''' It uses the same closed-period check, validation, folder choice and currency loading as the
    ''' semicolon bank file, but takes its data from informe.InfPagoSalarioWeb.
    ''' </summary>
    Private Sub cmdWeb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdWeb.Click
        Dim fecha As Date
        Dim path As String
        Dim importe As String
        If Principal.funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE", " '" & Fecha2.FechaCadena & "' BETWEEN FECHADESDE AND FECHAHASTA AND TIPOCIERRE = 1 AND CODEMPRESA", Principal.EmpCodigo, Principal.EmpCodigo) > 0 Then
            MsgBox("Verifique la Fecha Ingresada, Pertenece a un Liquidacion cerrada." & vbNewLine & " NO es posible Generar el archivo..", MsgBoxStyle.Information)
            Exit Sub
        End If

        If Validaciones() = True Then
            ArmarCondicion()
            fecha = CDate(Fecha2.FechaCadena)
            Dim fid As New FolderBrowserDialog
            fid.Description = "Seleccione una carpeta para exportar el Archivo"
            fid.RootFolder = Environment.SpecialFolder.Desktop
            If fid.ShowDialog() = DialogResult.OK Then
                path = fid.SelectedPath

                fid.Dispose()

                archivo.Clear()
                Try
                    MonedaPredeterminada()
                Catch ex As Exception
                    Principal.Mensaje(ex.Message, Nothing)
                    Exit Sub
                End Try
                dtBanco = informe.InfPagoSalarioWeb(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, _
    VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, CStr(HORASLABORALES), HORASLABORALES, CStr(DIASLABORALES), INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox1.Tag, importe, canDecimales, codmoneda, cotizacion1, cotizacion2, UsuCodigo, condicion, 1)
                ' With no rows the loop writes nothing, and an empty Webpago.txt is still saved.
                For i = 0 To dtBanco.Rows.Count - 1
                    ' The account field joins SUCURSALDEBE, a literal "23", NROCUENTADEBE and
                    ' SUBCUENTADEBE with no separator. The amount gets ".00", and every line ends
                    ' with a fixed "NO" field. For example, CI 123, branch 1, account 45,
                    ' subaccount 0, concept C and amount 100 give
                    ' "123","123450","C","100.00","NO".
                    archivo.AppendText("""" & dtBanco.Rows(i).Item("CI") & """" & "," & """" & dtBanco.Rows(i).Item("SUCURSALDEBE") & "23" & dtBanco.Rows(i).Item("NROCUENTADEBE") & dtBanco.Rows(i).Item("SUBCUENTADEBE") & """" & "," & """" & dtBanco.Rows(i).Item("CONCEPTO") & """" & "," & """" & dtBanco.Rows(i).Item("MONTO") & ".00" & """" & "," & """" & "NO" & """" & vbCrLf)
                Next

                ' The file name is fixed, so each export replaces any earlier Webpago.txt in the
                ' same folder.
                If path.EndsWith("\") Then
                    archivo.SaveFile(path & "Webpago" & ".txt", RichTextBoxStreamType.PlainText)
                Else
                    archivo.SaveFile(path & "\" & "Webpago" & ".txt", RichTextBoxStreamType.PlainText)
                End If

                Principal.Mensaje("Exportación finalizada", Nothing)
            Else
                Principal.Mensaje("Seleccione una carpeta para exportar el Archivo", Nothing)
            End If
        End If
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    ''' <summary>
    ''' Keeps the strike-out in step with Checked whenever the picker's value changes.
    ''' </summary>
    Private Sub DateTimePicker1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker1.ValueChanged
        Fuente()
    End Sub

    Private Sub Fecha3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.TextChanged

    End Sub

    ''' <summary>
    ''' Up goes back to Fecha3 and Down goes on to TextBox3, which links the time picker into the
    ''' arrow-key order.
    ''' </summary>
    Private Sub DateTimePicker1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DateTimePicker1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha3.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Enter moves from the time picker to the first concept box.
    ''' </summary>
    Private Sub DateTimePicker1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DateTimePicker1.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then
            TextBox3.Focus()
        End If

    End Sub

    ''' <summary>
    ''' A payment time is required. An unchecked picker, or one whose shown text starts with "00"
    ''' (such as 00:30), gets a message and takes focus back. Validated cannot cancel the move, so
    ''' this only prompts the user.
    ''' </summary>
    Private Sub DateTimePicker1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker1.Validated
        If DateTimePicker1.Checked = False Then
            MsgBox("Debe ingresar la hora. Por favor")
            Fuente()
            DateTimePicker1.Focus()
        ElseIf DateTimePicker1.Checked = True Then
            If DateTimePicker1.Text.Substring(0, 2) = "00" Then
                MsgBox("Debe ingresar la hora. Por favor")
                Fuente()
                DateTimePicker1.Focus()
            End If
        End If
    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged

    End Sub

    Private Sub TextBox5_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox5.TextChanged

    End Sub

    Private Sub TextBox10_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged

    End Sub
End Class
