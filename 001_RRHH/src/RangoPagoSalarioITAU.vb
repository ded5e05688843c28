' Collects a payroll period, processing and crediting dates, a bank and account, and optional
' ranges of settlement types and employees, then either shows a Crystal Reports control listing or
' writes the bank transfer rows to TRANSFER.txt in a folder the user picks. Both outputs first
' pass Validaciones, then load the default currency's decimals and exchange rates into form
' fields. They also build the SQL filter in condicion with ArmarCondicion and hand all of this,
' with many shared module values, to the informe queries. On load the form resets fields to the
' current month, sets captions, and reads window state and gradient colours from ElriVo.xml; on
' closing it writes them back. Enter, the arrow keys and '*' drive focus moves and lookups across
' the input boxes.
Imports System.ComponentModel
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Xml

Public Class RangoPagoSalarioITAU
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' SQL fragment of extra "AND ..." filters for employee and settlement-type ranges; rebuilt by
    ''' ArmarCondicion before each query and emptied by Limpiar.
    ''' </summary>
    Dim condicion As String
    Dim Color1 As String
    Dim Color2 As String
    ''' <summary>
    ''' Decimal places passed to both queries; DecimalMoneda sets it to 0 or to CANDECIMALESIMPORTE.
    ''' </summary>
    Dim canDecimales As Integer
    ''' <summary>
    ''' Percentage read for the IPS movement type, used only by VerificacionIPS.
    ''' </summary>
    Dim porcentaje As Decimal
    Dim importe As Decimal
    ''' <summary>
    ''' Output choice for the control button: 0 shows the report, 1 is set by a right-click answer
    ''' of "2"; it starts at 0.
    ''' </summary>
    Dim tipo As Integer
    ''' <summary>
    ''' Rows returned for the transfer file; each row becomes one text line.
    ''' </summary>
    Dim dtBanco As DataTable
    ''' <summary>
    ''' Off-screen RichTextBox used as a text buffer: cleared, filled line by line, then saved as
    ''' plain text.
    ''' </summary>
    Dim archivo As New RichTextBox
    ''' <summary>
    ''' Form-level loop counter shared by both row loops in GenerarTxtItau.
    ''' </summary>
    Dim i As Integer
    ''' <summary>
    ''' Code of the default currency, set by MonedaPredeterminada and used for the exchange-rate
    ''' lookup and the export query.
    ''' </summary>
    Dim codmoneda As Long
    ''' <summary>
    ''' Both rates are converted with CDec and then stored as strings; they keep their last values
    ''' when no rate row is found.
    ''' </summary>
    Dim cotizacion1 As String
    Dim cotizacion2 As String
    ''' <summary>
    ''' Generation object whose IPS method VerificacionIPS calls.
    ''' </summary>
    Dim SentGenerar As New MireVia.Generacion

#Region "BACKCOLOR"

    ''' <summary>
    ''' Color1 and Color2 hold the color names of the last change.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Refresh runs before the names are stored, so the repaint already uses the pickers' new
        ' colours.
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Fills the client area with a diagonal gradient from TopLeftColor to BottomRightColor; the
    ''' empty Catch drops any error, such as the one LinearGradientBrush raises for a zero-width or
    ''' zero-height rectangle when the form is minimised.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        Try
            Using br As Drawing2D.LinearGradientBrush = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
                e.Graphics.FillRectangle(br, Me.ClientRectangle)
            End Using
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' A gradient is sized to the client rectangle, so every resize repaints it at the new size.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub
#End Region

#Region "Funciones del Formulario"

    ''' <summary>
    ''' Reads ElriVo.xml from the folder of the running assembly and applies the "add" entries
    ''' under configuration/Usuario. A key equal to this form's Name sets the window state ("1"
    ''' maximizes, anything else is normal). A key of Name plus "Color1" or "Color2" holds a color
    ''' name. The file and that element must exist, or Load or the loop throws.
    ''' </summary>
    Private Sub Configuraciones()
        Dim p_Assembly As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly

        Dim miConfiguracion As String
        miConfiguracion = p_Assembly.Location

        Dim ubicacionConfiguracion As String

        ubicacionConfiguracion = System.IO.Path.GetDirectoryName(miConfiguracion)

        ' The settings file sits next to the running assembly, not in the working directory.
        Dim appConfig As IO.FileInfo = New IO.FileInfo(ubicacionConfiguracion & "\ElriVo.xml")

        Dim objDom As XmlDocument = New XmlDocument
        objDom.Load(appConfig.FullName)

        Dim child As XmlNode

        ' Non-"add" children under Usuario are skipped; one entry can match at most one of the
        ' three keys.
        For Each child In objDom("configuration")("Usuario")
            If child.Name = "add" Then
                If child.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If child.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If child.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    Me.TopLeftColor.Color = ColorDesdeNombre(child.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If child.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(child.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Saves window state and colours back into ElriVo.xml. Only existing "add" entries whose key
    ''' matches are overwritten; no entry is created, so a key missing from the file is never
    ''' stored. The file and element must exist as for Configuraciones.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim p_Assembly As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
        Dim miConfiguracion As String
        miConfiguracion = p_Assembly.Location
        Dim ubicacionConfiguracion As String = System.IO.Path.GetDirectoryName(miConfiguracion)
        Dim appConfig As IO.FileInfo = New IO.FileInfo(ubicacionConfiguracion & "\ElriVo.xml")
        Dim objDom As XmlDocument = New XmlDocument
        objDom.Load(appConfig.FullName)
        Dim child As XmlNode

        For Each child In objDom("configuration")("Usuario")
            If child.Name = "add" Then
                If child.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        child.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        child.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If child.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    ' The colours that the pickers show now are written.
                    child.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If child.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    child.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' Saving rewrites the whole document to the same path it was loaded from.
        objDom.Save(appConfig.FullName)
    End Sub
    ''' <summary>
    ''' Attached to the form's KeyPress in Texto; character code 27 (Escape) closes the form.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim teclapre As Short = Asc(e.KeyChar)

        If teclapre = 27 Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Empties every criterion box and description label, then presets the period to the current
    ''' calendar month. Fecha3 and Fecha4 are only reset, so the processing and crediting dates must
    ''' be typed each time.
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

        ' Builds "01/month/year" and lets CDate parse it, so the result depends on the current
        ' culture's date order.
        Fecha1.Text = CDate("01/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString
        ' DaysInMonth gives the last day, e.g. month 4 yields "30/4/year", matching the rule in
        ' Validaciones that Fecha2 be the month's last day.
        Fecha2.Text = CDate(DateTime.DaysInMonth(Now.Year, Now.Month) & "/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString

    End Sub
    ''' <summary>
    ''' Sets captions and the cleaner's tooltip and hides cmdGenerar, whose Click handler is empty.
    ''' </summary>
    Private Sub Texto()
        Me.Label14.Text = "Desde Fecha"
        Me.Label9.Text = "Hasta Fecha"
        Me.Label5.Text = "Fecha de Proceso"
        Me.Label6.Text = "Fecha de Acreditación"
        Me.Label2.Text = "Banco*"
        Me.Label3.Text = "Cuenta Bancaria*"
        Me.Label18.Text = "Hora"
        Me.Label15.Text = "Desde Empleado*"
        Me.Label8.Text = "Hasta Empleado*"

        Me.cmdlimpiar.Text = "&Limpiar"
        Me.cmdcontrol.Text = "&Generar Listado Control"
        Me.cmdbanco.Text = "&Generar Banco Txt"

        Me.Label10.Text = "Desde Tipo Liquidación*"
        Me.Label12.Text = "Hasta Tipo Liquidación*"
        Me.cmdGenerar.Visible = False
        'Etiquetar herramientas
        Me.Tool1.SetToolTip(Me.cmdlimpiar, "Limpia los criterios del informe")

        ' Each call of Texto adds one more Salir handler; _Load calls it once.
        AddHandler Me.KeyPress, AddressOf Salir

    End Sub
    ''' <summary>
    ''' Limpiar runs before Configuraciones, so stored colours and window state are applied after
    ''' the fields have their defaults.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Call Limpiar()
        Call Texto()
        Call Configuraciones()

    End Sub
    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click

    End Sub
    ''' <summary>
    ''' Shows the control listing: looks up the working days for Fecha2's month, builds the filter,
    ''' then fills a Crystal report from informe.InfControlPagoSueldoItau in a maximised viewer.
    ''' Callers must have run Validaciones and MonedaPredeterminada first, since the call reads the
    ''' dates and currency fields.
    ''' </summary>
    Private Sub infControlPagoSueldoItau()
        Dim cantidadDias As String
        Dim fecha As DateTime
        fecha = Fecha2.FechaCadena
        ' The lookup must return a number, because CDec converts it when the query is called.
        cantidadDias = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = " & fecha.Month & " AND ANUAL", fecha.Year, EmpCodigo)

        Ver = New VerInformes
        reporte = New Reportes.infPlanillaBancoItau
        ' condicion must be rebuilt here, since the query reads it, and canDecimales is recomputed
        ' just before it is passed.
        Call ArmarCondicion()
        Call DecimalMoneda()
        ' The dates go in the order From, To, Crediting (Fecha3), Processing (Fecha4); the bank is
        ' passed both as number (Text) and key (Tag).
        reporte.SetDataSource(informe.InfControlPagoSueldoItau(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, TextBox1.Text, TextBox10.Text, CDec(cantidadDias), canDecimales, condicion, 1, TextBox1.Tag, TextBox4.Text, DateTimePicker1.Value.ToLongTimeString, TextBox2.Text, TextBox5.Text, Label7.Text, Label11.Text, CODEMPRESABANCO, CODCONTRATOEMPRESA, CODEMPRESABANCOOTROS, TIPOPAGASTO))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub
    ''' <summary>
    ''' Validates, loads currency data, and shows the report only when tipo is 0; an exception from
    ''' the currency load shows its message and stops. With tipo 1 nothing more is done here.
    ''' </summary>
    Private Sub cmdcontrol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdcontrol.Click
        If Validaciones() Then
            Try
                Call MonedaPredeterminada()
            Catch ex As Exception
                Mensaje(ex.Message)
                Exit Sub
            End Try
            Me.Refresh()
            ' Refresh first repaints the form after the message boxes that may have appeared.
            If tipo = 0 Then
                infControlPagoSueldoItau()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs the IPS generation for Fecha2's month. It stops with a message if no working-day count
    ''' is stored or the count is "0". Otherwise it reads the IPS percentage and calls
    ''' SentGenerar.IPS with the progress bar.
    ''' </summary>
    Private Sub VerificacionIPS()
        Dim cantidadDias As String = ""
        cantidadDias = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Fecha2.FechaCadena & "') AND ANUAL", Year(Fecha2.FechaCadena), EmpCodigo)
        ' Both an empty result and "0" mean the working days were not entered for the period.
        If cantidadDias = "" Or cantidadDias = "0" Then
            Mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha")
            Exit Sub
        Else
            porcentaje = funcion.Descripcion_Tabla(",ISNULL(PORCENTAJE, 0", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", IPS, EmpCodigo)
            Dim resultado As String = SentGenerar.IPS(IPS, Fecha2.FechaCadena, UsuCodigo, EmpCodigo, codmoneda, cotizacion1, cotizacion2, "", porcentaje, canDecimales, HORASLABORALES, DIASLABORALES, VACACIONES, MENSUAL, DESTAJO, JORNAL, SUELDO, HORASEXTRAS30, cantidadDias, 0, Fecha2.FechaCadena, MDI.ProgressBar1)
            ' Only this exact error text counts as failure, and then no completion message is
            ' shown.
            If resultado = "Ha ocurrido un error! El proceso de Generación ha sido cancelado." Then
                Exit Sub
            End If
            Mensaje("El proceso de Generación ha terminado")
        End If
    End Sub
    ''' <summary>
    ''' In this and the other date boxes, Enter (13) moves to the next field and '*' (42) shows the
    ''' control's Mensaje text.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim teclapres As Short = Asc(e.KeyChar)
        If teclapres = 13 Then
            Fecha2.Focus()
        End If
        If teclapres = 42 Then
            Mensaje(Fecha1.Mensaje)
        End If
    End Sub
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim teclapres As Short = Asc(e.KeyChar)
        If teclapres = 13 Then
            TextBox2.Focus()
        End If
        If teclapres = 42 Then
            Mensaje(Fecha2.Mensaje)
        End If
    End Sub
    ''' <summary>
    ''' Bank box: keys not found in StringCadena are swallowed. Enter and '*' act only when
    ''' StringCadena contains them, because otherwise teclapres is already 0 here. '*' opens the
    ''' bank lookup, and a chosen row fills Tag with the key, Text with the number and Label1 with
    ''' the name.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim teclapres As Short = Asc(e.KeyChar)
        'Valida que solo sean alfanumérico
        If InStr(StringCadena, Chr(teclapres)) = 0 Then
            ' A zeroed key is marked handled at the end, so it never reaches the box.
            teclapres = 0
        End If
        If teclapres = 13 Then
            TextBox10.Focus()
        End If
        If teclapres = 42 Then
            Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Cuenta Bancaria")
            ' Parsed as (Campo_clave_tablas = 0) = False, i.e. a lookup returning key 0 changes
            ' nothing.
            If Campo_clave_tablas = 0 = False Then
                Me.TextBox1.Tag = Campo_clave_tablas
                Me.TextBox1.Text = Campo_numero_tablas
                Me.Label1.Text = Campo_descripcion_tablas
            End If
            teclapres = 0
        End If
        ' '*' is also zeroed above, so the asterisk is never typed into the box.
        If teclapres = 0 Then e.Handled = True

    End Sub
    ''' <summary>
    ''' Account box; same character filtering as the bank box, with '*' listing only accounts of the
    ''' bank key in TextBox1.Tag.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim teclapres As Short = Asc(e.KeyChar)
        'Valida que solo sean alfanumérico
        If InStr(StringCadena, Chr(teclapres)) = 0 Then
            teclapres = 0
        End If
        If teclapres = 13 Then
            Fecha4.Focus()
        End If
        If teclapres = 42 Then
            ' Val of an empty or missing Tag is 0, so the bank must be validated or picked first
            ' for the filter to match any account.
            Buscar_Tabla("CUENTABANCARIA", "DESCRIPCION", "CODBANCO", "NUMCUENTA", "Buscar Cuenta Bancaria", "CODBANCO = " & Val(Me.TextBox1.Tag) & " AND CODEMPRESA = ")
            If Campo_clave_tablas = 0 = False Then
                Me.TextBox10.Tag = Campo_clave_tablas
                Me.TextBox10.Text = Campo_numero_tablas
                Me.Label22.Text = Campo_descripcion_tablas
            End If
            teclapres = 0
        End If

        If teclapres = 0 Then e.Handled = True
    End Sub
    Private Sub Fecha4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha4.KeyPress
        Dim teclapres As Short = Asc(e.KeyChar)
        If teclapres = 13 Then
            Fecha3.Focus()
        End If
        If teclapres = 42 Then
            Mensaje(Fecha4.Mensaje)
        End If
    End Sub
    Private Sub Fecha3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim teclapres As Short = Asc(e.KeyChar)
        If teclapres = 13 Then
            cmdbanco.Focus()
        End If
        If teclapres = 42 Then
            Mensaje(Fecha3.Mensaje)
        End If
    End Sub
    ''' <summary>
    ''' Arrow handlers form one cycle: Fecha1, Fecha2, TextBox1, TextBox10, Fecha4, Fecha3 and back
    ''' to Fecha1; Up goes backwards, Down forwards.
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
                Me.Fecha1.Focus()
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
    ''' <summary>
    ''' Each date box shows its Mensaje when it loses focus after validation.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje)
    End Sub
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)
    End Sub
    ''' <summary>
    ''' Shows the bank description message and stores the bank key found for the typed number in
    ''' Tag; the account lookup and checks, and both output queries, read that Tag.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Mensaje(funcion.descripcion_rango(TextBox1, Me.Label1, "NUMBANCO", "BANCO", "DESBANCO", EmpCodigo))
        Me.TextBox1.Tag = funcion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", Me.TextBox1.Text, EmpCodigo)

    End Sub
    ''' <summary>
    ''' Checks that the typed account belongs to the bank in TextBox1.Tag; a 0 result sends focus
    ''' back to the bank box.
    ''' </summary>
    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        If funcion.Validar_Tabla("CODBANCO", "CUENTABANCARIA", "CODBANCO = " & Val(Me.TextBox1.Tag) & " AND NUMCUENTA", Me.TextBox10.Text, EmpCodigo) = 0 Then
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
    ''' <summary>
    ''' Returns True only when all checks pass. The bank must be filled, the account numeric, and
    ''' From and To set. To must be the last day of its month and share month and year with From,
    ''' and the processing and crediting dates must be set, with crediting not earlier than
    ''' processing. Each failure shows a message and usually focuses the field.
    ''' </summary>
    Function Validaciones() As Boolean
        Dim ultimodia As String
        ' This branch and the non-numeric account branch set no return value, so the function
        ' returns the default False.
        If TextBox1.Text = "" Then
            Mensaje("Ingrese un Banco")
        Else
            If Not IsNumeric(TextBox10.Text) Then
                Mensaje("La Cuenta Bancaria ingresada debe ser Numérico... Atención")
                TextBox10.Focus()
            Else

                If Fecha1.FechaCadena = "" Then
                    Mensaje("Ingrese una fecha")
                    Fecha1.Focus()
                    Return False
                Else
                    If Fecha2.FechaCadena = "" Then
                        Mensaje("Ingrese una fecha")
                        Fecha2.Focus()
                        Return False
                    Else
                        ultimodia = CDate(DateTime.DaysInMonth(CDate(Fecha2.FechaCadena).Year, CDate(Fecha2.FechaCadena).Month) & "/" & CDate(Fecha2.FechaCadena).Month.ToString & "/" & CDate(Fecha2.FechaCadena).Year.ToString).ToShortDateString
                        ' Rebuilds the last day of Fecha2's month and compares, e.g. a To date on
                        ' day 29 of a 30-day month fails here.
                        If CDate(Fecha2.Text) <> CDate(CDate(DateTime.DaysInMonth(CDate(Fecha2.FechaCadena).Year, CDate(Fecha2.FechaCadena).Month) & "/" & CDate(Fecha2.FechaCadena).Month.ToString & "/" & CDate(Fecha2.FechaCadena).Year.ToString).ToShortDateString) Then
                            Mensaje("La fecha Hasta debe ser el ultimo dia del mes del Periodo de Liquidación")
                            Fecha2.Focus()
                            Return False
                        End If
                        If Fecha1.FechaCadena <> "" Then
                            ' "=" and "<>" share precedence and bind left to right, so each test
                            ' is (a <> b) = True; a mismatch also clears Fecha2.
                            If Fecha1.FechaDate.Month <> Fecha2.FechaDate.Month = True Or Fecha1.FechaDate.Year <> Fecha2.FechaDate.Year = True Then
                                Mensaje("La Fecha desde debe ser del mismo mes y del mismo año que la Fecha hasta")
                                Me.Fecha2.ResetText()
                                Fecha2.Focus()
                                Return False
                            End If
                        End If
                        ' Given the same-month check above, this only rejects a From day later
                        ' than the To day.
                        If Fecha2.FechaDate < Fecha1.FechaDate Then
                            Mensaje("La fecha debe ser mayor")
                            Fecha2.Focus()
                            Return False
                        End If

                        If Me.Fecha4.FechaCadena = "" Then
                            Mensaje("Ingrese la Fecha de Proceso")
                            Fecha4.Focus()
                            Return False
                        End If

                        If Me.Fecha3.FechaCadena = "" Then
                            Mensaje("Ingresela fecha de Acreditación")
                            Fecha3.Focus()
                            Return False
                        Else

                            ' Equal processing and crediting dates pass.
                            If CDate(Me.Fecha3.FechaCadena) < CDate(Me.Fecha4.FechaCadena) Then
                                Mensaje("La fecha de Acreditación debe ser mayor o igual a la Fecha de Proceso")
                                Fecha3.Focus()
                                Return False
                            End If


                        End If

                        ' Reached only after every Return False above was skipped.
                        Validaciones = True

                    End If
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Appends up to two range filters, each starting with "AND " so it can follow an existing
    ''' WHERE. Quotes are doubled before the text goes into SQL. An empty bound drops that side,
    ''' e.g. TextBox4 "10" and TextBox3 empty give "AND E.NUMEMPLEADO &gt;= '10'".
    ''' </summary>
    Private Sub ArmarCondicion()
        condicion = ""
        ' TextBox4 is the lower and TextBox3 the upper employee number; both empty adds no
        ' employee filter.
        If Me.TextBox4.Text.Length <> 0 And Me.TextBox3.Text.Length <> 0 Then
            condicion = condicion & "AND E.NUMEMPLEADO >= '" & Me.TextBox4.Text.Replace("'", "''") & "' AND E.NUMEMPLEADO <= '" & Me.TextBox3.Text.Replace("'", "''") & "' "
        End If
        If Me.TextBox4.Text.Length <> 0 And Me.TextBox3.Text.Length = 0 Then
            condicion = condicion & "AND E.NUMEMPLEADO >= '" & Me.TextBox4.Text.Replace("'", "''") & "'"
        End If
        If Me.TextBox4.Text.Length = 0 And Me.TextBox3.Text.Length <> 0 Then
            condicion = condicion & "AND E.NUMEMPLEADO <= '" & Me.TextBox3.Text.Replace("'", "''") & "' "
        End If

        ' TextBox2 is the lower and TextBox5 the upper settlement-type number, handled like the
        ' employee bounds.
        If Me.TextBox2.Text.Length <> 0 And Me.TextBox5.Text.Length <> 0 Then
            condicion = condicion & "AND TL.NUMLIQUIDACION >= '" & Me.TextBox2.Text.Replace("'", "''") & "' AND TL.NUMLIQUIDACION <= '" & Me.TextBox5.Text.Replace("'", "''") & "' "
        End If

        If Me.TextBox2.Text.Length <> 0 And Me.TextBox5.Text.Length = 0 Then
            condicion = condicion & "AND TL.NUMLIQUIDACION >= '" & Me.TextBox2.Text.Replace("'", "''") & "'"
        End If
        If Me.TextBox2.Text.Length = 0 And Me.TextBox5.Text.Length <> 0 Then
            condicion = condicion & "AND TL.NUMLIQUIDACION <= '" & Me.TextBox5.Text.Replace("'", "''") & "' "
        End If
    End Sub
    ''' <summary>
    ''' Writes the transfer file: validates, looks up the working days, builds the filter, asks for
    ''' a folder, loads currency data and runs informe.InfPagoSalarioItau22. One text line per
    ''' returned row goes to TRANSFER.txt in that folder.
    ''' </summary>
    Private Sub GenerarTxtItau()
        If Validaciones() Then

            Dim fecha As DateTime
            fecha = Fecha2.FechaCadena
            Dim cantidadDias As String
            ' As in the report path, CDec of this value runs when the query is called, so it must
            ' be numeric.
            cantidadDias = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = " & fecha.Month & " AND ANUAL", fecha.Year, EmpCodigo)
            Call ArmarCondicion()
            Dim folderBrowserDialog1 As New System.Windows.Forms.FolderBrowserDialog
            ' Set options
            folderBrowserDialog1.Description = "Seleccione una carpeta para exportar el Archivo"
            folderBrowserDialog1.RootFolder = System.Environment.SpecialFolder.Desktop
            ' Cancelling the dialog only shows a message; nothing is queried or written.
            If folderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim carpeta As String = folderBrowserDialog1.SelectedPath
                folderBrowserDialog1.Dispose()
                ' The buffer keeps text from an earlier export until cleared here.
                archivo.Clear()
                Try
                    ' Currency and rates are loaded after the folder choice and before the query
                    ' that takes codmoneda and both rates.
                    MonedaPredeterminada()
                Catch ex As Exception
                    Mensaje(ex.Message)
                    Exit Sub
                End Try
                ' Unlike the report query, this one also receives the settlement-type keys from
                ' TextBox2.Tag and TextBox5.Tag, the user code and the exchange rates.
                dtBanco = informe.InfPagoSalarioItau22(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox1.Tag, CDec(cantidadDias), canDecimales, codmoneda, cotizacion1, cotizacion2, UsuCodigo, condicion, 1, DateTimePicker1.Value.ToLongTimeString, Me.TextBox2.Text, Me.TextBox5.Text, Label7.Text, Label11.Text, Me.TextBox2.Tag, Me.TextBox5.Tag, CODEMPRESABANCO, CODCONTRATOEMPRESA, CODEMPRESABANCOOTROS, TIPOPAGASTO)
                ' With no rows the method exits before writing, so no file is created or changed.
                If dtBanco.Rows.Count = 0 Then
                    Mensaje("No existen datos para exportar")
                    Exit Sub
                End If
                ' Each line is the 22 named columns joined with no separator, so every field's
                ' width and padding must already come from the query; each line ends with CRLF.
                For i = 0 To dtBanco.Rows.Count - 2
                    archivo.AppendText(dtBanco.Rows(i).Item("ITIREG") & _
                                  dtBanco.Rows(i).Item("ITITRA") & _
                                  dtBanco.Rows(i).Item("ICDSRV") & _
                                  dtBanco.Rows(i).Item("ICTDEB") & _
                                  dtBanco.Rows(i).Item("IBCOCR") & _
                                  dtBanco.Rows(i).Item("ICTCRE") & _
                                  dtBanco.Rows(i).Item("ITCRDB") & _
                                  dtBanco.Rows(i).Item("IORDEN") & _
                                  dtBanco.Rows(i).Item("IMONED") & _
                                  dtBanco.Rows(i).Item("IMTOTR") & _
                                  dtBanco.Rows(i).Item("IMTOT2") & _
                                  dtBanco.Rows(i).Item("INRODO") & _
                                  dtBanco.Rows(i).Item("ITIFAC") & _
                                  dtBanco.Rows(i).Item("INRFAC") & _
                                  dtBanco.Rows(i).Item("INRCUO") & _
                                  dtBanco.Rows(i).Item("IFCHCR") & _
                                  dtBanco.Rows(i).Item("IFCHC2") & _
                                  dtBanco.Rows(i).Item("ICEPTO") & _
                                  dtBanco.Rows(i).Item("INRREF") & _
                                  dtBanco.Rows(i).Item("IFECCA") & _
                                  dtBanco.Rows(i).Item("IHORCA") & _
                                  dtBanco.Rows(i).Item("IUSUCA") & vbCrLf)
                Next
                ' This loop runs exactly once, for the last row, with the same layout, so the file
                ' ends with a CRLF too; with one row the first loop runs zero times.
                For i = dtBanco.Rows.Count - 1 To dtBanco.Rows.Count - 1
                    archivo.AppendText(dtBanco.Rows(i).Item("ITIREG") & _
                                  dtBanco.Rows(i).Item("ITITRA") & _
                                  dtBanco.Rows(i).Item("ICDSRV") & _
                                  dtBanco.Rows(i).Item("ICTDEB") & _
                                  dtBanco.Rows(i).Item("IBCOCR") & _
                                  dtBanco.Rows(i).Item("ICTCRE") & _
                                  dtBanco.Rows(i).Item("ITCRDB") & _
                                  dtBanco.Rows(i).Item("IORDEN") & _
                                  dtBanco.Rows(i).Item("IMONED") & _
                                  dtBanco.Rows(i).Item("IMTOTR") & _
                                  dtBanco.Rows(i).Item("IMTOT2") & _
                                  dtBanco.Rows(i).Item("INRODO") & _
                                  dtBanco.Rows(i).Item("ITIFAC") & _
                                  dtBanco.Rows(i).Item("INRFAC") & _
                                  dtBanco.Rows(i).Item("INRCUO") & _
                                  dtBanco.Rows(i).Item("IFCHCR") & _
                                  dtBanco.Rows(i).Item("IFCHC2") & _
                                  dtBanco.Rows(i).Item("ICEPTO") & _
                                  dtBanco.Rows(i).Item("INRREF") & _
                                  dtBanco.Rows(i).Item("IFECCA") & _
                                  dtBanco.Rows(i).Item("IHORCA") & _
                                  dtBanco.Rows(i).Item("IUSUCA") & vbCrLf)
                Next
                ' A root like "C:\" already ends with a backslash, so only paths without one get
                ' "\" added before the file name.
                If carpeta.EndsWith("\") Then
                    archivo.SaveFile(carpeta & "TRANSFER.txt", RichTextBoxStreamType.PlainText)
                Else
                    archivo.SaveFile(carpeta & "\TRANSFER.txt", RichTextBoxStreamType.PlainText)

                End If

                Mensaje("Exportación finalizada")
            Else
                Mensaje("Seleccione una carpeta para exportar el Archivo")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Delegates to GenerarTxtItau, which does its own validation.
    ''' </summary>
    Private Sub cmdbanco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdbanco.Click
        Call GenerarTxtItau()
    End Sub
    Private Sub cmdlimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdlimpiar.Click
        Me.Limpiar()
    End Sub
    ''' <summary>
    ''' Right-click on the control button asks for the output type; only the answer "2" sets tipo to
    ''' 1, and any other answer, including Cancel, sets 0.
    ''' </summary>
    Private Sub cmdcontrol_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdcontrol.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim resp As String
            Dim tip As Integer
            resp = InputBox("Ingrese el tipo de reporte" & vbCrLf & "1 Visualizar " & vbCrLf & "2 Exportar a Excell")
            If resp = "2" Then
                tip = 1
            Else
                tip = 0
            End If
            tipo = tip
        End If
    End Sub

#End Region
#Region "CLASS"
    ''' <summary>
    ''' Takes the first row returned as the default currency, then loads its decimals and exchange
    ''' rates. Any exception is passed on to the caller, so no file is written with codmoneda,
    ''' cotizacion1 and cotizacion2 as an earlier call left them.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Dim dt As New DataTable
        Try
            dt = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
            If dt.Rows.Count <> 0 Then
                codmoneda = dt.Rows(0).Item("CODMONEDA")
                ' Both follow codmoneda's assignment; MonedaCotizacion needs it for its rate
                ' lookup.
                Call DecimalMoneda()
                Call MonedaCotizacion()
            Else
                Mensaje("No existe una moneda predeterminada")
            End If
        Catch
            Throw
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Sets canDecimales to 0 when the DECIMALES value for MONEDA1 is 0, otherwise to
    ''' CANDECIMALESIMPORTE; the lookup uses MONEDA1, not codmoneda.
    ''' </summary>
    Private Sub DecimalMoneda()
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub
    ''' <summary>
    ''' Reads the sale rates of codmoneda for Fecha2's date from the first returned row; with no row
    ''' only a message is shown and the rate fields are left as they were.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Dim dt As New DataTable
        Try
            dt = funcion.Moneda_Cotizacion(EmpCodigo, codmoneda, Fecha2.FechaCadena).Tables("Table")
            If dt.Rows.Count <> 0 Then
                ' CDec fails on a null column, and the exception goes on to the caller through the
                ' Throw.
                cotizacion1 = CDec(dt.Rows(0).Item("COTIZACION1VENTA"))
                cotizacion2 = CDec(dt.Rows(0).Item("COTIZACION2VENTA"))
            Else
                Mensaje("No existe una cotización cargada para la fecha " & Fecha1.Text & "")
            End If
        Catch ex As Exception
            Throw
        Finally
            ' This runs whether or not the lookup succeeded.
            dt.Dispose()
        End Try
    End Sub

#End Region
#Region "codLiquidacion"
    Private Sub Fecha3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.TextChanged

    End Sub
    Private Sub TextBox2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged

    End Sub
    ''' <summary>
    ''' Shows the settlement-type description message for the lower bound, filling Label7.
    ''' </summary>
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Mensaje(funcion.descripcion_rango(TextBox2, Label7, "NUMLIQUIDACION", "TIPOLIQUIDACION", "DESLIQUIDACION", EmpCodigo))
    End Sub
    Private Sub TextBox5_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.TextChanged

    End Sub
    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        Mensaje(funcion.descripcion_rango(TextBox5, Label11, "NUMLIQUIDACION", "TIPOLIQUIDACION", "DESLIQUIDACION", EmpCodigo))
    End Sub
    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub
#End Region
    ''' <summary>
    ''' Lower settlement-type box: same character filter as the bank box; Enter moves to TextBox5
    ''' and '*' opens the settlement-type lookup.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress

        Dim teclapres As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(teclapres)) = 0 Then
            teclapres = 0

        End If

        If teclapres = 13 Then
            TextBox5.Focus()
        End If
        If teclapres = 42 Then

            Buscar_Tabla("TIPOLIQUIDACION", "DESLIQUIDACION", "CODLIQUIDACION", "NUMLIQUIDACION", "Buscar Tipo de Liquidación")
            If Campo_clave_tablas = 0 = False Then
                Me.TextBox2.Tag = Campo_clave_tablas
                Me.TextBox2.Text = Campo_numero_tablas
                Me.Label7.Text = Campo_descripcion_tablas
            End If
            teclapres = 0
        End If
        If teclapres = 0 Then e.Handled = True

    End Sub
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress

        Dim teclapres As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(teclapres)) = 0 Then
            teclapres = 0

        End If

        If teclapres = 13 Then
            TextBox4.Focus()
        End If
        If teclapres = 42 Then

            Buscar_Tabla("TIPOLIQUIDACION", "DESLIQUIDACION", "CODLIQUIDACION", "NUMLIQUIDACION", "Buscar Tipo de Liquidación")
            If Campo_clave_tablas = 0 = False Then
                Me.TextBox5.Tag = Campo_clave_tablas
                Me.TextBox5.Text = Campo_numero_tablas
                Me.Label11.Text = Campo_descripcion_tablas
            End If
            teclapres = 0
        End If
        If teclapres = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Shows the employee name message for the lower employee bound, filling Label13.
    ''' </summary>
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Mensaje(funcion.descripcion_rango(TextBox4, Label13, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub

    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        Mensaje(funcion.descripcion_rango(TextBox3, Label4, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub

    ''' <summary>
    ''' Lower employee box; the lookup offers extra columns for name, identity document and IPS
    ''' number.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim teclapres As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(teclapres)) = 0 Then
            teclapres = 0

        End If
        If teclapres = 13 Then
            TextBox3.Focus()
        End If
        If teclapres = 42 Then
            Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", , , , "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS")
            If Campo_clave_tablas = 0 = False Then
                Me.TextBox4.Tag = Campo_clave_tablas
                Me.TextBox4.Text = Campo_numero_tablas
                ' The label text comes from a second query that joins trimmed surname and name for
                ' the chosen employee key, not from the lookup's description.
                Me.Label13.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
            End If
            teclapres = 0
        End If
        If teclapres = 0 Then e.Handled = True

    End Sub

    ''' <summary>
    ''' Upper employee box; Enter moves on to the bank box.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress

        Dim teclapres As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(teclapres)) = 0 Then
            teclapres = 0

        End If
        If teclapres = 13 Then
            TextBox1.Focus()
        End If
        If teclapres = 42 Then
            ' Here the lookup's description is the trimmed name followed by surname, and it is
            ' shown directly in Label4.
            Buscar_Tabla("EMPLEADO", "RTRIM(NOMBRE) +' '+ RTRIM(APELLIDO)", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado")
            If Campo_clave_tablas = 0 = False Then
                Me.TextBox3.Tag = Campo_clave_tablas
                Me.TextBox3.Text = Campo_numero_tablas
                Me.Label4.Text = Campo_descripcion_tablas
            End If

            teclapres = 0
        End If
        If teclapres = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox10_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged

    End Sub
End Class
