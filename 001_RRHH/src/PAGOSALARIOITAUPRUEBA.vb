' A payroll form collects a pay period, a bank, a bank account, a process date, a credit date and
' optional employee and settlement-type ranges, then writes the bank transfer file TRANSFER.txt.
' On load it wires events, fills the period with the current month, sets captions and restores the
' window state and gradient colours from ElriVo.xml; closing writes those settings back.
' Validaciones gates both the control-listing button and the export. The export builds the filter
' in condicion, loads currency decimals and rates into fields, fetches rows from informe and
' writes each row as one CRLF-ended line into the hidden RichTextBox archivo, which is then saved
' as plain text. Key handlers move focus between the fields and open lookups with the asterisk
' key.
Option Strict Off
Option Explicit On

Imports TDC.SqlClient
Imports System.IO
Imports RRHH.Reportes
Public Class PAGOSALARIOITAUPRUEBA
    ''' <summary>
    ''' SQL filter fragment built by ArmarCondicion. Each clause starts with "AND ", and the
    ''' fragment is empty when no range box is filled. It is passed as is to the report query.
    ''' </summary>
    Dim condicion As String
    Dim Color1 As String
    Dim Color2 As String
    ''' <summary>
    ''' Set by DecimalMoneda to 0 or CANDECIMALESIMPORTE and passed to the report query.
    ''' </summary>
    Dim canDecimales As Integer
    Dim porcentaje As Decimal
    Dim importe As Decimal
    ''' <summary>
    ''' Chosen by right-clicking cmdcontrol. 0 (the default) runs the listing and 1 is set for the
    ''' Excel answer. The value stays for later clicks until changed.
    ''' </summary>
    Dim tipo As Integer
    ''' <summary>
    ''' Rows returned by the report query. Each row becomes one line of TRANSFER.txt.
    ''' </summary>
    Dim dtBanco As DataTable
    ''' <summary>
    ''' Off-screen RichTextBox used only as a text buffer. GenerarTxtItau clears it before each
    ''' export, so lines from an earlier export never carry over.
    ''' </summary>
    Dim archivo As New RichTextBox
    ''' <summary>
    ''' Class-level loop counter, shared by both loops in GenerarTxtItau.
    ''' </summary>
    Dim i As Integer
    ''' <summary>
    ''' Internal code of the default currency, set by MonedaPredeterminada and read by
    ''' MonedaCotizacion.
    ''' </summary>
    Dim codmoneda As Long
    ''' <summary>
    ''' Sale rates stored as text through CStr(CDec(...)), so their format follows the current
    ''' culture. When no rate is found they keep the value from the previous lookup.
    ''' </summary>
    Dim cotizacion1 As String
    Dim cotizacion2 As String

    ''' <summary>
    ''' Only the designer's initialisation runs here. Field setup, captions and saved settings are
    ''' applied in _Load.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

    End Sub

#Region "Procedimientos"

    Private SentGenerar As New MireVia.Generacion

#End Region

#Region "Colores"
    ''' <summary>
    ''' Keeps the picked colours' names. Refresh repaints the gradient with the
    ''' new colours.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' The repaint reads the colour pickers directly, not Color1 or Color2, so calling Refresh
        ' before updating those fields does not change what is painted.
        Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Replaces the default background with a diagonal gradient from the top-left colour to the
    ''' bottom-right colour. LinearGradientBrush throws on a rectangle with zero width or height,
    ''' such as a minimized client area; the empty Catch absorbs that, and the brush, Nothing if
    ''' construction failed, is disposed in Finally.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim objGradientBrush As Drawing.Brush

        Try
            objGradientBrush = New Drawing2D.LinearGradientBrush(ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(objGradientBrush, ClientRectangle)
        Catch
        Finally
            If Not objGradientBrush Is Nothing Then objGradientBrush.Dispose()
        End Try
    End Sub
#End Region


    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Forces a full repaint so the gradient is recomputed for the new client size, not just
        ' the newly exposed strip.
        Refresh()
    End Sub

    'lee de que color eran las botones cuando se cerro la ventana
    Private Sub Configuraciones()
        ' Settings live in ElriVo.xml beside the executing assembly, as add elements under
        ' configuration/Usuario. The file and that element must exist, otherwise Load or the loop
        ' throws.
        Dim ensamblado As Reflection.Assembly
        ensamblado = System.Reflection.Assembly.GetExecutingAssembly
        Dim Archivo As System.IO.FileInfo = New System.IO.FileInfo(System.IO.Path.GetDirectoryName(ensamblado.Location) & "\ElriVo.xml")
        Dim xmlDoc As New Xml.XmlDocument
        ' With no resolver, the document does not fetch external DTDs or entities while loading
        ' the settings file.
        xmlDoc.XmlResolver = Nothing
        xmlDoc.Load(Archivo.FullName)
        Dim asNodo As Xml.XmlNode
        ' Every add element under Usuario is checked against three keys built from the form's
        ' Name: the name alone for the window state, and the name plus "Color1" or "Color2" for
        ' the gradient colours.
        For Each asNodo In xmlDoc("configuration")("Usuario")
            If asNodo.Name = "add" Then
                If asNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Any stored value other than "1" opens the form in the normal state.
                    If asNodo.Attributes.GetNamedItem("value").Value = "1" Then
                        WindowState = FormWindowState.Maximized
                    Else
                        WindowState = FormWindowState.Normal
                    End If
                End If
                If asNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' The stored value is the Color.Name string that _Closing writes, turned back
                    ' into a colour by ColorDesdeNombre.
                    TopLeftColor.Color = ColorDesdeNombre(asNodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If asNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(asNodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    'guarda de que color son las botones cuando se cerro la ventana
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Mirrors Configuraciones on the same file and keys. Only add entries that already exist
        ' are updated; a key missing from the file is not created, so nothing is saved for it.
        Dim ensamblado As Reflection.Assembly
        ensamblado = System.Reflection.Assembly.GetExecutingAssembly
        Dim Archivo As System.IO.FileInfo = New System.IO.FileInfo(System.IO.Path.GetDirectoryName(ensamblado.Location) & "\ElriVo.xml")
        Dim xmlDoc As New Xml.XmlDocument
        xmlDoc.XmlResolver = Nothing
        xmlDoc.Load(Archivo.FullName)
        Dim asNodo As Xml.XmlNode
        For Each asNodo In xmlDoc("configuration")("Usuario")
            If asNodo.Name = "add" Then
                If asNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Only the maximized state saves "1"; normal and minimized both save "0", so a
                    ' form closed while minimized reopens in the normal state.
                    If WindowState = FormWindowState.Maximized Then
                        asNodo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        asNodo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If asNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    asNodo.Attributes.GetNamedItem("value").Value = TopLeftColor.Color.Name.ToString
                End If
                If asNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    asNodo.Attributes.GetNamedItem("value").Value = BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' Rewrites the whole settings file, including the entries of other forms that were read in
        ' unchanged.
        xmlDoc.Save(Archivo.FullName)
    End Sub


    ''' <summary>
    ''' Attached to the form's KeyPress in Texto. It closes the form when the key is Esc (27).
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 27 Then
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Clears all criteria and descriptions, then sets the period back to the whole current month.
    ''' </summary>
    Private Sub Limpiar()
        condicion = ""
        Fecha1.ResetText()
        Fecha2.ResetText()
        Fecha3.ResetText()
        Fecha4.ResetText()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox5.Text = ""
        TextBox10.Text = ""
        TextBox4.Text = ""
        TextBox3.Text = ""

        Label1.Text = ""
        Label7.Text = ""
        Label11.Text = ""
        Label22.Text = ""
        Label13.Text = ""
        Label4.Text = ""

        ' Builds "01/month/year" and parses it with CType, which uses the current culture. In
        ' month 3 this gives "01/3/year", which is read as the first of March only where the
        ' culture orders dates day/month/year.
        Fecha1.Text = CType("01" + "/" + Now.Month.ToString + "/" + Now.Year.ToString, Date).ToShortDateString
        ' DaysInMonth gives the last day, so February of a leap year gives "29/2/year". This
        ' matches the rule in Validaciones that the end date must be the last day of its month.
        Fecha2.Text = CType(DateTime.DaysInMonth(Now.Year, Now.Month).ToString + "/" + Now.Month.ToString + "/" + Now.Year.ToString, Date).ToShortDateString
    End Sub

    Private Sub Texto()
        Label14.Text = "Desde Fecha"
        Label9.Text = "Hasta Fecha"
        Label5.Text = "Fecha de Proceso"
        Label6.Text = "Fecha de Acreditación"
        Label2.Text = "Banco*"
        Label3.Text = "Cuenta Bancaria*"
        Label18.Text = "Hora"
        Label15.Text = "Desde Empleado*"
        Label8.Text = "Hasta Empleado*"
        cmdlimpiar.Text = "&Limpiar"
        cmdcontrol.Text = "&Generar Listado Control"
        cmdbanco.Text = "&Generar Banco Txt"
        Label10.Text = "Desde Tipo Liquidación*"
        Label12.Text = "Hasta Tipo Liquidación*"
        ' The export runs from cmdbanco, so this button is kept hidden.
        cmdGenerar.Visible = False
        Tool1.SetToolTip(cmdlimpiar, "Limpia los criterios del informe")
        ' Added on each call to Texto. Texto is called only from _Load, so Esc is handled once.
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub

    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' AsignarEventos runs first, then Limpiar fills the dates and Texto sets captions.
        ' Configuraciones runs last, so a missing or malformed ElriVo.xml throws only after the
        ' fields are already filled.
        AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()

    End Sub

    Private Sub cmdGenerar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
    End Sub

    'listado control
    Private Sub infControlPagoSueldoItau()
    End Sub

    Private Sub cmdcontrol_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdcontrol.Click
        ' The currency is loaded only after validation passes, because MonedaCotizacion reads the
        ' rate for the Fecha2 date. When tipo is 1 nothing more happens here.
        If Validaciones() Then
            MonedaPredeterminada()
            Refresh()
            If tipo = 0 Then
                infControlPagoSueldoItau()
            End If
        End If
    End Sub

    Private Sub VerificacionIPS()

    End Sub

    ''' <summary>
    ''' Enter moves focus along Fecha1, Fecha2, TextBox2, TextBox5, TextBox4, TextBox3, TextBox1,
    ''' TextBox10, Fecha4, Fecha3 and then cmdbanco. On the date fields, '*' (42) shows the
    ''' control's own Mensaje text. Enter is not marked handled here.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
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

    ''' <summary>
    ''' KeyAscii is a local copy, so setting it to 0 does not change the key. Only the final
    ''' e.Handled = True suppresses it. A character missing from StringCadena is dropped, and '*'
    ''' reaches the lookup branch only if StringCadena contains it.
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
                Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Cuenta Bancaria")
                ' The lookup leaves its result in the shared Campo_* values. A key of 0 means
                ' nothing was picked, and the box, its Tag and its label stay as they were.
                If CDbl(Campo_clave_tablas) <> 0 Then
                    ' The Tag holds the bank's internal code. The account lookup, account
                    ' validation and report query all read it.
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
                '' Coloco el banco
                Buscar_Tabla("CUENTABANCARIA", "DESCRIPCION", "CODBANCO", "NUMCUENTA", "Buscar Cuenta Bancaria", "CODBANCO = " + CType(Val(TextBox1.Tag), String) + " AND CODEMPRESA = ")
                If CDbl(Campo_clave_tablas) <> 0 Then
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
            cmdbanco.Focus()
        End If
        If KeyAscii = 42 Then
            Mensaje(Fecha3.Mensaje)
        End If
    End Sub

    ''' <summary>
    ''' Up and Down move through a ring of six fields: Fecha1, Fecha2, TextBox1, TextBox10, Fecha4
    ''' and Fecha3. Down from Fecha3 wraps to Fecha1, and Up from Fecha1 wraps to Fecha3. The range
    ''' boxes are reached only through Enter.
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
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Texbox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha2.Focus()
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
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        ' Shows the date control's message each time focus leaves it, after its own validation.
        Mensaje(Fecha1.Mensaje)
    End Sub

    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)
    End Sub

    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        ' Shows the bank's description in Label1. The next line then resets the Tag from the typed
        ' number, so a typed number replaces the code a lookup stored.
        Mensaje(funcion.descripcion_rango(TextBox1, Label1, "NUMBANCO", "BANCO", "DESBANCO", EmpCodigo))
        TextBox1.Tag = funcion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo)
    End Sub

    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        ' The third argument joins the bank code from TextBox1.Tag with the NUMCUENTA column, so
        ' the account is matched only within that bank. A result of 0 means no match, and focus
        ' returns to the bank box.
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
    ''' Checks run in a fixed order and stop at the first failure, after a message and a focus move.
    ''' The order is: bank filled, account numeric, both period dates present, end date on the last
    ''' day of its month, both dates in the same month and year, process date present, credit date
    ''' present, credit date not before process date. Both GenerarTxtItau and cmdcontrol_Click rely
    ''' on this returning True before using the dates.
    ''' </summary>
    Public Function Validaciones() As Boolean
        Dim fechaformateada As String
        If TextBox1.Text = "" Then
            Mensaje("Ingrese un Banco")
            Return False
        Else
            If Not IsNumeric(TextBox10.Text) Then
                Mensaje("La Cuenta Bancaria ingresada debe ser Numérico... Atención")
                TextBox10.Focus()
                Return False
            Else
                If Fecha1.FechaCadena = "" Then
                    Mensaje("Ingrese una fecha")
                    Fecha1.Focus()
                    Return False
                ElseIf Fecha2.FechaCadena = "" Then
                    Mensaje("Ingrese una fecha")
                    Fecha2.Focus()
                    Return False
                Else ' El ultimo dia del mes
                    fechaformateada = CType("" + DateTime.DaysInMonth(CType(Fecha2.FechaCadena, Date).Year, CType(Fecha2.FechaCadena, Date).Month).ToString + "/" + CType(Fecha2.FechaCadena, Date).Month.ToString + "/" + CType(Fecha2.FechaCadena, Date).Year.ToString, Date).ToShortDateString
                    ' Rebuilds the last day of Fecha2's own month and compares it with Fecha2. An
                    ' end date of 15/4 gives DaysInMonth 30 and the rebuilt date 30/4, so the
                    ' check fails.
                    If CType(Fecha2.Text, Date) <> CType(CType("" + DateTime.DaysInMonth(CType(Fecha2.FechaCadena, Date).Year, CType(Fecha2.FechaCadena, Date).Month).ToString + "/" + CType(Fecha2.FechaCadena, Date).Month.ToString + "/" + CType(Fecha2.FechaCadena, Date).Year.ToString, Date).ToShortDateString, Date) Then
                        Mensaje("La fecha Hasta debe ser el ultimo dia del mes del Periodo de Liquidación")
                        Fecha2.Focus()
                        Return False
                    Else
                        If Fecha1.FechaCadena <> "" Then
                            If Fecha1.FechaDate.Month <> Fecha2.FechaDate.Month Or Fecha1.FechaDate.Year <> Fecha2.FechaDate.Year Then
                                Mensaje("La Fecha desde debe ser del mismo mes y del mismo año que la Fecha hasta")
                                ' A month or year mismatch clears the end date, so the user must
                                ' enter it again.
                                Fecha2.ResetText()
                                Fecha2.Focus()
                                Return False
                            End If
                        End If
                        If Fecha2.FechaDate < Fecha1.FechaDate Then
                            Mensaje("La fecha debe ser mayor")
                            Fecha2.Focus()
                            Return False
                        Else
                            If Fecha4.FechaCadena = "" Then
                                Mensaje("Ingrese la Fecha de Proceso")
                                Fecha4.Focus()
                                Return False
                            Else
                                If Fecha3.FechaCadena = "" Then
                                    Mensaje("Ingresela fecha de Acreditación")
                                    Fecha3.Focus()
                                    Return False
                                Else
                                    ' Equal dates pass, so crediting on the process date is
                                    ' allowed.
                                    If CType(Fecha3.FechaCadena, Date) < CType(Fecha4.FechaCadena, Date) Then
                                        Mensaje("La fecha de Acreditación debe ser mayor o igual a la Fecha de Proceso")
                                        Fecha3.Focus()
                                        Return False
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Return True

    End Function

    ''' <summary>
    ''' Turns the two ranges into SQL clauses for the report query. Quotes are doubled, and the
    ''' values are embedded as quoted literals. For each range, filling both boxes gives a &gt;= and
    ''' a &lt;= clause, filling only "desde" gives &gt;=, filling only "hasta" gives &lt;=, and an
    ''' empty pair adds nothing. Example: employee from 5 with no end gives "AND E.NUMEMPLEADO &gt;=
    ''' '5'".
    ''' </summary>
    Private Sub ArmarCondicion()
        ' Reset first, because every branch below appends to the value left by the previous
        ' export.
        condicion = ""
        Dim desdeEmpleado As String = TextBox4.Text.Replace("'", "''")
        Dim hastaEmpleado As String = TextBox3.Text.Replace("'", "''")
        Dim desdeLiquidacion As String = TextBox2.Text.Replace("'", "''")
        Dim hastaLiquidacion As String = TextBox5.Text.Replace("'", "''")

        If TextBox4.Text.Length <> 0 And TextBox3.Text.Length <> 0 Then
            Me.condicion = condicion & "AND E.NUMEMPLEADO >= '" & desdeEmpleado & "' AND E.NUMEMPLEADO <= '" & hastaEmpleado & "' "
        End If

        If TextBox4.Text.Length <> 0 And TextBox3.Text.Length = 0 Then
            condicion = condicion & "AND E.NUMEMPLEADO >= '" & desdeEmpleado & "'"
        End If

        If TextBox4.Text.Length = 0 And TextBox3.Text.Length <> 0 Then
            condicion = condicion & "AND E.NUMEMPLEADO <= '" & hastaEmpleado & "' "
        End If

        If TextBox2.Text.Length <> 0 And TextBox5.Text.Length <> 0 Then
            Me.condicion = condicion & "AND TL.NUMLIQUIDACION >= '" & desdeLiquidacion & "' AND TL.NUMLIQUIDACION <= '" & hastaLiquidacion & "' "
        End If

        If TextBox2.Text.Length <> 0 And TextBox5.Text.Length = 0 Then
            condicion = condicion & "AND TL.NUMLIQUIDACION >= '" & desdeLiquidacion & "'"
        End If

        If TextBox2.Text.Length = 0 And TextBox5.Text.Length <> 0 Then
            condicion = condicion & "AND TL.NUMLIQUIDACION <= '" & hastaLiquidacion & "' "
        End If
    End Sub

    Private Sub GenerarTxtItau()

        Dim FechaPago As Date
        Dim fbrDialog As FolderBrowserDialog
        Dim porcent As String
        Dim ruta As String
        If Validaciones() Then
            FechaPago = CType(Fecha2.FechaCadena, Date)
            ArmarCondicion()
            fbrDialog = New FolderBrowserDialog
            fbrDialog.Description = "Seleccione una carpeta para exportar el Archivo"
            fbrDialog.RootFolder = Environment.SpecialFolder.Desktop
            ' If the folder dialog is cancelled, a message is shown and no file is written.
            If fbrDialog.ShowDialog() = DialogResult.OK Then
                ruta = fbrDialog.SelectedPath
                fbrDialog.Dispose()

                ' Clears the buffer so the new file holds only this run's rows.
                archivo.Clear()
                ' Must run before the query, because the decimals, currency code and rates it sets
                ' are passed as arguments below.
                Me.MonedaPredeterminada()

                ' Besides the dates and the settings values, the query gets the bank number, the
                ' account, the bank's internal code from the Tag, the user, the filter in
                ' condicion, the time from DateTimePicker1 as a long time string, and the
                ' settlement-type range as text, labels and Tags.
                dtBanco = informe.InfPagoSalarioItau22PRUEBA(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, CType(HORASLABORALES, String), HORASLABORALES, CType(DIASLABORALES, String), INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, CType(TextBox1.Tag, String), porcent, canDecimales, codmoneda, cotizacion1, cotizacion2, UsuCodigo, condicion, 1, DateTimePicker1.Value.ToLongTimeString, TextBox2.Text, TextBox5.Text, Label7.Text, Label11.Text, CType(TextBox2.Tag, String), CType(TextBox5.Tag, String), CODEMPRESABANCO, CODCONTRATOEMPRESA, CODEMPRESABANCOOTROS, TIPOPAGASTO)


                ' Writes every row except the last. With 0 or 1 rows the upper bound is below 0,
                ' so this loop does not run. The 22 columns are joined in a fixed order with no
                ' separator, so any padding must already be in the column values.
                For i = 0 To dtBanco.Rows.Count - 2
                    archivo.AppendText(dtBanco.Rows(i).Item("ITIREG") & dtBanco.Rows(i).Item("ITITRA") & dtBanco.Rows(i).Item("ICDSRV") & dtBanco.Rows(i).Item("ICTDEB") & dtBanco.Rows(i).Item("IBCOCR") & dtBanco.Rows(i).Item("ICTCRE") _
                    & dtBanco.Rows(i).Item("ITCRDB") & dtBanco.Rows(i).Item("IORDEN") & dtBanco.Rows(i).Item("IMONED") & dtBanco.Rows(i).Item("IMTOTR") & dtBanco.Rows(i).Item("IMTOT2") & dtBanco.Rows(i).Item("INRODO") _
                    & dtBanco.Rows(i).Item("ITIFAC") & dtBanco.Rows(i).Item("INRFAC") & dtBanco.Rows(i).Item("INRCUO") & dtBanco.Rows(i).Item("IFCHCR") & dtBanco.Rows(i).Item("IFCHC2") & dtBanco.Rows(i).Item("ICEPTO") _
                    & dtBanco.Rows(i).Item("INRREF") & dtBanco.Rows(i).Item("IFECCA") & dtBanco.Rows(i).Item("IHORCA") & dtBanco.Rows(i).Item("IUSUCA") & vbCrLf)
                Next

                ' This runs once, for the final row, and not at all when there are no rows. Like
                ' every other line it ends in CRLF, so the file ends with a line break.
                For i = Math.Max(dtBanco.Rows.Count - 1, 0) To dtBanco.Rows.Count - 1
                    ' Same 22 columns in the same order as the loop above, so the last line has
                    ' the same layout as the others.
                    archivo.AppendText(dtBanco.Rows(i).Item("ITIREG") & dtBanco.Rows(i).Item("ITITRA") & dtBanco.Rows(i).Item("ICDSRV") & dtBanco.Rows(i).Item("ICTDEB") & dtBanco.Rows(i).Item("IBCOCR") & dtBanco.Rows(i).Item("ICTCRE") _
                                       & dtBanco.Rows(i).Item("ITCRDB") & dtBanco.Rows(i).Item("IORDEN") & dtBanco.Rows(i).Item("IMONED") & dtBanco.Rows(i).Item("IMTOTR") & dtBanco.Rows(i).Item("IMTOT2") & dtBanco.Rows(i).Item("INRODO") _
                                       & dtBanco.Rows(i).Item("ITIFAC") & dtBanco.Rows(i).Item("INRFAC") & dtBanco.Rows(i).Item("INRCUO") & dtBanco.Rows(i).Item("IFCHCR") & dtBanco.Rows(i).Item("IFCHC2") & dtBanco.Rows(i).Item("ICEPTO") _
                                       & dtBanco.Rows(i).Item("INRREF") & dtBanco.Rows(i).Item("IFECCA") & dtBanco.Rows(i).Item("IHORCA") & dtBanco.Rows(i).Item("IUSUCA") & vbCrLf)
                Next
                ' A selected drive root such as "C:\" already ends in a backslash, so none is
                ' added there. This keeps the path free of a doubled separator.
                If ruta.EndsWith("\") Then
                    ' Saved as plain text, so the buffer's text is written without RTF markup. An
                    ' existing TRANSFER.txt in the folder is replaced.
                    archivo.SaveFile((ruta & "TRANSFER.txt"), RichTextBoxStreamType.PlainText)
                Else
                    archivo.SaveFile((ruta & "\TRANSFER.txt"), RichTextBoxStreamType.PlainText)
                End If
                Mensaje("Exportación finalizada")
            Else
                Mensaje("Seleccione una carpeta para exportar el Archivo")
            End If
        End If
    End Sub


    Private Sub cmdbanco_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdbanco.Click
        GenerarTxtItau()
    End Sub

    Private Sub cmdlimpiar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdlimpiar.Click
        Limpiar()
    End Sub

    Private Sub cmdcontrol_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdcontrol.MouseDown
        ' Only the right button asks for the report type. An answer of "2" sets tipo to 1; any
        ' other answer, including an empty one from Cancel, sets it to 0.
        If e.Button = MouseButtons.Right Then
            If InputBox("Ingrese el tipo de reporte" + vbCrLf + "1 Visualizar " + vbCrLf + "2 Exportar a Excell") = "2" Then
                tipo = 1 'Excel
            Else
                tipo = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads the default currency, then its decimals and rate. The two calls below rely on
    ''' codmoneda being set first. An exception is shown, leaving the earlier values in place.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Dim dt_Tabla As New DataTable
        Try
            dt_Tabla = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
            If dt_Tabla.Rows.Count <> 0 Then
                ' Only the first row's code is used, even if the table returns more than one.
                codmoneda = CLng(dt_Tabla.Rows(0).Item("CODMONEDA"))
                Me.DecimalMoneda()
                Me.MonedaCotizacion()
            Else
                Mensaje("No existe una moneda predeterminada")
            End If
        Catch ex As Exception
            Mensaje(ex.Message)
        Finally
        End Try
    End Sub

    Private Sub DecimalMoneda()
        ' The DECIMALES lookup is keyed by MONEDA1 matched against NUMMONEDA; codmoneda is not
        ' used here. A stored 0 means whole amounts, and any other value gives CANDECIMALESIMPORTE
        ' decimals.
        If CDbl(funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo)) = 0 Then
            canDecimales = 0                            'Carga la cantidad de decimales en la variable
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub

    Private Sub MonedaCotizacion()

        Dim dt_Tabla As New DataTable
        Try
            ' Uses the rate for the period end date in Fecha2, so that field must already hold a
            ' valid date, as Validaciones ensures.
            dt_Tabla = funcion.Moneda_Cotizacion(EmpCodigo, codmoneda, Fecha2.FechaCadena).Tables("Table")
            If dt_Tabla.Rows.Count <> 0 Then
                cotizacion1 = CStr(CDec(dt_Tabla.Rows(0).Item("COTIZACION1VENTA")))
                cotizacion2 = CStr(CDec(dt_Tabla.Rows(0).Item("COTIZACION2VENTA")))
            Else
                Mensaje("No existe una cotización cargada para la fecha " + Fecha2.Text + "")
            End If
        Catch ex As System.Exception
            Mensaje(ex.Message)
        Finally
            ' The table is disposed whether the lookup succeeds, finds no rate or throws.
            dt_Tabla.Dispose()
        End Try

    End Sub

    Private Sub Fecha3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.TextChanged
    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged
    End Sub

    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        ' Shows the settlement type's description in Label7. Unlike the bank box, the Tag is not
        ' updated from typed text, so TextBox2.Tag keeps the code from the last lookup pick.
        Mensaje(funcion.descripcion_rango(TextBox2, Label7, "NUMLIQUIDACION", "TIPOLIQUIDACION", "DESLIQUIDACION", EmpCodigo))
    End Sub

    Private Sub TextBox5_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.TextChanged

    End Sub

    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        Mensaje(funcion.descripcion_rango(TextBox5, Label11, "NUMLIQUIDACION", "TIPOLIQUIDACION", "DESLIQUIDACION", EmpCodigo))
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    ''' <summary>
    ''' Same filtering and Enter and '*' handling as the bank box. Enter moves on to the "hasta"
    ''' settlement type, and '*' opens the settlement-type lookup.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox5.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("TIPOLIQUIDACION", "DESLIQUIDACION", "CODLIQUIDACION", "NUMLIQUIDACION", "Buscar Tipo de Liquidación")
                ' A key of 0 leaves the box, Tag and Label7 unchanged.
                If CDbl(Campo_clave_tablas) <> 0 Then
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

    ''' <summary>
    ''' Enter moves on to the first employee box.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else

            If KeyAscii = 13 Then
                TextBox4.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("TIPOLIQUIDACION", "DESLIQUIDACION", "CODLIQUIDACION", "NUMLIQUIDACION", "Buscar Tipo de Liquidación")
                If CDbl(Campo_clave_tablas) <> 0 Then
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

    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        ' The description column joins surname and name, so the label shows the employee's full
        ' name for the typed number.
        Mensaje(funcion.descripcion_rango(TextBox4, Label13, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub

    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        Mensaje(funcion.descripcion_rango(TextBox3, Label4, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub

    ''' <summary>
    ''' Enter moves to the "hasta" employee box. The '*' lookup offers extra search columns for
    ''' name, identity document and IPS number.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox3.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", , , , "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox4.Tag = Campo_clave_tablas
                    TextBox4.Text = Campo_numero_tablas
                    ' After a pick, the label is filled by a second lookup on the chosen key. That
                    ' lookup joins the trimmed surname and name, so the label does not depend on
                    ' the lookup's own description.
                    Label13.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Enter goes back to the bank box, closing the range fields. The '*' lookup here searches on
    ''' name followed by surname.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox1.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("EMPLEADO", "RTRIM(NOMBRE) +' '+ RTRIM(APELLIDO)", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox3.Tag = Campo_clave_tablas
                    TextBox3.Text = Campo_numero_tablas
                    ' Unlike the "desde" box, the label takes the lookup's own description, so it
                    ' shows name before surname.
                    Label4.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub

    Private Sub TextBox10_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged

    End Sub

End Class
