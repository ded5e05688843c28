Option Strict Off
Option Explicit On
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared

''' <summary>
''' Windows form that takes a pay period (Fecha1 to Fecha2), a process date (Fecha4), a credit date
''' (Fecha3), a bank, a bank account and an optional employee-number range. It checks them in
''' Validaciones and then either runs the IPS generation followed by a control report (cmdcontrol)
''' or writes bank payment rows to an Excel workbook (cmdbanco). The window state and the two
''' gradient colors are loaded from ElriVo.xml at load time and written back there on close.
''' </summary>
Public Class RangoPagoSalarioIXBEVO
    ''' <summary>
    ''' SQL fragment built by ArmarCondicion. When it is not empty it starts with "AND" so the
    ''' report query can append it to its own WHERE clause; an empty value means no employee filter.
    ''' </summary>
    Dim condicion As String
    ''' <summary>
    ''' Names of the two gradient colors, refreshed on every ColorChanged; _Closing saves the colors
    ''' by reading the pickers directly, not these fields.
    ''' </summary>
    Dim Color1, Color2 As String
    ''' <summary>
    ''' Decimal places handed to the report and generation calls: 0 when the MONEDA1 currency has
    ''' DECIMALES = 0, otherwise CANDECIMALESIMPORTE.
    ''' </summary>
    Dim canDecimales As Integer
    ''' <summary>
    ''' IPS percentage read in VerificacionIPS and passed to SentGenerar.IPS.
    ''' </summary>
    Dim porcentaje, importe As Decimal
    ''' <summary>
    ''' Output mode for cmdcontrol, set by a right-click on that button: 1 exports to Excel and any
    ''' other answer gives 0, which shows the report. It starts at 0, so a plain left-click shows
    ''' the report.
    ''' </summary>
    Dim tipo As Integer
    Dim dtBanco As DataTable
    Dim archivo As New RichTextBox
    Dim i As Integer
    ''' <summary>
    ''' Currency code used for the exchange-rate lookups. MonedaPredeterminada sets it from the
    ''' default currency, and InformeExcel sets it to 1.
    ''' </summary>
    Dim codmoneda As Long
    ''' <summary>
    ''' Exchange rates are stored as strings. MonedaCotizacion converts them with CDec and then
    ''' assigns them here, which works because Option Strict is Off.
    ''' </summary>
    Dim cotizacion1, cotizacion2 As String
    Dim SentGenerar As New MireVia.Generacion
    ''' <summary>
    ''' Set to True only when MonedaPredeterminada or MonedaCotizacion catches an exception; callers
    ''' check it and stop. When no currency or rate row is found, it stays False and the caller
    ''' carries on.
    ''' </summary>
    Dim errorMoneda As Boolean

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' The Refresh repaints the background with the new colors through OnPaintBackground.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Paints the whole client area with a diagonal gradient from TopLeftColor to BottomRightColor
    ''' in place of the default background. Any exception is caught and the background is left
    ''' unpainted for that pass, for example when a zero-size client area (such as when minimized)
    ''' makes the gradient brush constructor throw.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        Dim b As System.Drawing.Brush
        Try
            b = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(b, Me.ClientRectangle)
        Catch ex As Exception

        Finally
            ' b is still Nothing if the brush constructor threw, so Dispose is only called on a
            ' brush that was actually created.
            If Not b Is Nothing Then
                b.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' A full repaint on resize stretches the gradient over the new client rectangle; without it
    ''' only the newly exposed parts would be repainted.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Reads ElriVo.xml from the folder of the executing assembly and applies the settings stored
    ''' for this form under configuration/Usuario. The "add" entries are matched by key: the form's
    ''' Name for the window state, and Name &amp; "Color1" / Name &amp; "Color2" for the gradient
    ''' colors. When a key is missing, the designer default stays in place.
    ''' </summary>
    Private Sub Configuraciones()
        Dim a As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim Direccion As String = a.Location
        Dim carpeta As String
        carpeta = System.IO.Path.GetDirectoryName(Direccion)
        Dim archivo As New System.IO.FileInfo(carpeta & "\ElriVo.xml")
        Dim xmlDoc As New System.Xml.XmlDocument
        Dim xNodo As System.Xml.XmlNode

        xmlDoc.Load(archivo.FullName)
        ' Por Cada Nodo del Nodo Usuario
        For Each xNodo In xmlDoc.Item("configuration").Item("Usuario")
            If xNodo.Name = "add" Then
                ' Recupera la Configuracion para esta Pantalla
                If xNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Only the value "1" maximizes the form; any other value restores the normal
                    ' state.
                    If xNodo.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If

                If xNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' ColorDesdeNombre turns the stored name back into a Color. The name was
                    ' written by _Closing from Color.Name.
                    TopLeftColor.Color = ColorDesdeNombre(xNodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If xNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(xNodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next xNodo
    End Sub

    ''' <summary>
    ''' Writes the current window state and gradient colors back into ElriVo.xml when the form
    ''' closes. It uses the same key scheme as Configuraciones, so the two methods must stay in
    ''' step. It only overwrites the value of "add" nodes that already exist; a key missing from the
    ''' file is not created, so that setting is never saved.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim a As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim Direccion As String = a.Location
        Dim carpeta As String
        carpeta = System.IO.Path.GetDirectoryName(Direccion)
        Dim archivo As New System.IO.FileInfo(carpeta & "\ElriVo.xml")
        Dim xmlDoc As New System.Xml.XmlDocument
        Dim xNodo As System.Xml.XmlNode

        xmlDoc.Load(archivo.FullName)
        ' Por Cada Nodo del Nodo Usuario
        For Each xNodo In xmlDoc.Item("configuration").Item("Usuario")
            If xNodo.Name = "add" Then
                ' Recupera la Configuracion para esta Pantalla
                If xNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        ' "1" for maximized and "0" otherwise, which is the pair that
                        ' Configuraciones reads back.
                        xNodo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        xNodo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If

                If xNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' Color.Name gives the known color name, or a hexadecimal ARGB string for
                    ' colors that have no name.
                    xNodo.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If xNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    xNodo.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next xNodo
        ' The whole document is saved back to the same path, replacing the file.
        xmlDoc.Save(archivo.FullName)
    End Sub
    ''' <summary>
    ''' Closes the form when Escape (character code 27) is pressed. Texto attaches it to the form's
    ''' KeyPress event.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 27 Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Clears every criterion and then sets the default period to the current month. Fecha1 becomes
    ''' day 1 and Fecha2 becomes the last day; in a 30-day month Fecha2 is day 30, and February in a
    ''' leap year gives 29 through DaysInMonth.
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
        TextBox2.Text = ""
        Label1.Text = ""
        Label22.Text = ""
        Label7.Text = ""
        Label4.Text = ""
        ' The text is built in day/month/year order and read back with CDate, so the result
        ' depends on the current culture reading dates day first.
        Fecha1.Text = CDate("01/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString
        Fecha2.Text = CDate(System.DateTime.DaysInMonth(Now.Year, Now.Month) & "/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString
    End Sub
    ''' <summary>
    ''' Sets the captions and tooltip, hides cmdGenerar, and hooks Escape-to-close. It runs once per
    ''' load, so the handler is added only once.
    ''' </summary>
    Private Sub Texto()
        Label14.Text = "Desde Fecha"
        Label9.Text = "Hasta Fecha"
        Label5.Text = "Fecha de Proceso"
        Label6.Text = "Fecha de Acreditación"
        Label2.Text = "Banco"
        Label3.Text = "Cuenta Bancaria"
        Label10.Text = "Desde Empleado"
        Label8.Text = "Hasta Empleado"
        cmdlimpiar.Text = "&Limpiar"
        cmdcontrol.Text = "&Generar Listado Control"
        cmdbanco.Text = "&Generar Banco Excel"
        cmdGenerar.Visible = False
        Tool1.SetToolTip(cmdlimpiar, "Limpia los criterios del informe")
        AddHandler KeyPress, AddressOf Salir
    End Sub

    ''' <summary>
    ''' Configuraciones runs last, so the saved window state and colors replace whatever Limpiar and
    ''' Texto left.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()
    End Sub

    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click


    End Sub

    ''' <summary>
    ''' After validation, the default currency and its rates are loaded first, because
    ''' VerificacionIPS and the report calls use codmoneda, the cotizacion fields and canDecimales.
    ''' The run stops only if errorMoneda is set. VerificacionIPS returns no result, so the report
    ''' or export step still runs after it exits early.
    ''' </summary>
    Private Sub cmdcontrol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdcontrol.Click
        Dim ban As Boolean
        ban = Validaciones()
        If ban Then
            Call MonedaPredeterminada()
            If errorMoneda Then Exit Sub
            Call VerificacionIPS()
            Me.Refresh()
            ' tipo comes from the right-click prompt in cmdcontrol_MouseDown: 0 shows the Crystal
            ' report and 1 exports it to an .xls file.
            If tipo = 0 Then
                Call infControlPagoSueldo()
            Else
                Call ExportarExcelDetalle()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs the IPS generation for the month of Fecha2. It needs a business-day count in
    ''' DIASHABILESPORMES for that month and year, and it exits with a message when that count is
    ''' empty or "0". The IPS percentage is read from TIPOMOVIMIENTOSUELDO and everything is passed
    ''' to SentGenerar.IPS, which reports progress on MDI.ProgressBar1.
    ''' </summary>
    Private Sub VerificacionIPS()
        Dim canDia As String = ""
        ' The month filter is written as SQL text with MONTH('...') around Fecha2, and the year
        ' goes in as the compared value for ANUAL.
        canDia = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Fecha2.FechaCadena & "') AND ANUAL", Year(Fecha2.FechaCadena), EmpCodigo)
        If canDia = "" Or canDia = "0" Then


            Principal.mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha")
            Exit Sub
        End If

        ' CDec needs a numeric result here; an empty or non-numeric lookup raises an exception at
        ' this line.
        porcentaje = CDec(funcion.Descripcion_Tabla("''), ISNULL(PORCENTAJE, 0", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", IPS, EmpCodigo))

        Dim Verificar As String = SentGenerar.IPS(IPS, Fecha2.FechaCadena, UsuCodigo, _
                                         EmpCodigo, codmoneda, cotizacion1, _
                                         cotizacion2, "", porcentaje, canDecimales, HORASLABORALES, _
                                         DIASLABORALES, VACACIONES, MENSUAL, DESTAJO, _
                                         JORNAL, SUELDO, HORASEXTRAS30, canDia, 0, Fecha2.FechaCadena, MDI.ProgressBar1)

        ' Failure is detected only by this exact returned text; any other return value is treated
        ' as success and the completion message is shown.
        If Verificar = "Ha ocurrido un error! El proceso de Generación ha sido cancelado." Then Exit Sub

        mensaje("El proceso de Generación ha terminado")

    End Sub

    ''' <summary>
    ''' Enter (13) moves to Fecha2, and '*' (42) shows the date control's own Mensaje. With Enter,
    ''' focus goes Fecha1, Fecha2, TextBox3, TextBox2, TextBox1, TextBox10, Fecha4, Fecha3 and then
    ''' cmdbanco.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        Dim mensaje As String
        If KeyAscii = 13 Then
            Fecha2.Focus()
        End If
        If KeyAscii = 42 Then
            mensaje = Fecha1.Mensaje
            Principal.mensaje(mensaje)
        End If

    End Sub

    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        Dim mensaje As String
        If KeyAscii = 13 Then
            TextBox3.Focus()
        End If
        If KeyAscii = 42 Then
            mensaje = Fecha2.Mensaje
            Principal.mensaje(mensaje)
        End If

    End Sub

    ''' <summary>
    ''' Characters not found in StringCadena are swallowed, so Enter and '*' only work if
    ''' StringCadena contains them. '*' opens the BANCO lookup; a chosen row puts its code in Tag,
    ''' its number in Text and its description in Label1.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox10.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Cuenta Bancaria", _
                             "", "", "", "", "", "", "", "", "", "", "", "")
                ' A Campo_clave_tablas of 0 means the lookup was closed without a choice, so the
                ' field keeps its value.
                If Campo_clave_tablas <> 0 Then
                    TextBox1.Tag = Campo_clave_tablas
                    TextBox1.Text = Campo_numero_tablas
                    Label1.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        ' Setting Handled stops the key from reaching the text box, which covers both a rejected
        ' character and the '*' that opened the lookup.
        If KeyAscii = 0 Then e.Handled = True

    End Sub

    ''' <summary>
    ''' Same filtering and lookup as TextBox1, but it searches CUENTABANCARIA restricted to the bank
    ''' code in TextBox1.Tag. Val turns an empty Tag into 0, which restricts the search to bank code
    ''' 0.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                Fecha4.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("CUENTABANCARIA", "DESCRIPCION", "CODBANCO", "NUMCUENTA", "Buscar Cuenta Bancaria", _
                             "CODBANCO = " & Val(Me.TextBox1.Tag) & " AND CODEMPRESA = ", _
                             "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    Me.TextBox10.Tag = Campo_clave_tablas
                    TextBox10.Text = Campo_numero_tablas
                    Me.Label22.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If

        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub Fecha4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha4.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        Dim mensaje As String
        If KeyAscii = 13 Then
            Fecha3.Focus()
        End If
        If KeyAscii = 42 Then
            mensaje = Fecha4.Mensaje
            Principal.mensaje(mensaje)
        End If
    End Sub

    Private Sub Fecha3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        Dim mensaje As String
        If KeyAscii = 13 Then
            cmdbanco.Focus()
        End If
        If KeyAscii = 42 Then
            mensaje = Fecha3.Mensaje
            Principal.mensaje(mensaje)
        End If
    End Sub

    ''' <summary>
    ''' The Up/Down handlers move through the same field order as Enter. Down from Fecha3 wraps to
    ''' Fecha1, and Up from Fecha1 wraps to Fecha3.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up : Fecha3.Focus() : e.Handled = True
            Case Keys.Down : Fecha2.Focus() : e.Handled = True
        End Select
    End Sub

    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case e.KeyCode
            Case Keys.Down : TextBox3.Focus() : e.Handled = True
            Case Keys.Up : Fecha1.Focus() : e.Handled = True
        End Select
    End Sub

    Private Sub Texbox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up : TextBox2.Focus() : e.Handled = True
            Case Keys.Down : TextBox10.Focus() : e.Handled = True
        End Select
    End Sub

    Private Sub Texbox10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown
        Select Case e.KeyCode
            Case Keys.Up : TextBox1.Focus() : e.Handled = True
            Case Keys.Down : Fecha4.Focus() : e.Handled = True
        End Select
    End Sub

    Private Sub Fecha4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up : TextBox10.Focus() : e.Handled = True
            Case Keys.Down : Fecha3.Focus() : e.Handled = True
        End Select
    End Sub

    Private Sub Fecha3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up : Fecha4.Focus() : e.Handled = True
            Case Keys.Down : Fecha1.Focus() : e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Shows the date control's Mensaje each time the field loses focus after validation.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Dim mensaje As String
        mensaje = Fecha1.Mensaje
        Principal.mensaje(mensaje)
    End Sub

    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Dim mensaje As String
        mensaje = Fecha2.Mensaje
        Principal.mensaje(mensaje)
    End Sub

    ''' <summary>
    ''' descripcion_rango fills Label1 and returns the message to show. Tag is then reloaded from
    ''' the typed number, so a number typed by hand (not chosen in the lookup) still sets the bank
    ''' code that TextBox10 and the Excel query use.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        mensaje(funcion.descripcion_rango(TextBox1, Label1, "NUMBANCO", "BANCO", "DESBANCO", EmpCodigo))
        TextBox1.Tag = funcion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo)
    End Sub

    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        ' The bank code in TextBox1.Tag is concatenated into the filter. A result of 0 means this
        ' account number does not belong to that bank, and focus is sent back to the bank field.
        If funcion.Validar_Tabla("CODBANCO", "CUENTABANCARIA", "CODBANCO = " & Me.TextBox1.Tag & " AND NUMCUENTA", TextBox10.Text, EmpCodigo) = 0 Then
            Principal.mensaje("Este Banco no tiene una cuenta Asignada. Verifique.....")
            TextBox1.Focus()
        End If
    End Sub

    Private Sub Fecha4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha4.Validated
        Dim mensaje As String
        mensaje = Fecha4.Mensaje
        Principal.mensaje(mensaje)
    End Sub

    Private Sub Fecha3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.Validated
        Dim mensaje As String
        mensaje = Fecha3.Mensaje
        Principal.mensaje(mensaje)
    End Sub

    ''' <summary>
    ''' Checks the criteria in a fixed order and stops at the first failure, focusing the offending
    ''' field and returning False. Both period dates are required, Fecha2 must be the last day of
    ''' its month, both dates must fall in the same month and year, and Fecha2 must not be before
    ''' Fecha1. Both the process and credit dates are required, and the credit date must not be
    ''' before the process date.
    ''' </summary>
    Function Validaciones() As Boolean
        Dim DiasMes As String
        If Fecha1.FechaCadena = "" Then
            Call Principal.mensaje("Ingrese una fecha")
            Fecha1.Focus()
            Return False
        End If

        If Fecha2.FechaCadena = "" Then
            Call Principal.mensaje("Ingrese una fecha")
            Fecha2.Focus()
            Return False
        End If
        ' Builds the last day of Fecha2's month as "days/month/year" text. For Fecha2 on day 15 of
        ' a 30-day month, elm is day 30 of that month, the dates differ and the check fails.
        Dim a(4) As String
        Dim elm As Date
        a(0) = System.DateTime.DaysInMonth(CDate(Fecha2.FechaCadena).Year, CDate(Fecha2.FechaCadena).Month)
        a(1) = "/"
        a(2) = CDate(Fecha2.FechaCadena).Month.ToString
        a(3) = "/"
        a(4) = CDate(Fecha2.FechaCadena).Year.ToString
        elm = CDate(String.Concat(a))
        DiasMes = elm.ToShortDateString
        If CDate(Fecha2.Text) <> elm.ToShortDateString Then
            Call Principal.mensaje("La fecha Hasta debe ser el ultimo dia del mes del Periodo de Liquidación")
            Fecha2.Focus()
            Return False
        End If

        If Fecha1.FechaCadena <> "" Then
            ' Month and year are compared separately, so the same month in different years is
            ' rejected. On failure Fecha2 is cleared, not Fecha1.
            If Fecha1.FechaDate.Month <> Fecha2.FechaDate.Month Or Fecha1.FechaDate.Year <> Fecha2.FechaDate.Year Then
                Call Principal.mensaje("La Fecha desde debe ser del mismo mes y del mismo año que la Fecha hasta")
                Fecha2.ResetText()
                Fecha2.Focus()
                Return False
            End If
        End If

        If Fecha2.FechaDate < Fecha1.FechaDate Then
            Call Principal.mensaje("La fecha debe ser mayor")
            Fecha2.Focus()
            Return False
        End If
        If Fecha4.FechaCadena = "" Then
            Call Principal.mensaje("Ingrese la Fecha de Proceso")
            Fecha4.Focus()
            Return False
        End If
        If Fecha3.FechaCadena = "" Then
            Call Principal.mensaje("Ingresela fecha de Acreditación")
            Fecha3.Focus()
            Return False
        End If

        ' Equal dates pass; only a credit date earlier than the process date is rejected.
        If CDate(Fecha3.FechaCadena) < CDate(Fecha4.FechaCadena) Then
            Call Principal.mensaje("La fecha de Acreditación debe ser mayor o igual a la Fecha de Proceso")
            Fecha3.Focus()
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Needs valid criteria, a business-day count for Fecha2's month and a bank number; the account
    ''' is not checked here. It then goes through infVacacionesBancoIxbevo to InformeExcel.
    ''' </summary>
    Private Sub cmdbanco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdbanco.Click
        If Validaciones() Then
            Dim canDia As String = ""
            canDia = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Fecha2.FechaCadena & "') AND ANUAL", CDate(Fecha2.FechaCadena).Year, EmpCodigo)
            If canDia = "" Or canDia = "0" Then
                Principal.mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha")
                Exit Sub
            End If
            If TextBox1.Text = "" Then
                Principal.mensaje("Ingrese un Banco")
                Exit Sub
            End If
            infVacacionesBancoIxbevo()
        End If
    End Sub
    ''' <summary>
    ''' Sets canDecimales from MONEDA1 in the same way as DecimalMoneda and then runs the
    ''' InformeExcel export.
    ''' </summary>
    Private Sub infSueldosJornalesSemestrales()
        Ver = New VerInformes

        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
        Call InformeExcel()
    End Sub
    ''' <summary>
    ''' Runs the bank Excel export for cmdbanco after setting canDecimales from MONEDA1.
    ''' </summary>
    Private Sub infVacacionesBancoIxbevo()
        Ver = New VerInformes

        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
        Call InformeExcel()
    End Sub
    ''' <summary>
    ''' Rebuilds the employee-number filter from TextBox3 (from) and TextBox2 (to). From "100" and
    ''' to "250" give "AND E.NUMEMPLEADO &gt;= '100' AND E.NUMEMPLEADO &lt;= '250' ". If only one
    ''' box is filled, only that side of the range is applied, and if both are empty the fragment is
    ''' empty.
    ''' </summary>
    Private Sub ArmarCondicion()
        condicion = ""
        If TextBox3.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            ' Each apostrophe is doubled so that typed text stays inside the SQL string literal.
            condicion = condicion & "AND E.NUMEMPLEADO >= '" & Replace(TextBox3.Text, "'", "''") & "' " & _
             "AND E.NUMEMPLEADO <= '" & Replace(TextBox2.Text, "'", "''") & "' "
        End If
        If TextBox3.Text.Length <> 0 And TextBox2.Text.Length = 0 Then
            condicion = condicion & "AND E.NUMEMPLEADO >= '" & Replace(TextBox3.Text, "'", "''") & "'"
        End If
        If TextBox3.Text.Length = 0 And TextBox2.Text.Length <> 0 Then
            condicion = condicion & "AND E.NUMEMPLEADO <= '" & Replace(TextBox2.Text, "'", "''") & "' "
        End If
    End Sub
    ''' <summary>
    ''' Exports the bank payment rows to Excel. It reloads the rates for codmoneda, requires the
    ''' business-day count, asks dlExportar for a file name, builds the employee filter and runs
    ''' InfPagoSalarioIXBEVO. The resulting DataSet goes to CreaObjetoExcel.
    ''' </summary>
    Private Sub InformeExcel()
        Dim fechaAux As Date = CDate(Fecha2.FechaCadena)
        Dim ar As System.Windows.Forms.FolderBrowserDialog
        Call MonedaCotizacion()
        ' errorMoneda is reset inside MonedaCotizacion, so only an exception from this call stops
        ' the export here.
        If errorMoneda Then Exit Sub
        Dim canDias As String
        canDias = ""
        canDias = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Fecha2.FechaCadena & "') AND ANUAL", fechaAux.Year, EmpCodigo)
        If canDias = "" Or canDias = "0" Then
            Principal.mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha")
            Exit Sub
        End If
        Dim fileName As String = ""
        Dim dsDato As New System.Data.DataSet
        Dim fil As Integer = 0
        ' cotizacion1 is replaced by the highest FACTORVENTA for currency 1 and codmoneda is set
        ' to 1. The query therefore receives this value, not the rate loaded by MonedaCotizacion,
        ' while cotizacion2 keeps that rate.
        cotizacion1 = funcion.Descripcion_Tabla("MAX(FACTORVENTA)", "COTIZACION", "CODMONEDA", "1", EmpCodigo)
        codmoneda = 1

        ar = New System.Windows.Forms.FolderBrowserDialog()
        ar.Description = "Seleccione una carpeta para exportar el Archivo"
        ar.RootFolder = System.Environment.SpecialFolder.MyComputer
        fileName = ""
        ' Only an OK result takes the file name. Cancel leaves it empty, and the export then stops
        ' with a message.
        If dlExportar.ShowDialog() = Windows.Forms.DialogResult.OK Then
            fileName = dlExportar.FileName
        End If


        If fileName Is Nothing Or fileName = "" Then
            Call Principal.mensaje("No ha Seleccionado directorio para exportar")
            Exit Sub
        End If

        ' The filter is rebuilt just before the query, so it always reflects the current range
        ' boxes.
        ArmarCondicion()
        dsDato = informe.InfPagoSalarioIXBEVO(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox1.Tag, canDias, canDecimales, codmoneda, cotizacion1, cotizacion2, UsuCodigo, SUELDO, Me.condicion, CONFIGMEN, AUSENCIACONAVISO, OTROSBENEFICIOS, RECARGONOCTURNO)
        Call CreaObjetoExcel(dsDato, fileName)
    End Sub

    ''' <summary>
    ''' Follows the same steps as InformeExcel but queries InfPagoVacacionesIXBEVO with
    ''' PAGOVACACIONES, then writes the same five columns.
    ''' </summary>
    Private Sub InformeExcel_VacacionesIxbevo()
        Dim fechaAux As Date = CDate(Fecha2.FechaCadena)
        Dim ar As System.Windows.Forms.FolderBrowserDialog
        Call MonedaCotizacion()
        If errorMoneda Then Exit Sub
        Dim canDias As String
        canDias = ""
        canDias = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Fecha2.FechaCadena & "') AND ANUAL", fechaAux.Year, EmpCodigo)
        If canDias = "" Or canDias = "0" Then
            Principal.mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha")
            Exit Sub
        End If
        Dim fileName As String = ""
        Dim dsDato As New System.Data.DataSet
        Dim fil As Integer = 0
        cotizacion1 = funcion.Descripcion_Tabla("MAX(FACTORVENTA)", "COTIZACION", "CODMONEDA", "1", EmpCodigo)
        codmoneda = 1

        ar = New System.Windows.Forms.FolderBrowserDialog()
        ar.Description = "Seleccione una carpeta para exportar el Archivo"
        ar.RootFolder = System.Environment.SpecialFolder.MyComputer
        fileName = ""
        If dlExportar.ShowDialog() = Windows.Forms.DialogResult.OK Then
            fileName = dlExportar.FileName
        End If


        If fileName Is Nothing Or fileName = "" Then
            Call Principal.mensaje("No ha Seleccionado directorio para exportar")
            Exit Sub
        End If

        ArmarCondicion()
        dsDato = informe.InfPagoVacacionesIXBEVO(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox1.Tag, canDias, canDecimales, codmoneda, cotizacion1, cotizacion2, UsuCodigo, SUELDO, Me.condicion, PAGOVACACIONES)
        Call CreaObjetoExcel(dsDato, fileName)
    End Sub
    ''' <summary>
    ''' Starts Excel, adds a workbook and fills its first sheet from the "Detalle" table. Row 1
    ''' holds the headers NRO_CTA, IMPORTE, NOMBRE, NRO_DOC and CARGO; data row n goes to sheet row
    ''' n + 2, so the first row lands on sheet row 2. Excel is then made visible and the workbook is
    ''' saved to fileName, and the application stays open for the user.
    ''' </summary>
    Public Sub CreaObjetoExcel(ByVal dsEx As System.Data.DataSet, ByVal fileName As String)
        Dim dtExportar As New DataTable
        Dim rowexcel, colexcel As Long
        '----------------- Comienzo de la Exportacion ---------------
        Dim App_Exportar_Excel As Microsoft.Office.Interop.Excel.Application
        Dim libro As Microsoft.Office.Interop.Excel.Workbook
        Dim hoja As Microsoft.Office.Interop.Excel.Worksheet

        App_Exportar_Excel = New Microsoft.Office.Interop.Excel.Application
        libro = App_Exportar_Excel.Workbooks.Add
        hoja = libro.Worksheets(1)
        ' colexcel holds the sheet row, not a column, and rowexcel is the index into the table's
        ' DefaultView.
        rowexcel = 0
        colexcel = 1
        ' The headers are written inside the loop, so they are rewritten for every row. An empty
        ' table writes no headers and saves a blank sheet.
        For rowexcel = 0 To dsEx.Tables("Detalle").DefaultView.Count - 1
            colexcel = colexcel + 1
            hoja.Cells(1, 1) = "NRO_CTA"
            hoja.Cells(1, 1).Font.Bold = False
            hoja.Cells(1, 1).Font.Size = 11
            hoja.Cells(1, 1).Font.Name = "Arial"
            hoja.Range("A1", "A1").MergeCells = True
            hoja.Range("A1", "A1").MergeCells = True
            hoja.Range("A1", "A1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            hoja.Range("A1", "A1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            hoja.Range("A1", "A1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

            hoja.Cells(1, 2) = "IMPORTE"
            hoja.Cells(1, 2).Font.Bold = False
            hoja.Cells(1, 2).Font.Name = "Arial"
            hoja.Cells(1, 2).Font.Size = 11
            hoja.Range("B1", "B1").MergeCells = True
            hoja.Range("B1", "B1").MergeCells = True
            hoja.Range("B1", "B1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            hoja.Range("B1", "B1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            hoja.Range("B1", "B1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

            hoja.Cells(1, 3) = "NOMBRE"
            hoja.Cells(1, 3).Font.Bold = False
            hoja.Cells(1, 3).Font.Name = "Arial"
            hoja.Cells(1, 3).Font.Size = 11
            hoja.Range("C1", "C1").MergeCells = True
            hoja.Range("C1", "C1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            hoja.Range("C1", "C1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            hoja.Range("C1", "C1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

            hoja.Cells(1, 4) = "NRO_DOC"
            hoja.Cells(1, 4).Font.Bold = False
            hoja.Cells(1, 4).Font.Name = "Arial"
            hoja.Cells(1, 4).Font.Size = 11
            hoja.Range("D1", "D1").MergeCells = True
            hoja.Range("D1", "D1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            hoja.Range("D1", "D1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            hoja.Range("D1", "D1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

            hoja.Cells(1, 5) = "CARGO"
            hoja.Cells(1, 5).Font.Bold = False
            hoja.Cells(1, 5).Font.Name = "Arial"
            hoja.Cells(1, 5).Font.Size = 11
            hoja.Range("E1", "E1").MergeCells = True
            hoja.Range("E1", "E1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            hoja.Range("E1", "E1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            hoja.Range("E1", "E1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

            ' Tables("detalle") finds the same table as "Detalle" because DataSet table lookup
            ' ignores case when only one table matches.
            hoja.Cells(colexcel, 1) = dsEx.Tables("detalle").DefaultView.Item(rowexcel).Item("Campo1")
            hoja.Cells(colexcel, 1).Font.Name = "Arial"
            hoja.Cells(colexcel, 1).Font.Size = 8
            hoja.Cells(colexcel, 1).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft

            hoja.Cells(colexcel, 2) = dsEx.Tables("detalle").DefaultView.Item(rowexcel).Item("Numero2")
            hoja.Cells(colexcel, 2).Font.Name = "Arial"
            hoja.Cells(colexcel, 2).Font.Size = 8
            hoja.Cells(colexcel, 2).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft

            hoja.Cells(colexcel, 3) = dsEx.Tables("detalle").DefaultView.Item(rowexcel).Item("Campo3")
            hoja.Cells(colexcel, 3).Font.Name = "Arial"
            hoja.Cells(colexcel, 3).Font.Size = 8
            hoja.Cells(colexcel, 3).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft

            hoja.Cells(colexcel, 4) = dsEx.Tables("detalle").DefaultView.Item(rowexcel).Item("Campo4")
            hoja.Cells(colexcel, 4).Font.Name = "Arial"
            hoja.Cells(colexcel, 4).Font.Size = 8
            hoja.Cells(colexcel, 4).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            hoja.Cells(colexcel, 4).VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            hoja.Cells(colexcel, 4).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft

            hoja.Cells(colexcel, 5) = dsEx.Tables("detalle").DefaultView.Item(rowexcel).Item("Campo5")
            hoja.Cells(colexcel, 5).Font.Name = "Arial"
            hoja.Cells(colexcel, 5).Font.Size = 8
            hoja.Cells(colexcel, 5).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
        Next
        ' Making Excel visible hands the running instance to the user; the code does not quit it.
        hoja.Application.Visible = True
        hoja.SaveAs(fileName)
    End Sub

    ''' <summary>
    ''' Builds the InfControlPagoSueldo Crystal report for the current criteria and shows it
    ''' maximized in a new VerInformes window. Ver and reporte are shared variables, so each call
    ''' replaces the previous report object.
    ''' </summary>
    Private Sub infControlPagoSueldoIxbevo()
        Dim fechaAux As Date = CDate(Fecha2.FechaCadena)
        Ver = New VerInformes
        reporte = New Reportes.InfControlPagoSueldo
        Dim canDias As String
        Call DecimalMoneda()
        canDias = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Fecha2.FechaCadena & "') AND ANUAL", fechaAux.Year, EmpCodigo)
        If canDias = "" Or canDias = "0" Then
            Principal.mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha")
            Exit Sub
        End If
        reporte.SetDataSource(informe.InfControlPagoSueldo(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, TextBox1.Text, TextBox10.Text, canDias, canDecimales))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub
    ''' <summary>
    ''' Builds the InfSolicitudBanco report with the same criteria. Unlike the control report, it
    ''' passes no SUELDO argument.
    ''' </summary>
    Private Sub InfSolicitud()
        Dim fechaAux As Date = CDate(Fecha2.FechaCadena)
        Ver = New VerInformes
        reporte = New Reportes.InfSolicitudBanco
        Dim canDias As String
        Call DecimalMoneda()
        canDias = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Fecha2.FechaCadena & "') AND ANUAL", fechaAux.Year, EmpCodigo)
        If canDias = "" Or canDias = "0" Then
            Principal.mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha")
            Exit Sub
        End If
        reporte.SetDataSource(informe.InfSolicitud(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, canDias, canDecimales))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

    Private Sub cmdlimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdlimpiar.Click
        Limpiar()
    End Sub

    ''' <summary>
    ''' Fills a local InfControlPagoSueldo report and asks for a folder and then a file name. It
    ''' exports the report as .xls with ExportToDisk and opens the file. An empty name (including
    ''' Cancel on the InputBox) gives a default made of today's ddMMyyyy, the month number without
    ''' padding, and ddMMyyyy again.
    ''' </summary>
    Private Sub ExportarExcelDetalle()
        Dim canDia As String = ""
        canDia = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Fecha2.FechaCadena & "') AND ANUAL", CDate(Fecha2.FechaCadena).Year, EmpCodigo)
        If canDia = "" Or canDia = "0" Then
            Principal.mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha")
            Exit Sub
        End If
        Dim ar As System.Windows.Forms.FolderBrowserDialog
        Dim reporte As New Reportes.InfControlPagoSueldo
        reporte.SetDataSource(informe.InfControlPagoSueldo(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, TextBox1.Text, TextBox10.Text, canDia, canDecimales))
        ar = New System.Windows.Forms.FolderBrowserDialog
        ar.ShowNewFolderButton = True
        ar.RootFolder = System.Environment.SpecialFolder.Desktop

        If ar.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim ruta() As String
            Dim nomArchivo As String
            Dim resp As String
            Dim rutaCompleta As String
            Dim archivo As New System.Diagnostics.Process
            rutaCompleta = ar.SelectedPath
            ' The backslash is added only when missing, because a drive root such as the one the
            ' dialog returns already ends with one.
            If Not rutaCompleta.EndsWith("\") Then rutaCompleta = rutaCompleta & "\"
            resp = InputBox("Ingrese Nombre del Archivo", "Exportar a Excel")
            If resp = "" Then
                nomArchivo = Now.Today.ToString("ddMMyyyy") & Now.Month & Now.Today.ToString("ddMMyyyy")
            Else
                nomArchivo = resp
            End If

            reporte.ExportToDisk(ExportFormatType.Excel, rutaCompleta & nomArchivo & ".xls")
            ' The working directory is the part before the first colon plus ":", which is the
            ' drive. For a path without a colon, ruta(0) is the whole path.
            ruta = rutaCompleta.Split(":")
            archivo.StartInfo.WorkingDirectory = ruta(0) & ":"
            archivo.StartInfo.FileName = rutaCompleta & nomArchivo & ".xls"
            ' Start opens the .xls with the program associated with that extension. Close only
            ' releases this Process component and leaves the opened program running.
            archivo.Start()
            archivo.Close()
        End If
    End Sub

    ''' <summary>
    ''' A right-click on cmdcontrol asks for the output mode. "2" selects the Excel export and any
    ''' other answer, including Cancel, selects viewing. The choice stays in effect for later clicks
    ''' until it is changed here again.
    ''' </summary>
    Private Sub cmdcontrol_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdcontrol.MouseDown
        If e.Button = MouseButtons.Right Then
            Dim resp As String
            resp = InputBox("Ingrese el tipo de reporte" & ControlChars.CrLf & "1 Visualizar " & ControlChars.CrLf & "2 Exportar a Excell")
            If resp = "2" Then
                tipo = 1
            Else
                tipo = 0
            End If
        End If

    End Sub


    ''' <summary>
    ''' Loads the default currency (the first row returned by Predeterminado, ordered by PRIORIDAD)
    ''' into codmoneda, then its decimals and rates. With no row only a message is shown, and
    ''' codmoneda keeps its previous value.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Try
            errorMoneda = False
            Dim dtt As New DataTable
            dtt = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
            If dtt.Rows.Count <> 0 Then
                codmoneda = dtt.Rows(0).Item("CODMONEDA")
                ' MonedaCotizacion clears errorMoneda again on entry, so from here on only its own
                ' exception decides the flag.
                Call DecimalMoneda()
                Call MonedaCotizacion()
            Else
                Call Principal.mensaje("No existe una moneda predeterminada")
            End If
        Catch ex As Exception
            errorMoneda = True
            Call Principal.mensaje(ex.Message)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' The decimals come from MONEDA1, not from codmoneda. A DECIMALES value of 0 gives 0 places,
    ''' and any other value gives CANDECIMALESIMPORTE.
    ''' </summary>
    Private Sub DecimalMoneda()
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub
    ''' <summary>
    ''' Looks up the rates for codmoneda on the Fecha2 date and keeps the two sale rates from the
    ''' first row. When no row exists, a message is shown and the previous rates remain; errorMoneda
    ''' is set only when an exception is caught.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Dim dtt As New DataTable
        Try
            errorMoneda = False
            dtt = funcion.Moneda_Cotizacion(EmpCodigo, codmoneda, Fecha2.FechaCadena).Tables("Table")
            If dtt.Rows.Count <> 0 Then
                cotizacion1 = CDec(dtt.Rows(0).Item("COTIZACION1VENTA"))
                cotizacion2 = CDec(dtt.Rows(0).Item("COTIZACION2VENTA"))
            Else
                Call Principal.mensaje("No existe una cotización cargada para la fecha " & Fecha1.Text & "")
            End If
        Catch ex As Exception
            errorMoneda = True
            Call Principal.mensaje(ex.Message)
        Finally
            ' The table is disposed whether the lookup succeeds or fails.
            dtt.Dispose()
        End Try
    End Sub

    Private Sub Fecha3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha3.TextChanged

    End Sub

    ''' <summary>
    ''' Up goes to Fecha2 and Down goes to TextBox2, matching the Enter order.
    ''' </summary>
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up : Fecha2.Focus() : e.Handled = True
            Case Keys.Down : TextBox2.Focus() : e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Starting-employee field. It uses the same character filter and '*' lookup as the bank
    ''' fields, but the lookup searches EMPLEADO and also shows name, document and IPS number
    ''' columns. Label7 is filled with the trimmed surname and name of the chosen code.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox2.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox3.Tag = Campo_clave_tablas
                    TextBox3.Text = Campo_numero_tablas
                    Label7.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub

    ''' <summary>
    ''' descripcion_rango fills Label7 from the typed number and returns the message that is then
    ''' shown.
    ''' </summary>
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        Dim mensaje As String
        mensaje = funcion.descripcion_rango(TextBox3, Label7, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo)
        Principal.mensaje(mensaje)
    End Sub

    ''' <summary>
    ''' Up goes to TextBox3 and Down goes to TextBox1.
    ''' </summary>
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up : TextBox3.Focus() : e.Handled = True
            Case Keys.Down : TextBox1.Focus() : e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Ending-employee field; it mirrors TextBox3 but puts the chosen employee's name in Label4.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox1.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox2.Tag = Campo_clave_tablas
                    TextBox2.Text = Campo_numero_tablas
                    Label4.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Shows the control report when tipo is 0; cmdcontrol_Click calls it after VerificacionIPS. It
    ''' exits with a message when the business-day count for Fecha2's month is missing. Otherwise it
    ''' opens a new maximized VerInformes with the group tree hidden.
    ''' </summary>
    Private Sub infControlPagoSueldo()
        Dim fechaAux As Date = CDate(Fecha2.FechaCadena)
        Ver = New VerInformes
        reporte = New Reportes.InfControlPagoSueldo
        Dim canDias As String
        Call DecimalMoneda()
        canDias = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Fecha2.FechaCadena & "') AND ANUAL", fechaAux.Year, EmpCodigo)
        If canDias = "" Or canDias = "0" Then
            Principal.mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha")
            Exit Sub
        End If
        reporte.SetDataSource(informe.InfControlPagoSueldo(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, TextBox1.Text, TextBox10.Text, canDias, canDecimales))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

End Class
