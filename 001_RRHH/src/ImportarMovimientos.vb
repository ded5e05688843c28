' Imports payroll movements from an Excel workbook into the database for one movement type and
' date. The user picks a movement type in TextBox3, whose validation sets its Tag to CODTIPOMOV
' and Label2 to the description, and that description must also be the name of the worksheet to
' read. Btn_refrescar runs CargarMovimientos, which copies columns A to C of that sheet into the
' shared table dt, optionally keeps only one employee's rows, and enables cmdProcesar.
' cmdProcesar_Click checks the date and any closing for the period, and then Procesarmovimientos
' loads the default currency and its quotes into fields and hands dt to
' sentMovimiento.ImportarTxtNuevo. Limpiar resets everything, and the window state is read from
' ElriVo.xml when the form is built and written back when it closes.
Imports System.IO
Imports System.Reflection

Imports Microsoft
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Win32

Imports System.Data.SqlClient
Imports System.Configuration

Imports System.IO.StreamReader
Imports SentMovimiento.ImportarMovi
Imports System.Threading.Thread
Imports Funcion.Funcion

Public Class ImportarMovimientos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Data-layer object for movements; Procesarmovimientos imports through it and ControlTxt
    ''' queries and clears data through it.
    ''' </summary>
    Dim sentMovimiento As New SentMovimiento.ImportarMovi
    Private keyAscii As Integer
    ''' <summary>
    ''' Reset by ArmarCondicion and passed as the filter to verificarMovimientosGenerados in
    ''' ControlTxt.
    ''' </summary>
    Private condiciones As String = ""
    ''' <summary>
    ''' color1 and color2 are written into the keys Name + "Color1" and Name + "Color2" of
    ''' ElriVo.xml when the form closes.
    ''' </summary>
    Private color1 As String
    Private color2 As String
    Dim sentFuncion As New Funcion.Funcion
    Dim REINWIN As String
    ''' <summary>
    ''' Single table shared by loading, grid display and import: _Load adds its three columns once,
    ''' CargarMovimientos fills its rows, Limpiar clears only the rows, and ImportarTxtNuevo
    ''' receives it whole.
    ''' </summary>
    Dim dt As New DataTable

    ''' <summary>
    ''' Although declared as String, these hold numbers: Limpiar stores 0 and MonedaCotizacion
    ''' stores CDec results. The "= 0" tests in Procesarmovimientos rely on VB's implicit
    ''' conversion, so a field left at Limpiar's 0 still compares equal to 0.
    ''' </summary>
    Private codigomoneda, cotizacion1, cotizacion2 As String
    Dim newRow1 As DataRow
    Dim cont As Integer
    Dim nombreArchivo As String
    Dim archivoDestino As String
    Dim DirCarpeta As String

    ''' <summary>
    ''' Limpiar runs before _Load has added any columns to dt, so it only clears an empty row
    ''' collection there; Configuraciones then applies the saved window state before the form is
    ''' first shown.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Limpiar()
        Configuraciones()
    End Sub

#Region "Manejo de Colores"

    ''' <summary>
    ''' ElriVo.xml must exist next to the executing assembly, because XmlDocument.Load throws
    ''' otherwise and this runs from the constructor. Every add element needs key and value
    ''' attributes.
    ''' </summary>
    Public Sub Configuraciones()
        'Recupero los valores predeterminados de cores y tamaño del formulario
        Dim assem As [Assembly] = [Assembly].GetExecutingAssembly
        Dim AsmName = assem.Location
        Dim Ruta = System.IO.Path.GetDirectoryName(AsmName)
        Dim archivo As New System.IO.FileInfo(Ruta & "\ElriVo.xml")
        Dim xmldoc As New Xml.XmlDocument

        xmldoc.Load(archivo.FullName)
        Dim xmlnode As Xml.XmlElement = xmldoc.Item("configuration").Item("Usuario")
        Dim nodo As Xml.XmlNode
        ' Only "add" elements whose key equals the form's Name are used; "1" maximizes and any
        ' other value restores Normal. If no key matches, the window keeps the state set in the
        ' designer.
        For Each nodo In xmlnode
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Name Then
                    If nodo.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reloads ElriVo.xml and overwrites the values of existing keys only: Name gets "1" or "0"
    ''' from the current window state, and the color keys get color1 and color2. Keys that are
    ''' absent are not added, so a missing entry is never persisted.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim assem As [Assembly] = [Assembly].GetExecutingAssembly
        Dim AsmName = assem.Location
        Dim Ruta = System.IO.Path.GetDirectoryName(AsmName)
        Dim archivo As New System.IO.FileInfo(Ruta & "\ElriVo.xml")
        Dim xmldoc As New Xml.XmlDocument

        xmldoc.Load(archivo.FullName)

        Dim xmlnode As Xml.XmlElement = xmldoc.Item("configuration").Item("Usuario")
        Dim nodo As Xml.XmlNode
        For Each nodo In xmlnode
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Name Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        nodo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        nodo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If nodo.Attributes.GetNamedItem("key").Value = (Name + "Color1") Then
                    nodo.Attributes.GetNamedItem("value").Value = color1
                End If

                If nodo.Attributes.GetNamedItem("key").Value = (Name + "Color2") Then
                    nodo.Attributes.GetNamedItem("value").Value = color2
                End If
            End If
        Next
        ' Saving rewrites the whole file at the same path that Configuraciones reads on the next
        ' start.
        xmldoc.Save(archivo.FullName)
    End Sub
#End Region

    ''' <summary>
    ''' Each time the form regains focus, the cursor returns to the movement type code, the first
    ''' field in the entry order.
    ''' </summary>
    Private Sub ImportarMovimientos_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        TextBox3.Focus()
    End Sub

    Private Sub ABM_Resize(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Refresh()
    End Sub

    ''' <summary>
    ''' Returns the form to its start state. Process stays disabled until a load succeeds,
    ''' cmdProcesar.Tag (the count returned by the last import) goes back to 0, and the currency
    ''' fields go back to 0 so Procesarmovimientos must look them up again.
    ''' </summary>
    Private Sub Limpiar()
        Label2.Text = "" 'movimiento
        Label5.Text = "" 'Empleado a importar
        Fecha1.Text = ""
        TextBox4.Text = "" 'Codigo Empleado a importar
        TextBox3.Text = "" 'Codigo tipo mov
        TextBox2.Text = ""

        cotizacion2 = 0
        cotizacion1 = 0
        codigomoneda = 0

        cmdProcesar.Enabled = False
        Btn_refrescar.Enabled = True
        Button2.Enabled = True
        cmdSalir.Enabled = True
        cmdProcesar.Tag = 0

        ' Clearing rows instead of recreating dt keeps the columns added in _Load, which
        ' CargarMovimientos needs. Detaching the grid first leaves it empty until the next load.
        dt.Rows.Clear() : DGMovimientos.DataSource = Nothing : DGMovimientos.Refresh() : Lbl_TotalMarcaciones.Text = 0
        TextBox3.Focus()

    End Sub

    Private Sub TextoControles()

        BottomRightColor.Text = "c"
        GroupBox1.Text = "Opciones"
        Label1.Text = "Fecha" 'Fecha
        ToolTip1.SetToolTip(cmdProcesar, "Procesar los datos cargados en la grilla")
        ToolTip1.SetToolTip(Button2, "Limpiar la pantalla")
        ToolTip1.SetToolTip(Button1, "Revertir la operación procesada")
        ToolTip1.SetToolTip(Btn_refrescar, "Carga en la grilla los datos del archivo a importar")

        ' Routes the form's KeyPress events to Salir so Escape closes the window.
        AddHandler KeyPress, AddressOf Salir
    End Sub

    ''' <summary>
    ''' Opens the workbook in a new Excel instance and returns True only if a worksheet's name
    ''' equals Label2's trimmed text exactly. Any exception, for example an unreadable path, shows
    ''' its message and returns False, which CargarMovimientos reports as a missing sheet.
    ''' </summary>
    Private Function Verificarhojas() As Boolean

        Verificarhojas = False
        Dim xlApp As New Excel.ApplicationClass
        Dim xlWorkBook As Excel.Workbook

        Try
            xlWorkBook = xlApp.Workbooks.Open(TextBox2.Text)

            For Each hoja As Excel.Worksheet In xlWorkBook.Worksheets
                If hoja.Name = Label2.Text.Trim Then
                    Verificarhojas = True
                    Exit For
                End If
            Next

            xlWorkBook.Close() : xlWorkBook = Nothing : xlApp.Quit() : xlApp = Nothing

        Catch ex As Exception
            Verificarhojas = False
            MsgBox(ex.Message.ToString())
        End Try

    End Function

    ''' <summary>
    ''' Checks run in a fixed order: a movement must be chosen, its sheet must exist, and the path
    ''' must not be blank. Only then are dt's rows cleared, so a failed check leaves the previous
    ''' grid contents in place.
    ''' </summary>
    Private Sub CargarMovimientos()

        If Label2.Text.Trim = "" Then
            MsgBox("Seleccione un movimiento", MsgBoxStyle.Critical)
            TextBox3.Focus()
            Exit Sub
        End If

        If Verificarhojas() = False Then
            MsgBox("No existe la hoja " & Label2.Text.Trim & " en el archivo a importar", MsgBoxStyle.Critical)
            TextBox2.Focus()
            Exit Sub
        End If

        If TextBox2.Text.Trim <> "" Then
            dt.Rows.Clear()
            Dim xlApp As New Excel.ApplicationClass
            Dim xlWorkBook As Excel.Workbook

            ' The workbook is opened in a fresh Excel instance, so Workbooks(1) is the one just
            ' opened.
            xlApp.Workbooks.Open(TextBox2.Text)
            xlWorkBook = xlApp.Workbooks(1)
            ' Rows are read from the sheet named like the movement, the one Verificarhojas found.
            Dim xlWorkSheet As Excel.Worksheet = xlWorkBook.Worksheets(Label2.Text.Trim)

            Dim xlRange As Excel.Range

            Dim i As Integer

            barra.Visible = False
            If barra.Visible = False Then
                ' The progress bar's maximum is the row of the sheet's last used cell, so the loop
                ' below ends exactly at Maximum.
                barra.Maximum = xlWorkSheet.Cells.SpecialCells(Excel.XlCellType.xlCellTypeLastCell).Row
                barra.Step = 1
                barra.Value = 0
                barra.Visible = True
            End If

            ' Row 1 is skipped as a header. For example, if the last used cell is on row 51, rows
            ' 2 to 51 are read, giving 50 DataRows, and the bar ends at 51.
            For i = 2 To xlWorkSheet.Cells.SpecialCells(Excel.XlCellType.xlCellTypeLastCell).Row Step 1

                barra.Value = i

                Dim Empleado As DataRow
                Empleado = dt.NewRow()

                ' Column A goes to Cedula, B to Empleado and C to Monto. DataTable column lookup
                ' ignores case, so these names find the CEDULA, EMPLEADO and MONTO columns made in
                ' _Load.
                xlRange = xlWorkSheet.Range("A" & i)
                Empleado("Cedula") = xlRange.Value

                xlRange = xlWorkSheet.Range("B" & i)
                Empleado("Empleado") = xlRange.Value

                xlRange = xlWorkSheet.Range("C" & i)
                Empleado("Monto") = xlRange.Value

                dt.Rows.Add(Empleado)

            Next

            xlApp.Quit()

            ' With an employee number entered, only rows whose first column (cedula) matches it as
            ' text are kept. The loop runs backwards so a removal never shifts a row that has not
            ' been checked yet; with 3 rows it checks indexes 2, 1 and 0.
            If TextBox4.Text.Trim <> "" Then
                Dim tot As Integer = dt.Rows.Count - 1
                For i = tot To 0 Step -1
                    If dt.Rows(i).Item(0).ToString <> TextBox4.Text.Trim Then
                        dt.Rows.Remove(dt.Rows(i))
                    End If
                Next

            End If

            ' Reached when the sheet had no data rows or the employee filter removed them all;
            ' Process stays disabled and reload stays enabled.
            If dt.Rows.Count = 0 Then
                MsgBox("No hay registros a procesar", MsgBoxStyle.Critical)
                cmdProcesar.Enabled = False
                Btn_refrescar.Enabled = True
                TextBox2.Focus()
                Exit Sub
            End If

            ' After a successful load the grid cannot be reloaded until Limpiar runs (Button2 or
            ' the end of processing), so the rows shown are the rows imported.
            cmdProcesar.Enabled = True
            Btn_refrescar.Enabled = False

            DGMovimientos.DataSource = dt

            ' All three columns are read-only and cannot be sorted, so the grid shows dt exactly
            ' as it will be sent.
            DGMovimientos.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            DGMovimientos.Columns(0).ReadOnly = True
            DGMovimientos.Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable

            DGMovimientos.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            DGMovimientos.Columns(1).ReadOnly = True
            DGMovimientos.Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable


            DGMovimientos.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            DGMovimientos.Columns(2).ReadOnly = True
            DGMovimientos.Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable

            DGMovimientos.Refresh()

        End If
        ' Also hides the bar when the path was blank; the early exits above return before reaching
        ' this line.
        barra.Visible = False
    End Sub

    Private Sub SeleccionarArchivo()

        'mostrar el dialogo para utilizar
        Dim File As New OpenFileDialog
        File.CheckFileExists = True
        File.CheckPathExists = True
        File.DefaultExt = "ped"
        ' Offers .xls, .xlsx and .xlsm; the chosen path is only stored in TextBox2 and is read
        ' later by Verificarhojas and CargarMovimientos.
        File.Filter = "Excel Files(.xls)|*.xls| Excel Files(.xlsx)|*.xlsx| Excel Files(*.xlsm)|*.xlsm"
        File.InitialDirectory = "C:\"
        File.Multiselect = False
        File.ReadOnlyChecked = True
        File.Title = "Seleccione el archivo de exportación"

        If File.ShowDialog = Windows.Forms.DialogResult.OK Then
            TextBox2.Text = File.FileName
            ' Checks the path again after the dialog closes, and a missing file blanks the field.
            If Not System.IO.File.Exists(TextBox2.Text) Then
                MsgBox("Seleccione un archivo válido", MsgBoxStyle.Critical)
                TextBox2.Text = ""
                TextBox2.Focus()
            Else
            End If
        Else
        End If

    End Sub

    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        Dim keyAscii As Short = Asc(e.KeyChar)
        ' Character code 27 is Escape.
        If keyAscii = 27 Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Returns False when Validar_Tabla_Sin_Empresa finds any PROCESOCIERRE row for the chosen
    ''' date, and True otherwise. The scope narrows by input: with a branch number, closings of that
    ''' branch for employees who have no exit date; else with an employee number, that employee's
    ''' closings; else any closing on the date. Single quotes are doubled before embedding, and each
    ''' condition ends in FECHAHASTA with the date passed as a separate argument.
    ''' </summary>
    Private Function verificaCierre(ByVal sucursal As String, ByVal empleado As String) As Boolean
        If sucursal.Trim <> "" Then
            If Principal.funcion.Validar_Tabla_Sin_Empresa("CODCIERRE", "PROCESOCIERRE p ", "FECHADESDE = '" & Fecha1.FechaCadena.Trim.Replace("'", "''") & "'  AND CODSUCURSAL = (SELECT CODSUCURSAL FROM SUCURSAL WHERE NUMSUCURSAL = '" & sucursal.Trim.Replace("'", "''") & "' ) AND (select fechasalida from empleado where codempleado = p.codempleado) is null  AND FECHAHASTA ", Fecha1.FechaCadena.Trim) > 0 Then
                Return False
            End If
        Else

            If empleado.Trim <> "" Then
                If Principal.funcion.Validar_Tabla_Sin_Empresa("CODCIERRE", "PROCESOCIERRE p", "FECHADESDE = '" & Fecha1.FechaCadena.Trim.Replace("'", "''") & "'/*AND CODSUCURSAL = (select codsucursal from empleado where numempleado = '" & empleado.Trim.Replace("'", "''") & "' )*/ AND (select fechasalida from empleado where codempleado = p.codempleado) is null  AND  CODEMPLEADO =(select CODEMPLEADO from empleado where numempleado = '" & empleado.Trim.Replace("'", "''") & "') AND FECHAHASTA ", Fecha1.FechaCadena.Trim) > 0 Then
                    Return False
                End If
            Else
                If Principal.funcion.Validar_Tabla_Sin_Empresa("CODCIERRE", "PROCESOCIERRE", " FECHADESDE = '" & Fecha1.FechaCadena.Trim.Replace("'", "''") & "' AND FECHAHASTA ", Fecha1.FechaCadena.Trim) > 0 Then
                    Return False
                End If
            End If
        End If
        Return True
    End Function

    Private Sub cmdProcesar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdProcesar.Click
        Dim fechasistema As Date = Now.Date
        Dim fechaminima As Date = #1/1/1900#

        If Not IsDate(Fecha1.FechaCadena) Then
            MsgBox("Ingrese la fecha", MsgBoxStyle.Exclamation, "Error")
            Fecha1.Focus()
            Exit Sub
        End If

        ' The allowed range runs from 1/1/1900 to today, inclusive; a future date is rejected.
        ' Fecha1.Text is compared as a Date through implicit conversion.
        If (Fecha1.Text < fechaminima OrElse Fecha1.Text > fechasistema) OrElse Not IsDate(Fecha1.FechaCadena) Then
            MsgBox("La Fecha ingresada no es válida", MsgBoxStyle.Exclamation, "Error")
            Fecha1.Focus()
            Exit Sub
        End If

        ' The branch argument is the global SucCodigo and the employee argument is TextBox4's
        ' number, which select the scope used by verificaCierre.
        If verificaCierre(SucCodigo, TextBox4.Text) Then
            ' The confirmation names the movement description and the month and year of the chosen
            ' date, since the import applies to that period.
            If MsgBox("El sistema importará Movimientos " & Label2.Text.Trim & " del mes " & MonthName(Fecha1.FechaDate.Month, False) & " del año " & Fecha1.FechaDate.Year & vbCrLf & "¿Esta seguro que desea continuar?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Dim archivo As String = TextBox2.Text
                Procesarmovimientos()
            Else
                Exit Sub
            End If

        Else
            MsgBox("Ya existe un cierre para este periodo, no es posible realizar la importación")
        End If

    End Sub

    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Me.Dispose()
    End Sub


    ''' <summary>
    ''' Adds dt's columns once, per form instance; Limpiar clears only rows, so this must not run
    ''' again on the same table.
    ''' </summary>
    Private Sub _Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Limpiar()
        TextoControles()
        dt.Columns.Add("CEDULA")
        dt.Columns.Add("EMPLEADO")
        dt.Columns.Add("MONTO")
        TextBox3.Focus()
    End Sub

    Private Sub ArmarCondicion()
        condiciones = ""
    End Sub

    Private Sub Fecha1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        ' Up keeps focus on the date field and Down moves to the file path; Handled stops the
        ' control's own arrow handling.
        Select Case e.KeyCode
            Case Keys.Up
                Fecha1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim keyAscii As Short = Asc(e.KeyChar)
        If keyAscii = Keys.Enter Then
            TextBox2.Focus()
        End If

        ' Code 42 is '*', which displays Fecha1.Mensaje through Principal.Mensaje, as the
        ' Validated handler also does.
        If keyAscii = 42 Then
            Principal.Mensaje(Fecha1.Mensaje, Nothing)
        End If
    End Sub

    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Principal.Mensaje(Fecha1.Mensaje, Nothing)
    End Sub

    Private Sub FlatTextBox1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Up
                Fecha1.Focus()
                e.Handled = True
            Case Keys.Down
                e.Handled = True
        End Select
    End Sub

    Private Sub MakeTable()
        dt = New DataTable("dt")
        dt.Clear()

        Dim cLin As DataColumn = New DataColumn("LIN", GetType(String))
        Dim cCEDULA As DataColumn = New DataColumn("CEDULA", GetType(String))
        Dim cEMPLEADO As DataColumn = New DataColumn("EMPLEADO", GetType(String))
        Dim cMONTO As DataColumn = New DataColumn("MONTO", GetType(String))

        dt.Columns.Add(cLin)
        dt.Columns.Add(cCEDULA)
        dt.Columns.Add(cEMPLEADO)
        dt.Columns.Add(cMONTO)

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

    End Sub

    ''' <summary>
    ''' Looks up the sale quotes for codigomoneda on the chosen date and uses the first returned
    ''' row. If there is no row, or an exception is caught and ignored, cotizacion1 and cotizacion2
    ''' keep their earlier values (0 after Limpiar), and Procesarmovimientos then stops.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Dim dtCotizacion As New DataTable
        Try
            dtCotizacion = Principal.funcion.Moneda_Cotizacion(Principal.EmpCodigo, codigomoneda, Fecha1.FechaCadena).Tables("Table")
            If dtCotizacion.Rows.Count <> 0 Then
                cotizacion1 = CDec(dtCotizacion.Rows(0).Item("COTIZACION1VENTA"))
                cotizacion2 = CDec(dtCotizacion.Rows(0).Item("COTIZACION2VENTA"))
            Else
                Principal.Mensaje("No existe una cotización cargada para la fecha " & Fecha1.Text & "", Nothing)
            End If

        Catch ex As Exception
        Finally
            dtCotizacion.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Takes CODMONEDA from the first row Predeterminado returns and only then fetches its quotes,
    ''' so the quotes always belong to this currency. Exceptions are caught silently, leaving the
    ''' fields at 0.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Try
            'Verificar la moneda extranjera
            Dim dtMoneda As New DataTable
            dtMoneda = Principal.funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", Principal.EmpCodigo, "PRIORIDAD").Tables("Table")

            If dtMoneda.Rows.Count <> 0 Then
                codigomoneda = dtMoneda.Rows(0).Item("CODMONEDA")
                MonedaCotizacion()
            Else
                Principal.Mensaje("No existe una moneda predeterminada", Nothing)
            End If
        Catch
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Steps in order: stop on an empty dt, load currency and quotes, require all three nonzero,
    ''' warn about an earlier import in the same month, then import. The order matters because
    ''' ImportarTxtNuevo receives the quotes and currency filled in by MonedaPredeterminada.
    ''' </summary>
    Private Sub Procesarmovimientos()

        If dt.Rows.Count = 0 Then
            Principal.Mensaje("No hay registros a procesar", Nothing) : TextBox2.Focus()
            Exit Sub
        End If

        Dim msg As String = ""

        MonedaPredeterminada()

        ' Any missing value stops the import. For example, if a default currency is found but has
        ' no quote for the date, cotizacion1 is still 0 and nothing is imported.
        If cotizacion2 = 0 Or cotizacion1 = 0 Or codigomoneda = 0 Then
            Principal.Mensaje("Verifique la moneda predeterminada", Nothing) : cmdProcesar.Focus()
            Exit Sub
        End If

        'verica que no se ha importando en el periodo
        If Principal.funcion.Validar_Tabla("CODMOVI", "MOVISUELDO", "SUBSTRING(CONVERT(VARCHAR(10),FECHAMOVI,103),4,7) = SUBSTRING('" & Me.Fecha1.FechaCadena.Replace("'", "''") & "',4,7) AND ISNULL(TIPO,0) = 1 AND CODTIPOMOV ", TextBox3.Tag, EmpCodigo) > 0 Then
            If MsgBox("Ya existe un movimiento importado en el periodo. " & Fecha1.FechaCadena.Substring(3, 7) & vbCrLf & " ¿Desea generar este movimiento de todos modos? ", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Marcaciones") = MsgBoxResult.No Then
                Exit Sub
            End If
        End If

        Me.Cursor = Cursors.WaitCursor
        Dim movino As Integer = 0

        ' The returned count is kept in cmdProcesar.Tag and movino is read afterwards as the
        ' movement number. Label5's text, the employee's name, is passed along.
        cmdProcesar.Tag = sentMovimiento.ImportarTxtNuevo(dt, UsuCodigo, EmpCodigo, TextBox3.Tag, Fecha1.FechaCadena, Label5.Text.Trim, cotizacion1, cotizacion2, codigomoneda, movino)
        ' Both outcomes end with Limpiar, which sets Tag back to 0, so the count survives only in
        ' the message built here.
        If cmdProcesar.Tag <= 0 Then
            msg = "No se han importado registros"
            Limpiar()
        Else
            ' A movino of 0 leaves the movement number out of the message.
            If movino <> 0 Then
                msg = "Se importaron " & cmdProcesar.Tag & " registros en el Movimiento Nº " & movino & ""
            Else
                msg = "Se importaron " & cmdProcesar.Tag & " registros"
            End If

            Limpiar()
        End If
        MsgBox(msg, MsgBoxStyle.Information, "Importar Movimientos")
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Shows frmConfirmaIntegracion with the employees returned by verificarMovimientosGenerados
    ''' for the chosen date. A No, Cancel or Abort answer clears the marking table through
    ''' sentMovimiento.
    ''' </summary>
    Private Function ControlTxt() As String()

        Dim dtresp As DataTable = sentMovimiento.verificarMovimientosGenerados(Fecha1.FechaCadena, Fecha1.FechaCadena, condiciones, Principal.UsuCodigo, Principal.EmpCodigo).Copy

        If dtresp.Rows.Count > 0 Then
            'se realiza el dialogo si desea realmente reemplazar los datos
            Dim resp As Object = New frmConfirmaIntegracion(dtresp)
            resp.lblAtencion.Text = "Las horas de estos empleados no ese importarán porque ya tienen generados movimientos en carga de movimientos"
            Dim result As DialogResult = resp.ShowDialog()
            If result = DialogResult.No Or result = DialogResult.Cancel Or result = DialogResult.Abort Then
                sentMovimiento.limpiarTablaMarcaciones()
            End If

        End If

    End Function


    Private Sub TextBox1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Up
                Fecha1.Focus()
                e.Handled = True
            Case Keys.Down
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim keyAscii As Short = Asc(e.KeyChar)
        ' Any character not found in StringCadena is swallowed: keyAscii becomes 0 and the event
        ' is marked handled below.
        If InStr(StringCadena, Chr(keyAscii)) = 0 Then
            keyAscii = 0
        Else
            If keyAscii = Keys.Enter Then
                cmdProcesar.Focus()
            End If

            If keyAscii = 42 Then
                SeleccionarArchivo()
                e.Handled = True
            End If
        End If

        If keyAscii = 0 Then
            e.Handled = True
        End If

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Limpiar()
    End Sub

    Private Sub TextBox2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha1.Focus()
                e.Handled = True
            Case Keys.Down
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim keyAscii As Short = Asc(e.KeyChar)
        ' Uses the same StringCadena filter; Enter moves to the reload button and '*' opens the
        ' file dialog in place of typing.
        If InStr(StringCadena, Chr(keyAscii)) = 0 Then
            keyAscii = 0
        Else
            If keyAscii = Keys.Enter Then
                Btn_refrescar.Focus()
            End If

            If keyAscii = 42 Then
                SeleccionarArchivo()
                e.Handled = True
            End If
        End If

        If keyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox2_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        If TextBox2.Text.Trim = "" Then
            Exit Sub
        End If

        ' A path that does not name an existing file is cleared when the user leaves the field, so
        ' CargarMovimientos never receives it.
        If System.IO.File.Exists(TextBox2.Text) = False Then
            Principal.Mensaje("El directorio especificado no existe", Nothing) : TextBox2.Text = ""
            Exit Sub
        Else
        End If


    End Sub

    Private Function Filtrar(ByRef dt As DataTable, ByVal empleado As String, ByVal fechadesde As Date, ByVal fechahasta As Date) As DataTable

        Dim dt2 As DataTable = dt.Copy
        If empleado.Trim <> "" Then
            empleado = " AND NUMEMPLEADO = '" & empleado & "'"
        End If
        dt2.Rows.Clear()

        ' DataTable.Select date literals between # need month/day/year order whatever the culture,
        ' so both bounds are formatted as MM/dd/yyyy. When an employee number is given it is
        ' appended as an extra NUMEMPLEADO condition.
        Dim msc() As DataRow = dt.Select("FECHA >= #" & fechadesde.ToString("MM/dd/yyyy") & "# AND FECHA <= #" & fechahasta.ToString("MM/dd/yyyy") & "#" & empleado)

        Dim ms As DataRow
        For Each ms In msc
            ' This rewrites column 1 in the rows of the table passed in, not only in the copies,
            ' since ImportRow runs after the assignment.
            ms.Item(1) = Date.Parse(ms.Item(1)).ToString("dd'/'MM'/'yyyy")
            dt2.ImportRow(ms)
        Next

        Return dt2
    End Function

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim fechasistema As Date = Now()
        Dim fechaminima As Date = #1/1/1900#


        If Not IsDate(Fecha1.FechaCadena) Then Exit Sub


        If Not IsDate(Fecha1.FechaCadena) Then Exit Sub

        If (Fecha1.FechaDate < fechaminima OrElse Fecha1.FechaDate > fechasistema) Then
            MsgBox("La Fecha ingresada no es válida", MsgBoxStyle.Exclamation, "Error")
            TextBox3.Focus()
            Exit Sub
        End If

        If cmdProcesar.Tag = 0 Then
            Exit Sub
        End If


    End Sub

    Private Sub TextBox4_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox4_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim keyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(keyAscii)) = 0 Then
            keyAscii = 0
        Else

            If keyAscii = Keys.Enter Then
                TextBox2.Focus()
            End If

            If keyAscii = 42 Then
                ' '*' opens the employee search. Its result arrives in the Campo_*_tablas globals,
                ' where a key of 0 means nothing was chosen, so the field, its Tag and Label5 are
                ' cleared.
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "LEGAJO", "Legajo Nro", "")

                If Campo_clave_tablas <> 0 Then
                    TextBox4.Tag = Campo_clave_tablas
                    TextBox4.Text = Campo_numero_tablas
                    Label5.Text = Campo_descripcion_tablas
                Else
                    TextBox4.Tag = 0
                    TextBox4.Text = "" : Label5.Text = ""
                End If

                ' Setting keyAscii to 0 keeps the '*' out of the text box.
                keyAscii = 0
            End If
        End If
        If keyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub Btn_GenerarMovimiento_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If cmdProcesar.Tag > 0 Then
            Dim dtresultado As DataTable = sentMovimiento.ImportarMarcaciones(Principal.IpMaquina, EmpCodigo, UsuCodigo, Principal.LLEGADASTARDIAS, Principal.HORASEXTRASNORMALES, Principal.AUSENCIAS)

            If dtresultado.Rows.Count > 0 Then
                Dim filasAfectadas(2) As Long
                filasAfectadas = sentMovimiento.ImportarMarcacionesDiarias(dtresultado, Fecha1.Text, Fecha1.Text, Principal.SucCodigo, EmpCodigo, UsuCodigo)
                If filasAfectadas(0) > 0 Then
                    If filasAfectadas(1) > 0 Then
                        MsgBox("Se procesaron " & filasAfectadas(0) & " registros. " & vbCrLf & "No se procesaron " & filasAfectadas(1) & " registros, estos ya fueron autorizados")
                    Else
                        MsgBox("Se procesaron " & filasAfectadas(0) & " registros. ")
                    End If
                End If

                Dim dtResultado2 As DataTable = dtresultado.Clone
                For Each r As DataRow In dtresultado.Select("TIPO = 2")
                    dtResultado2.ImportRow(r)
                Next
            Else
                Principal.Mensaje("No se procesó ningún registro", Nothing)
            End If
        End If
        Limpiar()
    End Sub

    Private Sub TextBox3_TextChanged(sender As Object, e As EventArgs) Handles TextBox3.TextChanged

    End Sub

    Private Sub TextBox4_Validated(sender As Object, e As EventArgs) Handles TextBox4.Validated
        If TextBox4.Text.Trim <> "" Then
            ' Label5 is filled with surname then first name looked up by NUMEMPLEADO. This text is
            ' what Procesarmovimientos later passes to the import.
            Principal.Mensaje(Principal.funcion.descripcion_rango(Me.TextBox4, Me.Label5, "NUMEMPLEADO", "EMPLEADO", "RTRIM(NOMBRE) + ' ' + RTRIM(APELLIDO)", Principal.EmpCodigo), Nothing)
            Label5.Text = Principal.funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "NUMEMPLEADO", TextBox4.Text.Trim, Principal.EmpCodigo)
        Else
            ' A blank number resets the Tag and the name, and CargarMovimientos then keeps rows
            ' for all employees.
            TextBox4.Tag = 0
            Label5.Text = ""
        End If
    End Sub

    Private Sub TextBox3_Validated(sender As Object, e As EventArgs) Handles TextBox3.Validated
        'Verifica  si existe el tipo de movimiento ingresado
        If TextBox3.Text.Trim <> "" Then
            ' Tag gets the internal CODTIPOMOV used by the duplicate check and the import, and
            ' Label2 gets DESTIPOMOV. Label2 must equal a worksheet name in the chosen file, or
            ' CargarMovimientos stops.
            Principal.Mensaje(Principal.funcion.descripcion_rango(Me.TextBox3, Me.Label2, "CODTIPOMOV", "TIPOMOVIMIENTOSUELDO", "NUMTIPOMOV", Principal.EmpCodigo), Nothing)
            TextBox3.Tag = Principal.funcion.Descripcion_Tabla("CODTIPOMOV", "TIPOMOVIMIENTOSUELDO", "NUMTIPOMOV", TextBox3.Text.Trim, Principal.EmpCodigo)
            Label2.Text = Principal.funcion.Descripcion_Tabla("DESTIPOMOV", "TIPOMOVIMIENTOSUELDO", "NUMTIPOMOV", TextBox3.Text.Trim, Principal.EmpCodigo)

        Else
            TextBox3.Tag = 0
            Label2.Text = ""
        End If
    End Sub

    Private Sub TextBox3_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim keyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(keyAscii)) = 0 Then
            keyAscii = 0
        Else

            If keyAscii = Keys.Enter Then
                Fecha1.Focus()
            End If

            ' The '*' search for movement types runs only while TextBox2 is editable. A key of 0
            ' from the search leaves the current values unchanged.
            If keyAscii = 42 And TextBox2.ReadOnly = False Then

                Buscar_Tabla("TIPOMOVIMIENTOSUELDO", "DESTIPOMOV", "CODTIPOMOV", "NUMTIPOMOV", "Buscar Tipo de Movimiento", "", "", "", "", "", "", "", "", "", "", "", "")

                If Campo_clave_tablas <> 0 Then
                    TextBox3.Tag = Campo_clave_tablas
                    TextBox3.Text = Campo_numero_tablas
                    Label2.Text = Campo_descripcion_tablas
                End If
                keyAscii = 0
            End If
        End If
        If keyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub Fecha1_TextChanged(sender As Object, e As EventArgs) Handles Fecha1.TextChanged

    End Sub

    Private Sub TextBox2_TextChanged(sender As Object, e As EventArgs) Handles TextBox2.TextChanged

    End Sub

    Private Sub TextBox3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                ' Up keeps focus here because this is the first field; Down goes to the date.
                TextBox3.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Btn_refrescar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_refrescar.Click
        If TextBox2.Text.Trim <> "" Then
            ' Lbl_TotalMarcaciones shows the grid's row count after the load, so it reflects the
            ' employee filter applied in CargarMovimientos.
            Call CargarMovimientos()
            Lbl_TotalMarcaciones.Text = DGMovimientos.Rows.Count
        End If
    End Sub

    Private Sub TextBox4_TextChanged(sender As Object, e As EventArgs) Handles TextBox4.TextChanged

    End Sub
End Class
