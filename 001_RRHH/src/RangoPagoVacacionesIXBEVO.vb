' Collects a settlement period, a processing date, a credit date, a bank, a bank account and an
' optional employee-number range, then turns them into either a bank Excel sheet of vacation
' payments or a payroll control report. Load calls AsignarEventos, Limpiar, Texto and
' Configuraciones in that order, and closing writes the window state and gradient colours back to
' the same XML settings file. The bank button validates, sets the decimal count, loads rates, asks
' for a target file, builds the employee filter, pulls a DataSet from informe and writes it cell
' by cell through Excel interop. The control button validates, loads the default currency and its
' rates, runs the IPS generation, and then shows or exports a Crystal report depending on tipo.
' The fields codmoneda, cotizacion1, cotizacion2, canDecimales, condicion and datosMonedaOk carry
' state from one of these steps to the next.
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.IO
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports CrystalDecisions.ReportSource

Public Class RangoPagoVacacionesIXBEVO
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' SQL fragment built by ArmarCondicion and passed to informe.InfPagoVacacionesIXBEVO. It is
    ''' empty or starts with "AND", so it can only be appended after an existing WHERE clause.
    ''' Limpiar resets it.
    ''' </summary>
    Dim condicion As String
    Dim Color1 As String
    Dim Color2 As String
    ''' <summary>
    ''' Number of decimals passed to the reports. It is 0 when the DECIMALES column of MONEDA1 is 0,
    ''' and CANDECIMALESIMPORTE otherwise. Both DecimalMoneda and infVacacionesIxbevo set it.
    ''' </summary>
    Dim canDecimales As Integer
    ''' <summary>
    ''' Filled by VerificacionIPS from the TIPOMOVIMIENTOSUELDO row of the IPS movement, then passed
    ''' straight to SentGenerar.IPS.
    ''' </summary>
    Dim porcentaje As Decimal
    Dim importe As Decimal
    ''' <summary>
    ''' Output mode for cmdcontrol: 0 shows the Crystal report on screen and 1 exports it to Excel.
    ''' It starts at 0 and changes only through the right-click prompt in cmdcontrol_MouseDown.
    ''' </summary>
    Dim tipo As Integer

    Dim dtBanco As DataTable
    Private archivo As New RichTextBox
    Dim indice As Integer

    ''' <summary>
    ''' Currency code used for rate lookups and report calls. MonedaPredeterminada sets it from the
    ''' first default-currency row, and InformeExcel forces it to 1.
    ''' </summary>
    Dim codmoneda As Long
    ''' <summary>
    ''' Exchange rates are kept as text. Assigning the Decimal values from MonedaCotizacion converts
    ''' them using the current culture's number format. InformeExcel later overwrites cotizacion1
    ''' with the highest FACTORVENTA of currency 1, while cotizacion2 keeps the value from
    ''' MonedaCotizacion.
    ''' </summary>
    Dim cotizacion1 As String
    Dim cotizacion2 As String

    ''' <summary>
    ''' Runs the IPS generation step in VerificacionIPS and reports back a status string.
    ''' </summary>
    Dim SentGenerar As New MireVia.Generacion
    ''' <summary>
    ''' Gate for the currency steps. MonedaPredeterminada and InformeExcel set it to True before
    ''' loading. Only an exception inside MonedaPredeterminada or MonedaCotizacion sets it to False,
    ''' and callers stop when it is False. A lookup that returns no rows leaves it True.
    ''' </summary>
    Dim datosMonedaOk As Boolean

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' Color1 and Color2 are only set here. _Closing writes the pickers' current colours back to
    ''' ElriVo.xml.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Refresh forces OnPaintBackground to repaint the gradient with the newly picked colours.
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString

    End Sub

    ''' <summary>
    ''' Paints the client area with a diagonal gradient running from TopLeftColor to
    ''' BottomRightColor, in place of a flat background. Any error while building or using the brush
    ''' is swallowed, so painting never raises. For example, the brush constructor rejects an empty
    ''' rectangle, such as a minimised client area.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim b As Brush
        Try
            b = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, _
            Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(b, Me.ClientRectangle)
        Catch
        Finally
            ' b stays Nothing when the brush constructor throws, so the check is needed before
            ' Dispose.
            If (Not b Is Nothing) Then b.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The gradient is sized to the client rectangle, so it has to be repainted whenever the form
    ''' changes size.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Reads per-form settings from ElriVo.xml next to the executable, under
    ''' configuration/Usuario. An add entry keyed by the form name holds "1" for maximised. Keys
    ''' ending in Color1 and Color2 hold colour names. A missing file or section throws and stops
    ''' the load.
    ''' </summary>
    Private Sub Configuraciones()
        Dim ar As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
        Dim ubicacion As String = ar.Location
        Dim fipath As String = IO.Path.GetDirectoryName(ubicacion)
        ' The settings file is always looked up in the folder of the running assembly, not in the
        ' current working directory.
        Dim fi As New IO.FileInfo(fipath & "\ElriVo.xml")
        Dim doc As New Xml.XmlDocument
        doc.Load(fi.FullName)
        Dim nodos As Xml.XmlNode
        For Each nodos In doc.Item("configuration").Item("Usuario")
            If nodos.Name = "add" Then
                ' Each add entry is compared against all three keys independently: the bare form
                ' name for the window state, and the name with a Color1 or Color2 suffix for the
                ' two pickers.
                If nodos.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Only the exact text "1" maximises the form. Any other value, including "0",
                    ' gives a normal window.
                    If nodos.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If nodos.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    TopLeftColor.Color = ColorDesdeNombre(nodos.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If nodos.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(nodos.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Mirrors Configuraciones over the same file and section. It only updates add entries that
    ''' already exist, so a key missing from the file is never created and that setting is not
    ''' saved. The whole document is then written back.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim ar As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
        Dim ubicacion As String = ar.Location
        Dim fipath As String = IO.Path.GetDirectoryName(ubicacion)
        Dim fi As New IO.FileInfo(fipath & "\ElriVo.xml")
        Dim doc As New Xml.XmlDocument
        doc.Load(fi.FullName)
        Dim nodos As Xml.XmlNode
        For Each nodos In doc.Item("configuration").Item("Usuario")
            If nodos.Name = "add" Then
                If nodos.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Any state other than maximised, including minimised, is saved as "0".
                    If WindowState = FormWindowState.Maximized Then
                        nodos.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        nodos.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If nodos.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    nodos.Attributes.GetNamedItem("value").Value = TopLeftColor.Color.Name.ToString
                End If
                If nodos.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    nodos.Attributes.GetNamedItem("value").Value = BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        doc.Save(fi.FullName)
    End Sub
    ''' <summary>
    ''' Closes the form on Esc (27). It is not bound with Handles; Texto attaches it to the form's
    ''' KeyPress event.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 27 Then
            Close()
        End If
    End Sub
    ''' <summary>
    ''' Resets the criteria controls and the employee filter, then puts the period back to the
    ''' current month.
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


        ' When PAGOVACACIONES is 0, the user types the movement freely. Otherwise the box is
        ' locked, its Tag holds the movement code, and its text and Label11 show the number and
        ' description read from TIPOMOVIMIENTOSUELDO.
        If PAGOVACACIONES = 0 Then
            TextBox4.ReadOnly = False
        Else
            TextBox4.ReadOnly = True
            TextBox4.Tag = PAGOVACACIONES
            TextBox4.Text = funcion.Descripcion_Tabla("NUMTIPOMOV", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", CStr(PAGOVACACIONES), EmpCodigo)
            Label11.Text = funcion.Descripcion_Tabla("DESTIPOMOV", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", CStr(PAGOVACACIONES), EmpCodigo)
        End If

        ' The date is built as day/month/year text and parsed with CDate, which follows the
        ' current culture, so this relies on day-first date settings. Fecha1 becomes the 1st of
        ' the current month.
        Fecha1.Text = CDate("01/" & (Now.Month).ToString & "/" & Now.Year.ToString).ToShortDateString
        ' Fecha2 becomes the last day of the current month. For month 2 of a leap year,
        ' DaysInMonth gives 29 and the text parsed is "29/2/" followed by the year. This matches
        ' what Validaciones requires of Fecha2.
        Fecha2.Text = CDate(DateTime.DaysInMonth(Now.Year, Now.Month) & "/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString
    End Sub
    ''' <summary>
    ''' Sets the captions, hides cmdGenerar and hooks Salir to the form's KeyPress. Each call adds
    ''' another handler, and _Load is its only caller.
    ''' </summary>
    Private Sub Texto()
        Label12.Text = "Movimiento"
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

        AddHandler Me.KeyPress, AddressOf Me.Salir

    End Sub

    ''' <summary>
    ''' Limpiar runs before Configuraciones, so the default period is already filled in even if
    ''' reading the settings file throws.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call AsignarEventos(Me)
        Call Limpiar()
        Call Texto()
        Configuraciones()
    End Sub

    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click

    End Sub

    ''' <summary>
    ''' Currency data must be loaded first: MonedaPredeterminada sets codmoneda, canDecimales and
    ''' the rates, and VerificacionIPS needs all of them. The generation step runs before the
    ''' report, so the report reads data that has just been produced. Refresh repaints the form
    ''' after the progress bar work.
    ''' </summary>
    Private Sub cmdcontrol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdcontrol.Click
        If Validaciones() = True Then
            Call MonedaPredeterminada()
            If Not datosMonedaOk Then Exit Sub
            Call VerificacionIPS()
            Me.Refresh()
            If tipo = 0 Then Call infControlPagoSueldo() Else Call ExportarExcelDetalle()
        End If
    End Sub

    ''' <summary>
    ''' Looks up the working days for Fecha2's month and year, reads the IPS percentage, and runs
    ''' SentGenerar.IPS for the period ending at Fecha2. A missing day count stops the step before
    ''' anything is generated.
    ''' </summary>
    Private Sub VerificacionIPS()
        Dim cdhp As String = ""
        ' The month condition is folded into the key-column argument ahead of ANUAL, and the year
        ' of Fecha2 is supplied as the value.
        cdhp = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", _
                "MES = MONTH('" & Fecha2.FechaCadena & "') AND ANUAL", Year(CDate(Fecha2.FechaCadena)), _
                EmpCodigo)
        ' An empty result means no row exists for that month, and "0" means zero working days.
        ' Both cases block the generation.
        If cdhp = "" Or cdhp = "0" Then
            Call mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha", Nothing)
            Exit Sub
        End If
        porcentaje = CDec(funcion.Descripcion_Tabla("''), ISNULL(PORCENTAJE, 0", "TIPOMOVIMIENTOSUELDO", _
                     "CODTIPOMOV", _
                     IPS, _
                     EmpCodigo))

        ' Fecha2 is passed both as the period date and as the later date argument. The working-day
        ' count is converted to Decimal only here, after the check above.
        Dim pasaParam As String = SentGenerar.IPS(IPS, _
                                             Fecha2.FechaCadena, _
                                             UsuCodigo, _
                                             EmpCodigo, _
                                             codmoneda, _
                                             cotizacion1, _
                                             cotizacion2, _
                                             "", _
                                             porcentaje, _
                                             canDecimales, _
                                             HORASLABORALES, _
                                             DIASLABORALES, _
                                             VACACIONES, _
                                             MENSUAL, _
                                             DESTAJO, _
                                             JORNAL, _
                                             SUELDO, _
                                             HORASEXTRAS30, _
                                             CDec(cdhp), 0, _
                                             Fecha2.FechaCadena, _
                                             MDI.ProgressBar1)
        ' Failure is detected only by comparing against this exact message text. Any other
        ' returned string is treated as success.
        If pasaParam = "Ha ocurrido un error! El proceso de Generación ha sido cancelado." Then
            Exit Sub
        End If
        Call mensaje("El proceso de Generación ha terminado", Nothing)
    End Sub

    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' Enter moves through the fields in this order: Fecha1, Fecha2, TextBox3, TextBox2,
        ' TextBox1, TextBox10, Fecha4, Fecha3, and then the bank button.
        If KeyAscii = 13 Then
            Fecha2.Focus()
        End If
        If KeyAscii = 42 Then
        End If
    End Sub

    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            TextBox3.Focus()
        End If
        If KeyAscii = 42 Then
        End If
    End Sub

    ''' <summary>
    ''' Each key is first checked against StringCadena. Characters not in it are dropped, so Enter
    ''' and '*' take effect only if StringCadena contains them.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        ElseIf KeyAscii = 13 Then
            TextBox10.Focus()
        ElseIf KeyAscii = 42 Then ' presiono la tecla asterisco(*)
            ' '*' opens a lookup on BANCO. When a row is picked (key not 0), the key goes to Tag,
            ' the bank number to Text and the description to Label1. The asterisk itself is always
            ' swallowed.
            Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Cuenta Bancaria", "", "", "", "", "", "", "", "", "", "", "", "")
            If Not Campo_clave_tablas = 0 Then
                TextBox1.Tag = Campo_clave_tablas
                TextBox1.Text = Campo_numero_tablas
                Label1.Text = Campo_descripcion_tablas
            End If
            KeyAscii = 0
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        ElseIf KeyAscii = 13 Then
            Fecha4.Focus()
        ElseIf KeyAscii = 42 Then ' presiono la tecla asterisco(*)
            ' The account lookup is limited to accounts of the bank whose code is in TextBox1.Tag.
            ' Val turns an empty Tag into 0.
            Buscar_Tabla("CUENTABANCARIA", "DESCRIPCION", "CODBANCO", "NUMCUENTA", "Buscar Cuenta Bancaria", "CODBANCO = " & Val(TextBox1.Tag) & " AND CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
            If Not Campo_clave_tablas = 0 Then
                TextBox10.Tag = Campo_clave_tablas
                TextBox10.Text = Campo_numero_tablas
                Label22.Text = Campo_descripcion_tablas
            End If
            KeyAscii = 0
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub Fecha4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha4.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            Fecha3.Focus()
        End If
        ' '*' on a date field shows that control's own Mensaje text.
        If KeyAscii = 42 Then
            Call mensaje(Fecha4.Mensaje, Nothing)
        End If
    End Sub

    Private Sub Fecha3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            cmdbanco.Focus()
        End If
        If KeyAscii = 42 Then
            Call mensaje(Fecha3.Mensaje, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Up and Down arrows walk the same ring as Enter but in both directions, and they wrap: Up
    ''' from Fecha1 goes to Fecha3, and Down from Fecha3 goes back to Fecha1.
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
                TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub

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

    Private Sub Fecha4_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox10.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha3.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha3.KeyDown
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

    End Sub

    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated

    End Sub

    ''' <summary>
    ''' The message comes from descripcion_rango, which also receives Label1. Tag is then replaced
    ''' by the bank code found for the typed number, so Tag follows typed text as well as lookup
    ''' picks.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Call mensaje(funcion.descripcion_rango(TextBox1, Label1, "NUMBANCO", "BANCO", "DESBANCO", EmpCodigo), Nothing)
        TextBox1.Tag = funcion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo)
    End Sub

    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        ' A result of 0 means the typed account was not found for the bank in TextBox1.Tag. In
        ' that case the user is sent back to the bank field.
        If funcion.Validar_Tabla("CODBANCO", "CUENTABANCARIA", "CODBANCO = " & TextBox1.Tag & " AND NUMCUENTA", TextBox10.Text, EmpCodigo) = 0 Then
            Call mensaje("Este Banco no tiene una cuenta Asignada. Verifique.....", Nothing)
            TextBox1.Focus()
        Else
        End If
    End Sub

    Private Sub Fecha4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha4.Validated
        Call mensaje(Fecha4.Mensaje, Nothing)
    End Sub

    Private Sub Fecha3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.Validated
        Call mensaje(Fecha3.Mensaje, Nothing)
    End Sub

    ''' <summary>
    ''' Checks the criteria in a fixed order and stops at the first failure with a message, focusing
    ''' the offending field. Fecha1 and Fecha2 must be filled, Fecha2 must be the last day of its
    ''' month, Fecha4 and Fecha3 must be filled, and Fecha3 must not be earlier than Fecha4. Fecha1
    ''' is only required to be non-empty.
    ''' </summary>
    Public Function Validaciones() As Boolean
        Dim dDays As String

        If Fecha1.FechaCadena = "" Then
            Call mensaje("Ingrese una fecha", Nothing)
            Fecha1.Focus()
            Return False
        ElseIf Fecha2.FechaCadena = "" Then
            Call mensaje("Ingrese una fecha", Nothing)
            Fecha2.Focus()
            Return False
        Else
            Dim dDaysUltimo As Date
            Dim cadeUltimo(4) As String
            cadeUltimo(0) = CStr(DateTime.DaysInMonth(CDate(Fecha2.FechaCadena).Year, CDate(Fecha2.FechaCadena).Month))
            cadeUltimo(1) = "/"
            cadeUltimo(2) = CDate(Fecha2.FechaCadena).Month.ToString
            cadeUltimo(3) = "/"
            cadeUltimo(4) = CDate(Fecha2.FechaCadena).Year.ToString
            dDaysUltimo = CDate(String.Concat(cadeUltimo))
            dDays = dDaysUltimo.ToShortDateString

            ' Fecha2's text is compared with the last day of its own month, rebuilt as
            ' day/month/year. With Fecha2 set to the 15th of a 30-day month, the rebuilt day is
            ' 30, so 15 is not equal and the check fails.
            Dim UltimoDia As Date = CDate(Fecha2.Text)
            Dim dDaysUltimoDia As Date
            Dim cadeUltimoDia(4) As String
            cadeUltimoDia(0) = CStr(DateTime.DaysInMonth(CDate(Fecha2.FechaCadena).Year, CDate(Fecha2.FechaCadena).Month))
            cadeUltimoDia(1) = "/"
            cadeUltimoDia(2) = CDate(Fecha2.FechaCadena).Month.ToString
            cadeUltimoDia(3) = "/"
            cadeUltimoDia(4) = CDate(Fecha2.FechaCadena).Year.ToString
            dDaysUltimoDia = CDate(String.Concat(cadeUltimoDia))

            If UltimoDia <> dDaysUltimoDia.ToShortDateString Then
                Call mensaje("La fecha Hasta debe ser el ultimo dia del mes del Periodo de Liquidación", Nothing)
                Fecha2.Focus()
                Return False
            End If
            If Fecha4.FechaCadena = "" Then
                Call mensaje("Ingrese la Fecha de Proceso", Nothing)
                Fecha4.Focus()
                Return False
            End If
            If Fecha3.FechaCadena = "" Then
                Call mensaje("Ingresela fecha de Acreditación", Nothing)
                Fecha3.Focus()
                Return False
            End If
            ' Equal dates pass. Only a credit date earlier than the processing date is rejected.
            If CDate(Fecha3.FechaCadena) < CDate(Fecha4.FechaCadena) Then
                Call mensaje("La fecha de Acreditación debe ser mayor o igual a la Fecha de Proceso", Nothing)
                Fecha3.Focus()
                Return False
            End If
            Return True
        End If
    End Function

    ''' <summary>
    ''' The bank export also requires a bank number. The account field is not checked here; it is
    ''' validated only when TextBox10 loses focus.
    ''' </summary>
    Private Sub cmdbanco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdbanco.Click
        If Validaciones() = True Then
            If TextBox1.Text = "" Then
                Call mensaje("Ingrese un Banco", Nothing)
                Exit Sub
            End If
            Call infVacacionesIxbevo()
        End If
    End Sub

    Private Sub infVacacionesIxbevo()
        Ver = New VerInformes
        ' Same decimal rule as DecimalMoneda: the currency in MONEDA1 decides whether amounts are
        ' whole numbers.
        If CDbl(funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", CStr(MONEDA1), EmpCodigo)) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If

        Call InformeExcel()

    End Sub
    ''' <summary>
    ''' Builds the employee-number filter from TextBox3 (from) and TextBox2 (to), doubling single
    ''' quotes so the text stays inside the SQL literals. For example, from "100" with no upper
    ''' bound gives "AND E.NUMEMPLEADO &gt;= '100'". If both are empty, the filter is empty.
    ''' </summary>
    Private Sub ArmarCondicion()
        condicion = ""
        If TextBox3.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            condicion = condicion & "AND E.NUMEMPLEADO >= '" & TextBox3.Text.Replace("'", "''") & "' AND E.NUMEMPLEADO <= '" & TextBox2.Text.Replace("'", "''") & "' "
        End If
        If TextBox3.Text.Length <> 0 And TextBox2.Text.Length = 0 Then
            condicion = condicion & "AND E.NUMEMPLEADO >= '" & TextBox3.Text.Replace("'", "''") & "'"
        End If
        If TextBox3.Text.Length = 0 And TextBox2.Text.Length <> 0 Then
            condicion = condicion & "AND E.NUMEMPLEADO <= '" & TextBox2.Text.Replace("'", "''") & "' "
        End If
    End Sub
    ''' <summary>
    ''' Loads the rates, asks for the output file, then fetches the vacation-payment DataSet and
    ''' hands it to CreaObjetoExcel. A currency error or an empty file choice ends the step with
    ''' nothing written.
    ''' </summary>
    Private Sub InformeExcel()
        datosMonedaOk = True
        ' This call runs before codmoneda is set to 1 below, so it uses whatever value codmoneda
        ' already holds: the one left by MonedaPredeterminada, or 0 if that has not run.
        Call MonedaCotizacion()
        If Not datosMonedaOk Then Exit Sub
        Dim dlg As FolderBrowserDialog
        Dim dir As String
        Dim ds As DataSet
        Dim directorio As String = ""
        ds = New DataSet
        Dim I As Integer = 0
        ' cotizacion1 is replaced by the highest FACTORVENTA recorded for currency 1, no matter
        ' what MonedaCotizacion loaded.
        cotizacion1 = funcion.Descripcion_Tabla("MAX(FACTORVENTA)", "COTIZACION", _
                "CODMONEDA", 1, _
                EmpCodigo)
        codmoneda = 1
        dlg = New FolderBrowserDialog
        dlg.Description = "Seleccione una carpeta para exportar el Archivo"
        dlg.RootFolder = Environment.SpecialFolder.MyComputer
        directorio = ""
        ' The full file name chosen in dlExportar becomes the save path of the workbook.
        ' Cancelling leaves it empty, and only a message is shown.
        If Me.dlExportar.ShowDialog = Windows.Forms.DialogResult.OK Then
            directorio = Me.dlExportar.FileName
        End If
        If directorio Is Nothing Or directorio = "" Then
            Call mensaje("No ha Seleccionado directorio para exportar", Nothing)
        Else
            Call ArmarCondicion()
            ' Working days for Fecha2's month, this time passed as a month number, converted with
            ' CDec and sent to the report query.
            dir = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = " & CDate(Fecha2.FechaCadena).Month & " AND ANUAL", Year(CDate(Fecha2.FechaCadena)), EmpCodigo)
            ds = informe.InfPagoVacacionesIXBEVO(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox1.Tag, CDec(dir), canDecimales, codmoneda, cotizacion1, cotizacion2, UsuCodigo, SUELDO, condicion, PAGOVACACIONES)
            'ARMAR EXCEL 
            CreaObjetoExcel(ds, directorio)
        End If
    End Sub
    ''' <summary>
    ''' Starts an Excel instance, adds a workbook and fills its first sheet. Row 1 holds five
    ''' headers, and each row of the Detalle default view goes to the next row from row 2 on, so
    ''' Fila always equals I + 2. The data columns are Campo1, Numero2, Campo3, Campo4 and Campo5.
    ''' </summary>
    Public Sub CreaObjetoExcel(ByVal dsEx As DataSet, ByVal fileName As String)
        Dim dt As New DataTable()
        Dim app As New Excel.Application
        Dim Libro As Excel.Workbook = app.Workbooks.Add
        Dim Hoja As Excel.Worksheet = Libro.Worksheets(1)
        Dim I As Long
        Dim Fila As Long
        Dim RowCon As Long
        I = 0
        Fila = 1
        ' Headers are written inside the loop, so an empty view leaves even row 1 blank, and the
        ' sheet is still saved. The table is named "Detalle" here and "detalle" below; DataSet
        ' table lookup by name ignores case when only one table matches.
        For RowCon = 0 To dsEx.Tables("Detalle").DefaultView.Count - 1
            Fila = Fila + 1
            Hoja.Cells(1, 1) = "NRO_CTA"
            Hoja.Cells(1, 1).Font.Bold = False
            Hoja.Cells(1, 1).Font.Size = 11
            Hoja.Cells(1, 1).Font.Name = "Arial"


            Hoja.Range("A1", "A1").MergeCells = True
            Hoja.Range("A1", "A1").MergeCells = True
            Hoja.Range("A1", "A1").HorizontalAlignment = Excel.Constants.xlCenter
            Hoja.Range("A1", "A1").VerticalAlignment = Excel.Constants.xlCenter
            ' The last alignment set wins, so each header cell ends up left-aligned.
            Hoja.Range("A1", "A1").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft


            Hoja.Cells(1, 2) = "IMPORTE"
            Hoja.Cells(1, 2).Font.Bold = False
            Hoja.Cells(1, 2).Font.Name = "Arial"
            Hoja.Cells(1, 2).Font.Size = 11


            Hoja.Range("B1", "B1").MergeCells = True
            Hoja.Range("B1", "B1").MergeCells = True
            Hoja.Range("B1", "B1").HorizontalAlignment = Excel.Constants.xlCenter
            Hoja.Range("B1", "B1").VerticalAlignment = Excel.Constants.xlCenter
            Hoja.Range("B1", "B1").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Hoja.Cells(1, 3) = "NOMBRE"
            Hoja.Cells(1, 3).Font.Bold = False
            Hoja.Cells(1, 3).Font.Name = "Arial"
            Hoja.Cells(1, 3).Font.Size = 11

            Hoja.Range("C1", "C1").MergeCells = True
            Hoja.Range("C1", "C1").HorizontalAlignment = Excel.Constants.xlCenter
            Hoja.Range("C1", "C1").VerticalAlignment = Excel.Constants.xlCenter
            Hoja.Range("C1", "C1").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Hoja.Cells(1, 4) = "NRO_DOC"
            Hoja.Cells(1, 4).Font.Bold = False
            Hoja.Cells(1, 4).Font.Name = "Arial"
            Hoja.Cells(1, 4).Font.Size = 11


            Hoja.Range("D1", "D1").MergeCells = True
            Hoja.Range("D1", "D1").HorizontalAlignment = Excel.Constants.xlCenter
            Hoja.Range("D1", "D1").VerticalAlignment = Excel.Constants.xlCenter
            Hoja.Range("D1", "D1").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Hoja.Cells(1, 5) = "CARGO"
            Hoja.Cells(1, 5).Font.Bold = False
            Hoja.Cells(1, 5).Font.Name = "Arial"
            Hoja.Cells(1, 5).Font.Size = 11

            Hoja.Range("E1", "E1").MergeCells = True
            Hoja.Range("E1", "E1").HorizontalAlignment = Excel.Constants.xlCenter
            Hoja.Range("E1", "E1").VerticalAlignment = Excel.Constants.xlCenter
            Hoja.Range("E1", "E1").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft


            Hoja.Cells(Fila, 1) = dsEx.Tables("detalle").DefaultView.Item(I).Item("Campo1")
            Hoja.Cells(Fila, 1).Font.Name = "Arial"
            Hoja.Cells(Fila, 1).Font.Size = 8
            Hoja.Cells(Fila, 1).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft


            Hoja.Cells(Fila, 2) = dsEx.Tables("detalle").DefaultView.Item(I).Item("Numero2")
            Hoja.Cells(Fila, 2).Font.Name = "Arial"
            Hoja.Cells(Fila, 2).Font.Size = 8
            Hoja.Cells(Fila, 2).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Hoja.Cells(Fila, 3) = dsEx.Tables("detalle").DefaultView.Item(I).Item("Campo3")
            Hoja.Cells(Fila, 3).Font.Name = "Arial"
            Hoja.Cells(Fila, 3).Font.Size = 8
            Hoja.Cells(Fila, 3).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Hoja.Cells(Fila, 4) = dsEx.Tables("detalle").DefaultView.Item(I).Item("Campo4")
            Hoja.Cells(Fila, 4).Font.Name = "Arial"
            Hoja.Cells(Fila, 4).Font.Size = 8
            Hoja.Cells(Fila, 4).HorizontalAlignment = Excel.Constants.xlCenter
            Hoja.Cells(Fila, 4).VerticalAlignment = Excel.Constants.xlCenter
            Hoja.Cells(Fila, 4).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Hoja.Cells(Fila, 5) = dsEx.Tables("detalle").DefaultView.Item(I).Item("Campo5")
            Hoja.Cells(Fila, 5).Font.Name = "Arial"
            Hoja.Cells(Fila, 5).Font.Size = 8
            Hoja.Cells(Fila, 5).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            I = I + 1
        Next
        ' Excel is made visible before saving, and the instance is left open for the user after
        ' SaveAs.
        app.Visible = True
        Hoja.SaveAs(fileName)
    End Sub
    ''' <summary>
    ''' Builds the payroll control Crystal report for the period and shows it maximised in a
    ''' VerInformes window. Nothing is shown when the period has no working-day count.
    ''' </summary>
    Private Sub infControlPagoSueldo()
        Dim fecha_sueldo As Date = CDate(Fecha2.FechaCadena)
        Ver = New VerInformes
        Dim s As String
        reporte = New Reportes.InfControlPagoSueldo

        ' Sets canDecimales before the report query, which receives it as its last argument.
        Call DecimalMoneda()

        'CARGAR DIAS HABILES DEL PERIODO
        s = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", _
                "MES = MONTH('" & Fecha2.FechaCadena & "') AND ANUAL", Year(fecha_sueldo), _
                EmpCodigo)

        If s = "" Or s = "0" Then
            Call mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha", Nothing)
        Else
            reporte.SetDataSource(informe.InfControlPagoSueldo(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, TextBox1.Text, TextBox10.Text, CDec(s), canDecimales))
            Ver.MyCrystalReportViewer1.DisplayGroupTree = False
            Ver.MyCrystalReportViewer1.ReportSource = reporte
            Ver.WindowState = FormWindowState.Maximized
            Ver.Show()
        End If
    End Sub


    ''' <summary>
    ''' Same flow as infControlPagoSueldo, but for the bank request report through
    ''' informe.InfSolicitud, and without the SUELDO argument.
    ''' </summary>
    Private Sub InfSolicitud()
        Dim fecha_sueldo As Date = CDate(Fecha2.FechaCadena)
        Ver = New VerInformes
        Dim s As String
        reporte = New Reportes.InfSolicitudBanco

        Call DecimalMoneda()

        'CARGAR DIAS HABILES DEL PERIODO
        s = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", _
                "MES = MONTH('" & Fecha2.FechaCadena & "') AND ANUAL", Year(fecha_sueldo), _
                EmpCodigo)

        If s = "" Or s = "0" Then
            Call mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha", Nothing)
        Else
            reporte.SetDataSource(informe.InfSolicitud(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, CDec(s), canDecimales))
            Ver.MyCrystalReportViewer1.DisplayGroupTree = False
            Ver.MyCrystalReportViewer1.ReportSource = reporte
            Ver.WindowState = FormWindowState.Maximized
            Ver.Show()
        End If
    End Sub

    Private Sub cmdlimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdlimpiar.Click
        Call Limpiar()
    End Sub

    ''' <summary>
    ''' Exports the control report to a .xls file in a folder the user picks, then opens it. The
    ''' report data is built before the folder dialog, so cancelling the dialog discards it.
    ''' </summary>
    Private Sub ExportarExcelDetalle()
        Dim fecha_sueldo As Date = CDate(Fecha2.FechaCadena)
        Dim s As String
        s = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", _
        "MES = MONTH('" & Fecha2.FechaCadena & "') AND ANUAL", Year(fecha_sueldo), _
        EmpCodigo)
        If s = "" Or s = "0" Then
            Call mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha", Nothing)
        Else
            Dim reporte As New Reportes.InfControlPagoSueldo
            Dim dir As String
            reporte.SetDataSource(informe.InfControlPagoSueldo(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, TextBox1.Text, TextBox10.Text, CDec(s), canDecimales))
            Dim dlg As New FolderBrowserDialog
            dlg.ShowNewFolderButton = True
            dlg.RootFolder = Environment.SpecialFolder.Desktop
            If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                dir = dlg.SelectedPath
                ' The path is joined by plain concatenation, so it needs a trailing separator.
                If Not dir.EndsWith("\") Then dir = dir & "\"
                Dim nombre As String = InputBox("Ingrese Nombre del Archivo", "Exportar a Excel", "")
                If nombre = "" Then
                    ' With no name given, the file name is built from today's date text, the month
                    ' number and the date again. Slashes are replaced by dashes so the name stays
                    ' valid; the exact result depends on the culture's short date format.
                    nombre = Replace(CStr(Date.Today) & CStr(Now.Month) & CStr(Date.Today), "/", "-")
                End If
                Call reporte.ExportToDisk(ExportFormatType.Excel, dir + nombre + ".xls")
                Dim proceso As New Process
                Dim llegada() As String
                ' The working directory is the drive letter of the chosen folder followed by a
                ' colon.
                llegada = dir.Split(":")
                proceso.StartInfo.WorkingDirectory = llegada(0) & ":"
                proceso.StartInfo.FileName = dir & nombre & ".xls"
                ' The .xls opens in the program associated with it.
                proceso.Start()
                proceso.Close()
            End If
        End If
    End Sub

    Private Sub cmdcontrol_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdcontrol.MouseDown
        ' Only a right-click changes the mode. Answering "2" selects export; any other answer,
        ' including cancelling the prompt, selects on-screen view. The choice lasts for later
        ' clicks.
        If e.Button = MouseButtons.Right Then
            Dim respuesta As String = InputBox("Ingrese el tipo de reporte" & vbCrLf & "1 Visualizar " & vbCrLf & "2 Exportar a Excell")
            If respuesta = "2" Then
                tipo = 1
            Else
                tipo = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' The first row returned is taken as the default currency. Any error is reported and marks
    ''' the currency data as not loaded.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Try
            datosMonedaOk = True
            Dim tablaMon As New DataTable
            ' Asks Predeterminado for MONEDA rows with PRIORIDAD as its last argument. The "Table"
            ' table of the result is read.
            tablaMon = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")

            If tablaMon.Rows.Count <> 0 Then
                codmoneda = CLng(tablaMon.Rows(0).Item("CODMONEDA"))
                ' Decimals and rates are loaded only when a default currency exists. With no rows,
                ' a message is shown, but datosMonedaOk stays True and the caller carries on.
                Call DecimalMoneda()
                Call MonedaCotizacion()
            Else
                Call mensaje("No existe una moneda predeterminada", Nothing)
            End If
        Catch ex As Exception
            datosMonedaOk = False
            Call mensaje(ex.Message, Nothing)
        Finally
        End Try
    End Sub


    ''' <summary>
    ''' Decimal count comes from MONEDA1's DECIMALES, not from codmoneda: 0 means whole amounts, and
    ''' anything else means CANDECIMALESIMPORTE places.
    ''' </summary>
    Private Sub DecimalMoneda()
        If CDbl(funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", CStr(MONEDA1), EmpCodigo)) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub

    ''' <summary>
    ''' Rates are taken for the date in Fecha2 and stored as text in the current culture's number
    ''' format. Any exception is reported and marks the currency data as not loaded.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Dim tablaCot As New DataTable
        Try
            tablaCot = funcion.Moneda_Cotizacion(EmpCodigo, codmoneda, Fecha2.FechaCadena).Tables("Table")
            ' With no rate rows, the previous cotizacion values stay as they were and the flag is
            ' not cleared.
            If tablaCot.Rows.Count <> 0 Then
                cotizacion1 = CDec(tablaCot.Rows(0).Item("COTIZACION1VENTA"))
                cotizacion2 = CDec(tablaCot.Rows(0).Item("COTIZACION2VENTA"))
            Else
                Call mensaje("No existe una cotización cargada para la fecha " & Me.Fecha1.Text & "", Nothing)
            End If
        Catch ex As Exception
            datosMonedaOk = False
            Call mensaje(ex.Message, Nothing)
        Finally
            ' The table is disposed whether or not the lookup succeeded.
            tablaCot.Dispose()
        End Try
    End Sub

    Private Sub Fecha3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha3.TextChanged

    End Sub

    'Rango Empleados
    Private Sub TextBox3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        ' TextBox3 (from) and TextBox2 (to) sit between Fecha2 and TextBox1 in the arrow-key ring.
        Select Case e.KeyCode
            Case Keys.Up
                Fecha2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        ElseIf KeyAscii = 13 Then
            TextBox2.Focus()
        ElseIf KeyAscii = 42 Then ' presiono la tecla asterisco(*)
            ' Employee lookup on EMPLEADO, showing name, identity document and IPS number as extra
            ' columns. When a row is picked, Label7 shows the trimmed surname and first name read
            ' by the chosen employee code.
            Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
            If Not Campo_clave_tablas = 0 Then
                TextBox3.Tag = Campo_clave_tablas
                TextBox3.Text = Campo_numero_tablas
                Label7.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
            End If
            KeyAscii = 0
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged
    End Sub

    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        ' descripcion_rango gets the label and returns the text to show. Its result is displayed
        ' in any case, and the caller does not block on it.
        Dim msg As String = funcion.descripcion_rango(TextBox3, Label7, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo)
        Call mensaje(msg, Nothing)
    End Sub

    Private Sub TextBox2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        ElseIf KeyAscii = 13 Then
            TextBox1.Focus()
        ElseIf KeyAscii = 42 Then ' presiono la tecla asterisco(*)
            ' Same lookup as the from field, filling TextBox2's Tag, Text and Label4 for the upper
            ' bound of the range.
            Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
            If Not Campo_clave_tablas = 0 Then
                TextBox2.Tag = Campo_clave_tablas
                TextBox2.Text = Campo_numero_tablas
                Label4.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
            End If
            KeyAscii = 0
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged
    End Sub

    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Dim msg As String = funcion.descripcion_rango(TextBox2, Label4, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo)
        Call mensaje(msg, Nothing)
    End Sub

    Private Sub Fecha2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha2.TextChanged

    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    Private Sub Fecha1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha1.TextChanged

    End Sub
End Class
