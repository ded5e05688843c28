' A Windows form collects a one-month payroll period (Fecha1 to Fecha2), a process date (Fecha4),
' an accreditation date (Fecha3) and a bank with one of its accounts, then produces payment output
' for that bank. The output is one of three things: a Crystal Reports request shown in a viewer,
' an Excel sheet of account, amount and type, or a plain-text BANCO.txt file. Every output button
' first passes Validaciones. The report and text paths also stop when no working-day count is
' registered for the month of Fecha2. The Excel and text paths call MonedaPredeterminada, which
' fills the currency, decimal and exchange-rate fields that the data queries receive. Window state
' and the two gradient colours are read from an XML file beside the assembly on load and written
' back on closing.
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.IO
Imports System.Reflection
Public Class RangoPagoSalarioRegional
    Inherits System.Windows.Forms.Form
    Dim condicion As String
    ''' <summary>
    ''' Colour names recorded by ColorChanged each time either picker changes.
    ''' </summary>
    Dim Color1, Color2 As String
    ''' <summary>
    ''' Decimal places for amounts, handed to each data query; DecimalMoneda sets it either to 0 or
    ''' to CANDECIMALESIMPORTE.
    ''' </summary>
    Dim canDecimales As Integer
    ''' <summary>
    ''' porcentaje is filled in VerificacionIPS from the movement-type lookup and handed to
    ''' SentGenerar.IPS.
    ''' </summary>
    Dim porcentaje, importe As Decimal
    ''' <summary>
    ''' Set by a right-click on cmdcontrol: 1 when the answer is "2", otherwise 0.
    ''' </summary>
    Dim tipo As Integer
    ''' <summary>
    ''' Rows returned by InfPagoSalario for the bank text file; the last row feeds the header line
    ''' and the other rows feed the detail lines.
    ''' </summary>
    Dim dtBanco As DataTable
    ''' <summary>
    ''' Used as an in-memory text buffer whose SaveFile writes BANCO.txt.
    ''' </summary>
    Dim archivo As New RichTextBox
    Dim i As Integer
    ''' <summary>
    ''' codmoneda comes from MonedaPredeterminada and the two cotizacion fields from
    ''' MonedaCotizacion; each keeps its previous value when its lookup finds no row.
    ''' </summary>
    Dim codmoneda As Long
    Dim cotizacion1, cotizacion2 As String
    Private SentGenerar As New MireVia.Generacion

    ''' <summary>
    ''' Handles both pickers, so a change to either one repaints the whole gradient through
    ''' OnPaintBackground.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        ' The form is repainted with the new colours, and their names are kept.
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Replaces the plain background with a diagonal gradient from TopLeftColor to BottomRightColor
    ''' across the client area.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        Dim b As Brush
        ' LinearGradientBrush rejects a rectangle with zero width or height, as when the form is
        ' minimised; the empty Catch then skips painting, and b stays Nothing, so Finally has
        ' nothing to dispose.
        Try
            b = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(b, Me.ClientRectangle)
        Catch
        Finally
            ' The brush holds a GDI+ resource, so it is released after every paint.
            If Not b Is Nothing Then b.Dispose()
        End Try
    End Sub


    ''' <summary>
    ''' The gradient is stretched to the client rectangle, so a resize needs a full repaint; without
    ''' it only the newly exposed strips would be redrawn.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Restores window state and gradient colours from ElriVo.xml in the folder of the running
    ''' assembly.
    ''' </summary>
    Private Sub Configuraciones()

        Dim oAssemblyInfo As Assembly = Assembly.GetExecutingAssembly()

        Dim ubicacion As String = oAssemblyInfo.Location
        Dim carpeta As String = Path.GetDirectoryName(ubicacion)

        ' The path comes from the assembly location, not the working directory; if the file is
        ' missing, doc.Load throws and the exception leaves the Load handler.
        Dim fiConfig As New FileInfo(carpeta & "\ElriVo.xml")

        Dim doc As New Xml.XmlDocument
        doc.Load(fiConfig.FullName)

        Dim nd As Xml.XmlNode
        ' Walks the children of configuration/Usuario; nodes that are not "add", such as XML
        ' comments, are skipped by the Name check.
        For Each nd In doc("configuration")("Usuario")
            If nd.Name = "add" Then
                ' A key equal to the form's Name holds the window state: "1" means maximised, and
                ' any other value means normal.
                If nd.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If nd.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else : Me.WindowState = FormWindowState.Normal
                    End If
                End If
                ' Keys made of the form's Name followed by Color1 or Color2 hold the picker
                ' colours, converted from their stored names by ColorDesdeNombre.
                If nd.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then TopLeftColor.Color = ColorDesdeNombre(nd.Attributes.GetNamedItem("value").Value.ToString)
                If nd.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then BottomRightColor.Color = ColorDesdeNombre(nd.Attributes.GetNamedItem("value").Value.ToString)
            End If
        Next


    End Sub

    ''' <summary>
    ''' Writes the current window state and colours into the same XML entries that Configuraciones
    ''' reads, then saves the file.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim oAssemblyInfo As Assembly = Assembly.GetExecutingAssembly()

        Dim ubicacion As String = oAssemblyInfo.Location
        Dim carpeta As String = Path.GetDirectoryName(ubicacion)

        Dim fiConfig As New FileInfo(carpeta & "\ElriVo.xml")

        Dim doc As New Xml.XmlDocument
        doc.Load(fiConfig.FullName)

        Dim nd As Xml.XmlNode
        For Each nd In doc("configuration")("Usuario")
            If nd.Name = "add" Then
                ' Only entries already present are updated and none are added, so a form whose
                ' keys are absent from the file keeps no settings.
                If nd.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If WindowState = FormWindowState.Maximized Then
                        nd.Attributes.GetNamedItem("value").Value = "1"
                    Else : nd.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                ' The colours that the pickers show now are written.
                If nd.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then nd.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                ' Color.Name gives the known colour name, or the ARGB value as hex for a colour
                ' without a name; that text is what Configuraciones later reads back.
                If nd.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then nd.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
            End If
        Next

        doc.Save(fiConfig.FullName)

    End Sub

    ''' <summary>
    ''' Attached to the form's KeyPress in Texto; character 27 is Escape, which closes the form and
    ''' so also runs _Closing.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim tecla As Short
        tecla = Asc(e.KeyChar)
        If tecla = 27 Then Me.Close()
    End Sub

    ''' <summary>
    ''' Clears the criteria and labels, then defaults the period to the current month.
    ''' </summary>
    Private Sub Limpiar()
        condicion = ""
        Fecha1.ResetText()
        Fecha2.ResetText()
        Fecha3.ResetText()
        Fecha4.ResetText()
        TextBox1.Text = ""
        TextBox10.Text = ""
        Label1.Text = ""
        Label22.Text = ""
        ' Both dates are built as day/month/year text and parsed by CDate, which follows the
        ' current culture's date order. For example, in month 6 Fecha1 becomes 01/6 and Fecha2
        ' becomes 30/6 of the current year, because DaysInMonth returns 30.
        Fecha1.Text = CDate("01/" & Now.Month.ToString() & "/" & Now.Year.ToString()).ToShortDateString()
        Fecha2.Text = CDate(System.DateTime.DaysInMonth(Now.Year, Now.Month) & "/" & Now.Month.ToString() & "/" & Now.Year.ToString()).ToShortDateString()


    End Sub

    ''' <summary>
    ''' Sets captions and tooltips and attaches Salir; each call adds one more KeyPress handler, so
    ''' it is run once, from _Load.
    ''' </summary>
    Private Sub Texto()
        Label14.Text = "Desde Fecha"
        Label9.Text = "Hasta Fecha"
        Label5.Text = "Fecha de Proceso"
        Label6.Text = "Fecha de Acreditación"
        Label2.Text = "Banco"
        Label3.Text = "Cuenta Bancaria"
        cmdGenerar.Text = "&Generar Solicitud"
        cmdlimpiar.Text = "&Limpiar"
        cmdcontrol.Text = "&Generar Excel"
        cmdbanco.Text = "&Generar Banco Txt"
        Tool1.SetToolTip(cmdGenerar, "Inicia la Generación del Movimiento")
        Tool1.SetToolTip(cmdlimpiar, "Limpia los criterios del informe")
        AddHandler KeyPress, AddressOf Salir
    End Sub

    ''' <summary>
    ''' Limpiar sets the default dates before the captions are applied, and Configuraciones runs
    ''' last, so the saved window state and colours are applied after the rest of the setup.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()
    End Sub

    ''' <summary>
    ''' The request report needs only valid dates; it sets decimals itself through DecimalMoneda and
    ''' does not load exchange rates.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
        If Validaciones() Then
            InfSolicitud()
        End If
    End Sub

    ''' <summary>
    ''' MonedaPredeterminada rethrows lookup failures, which are shown here before the export is
    ''' abandoned. When no default currency exists, it only shows a message, so the export continues
    ''' with the currency fields at their previous values.
    ''' </summary>
    Private Sub cmdcontrol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdcontrol.Click
        If Validaciones() = True Then
            Try
                MonedaPredeterminada()
            Catch ex As Exception
                mensaje(ex.Message)
                Exit Sub
            End Try
            Me.Refresh()
            InformeExcel()
        End If
    End Sub

    ''' <summary>
    ''' Asks for a destination file, runs the regional control query with the current currency
    ''' fields, and passes the resulting DataSet to CreaObjetoExcel.
    ''' </summary>
    Private Sub InformeExcel()
        Dim datecod As Date
        Dim diastexto As String
        ' FechaCadena is text converted to Date implicitly; only its year is used for the
        ' working-days lookup.
        datecod = Me.Fecha2.FechaCadena
        Dim fileName As String = ""
        If Me.dlExportar.ShowDialog() = Windows.Forms.DialogResult.OK Then
            fileName = Me.dlExportar.FileName
        End If
        ' Cancelling the dialog leaves fileName empty, and that is how a cancel is detected.
        If fileName = "" Then
            mensaje("No ha Seleccionado directorio para exportar")
            Exit Sub
        End If
        Dim ds As New DataSet
        diastexto = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Me.Fecha2.FechaCadena & "') AND ANUAL", datecod.Year, empcodigo)
        ' TextBox1.Tag carries the bank code set by the lookup or by TextBox1_Validated, while
        ' TextBox1.Text and TextBox10.Text carry the bank and account numbers.
        ds = informe.InfControlPagoSueldoBancoRegionalCOPIAREIWIN(Me.Fecha1.FechaCadena, Me.Fecha2.FechaCadena, Me.Fecha3.FechaCadena, Me.Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, Me.TextBox1.Text, Me.TextBox10.Text, diastexto, canDecimales, codmoneda, cotizacion1, cotizacion2, UsuCodigo, Me.TextBox1.Tag)
        CreaObjetoExcel(ds, fileName)
    End Sub
    ''' <summary>
    ''' Fills the first sheet of a new Excel workbook through COM automation with one row per detail
    ''' record, then shows Excel and saves to the chosen file.
    ''' </summary>
    Public Sub CreaObjetoExcel(ByVal dsEx As DataSet, ByVal fileName As String)
        Dim dt As New DataTable
        Dim i As Long
        Dim objExcel As Microsoft.Office.Interop.Excel.Application = CreateObject("Excel.Application")
        Dim objBook As Microsoft.Office.Interop.Excel.Workbook = objExcel.Workbooks.Add
        Dim objhoja As Microsoft.Office.Interop.Excel.Worksheet = objBook.Worksheets.Item(1)

        i = 0
        ' CodEmp is the sheet row; it starts at 1 and is incremented before writing, so the first
        ' record lands in row 2 under the headers. For example, three records go to rows 2, 3 and
        ' 4.
        Dim CodEmp As Long = 1

        ' The sheet follows the DefaultView order sorted by campo3, because every read goes
        ' through DefaultView(i) rather than the table's own rows.
        dsEx.Tables("Detalle").DefaultView.Sort = "campo3"

        For i = 0 To dsEx.Tables("Detalle").DefaultView.Count - 1
            CodEmp = CodEmp + 1
            ' The headers are rewritten on every pass; with no detail rows the loop does not run,
            ' and the sheet is saved without headers.
            objhoja.Cells(1, 1) = "Numero_de_cuenta"
            objhoja.Cells(1, 2) = "Importe_del_Movimiento"
            objhoja.Cells(1, 3) = "Tipo"
            ' The table is named "Detalle" and "detalle" in different places; DataSet table lookup
            ' ignores case when only one table matches, so both names reach the same table.
            objhoja.Cells(CodEmp, 1) = dsEx.Tables("detalle").DefaultView(i).Item("Campo5")
            objhoja.Cells(CodEmp, 2) = dsEx.Tables("detalle").DefaultView(i).Item("Numero3")
            objhoja.Cells(CodEmp, 3) = dsEx.Tables("detalle").DefaultView(i).Item("Campo7")
        Next

        ' Excel is made visible before saving and is left open for the user.
        objhoja.Application.Visible = True
        objhoja.SaveAs(fileName)
    End Sub

    ''' <summary>
    ''' Requires a working-day count for the month of Fecha2 before running the IPS generation,
    ''' which reports progress on MDI.ProgressBar1.
    ''' </summary>
    Private Sub VerificacionIPS()
        Dim cant As String = ""
        cant = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Me.Fecha2.FechaCadena & "') AND ANUAL", Year(CDate(Me.Fecha2.FechaCadena)), EmpCodigo)

        If cant = "" Or cant = "0" Then
            mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha")
        Else
            ' The lookup result is converted implicitly into the Decimal field porcentaje before
            ' it is passed on.
            porcentaje = funcion.Descripcion_Tabla("''), ISNULL(PORCENTAJE, 0", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", IPS, EmpCodigo)
            Dim resultado As String = SentGenerar.IPS(IPS, Me.Fecha2.FechaCadena, UsuCodigo, EmpCodigo, codmoneda, cotizacion1, cotizacion2, "", porcentaje, canDecimales, HORASLABORALES, DIASLABORALES, VACACIONES, MENSUAL, DESTAJO, JORNAL, SUELDO, HORASEXTRAS30, cant, 0, Me.Fecha2.FechaCadena, MDI.ProgressBar1)
            ' The generator signals failure by returning this exact text, and a match skips the
            ' completion message, so the two texts must stay identical.
            If resultado = "Ha ocurrido un error! El proceso de Generación ha sido cancelado." Then
                Exit Sub
            End If
            mensaje("El proceso de Generación ha terminado")
        End If
    End Sub


    ''' <summary>
    ''' In the date and bank fields, character 13 (Enter) moves focus forward through Fecha1,
    ''' Fecha2, TextBox1, TextBox10, Fecha4, Fecha3 and cmdGenerar. Character 42 (*) shows the
    ''' control's Mensaje or, in the bank fields, opens a lookup.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim tecla As Short
        tecla = Asc(e.KeyChar)
        If tecla = 13 Then Fecha2.Focus()
        If tecla = 42 Then
            mensaje(Fecha1.Mensaje)
        End If
    End Sub
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim tecla As Short
        tecla = Asc(e.KeyChar)
        If tecla = 13 Then TextBox1.Focus()
        If tecla = 42 Then
            mensaje(Fecha2.Mensaje)
        End If
    End Sub
    ''' <summary>
    ''' Any character not found in StringCadena becomes 0 and is swallowed through e.Handled; this
    ''' filter runs first, so Enter and * only act when StringCadena contains them.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim tecla As Short
        tecla = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then tecla = 0
        If tecla = 13 Then TextBox10.Focus()
        If tecla = 42 Then
            ' Campo_clave_tablas stays 0 when nothing was picked, and in that case the fields keep
            ' their current values.
            Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Cuenta Bancaria")
            If Not Campo_clave_tablas = 0 Then
                TextBox1.Tag = Campo_clave_tablas
                TextBox1.Text = Campo_numero_tablas
                Label1.Text = Campo_descripcion_tablas
            End If
            ' Setting tecla to 0 swallows the asterisk, so it is not typed into the box.
            tecla = 0
        End If
        If tecla = 0 Then e.Handled = True

    End Sub
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim tecla As Short
        tecla = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then tecla = 0
        If tecla = 13 Then Fecha4.Focus()
        If tecla = 42 Then
            ' The account list is filtered by the bank code in TextBox1.Tag, so the bank has to be
            ' chosen first for the list to match it.
            Buscar_Tabla("CUENTABANCARIA", "DESCRIPCION", "CODBANCO", "NUMCUENTA", "Buscar Cuenta Bancaria", "CODBANCO = " & Val(TextBox1.Tag) & " AND CODEMPRESA = ")
            If Not Campo_clave_tablas = 0 Then
                TextBox10.Tag = Campo_clave_tablas
                TextBox10.Text = Campo_numero_tablas
                Label22.Text = Campo_descripcion_tablas
            End If
            tecla = 0
        End If
        If tecla = 0 Then e.Handled = True

    End Sub

    Private Sub Fecha4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha4.KeyPress
        Dim tecla As Short
        tecla = Asc(e.KeyChar)
        If tecla = 13 Then Fecha3.Focus()
        If tecla = 42 Then
            mensaje(Fecha4.Mensaje)
        End If
    End Sub
    Private Sub Fecha3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim tecla As Short
        tecla = Asc(e.KeyChar)
        If tecla = 13 Then cmdGenerar.Focus()
        If tecla = 42 Then
            mensaje(Fecha3.Mensaje)
        End If
    End Sub
    ''' <summary>
    ''' The Up and Down arrows cycle through the same six fields as Enter, wrapping from Fecha1 up
    ''' to Fecha3 and from Fecha3 down to Fecha1; e.Handled stops the control's own arrow handling.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.Fecha3.Focus()
                e.Handled = True
            Case Keys.Down
                Me.Fecha2.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.Fecha1.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Texbox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.Fecha2.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox10.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Texbox10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox1.Focus()
                e.Handled = True
            Case Keys.Down
                Me.Fecha4.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Fecha4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox10.Focus()
                e.Handled = True
            Case Keys.Down
                Me.Fecha3.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Fecha3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.Fecha4.Focus()
                e.Handled = True
            Case Keys.Down
                Me.Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Each Validated handler shows the control's own Mensaje once focus leaves it.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated

        mensaje(Fecha1.Mensaje)

    End Sub

    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated

        mensaje(Fecha2.Mensaje)

    End Sub


    ''' <summary>
    ''' Shows the bank description, then stores in Tag the bank code found for the typed number.
    ''' This replaces any Tag set by the lookup, and the account checks and queries read this Tag.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        mensaje(funcion.descripcion_rango(TextBox1, Label1, "NUMBANCO", "BANCO", "DESBANCO", EmpCodigo))
        TextBox1.Tag = funcion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox1.text, EmpCodigo)
    End Sub

    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        ' A result of 0 means no account with this number exists under the bank in TextBox1.Tag,
        ' and focus goes back to the bank field.
        If funcion.Validar_Tabla("CODBANCO", "CUENTABANCARIA", "CODBANCO = " & Val(TextBox1.Tag) & " AND NUMCUENTA", TextBox10.Text, EmpCodigo) = 0 Then
            mensaje("Este Banco no tiene una cuenta Asignada. Verifique.....")
            TextBox1.Focus()
        Else
        End If
    End Sub

    Private Sub Fecha4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha4.Validated
        mensaje(Fecha4.Mensaje)
    End Sub

    Private Sub Fecha3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.Validated
        mensaje(Fecha3.Mensaje)
    End Sub

    ''' <summary>
    ''' The checks run in a fixed order and stop at the first failure, showing a message and
    ''' focusing the field; True means every date is present and consistent.
    ''' </summary>
    Function Validaciones() As Boolean

        Dim Fecha As String

        If Fecha1.FechaCadena = "" Then
            mensaje("Ingrese una fecha")
            Fecha1.Focus()
            Return False
        End If

        If Fecha2.FechaCadena = "" Then
            mensaje("Ingrese una fecha")
            Fecha2.Focus()
            Return False
        End If

        Fecha = CDate(System.DateTime.DaysInMonth(CDate(Fecha2.FechaCadena).Year, CDate(Fecha2.FechaCadena).Month) & "/" & CDate(Fecha2.FechaCadena).Month.ToString() & "/" & CDate(Fecha2.FechaCadena).Year.ToString()).ToShortDateString()
        ' Fecha2 must be the last day of its month, rebuilt here from DaysInMonth. For example,
        ' 15/6 produces 30/6, the two differ, and the date is refused.
        If CDate(Fecha2.Text) <> CDate(System.DateTime.DaysInMonth(CDate(Fecha2.FechaCadena).Year, CDate(Fecha2.FechaCadena).Month) & "/" & CDate(Fecha2.FechaCadena).Month.ToString() & "/" & CDate(Fecha2.FechaCadena).Year.ToString()).ToShortDateString() Then
            mensaje("La fecha Hasta debe ser el ultimo dia del mes del Periodo de Liquidación")
            Fecha2.Focus()
            Return False
        End If

        If Not Fecha1.FechaCadena = "" Then
            ' With Fecha2 fixed at month end, this keeps Fecha1 in the same month and year, so the
            ' period never spans two months; on failure Fecha2 is cleared.
            If Fecha1.FechaDate.Month <> Fecha2.FechaDate.Month Or Fecha1.FechaDate.Year <> Fecha2.FechaDate.Year Then
                mensaje("La Fecha desde debe ser del mismo mes y del mismo año que la Fecha hasta")
                Fecha2.ResetText()
                Fecha2.Focus()
                Return False
            End If
        End If

        If Fecha2.FechaDate < Fecha1.FechaDate Then
            mensaje("La fecha debe ser mayor")
            Fecha2.Focus()
            Return False
        End If

        If Fecha4.FechaCadena = "" Then
            mensaje("Ingrese la Fecha de Proceso")
            Fecha4.Focus()
            Return False
        End If

        If Fecha3.FechaCadena = "" Then
            mensaje("Ingresela fecha de Acreditación")
            Fecha3.Focus()
            Return False
        End If

        ' An accreditation date equal to the process date is accepted; only an earlier one is
        ' refused.
        If CDate(Fecha3.FechaCadena) < CDate(Fecha4.FechaCadena) Then
            mensaje("La fecha de Acreditación debe ser mayor o igual a la Fecha de Proceso")
            Fecha3.Focus()
            Return False
        End If
        Return True

    End Function

    ''' <summary>
    ''' Writes BANCO.txt with one header line taken from the last data row, followed by one detail
    ''' line for each other row.
    ''' </summary>
    Private Sub cmdbanco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdbanco.Click
        Dim carpeta, cant As String


        If Validaciones() = True Then

            cant = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Me.Fecha2.FechaCadena & "') AND ANUAL", CDate(Me.Fecha2.FechaCadena).Year, EmpCodigo)
            If cant = "" Or cant = "0" Then
                mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha")
                Exit Sub
            End If
            Dim dialogoCarpetas As New FolderBrowserDialog
            dialogoCarpetas.Description = "Seleccione una carpeta para exportar el Archivo"
            dialogoCarpetas.RootFolder = Environment.SpecialFolder.Desktop

            If dialogoCarpetas.ShowDialog() = Windows.Forms.DialogResult.OK Then
                carpeta = dialogoCarpetas.SelectedPath
                dialogoCarpetas.Dispose()
                ' Clearing the buffer stops a second export from adding to the text of the
                ' previous one.
                archivo.Clear()
                Try
                    MonedaPredeterminada()
                Catch ex As Exception
                    mensaje(ex.Message)
                    Exit Sub
                End Try
                ' The currency fields have to be loaded first, because this query receives
                ' codmoneda, canDecimales and both exchange rates.
                dtBanco = informe.InfPagoSalario(Me.Fecha1.FechaCadena, Me.Fecha2.FechaCadena, Me.Fecha3.FechaCadena, Me.Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, Me.TextBox1.Text, Me.TextBox10.Text, Me.TextBox1.Tag, cant, canDecimales, codmoneda, cotizacion1, cotizacion2, UsuCodigo)

                'Recorremos el dataTable obteniendo el resultado que tendra la primera linea
                For Me.i = dtBanco.Rows.Count - 1 To dtBanco.Rows.Count - 1

                    ' The loop bounds make it run exactly once, on the last row, which supplies
                    ' the debit account, amount, date and record count of the header. For example,
                    ' with 5 rows, row 4 gives the header and rows 0 to 3 give the details. At
                    ' least one row is expected.
                    archivo.AppendText(dtBanco.Rows(i)("SUCURSALDEBE") & dtBanco.Rows(i)("MONCUENTADEBE") & dtBanco.Rows(i)("NROCUENTADEBE") & dtBanco.Rows(i)("SUBCUENTADEBE") & dtBanco.Rows(i)("RUC") & dtBanco.Rows(i)("MONTO") & dtBanco.Rows(i)("FECHA") & dtBanco.Rows(i)("CANTREGISTROS") & dtBanco.Rows(i)("ESPACIO") & dtBanco.Rows(i)("TIPOCUENTADEBE") & dtBanco.Rows(i)("INDICADOR") & dtBanco.Rows(i)("CONCEPTO") & dtBanco.Rows(i)("CEROS") & vbCrLf)

                Next

                'Recorremos el dataTable obteniendo el resultado que tendra la segunda linea
                For Me.i = 0 To dtBanco.Rows.Count - 2
                    ' Each detail line joins a row's credit account fields and repeats that row's
                    ' debit account; values are joined with no separator or padding, so any fixed
                    ' width must already be present in the column values.
                    archivo.AppendText(dtBanco.Rows(i)("SUCURSALCRED") & dtBanco.Rows(i)("MONCUENTACRED") & dtBanco.Rows(i)("NROCUENTACRED") & dtBanco.Rows(i)("SUBCUENTACRED") & dtBanco.Rows(i)("RUC") & dtBanco.Rows(i)("DOCUMENTO") & dtBanco.Rows(i)("MONTO") & dtBanco.Rows(i)("NROREGISTRO") & dtBanco.Rows(i)("TIPOCUENTACRED") & dtBanco.Rows(i)("INDICADORCRED") & dtBanco.Rows(i)("CONCEPTO") & dtBanco.Rows(i)("SUCURSALDEBE") & dtBanco.Rows(i)("MONCUENTADEBE") & dtBanco.Rows(i)("NROCUENTADEBE") & dtBanco.Rows(i)("SUBCUENTADEBE") & dtBanco.Rows(i)("TIPOCUENTADEBE") & dtBanco.Rows(i)("INDICADOR") & vbCrLf)

                Next
                ' Avoids a doubled backslash when the folder is a drive root such as C:\, whose
                ' SelectedPath already ends with one.
                If carpeta.EndsWith("\") Then
                    archivo.SaveFile(carpeta & "BANCO.txt", RichTextBoxStreamType.PlainText)
                Else
                    archivo.SaveFile(carpeta & "\BANCO.txt", RichTextBoxStreamType.PlainText)
                End If

                mensaje("Exportación finalizada")

            Else 'si cancelamos la exportacion
                mensaje("Seleccione una carpeta para exportar el Archivo")
            End If
        End If

    End Sub
    ''' <summary>
    ''' Shows the control report in a viewer; Ver and reporte are fields declared outside this class
    ''' and are replaced on every call.
    ''' </summary>
    Private Sub infControlPagoSueldo()
        Dim cant As String
        Dim coddia As Date

        coddia = Me.Fecha2.FechaCadena

        Ver = New VerInformes
        reporte = New Reportes.InfControlPagoSueldo

        ' DecimalMoneda sets canDecimales before the query reads it.
        DecimalMoneda()

        cant = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Me.Fecha2.FechaCadena & "') AND ANUAL", coddia.Year, empcodigo)
        If cant = "" Or cant = "0" Then
            mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha")
        Else
            reporte.SetDataSource(informe.InfControlPagoSueldo(Me.Fecha1.FechaCadena, Me.Fecha2.FechaCadena, Me.Fecha3.FechaCadena, Me.Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, Me.TextBox1.Text, Me.TextBox10.Text, cant, canDecimales))
            Ver.MyCrystalReportViewer1.DisplayGroupTree = False
            Ver.MyCrystalReportViewer1.ReportSource = reporte
            Ver.WindowState = FormWindowState.Maximized
            Ver.Show()
        End If
    End Sub
    ''' <summary>
    ''' Follows the same steps as infControlPagoSueldo, using the InfSolicitudBanco report and the
    ''' InfSolicitud query, which takes no SUELDO argument.
    ''' </summary>
    Private Sub InfSolicitud()
        Dim cant As String
        Dim coddia As Date
        coddia = Me.Fecha2.FechaCadena
        Ver = New VerInformes
        reporte = New Reportes.InfSolicitudBanco
        DecimalMoneda()
        cant = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Me.Fecha2.FechaCadena & "') AND ANUAL", coddia.Year, EmpCodigo)
        If cant = "" Or cant = "0" Then
            mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha")
        Else
            reporte.SetDataSource(informe.InfSolicitud(Me.Fecha1.FechaCadena, Me.Fecha2.FechaCadena, Me.Fecha3.FechaCadena, Me.Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, Me.TextBox1.Text, Me.TextBox10.Text, cant, canDecimales))
            Ver.MyCrystalReportViewer1.DisplayGroupTree = False
            Ver.MyCrystalReportViewer1.ReportSource = reporte
            Ver.WindowState = FormWindowState.Maximized
            Ver.Show()
        End If

    End Sub

    Private Sub cmdlimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdlimpiar.Click
        Limpiar()
    End Sub
    ''' <summary>
    ''' Fills the regional control report, exports it through Crystal Reports as .xls into a chosen
    ''' folder, and opens the file.
    ''' </summary>
    Private Sub ExportarExcelDetalle()
        Dim cant As String
        Dim coddia As Date
        coddia = Me.Fecha2.FechaCadena
        cant = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Me.Fecha2.FechaCadena & "') AND ANUAL", coddia.Year, EmpCodigo)
        If cant = "" Or cant = "0" Then
            mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha")
        Else
            Dim reporte2 As New Reportes.infControlPagoSueldoRegional

            reporte2.SetDataSource(informe.InfControlPagoSueldoBancoRegional(Me.Fecha1.FechaCadena, Me.Fecha2.FechaCadena, Me.Fecha3.FechaCadena, Me.Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, Me.TextBox1.Text, Me.TextBox10.Text, cant, canDecimales, codmoneda, cotizacion1, cotizacion2, UsuCodigo, Me.TextBox1.Tag))
            Dim dialogoCarpetas As New FolderBrowserDialog
            Dim rutaDestino As String
            dialogoCarpetas.ShowNewFolderButton = True
            dialogoCarpetas.RootFolder = Environment.SpecialFolder.Desktop
            If dialogoCarpetas.ShowDialog() = Windows.Forms.DialogResult.OK Then

                rutaDestino = dialogoCarpetas.SelectedPath
                'Exportar a excel

                Dim Nombre As String = InputBox("Ingrese Nombre del Archivo", "Exportar a Excel")
                If Nombre = "" Then
                    ' An empty name, including a cancelled InputBox, which returns "", falls back
                    ' to the day as ddMMyyyy, then the month number, then the day as ddMMyyyy
                    ' again.
                    Nombre = Date.Today.ToString("ddMMyyyy") & Now.Month & Date.Today.ToString("ddMMyyyy")
                End If

                reporte2.ExportToDisk(ExportFormatType.Excel, Path.Combine(rutaDestino, Nombre & ".xls"))

                Dim processz As New Process
                ' The drive is the text before the first colon, so a folder D:\Nominas gives D: as
                ' the working directory.
                Dim ruta() As String = rutaDestino.Split(":")
                processz.StartInfo.WorkingDirectory = ruta(0) & ":"
                ' Starting the .xls path opens it in the associated program; Close only releases
                ' the Process object and neither waits for nor ends that program.
                processz.StartInfo.FileName = Path.Combine(rutaDestino, Nombre & ".xls")
                processz.Start()
                processz.Close()

            End If
        End If
    End Sub

    ''' <summary>
    ''' A right-click asks for the report type; "2" sets tipo to 1, and any other answer, including
    ''' a cancel, sets 0.
    ''' </summary>
    Private Sub cmdcontrol_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdcontrol.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim respuesta As String = InputBox("Ingrese el tipo de reporte" & vbCrLf & "1 Visualizar " & vbCrLf & "2 Exportar a Excell")
            If respuesta = "2" Then
                tipo = 1
            Else : tipo = 0
            End If
        End If


    End Sub

    ''' <summary>
    ''' Loads the default currency, then its decimals and exchange rates; the order matters because
    ''' MonedaCotizacion reads codmoneda.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Try
            Dim dtLocal As New DataTable
            ' Takes the "Table" table of the returned DataSet, and its first row is used as the
            ' default currency.
            dtLocal = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")

            If dtLocal.Rows.Count <> 0 Then
                codmoneda = dtLocal.Rows(0)("CODMONEDA")
                'quitar para mostrar sin decimales
                DecimalMoneda()
                MonedaCotizacion()
            Else
                mensaje("No existe una moneda predeterminada")
            End If

        Catch ex As Exception
            ' Throw without an argument rethrows and keeps the stack trace; callers show the
            ' message and abandon their export.
            Throw
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Looks up DECIMALES for the currency in MONEDA1; a value of 0 means amounts are shown without
    ''' decimals, and any other value means CANDECIMALESIMPORTE places.
    ''' </summary>
    Private Sub DecimalMoneda()
        'Verifica si existe un parametro con valor NO MOSTRAR DECIMALES
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE

        End If
    End Sub
    ''' <summary>
    ''' Loads the sale exchange rates for codmoneda on Fecha2; when no row is found it shows a
    ''' message, and the previous cotizacion values remain.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Dim dtLocal As New DataTable
        Try

            dtLocal = funcion.Moneda_Cotizacion(EmpCodigo, codmoneda, Me.Fecha2.FechaCadena).Tables("Table")
            If dtLocal.Rows.Count() <> 0 Then
                ' The values pass through CDec but are stored in String fields, so they are turned
                ' back into text in the current culture before reaching the queries.
                cotizacion1 = CDec(dtLocal.Rows(0).Item("COTIZACION1VENTA"))
                cotizacion2 = CDec(dtLocal.Rows(0).Item("COTIZACION2VENTA"))
            Else
                mensaje("No existe una cotización cargada para la fecha " & Me.Fecha1.Text & "")
            End If
        Catch ex As Exception
            Throw
        Finally
            ' Runs in Finally, so the local table is released even when the lookup throws.
            dtLocal.Dispose()
        End Try
    End Sub
End Class
