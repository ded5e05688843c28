' Builds and fills the in-memory tables behind three DataGrids on the movement form: detail lines
' in dtDetalle, amounts applied to invoices in dtpanel, and advance instalments in dtPrestamo. It
' also defines each grid's column style. The loaders ask sentMovimiento for rows keyed by the
' values in TextBox2.Tag and TextBox1.Tag plus EmpCodigo. They stage each row in shared form
' fields and input controls, and then the matching MakeDataset routine copies those same fields
' into its table. The estado and linea field pairs decide between appending and overwriting: a
' value of 2 overwrites the row at the stored position, and both fields then drop back to 0. After
' each change the grid is rebound and restyled, and its total is recomputed.
Imports System.Data
Imports System.Data.SqlClient
Imports BD.Retorno


Imports WinPopup
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Data.OleDb

Imports RRHH.Reportes
Imports Reportes.ImprimirReportes
Imports RRHH.Reportes.ReporteMovimiento
Imports Entidades

Partial Public Class Movimiento

    Inherits System.Windows.Forms.Form

#Region " Carga de Controles "

    ''' <summary>
    ''' Rebuilds dtpanel for the current document. Each database row goes first into the shared
    ''' fields and into TextBox8, TextBox9, TxtMoneda7 and TxtMoneda8, because MakeDatasetPanel
    ''' reads its values from there. When the loop ends, those controls still show the last row
    ''' loaded.
    ''' </summary>
    Private Sub CargarDetallePanel()
        Dim dtRecorrerDetalle As New DataTable
        Dim i As Integer
        ' Val turns a Tag that is not numeric into 0, so a missing key becomes a query for code 0.
        dtRecorrerDetalle = sentMovimiento.DsRecorrerDetallePanel(Val(TextBox2.Tag), Val(TextBox1.Tag), EmpCodigo)
        ' Clearing first makes a reload replace the grid contents instead of adding a second copy
        ' of every line.
        dtpanel.Rows.Clear()

        Try
            For i = 0 To dtRecorrerDetalle.Rows.Count - 1
                CODEMPLEADO = dtRecorrerDetalle.Rows(i)("CODEMPLEADO")
                TIPO = dtRecorrerDetalle.Rows(i)("TIPO")
                CODAFECTADA = dtRecorrerDetalle.Rows(i)("CODAFECTADA")
                CODVENTA = dtRecorrerDetalle.Rows(i)("CODVENTA")
                NUMEROCUOTA = dtRecorrerDetalle.Rows(i)("NUMEROCUOTA")

                ' The voucher code goes into Tag and its printable number into Text, because
                ' MakeDatasetPanel stores the Tag in CODIGO and the Text in RECIBO.
                TextBox8.Tag = CStr(dtRecorrerDetalle.Rows(i)("CODCOMPROBANTE"))
                TextBox8.Text = CStr(dtRecorrerDetalle.Rows(i)("NUMTIPOCOMPRO"))
                TextBox9.Text = CStr(dtRecorrerDetalle.Rows(i)("NUMVENTA"))
                ' The amounts pass through the currency boxes because MakeDatasetPanel reads TOTAL
                ' and AFECTADO from their Text. CDec makes a database value that is not numeric
                ' fail here, inside the Try.
                TxtMoneda7.TextoSQL(CStr(CDec(dtRecorrerDetalle.Rows(i)("IMPORTETOTAL"))))
                TxtMoneda8.TextoSQL(CStr(CDec(dtRecorrerDetalle.Rows(i)("IMPORTEAFECTADO"))))
                MakeDatasetPanel()
            Next
        Catch ex As Exception
            ' A bad row, for example a DBNull that CStr cannot convert, ends the loop early. The
            ' rows already added are kept and shown.
            MsgBox(ex.ToString)
        Finally
            ' The Finally block rebinds the grid even after an error, so it always shows whatever
            ' dtpanel holds at that point.
            dtRecorrerDetalle.Dispose()
            MakeStylePanel()
            If dtpanel.Rows.Count <> 0 Then
                dgpanel.DataSource = dtpanel
                ' The last row is selected. DataGridCell takes the row first and then the column.
                Dim row As Integer = dtpanel.Rows.Count - 1
                Dim cell As New DataGridCell(row, 0)
                dgpanel.CurrentCell = cell
            Else
                ' With no rows, the grid loses both its source and its style instead of showing an
                ' empty bound table.
                dgpanel.TableStyles.Clear()
                dgpanel.DataSource = Nothing
            End If
        End Try
        ' The panel total is recomputed after the grid has been rebound.
        TotalPanel()
    End Sub

    ''' <summary>
    ''' Same pattern as CargarDetallePanel, for advance instalments. Here the keys go to the query
    ''' as text, so a Tag that is not numeric is sent as "0".
    ''' </summary>
    Private Sub CargarDetallePrestamo()
        Dim dtRecorrerDetalle As New DataTable
        Dim i As Integer
        dtRecorrerDetalle.Rows.Clear()
        dtRecorrerDetalle = sentMovimiento.DsRecorrerDetallePrestamo(CStr(Val(TextBox2.Tag)), CStr(Val(TextBox1.Tag)), EmpCodigo)
        dtPrestamo.Rows.Clear()

        Try
            For i = 0 To dtRecorrerDetalle.Rows.Count - 1
                CODEMPL = dtRecorrerDetalle.Rows(i)("CODEMPLEADO")
                CODAFECT = dtRecorrerDetalle.Rows(i)("CODAFECTADO")
                CODPRESTAMO = dtRecorrerDetalle.Rows(i)("CODPRESTAMO")
                NROCUOTA = dtRecorrerDetalle.Rows(i)("NUMEROCUOTA")
                ' Every loaded instalment is labelled as an advance. MakeDatasetPrestamo does not
                ' store this label.
                TextBox11.Text = "ADELANTO"
                TextBox10.Text = CStr(dtRecorrerDetalle.Rows(i)("NUMPRESTAMO"))
                TxtMoneda10.TextoSQL(CStr(CDec(dtRecorrerDetalle.Rows(i)("IMPORTETOTAL"))))
                TxtMoneda9.TextoSQL(CStr(CDec(dtRecorrerDetalle.Rows(i)("IMPORTEAFECTADO"))))
                ' MakeDatasetPrestamo reads CODEMPL, CODAFECT, CODPRESTAMO, NROCUOTA, TextBox10
                ' and the two currency boxes that were just set.
                MakeDatasetPrestamo()
            Next
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            dtRecorrerDetalle.Dispose()
            ' The style is rebuilt before binding so that the hidden key columns stay out of view.
            MakeStylePrestamo()
            If dtPrestamo.Rows.Count <> 0 Then
                dgprestamo.DataSource = dtPrestamo
                Dim row As Integer = dtPrestamo.Rows.Count - 1
                Dim cell As New DataGridCell(row, 0)
                dgprestamo.CurrentCell = cell
            Else
                dgprestamo.TableStyles.Clear()
                dgprestamo.DataSource = Nothing
            End If
        End Try
        ' The total runs after the rebind, including when the loop stopped on an error.
        TotalPrestamo()
    End Sub

    ''' <summary>
    ''' Creates a new, empty dtDetalle, so any lines held before are dropped. The table name must
    ''' stay "dtDetalle" because MakeStyleDetalle maps its style by that name, and a copy of the
    ''' table keeps the name.
    ''' </summary>
    Private Sub MakeTableDetalle()
        dtDetalle = New DataTable("dtDetalle")
        dtDetalle.Clear()

        Dim myDataColumIT As DataColumn

        myDataColumIT = New DataColumn("LIN", GetType(System.Int64))
        Dim myDataColumCodigo As DataColumn = New DataColumn("CODIGO", GetType(System.Int64))
        Dim myDataColumNumero As DataColumn = New DataColumn("NUMERO", GetType(System.String))
        Dim myDataColumDescripcion As DataColumn = New DataColumn("DESCRIPCION", GetType(System.String))
        ' Days, hours, VAT, amount and both dates are String columns. They hold the input
        ' controls' text as displayed, so any arithmetic on them has to parse it.
        Dim myDataColumDIAS As DataColumn = New DataColumn("DIAS", GetType(System.String))
        Dim myDataColumHORAS As DataColumn = New DataColumn("HORAS", GetType(System.String))
        Dim myDataColumCODIVA As DataColumn = New DataColumn("CODIVA", GetType(System.Int64))
        Dim myDataColumIVA As DataColumn = New DataColumn("IVA", GetType(System.String))
        Dim myDataColumIMPORTE As DataColumn = New DataColumn("IMPORTE", GetType(System.String))
        Dim myDataColumFECHADESDE As DataColumn = New DataColumn("FECHADESDE", GetType(System.String))
        Dim myDataColumFECHAHASTA As DataColumn = New DataColumn("FECHAHASTA", GetType(System.String))
        Dim myDataColumOBSERVACION As DataColumn = New DataColumn("OBSERVACION", GetType(System.String))

        dtDetalle.Columns.Add(myDataColumIT)
        dtDetalle.Columns.Add(myDataColumCodigo)
        dtDetalle.Columns.Add(myDataColumNumero)
        dtDetalle.Columns.Add(myDataColumDescripcion)
        dtDetalle.Columns.Add(myDataColumDIAS)
        dtDetalle.Columns.Add(myDataColumHORAS)
        dtDetalle.Columns.Add(myDataColumCODIVA)
        dtDetalle.Columns.Add(myDataColumIVA)
        dtDetalle.Columns.Add(myDataColumIMPORTE)
        dtDetalle.Columns.Add(myDataColumFECHADESDE)
        dtDetalle.Columns.Add(myDataColumFECHAHASTA)
        dtDetalle.Columns.Add(myDataColumOBSERVACION)

    End Sub

    ''' <summary>
    ''' Commits the detail input controls to dtDetalle. When estadoDetalle is 2, it overwrites row
    ''' linea, which is a physical row index and not a position in a sorted view. Otherwise it
    ''' appends a row.
    ''' </summary>
    Private Sub MakeDatasetDetalle()
        If estadoDetalle = 2 Then
            dtDetalle.Rows(linea)("CODIGO") = TextBox4.Tag
            dtDetalle.Rows(linea)("NUMERO") = TextBox4.Text
            dtDetalle.Rows(linea)("DESCRIPCION") = TextBox5.Text
            dtDetalle.Rows(linea)("DIAS") = TxtMoneda3.Text
            dtDetalle.Rows(linea)("HORAS") = TxtMoneda4.Text
            dtDetalle.Rows(linea)("CODIVA") = TextBox7.Tag
            dtDetalle.Rows(linea)("IVA") = TextBox7.Text
            dtDetalle.Rows(linea)("IMPORTE") = TxtMoneda5.Text
            dtDetalle.Rows(linea)("FECHADESDE") = Fecha2.FechaCadena
            dtDetalle.Rows(linea)("FECHAHASTA") = Fecha3.FechaCadena
            dtDetalle.Rows(linea)("OBSERVACION") = TextBox6.Text

            ' Resetting both fields makes the next call append unless an edit is explicitly set up
            ' again.
            linea = 0
            estadoDetalle = 0
        Else
            ' LIN is the row count plus one. With 3 rows the new line gets LIN 4 and sits at index
            ' 3. An edit never renumbers LIN. Both i and newRow1 are shared fields, so this
            ' overwrites any value they held.
            i = dtDetalle.Rows.Count + 1
            newRow1 = dtDetalle.NewRow()
            newRow1("LIN") = i
            dtDetalle.Rows.Add(newRow1)
            dtDetalle.Rows(i - 1)("CODIGO") = TextBox4.Tag
            dtDetalle.Rows(i - 1)("NUMERO") = TextBox4.Text
            dtDetalle.Rows(i - 1)("DESCRIPCION") = TextBox5.Text
            dtDetalle.Rows(i - 1)("DIAS") = TxtMoneda3.Text
            dtDetalle.Rows(i - 1)("HORAS") = TxtMoneda4.Text
            dtDetalle.Rows(i - 1)("CODIVA") = TextBox7.Tag
            dtDetalle.Rows(i - 1)("IVA") = TextBox7.Text
            dtDetalle.Rows(i - 1)("IMPORTE") = TxtMoneda5.Text
            dtDetalle.Rows(i - 1)("FECHADESDE") = Fecha2.FechaCadena
            dtDetalle.Rows(i - 1)("FECHAHASTA") = Fecha3.FechaCadena
            dtDetalle.Rows(i - 1)("OBSERVACION") = TextBox6.Text
        End If
    End Sub

    ''' <summary>
    ''' Only the columns added here are shown, so CODIGO and CODIVA stay hidden. The DataGrid
    ''' applies a style only when its MappingName equals the bound table's name.
    ''' </summary>
    Private Sub MakeStyleDetalle()
        Dim columTableStyleDetalle As New DataGridTableStyle()
        columTableStyleDetalle.MappingName = "dtDetalle"
        columTableStyleDetalle.AlternatingBackColor = Color.LightGray
        columTableStyleDetalle.AllowSorting = True

        Dim myTextColumNumero As New DataGridTextBoxColumn()
        myTextColumNumero.MappingName = "LIN"
        myTextColumNumero.HeaderText = "Nº"
        myTextColumNumero.Width = 40
        columTableStyleDetalle.GridColumnStyles.Add(myTextColumNumero)

        myTextColumNumero = New DataGridTextBoxColumn()
        myTextColumNumero.MappingName = "NUMERO"
        myTextColumNumero.HeaderText = "EMPLEADO"
        myTextColumNumero.Width = 100
        columTableStyleDetalle.GridColumnStyles.Add(myTextColumNumero)


        Dim myTextColumCResumido As New DataGridTextMultiColumn()
        myTextColumCResumido.MappingName = "DESCRIPCION"
        myTextColumCResumido.HeaderText = ""
        myTextColumCResumido.Width = 200
        myTextColumCResumido.ReadOnly = True
        columTableStyleDetalle.GridColumnStyles.Add(myTextColumCResumido)

        myTextColumNumero = New DataGridTextBoxColumn()
        myTextColumNumero.MappingName = "DIAS"
        myTextColumNumero.HeaderText = "DIAS"
        myTextColumNumero.Width = 80
        columTableStyleDetalle.GridColumnStyles.Add(myTextColumNumero)

        myTextColumNumero = New DataGridTextBoxColumn()
        myTextColumNumero.MappingName = "HORAS"
        myTextColumNumero.HeaderText = "HORAS"
        myTextColumNumero.Width = 80
        myTextColumNumero.ReadOnly = True
        columTableStyleDetalle.GridColumnStyles.Add(myTextColumNumero)

        myTextColumNumero = New DataGridTextBoxColumn()
        myTextColumNumero.MappingName = "IVA"
        myTextColumNumero.HeaderText = "IVA"
        myTextColumNumero.Width = 80
        columTableStyleDetalle.GridColumnStyles.Add(myTextColumNumero)

        myTextColumNumero = New DataGridTextBoxColumn()
        myTextColumNumero.MappingName = "IMPORTE"
        myTextColumNumero.HeaderText = "IMPORTE"
        myTextColumNumero.Width = 100
        columTableStyleDetalle.GridColumnStyles.Add(myTextColumNumero)

        myTextColumNumero = New DataGridTextBoxColumn()
        myTextColumNumero.MappingName = "FECHADESDE"
        myTextColumNumero.HeaderText = "DESDE"
        myTextColumNumero.Width = 100
        columTableStyleDetalle.GridColumnStyles.Add(myTextColumNumero)

        myTextColumNumero = New DataGridTextBoxColumn()
        myTextColumNumero.MappingName = "FECHAHASTA"
        myTextColumNumero.HeaderText = "HASTA"
        myTextColumNumero.Width = 100
        columTableStyleDetalle.GridColumnStyles.Add(myTextColumNumero)


        Dim myTextColumObs As New DataGridTextMultiColumn()
        myTextColumObs.MappingName = "OBSERVACION"
        myTextColumObs.HeaderText = "OBSERVACION"
        myTextColumObs.Width = 380
        myTextColumObs.ReadOnly = True
        columTableStyleDetalle.GridColumnStyles.Add(myTextColumObs)


        columTableStyleDetalle.SelectionBackColor = Color.LightSteelBlue
        columTableStyleDetalle.PreferredRowHeight = 30
        ' The whole grid is read-only, so the grid cannot change rows; changes go through the
        ' input controls and MakeDatasetDetalle.
        dgDetalle.ReadOnly = True
        ' Clearing first leaves exactly one style, so repeated calls replace it instead of piling
        ' up styles.
        dgDetalle.TableStyles.Clear()
        dgDetalle.TableStyles.Add(columTableStyleDetalle)

    End Sub

    ''' <summary>
    ''' Replaces the detail style with one mapped to "vista". It applies only while dgDetalle is
    ''' bound to a list of that name that has NUMEMPLEADO, EMPLEADO and IMPORTE columns.
    ''' </summary>
    Private Sub MakeStyleDetallePrueba()
        Dim columTableStyleDetalle As New DataGridTableStyle()
        columTableStyleDetalle.MappingName = "vista"
        columTableStyleDetalle.AlternatingBackColor = Color.LightGray
        columTableStyleDetalle.AllowSorting = True

        Dim myTextColumNumero As New DataGridTextBoxColumn()
        myTextColumNumero.MappingName = "NUMEMPLEADO"
        myTextColumNumero.HeaderText = "EMPLEADO"
        myTextColumNumero.Width = 100
        columTableStyleDetalle.GridColumnStyles.Add(myTextColumNumero)

        Dim myTextColumCResumido As New DataGridTextMultiColumn()
        myTextColumCResumido.MappingName = "EMPLEADO"
        myTextColumCResumido.HeaderText = ""
        myTextColumCResumido.Width = 200
        myTextColumCResumido.ReadOnly = True
        columTableStyleDetalle.GridColumnStyles.Add(myTextColumCResumido)

        myTextColumNumero = New DataGridTextBoxColumn()
        myTextColumNumero.MappingName = "IMPORTE"
        myTextColumNumero.HeaderText = "IMPORTE"
        myTextColumNumero.Width = 100
        columTableStyleDetalle.GridColumnStyles.Add(myTextColumNumero)


        columTableStyleDetalle.SelectionBackColor = Color.LightSteelBlue
        columTableStyleDetalle.PreferredRowHeight = 30
        dgDetalle.ReadOnly = True
        dgDetalle.TableStyles.Clear()
        dgDetalle.TableStyles.Add(columTableStyleDetalle)

    End Sub

    ''' <summary>
    ''' The key columns CODAFECTADA, TIPO, CODEMPLEADO, CODIGO, CODVENTA and NUMEROCUOTA are stored
    ''' but not shown by MakeStylePanel. TOTAL and AFECTADO are Decimal, so text written into them
    ''' must convert, or the assignment throws. The local variable names do not match the column
    ''' names; the strings passed to DataColumn are the ones the rest of the code uses.
    ''' </summary>
    Private Sub MakeTablePanel()
        dtpanel = New DataTable("dtpanel")
        dtpanel.Clear()

        Dim MyColLIN As DataColumn = New DataColumn("LIN", GetType(System.Int64))
        Dim MyColCODIGO As DataColumn = New DataColumn("CODAFECTADA", GetType(System.Int64))
        Dim MyColCODCOMPORBANTE As DataColumn = New DataColumn("TIPO", GetType(System.String))
        Dim MyColCODEMPLEADO As DataColumn = New DataColumn("CODEMPLEADO", GetType(System.Int64))
        Dim MyColNUMERO As DataColumn = New DataColumn("CODIGO", GetType(System.Int64))
        Dim MyColCODVENTA As DataColumn = New DataColumn("CODVENTA", GetType(System.Int64))
        Dim MyColNROCUOTA As DataColumn = New DataColumn("NUMEROCUOTA", GetType(System.Int64))
        Dim MyColRECIBO As DataColumn = New DataColumn("RECIBO", GetType(System.String))
        Dim MyColVENTA As DataColumn = New DataColumn("NUMERO", GetType(System.String))
        Dim MyCoLTOTAL As DataColumn = New DataColumn("TOTAL", GetType(System.Decimal))
        Dim MyColAFECTADO As DataColumn = New DataColumn("AFECTADO", GetType(System.Decimal))


        dtpanel.Columns.Add(MyColLIN)
        dtpanel.Columns.Add(MyColCODIGO)
        dtpanel.Columns.Add(MyColCODCOMPORBANTE)
        dtpanel.Columns.Add(MyColCODEMPLEADO)
        dtpanel.Columns.Add(MyColNUMERO)
        dtpanel.Columns.Add(MyColCODVENTA)
        dtpanel.Columns.Add(MyColNROCUOTA)
        dtpanel.Columns.Add(MyColRECIBO)
        dtpanel.Columns.Add(MyColVENTA)
        dtpanel.Columns.Add(MyCoLTOTAL)
        dtpanel.Columns.Add(MyColAFECTADO)

    End Sub

    ''' <summary>
    ''' Same layout as dtpanel without TIPO, RECIBO, CODVENTA or CODIGO. The loan key goes into
    ''' CODPRESTAMO.
    ''' </summary>
    Private Sub MakeTablePrestamo()
        dtPrestamo = New DataTable("dtPrestamo")
        dtPrestamo.Clear()

        Dim MyColLIN As DataColumn = New DataColumn("LIN", GetType(System.Int64))
        Dim MyColCODIGO As DataColumn = New DataColumn("CODAFECTADA", GetType(System.Int64))
        Dim MyColCODEMPLEADO As DataColumn = New DataColumn("CODEMPLEADO", GetType(System.Int64))
        Dim MyColCODPRESTAMO As DataColumn = New DataColumn("CODPRESTAMO", GetType(System.Int64))
        Dim MyColCODNUMCUOTA As DataColumn = New DataColumn("NUMEROCUOTA", GetType(System.Int64))
        Dim MyColVENTA As DataColumn = New DataColumn("NUMERO", GetType(System.String))
        Dim MyCoLTOTAL As DataColumn = New DataColumn("TOTAL", GetType(System.Decimal))
        Dim MyColAFECTADO As DataColumn = New DataColumn("AFECTADO", GetType(System.Decimal))

        dtPrestamo.Columns.Add(MyColLIN)
        dtPrestamo.Columns.Add(MyColCODIGO)
        dtPrestamo.Columns.Add(MyColCODEMPLEADO)
        dtPrestamo.Columns.Add(MyColCODPRESTAMO)
        dtPrestamo.Columns.Add(MyColCODNUMCUOTA)
        dtPrestamo.Columns.Add(MyColVENTA)
        dtPrestamo.Columns.Add(MyCoLTOTAL)
        dtPrestamo.Columns.Add(MyColAFECTADO)

    End Sub

    ''' <summary>
    ''' lineapanel is a position in dtpanel.DefaultView. That view is the list dgpanel shows while
    ''' bound to dtpanel, so a grid row index can be used directly. Appends follow the same LIN rule
    ''' as the detail table.
    ''' </summary>
    Private Sub MakeDatasetPanel()
        If estadopanel = 2 Then
            dtpanel.DefaultView(lineapanel)("CODEMPLEADO") = CODEMPLEADO
            dtpanel.DefaultView(lineapanel)("TIPO") = TIPO
            dtpanel.DefaultView(lineapanel)("CODAFECTADA") = CODAFECTADA
            dtpanel.DefaultView(lineapanel)("CODVENTA") = CODVENTA
            dtpanel.DefaultView(lineapanel)("NUMEROCUOTA") = NUMEROCUOTA
            ' The shared key fields are taken as last assigned. A caller must set them for the
            ' invoice being applied before this runs.
            dtpanel.DefaultView(lineapanel)("CODIGO") = TextBox8.Tag
            dtpanel.DefaultView(lineapanel)("RECIBO") = TextBox8.Text
            dtpanel.DefaultView(lineapanel)("NUMERO") = TextBox9.Text
            dtpanel.DefaultView(lineapanel)("TOTAL") = TxtMoneda7.Text
            dtpanel.DefaultView(lineapanel)("AFECTADO") = TxtMoneda8.Text


            lineapanel = 0
            estadopanel = 0
        Else
            i = dtpanel.Rows.Count + 1
            newRow1 = dtpanel.NewRow()
            newRow1("LIN") = i
            dtpanel.Rows.Add(newRow1)
            dtpanel.Rows(i - 1)("CODEMPLEADO") = CODEMPLEADO
            dtpanel.Rows(i - 1)("TIPO") = TIPO
            dtpanel.Rows(i - 1)("CODAFECTADA") = CODAFECTADA
            dtpanel.Rows(i - 1)("CODVENTA") = CODVENTA
            dtpanel.Rows(i - 1)("NUMEROCUOTA") = NUMEROCUOTA
            dtpanel.Rows(i - 1)("CODIGO") = TextBox8.Tag
            dtpanel.Rows(i - 1)("RECIBO") = TextBox8.Text
            dtpanel.Rows(i - 1)("NUMERO") = TextBox9.Text
            dtpanel.Rows(i - 1)("TOTAL") = TxtMoneda7.Text
            dtpanel.Rows(i - 1)("AFECTADO") = TxtMoneda8.Text
        End If
    End Sub

    ''' <summary>
    ''' Same append-or-edit rule as MakeDatasetPanel, driven by estadoprestamo and lineaprestamo.
    ''' CODAFECT is stored in the CODAFECTADA column.
    ''' </summary>
    Private Sub MakeDatasetPrestamo()
        If estadoprestamo = 2 Then
            dtPrestamo.DefaultView(lineaprestamo)("CODEMPLEADO") = CODEMPL
            dtPrestamo.DefaultView(lineaprestamo)("CODAFECTADA") = CODAFECT
            dtPrestamo.DefaultView(lineaprestamo)("CODPRESTAMO") = CODPRESTAMO
            dtPrestamo.DefaultView(lineaprestamo)("NUMEROCUOTA") = NROCUOTA
            dtPrestamo.DefaultView(lineaprestamo)("NUMERO") = TextBox10.Text
            dtPrestamo.DefaultView(lineaprestamo)("TOTAL") = TxtMoneda10.Text
            dtPrestamo.DefaultView(lineaprestamo)("AFECTADO") = TxtMoneda9.Text

            lineaprestamo = 0
            estadoprestamo = 0
        Else
            i = dtPrestamo.Rows.Count + 1
            newRow1 = dtPrestamo.NewRow()
            newRow1("LIN") = i
            dtPrestamo.Rows.Add(newRow1)
            dtPrestamo.Rows(i - 1)("CODEMPLEADO") = CODEMPL
            dtPrestamo.Rows(i - 1)("CODAFECTADA") = CODAFECT
            dtPrestamo.Rows(i - 1)("CODPRESTAMO") = CODPRESTAMO
            dtPrestamo.Rows(i - 1)("NUMEROCUOTA") = NROCUOTA
            dtPrestamo.Rows(i - 1)("NUMERO") = TextBox10.Text
            dtPrestamo.Rows(i - 1)("TOTAL") = TxtMoneda10.Text
            dtPrestamo.Rows(i - 1)("AFECTADO") = TxtMoneda9.Text
        End If
    End Sub

    ''' <summary>
    ''' Shows only LIN, RECIBO, NUMERO, TOTAL and AFECTADO. Sorting is off, so grid positions match
    ''' the DefaultView index that MakeDatasetPanel uses for edits.
    ''' </summary>
    Private Sub MakeStylePanel()

        Dim columTableStyleDetalle As New DataGridTableStyle()
        columTableStyleDetalle.MappingName = "dtpanel"
        columTableStyleDetalle.AlternatingBackColor = Color.LightGray
        columTableStyleDetalle.AllowSorting = False
        columTableStyleDetalle.ReadOnly = True

        Dim myTextColumNumero As New DataGridTextBoxColumn()
        myTextColumNumero.MappingName = "LIN"
        myTextColumNumero.HeaderText = "Nº"
        myTextColumNumero.Width = 40
        ' This row height is replaced by the value 25 set further down. The last assignment wins.
        columTableStyleDetalle.PreferredRowHeight = 10
        columTableStyleDetalle.GridColumnStyles.Add(myTextColumNumero)

        Dim myTextColumCResumido As New DataGridTextMultiColumn()
        myTextColumCResumido.MappingName = "RECIBO"
        myTextColumCResumido.HeaderText = "RECIBO"
        myTextColumCResumido.Width = 60
        columTableStyleDetalle.GridColumnStyles.Add(myTextColumCResumido)

        myTextColumNumero = New DataGridTextBoxColumn()
        myTextColumNumero.MappingName = "NUMERO"
        myTextColumNumero.HeaderText = "NUMERO"
        myTextColumNumero.Width = 100
        columTableStyleDetalle.GridColumnStyles.Add(myTextColumNumero)

        myTextColumNumero = New DataGridTextBoxColumn()
        myTextColumNumero.MappingName = "TOTAL"
        myTextColumNumero.HeaderText = "TOTAL"
        myTextColumNumero.Width = 100
        columTableStyleDetalle.GridColumnStyles.Add(myTextColumNumero)

        myTextColumNumero = New DataGridTextBoxColumn()
        myTextColumNumero.MappingName = "AFECTADO"
        myTextColumNumero.HeaderText = "AFECTADO"
        myTextColumNumero.Width = 100
        columTableStyleDetalle.GridColumnStyles.Add(myTextColumNumero)

        columTableStyleDetalle.SelectionBackColor = Color.LightSteelBlue
        columTableStyleDetalle.PreferredRowHeight = 25
        dgpanel.ReadOnly = True
        dgpanel.TableStyles.Clear()
        dgpanel.TableStyles.Add(columTableStyleDetalle)
    End Sub

    ''' <summary>
    ''' Shows LIN, NUMEROCUOTA, TOTAL and AFECTADO. The row height is set to 50 here and then to 15
    ''' further down, and the final 15 is the one used.
    ''' </summary>
    Private Sub MakeStylePrestamo()

        Dim columtablePrestamo As New DataGridTableStyle()
        columtablePrestamo.MappingName = "dtPrestamo"
        columtablePrestamo.AlternatingBackColor = Color.LightGray
        columtablePrestamo.AllowSorting = False
        columtablePrestamo.ReadOnly = True

        Dim myTextColumNumero As New DataGridTextBoxColumn()
        myTextColumNumero.MappingName = "LIN"
        myTextColumNumero.HeaderText = "Nº PRESTAMO"
        myTextColumNumero.Width = 52
        columtablePrestamo.PreferredRowHeight = 50
        columtablePrestamo.GridColumnStyles.Add(myTextColumNumero)

        myTextColumNumero = New DataGridTextBoxColumn()
        myTextColumNumero.MappingName = "NUMEROCUOTA"
        myTextColumNumero.HeaderText = "NUMERO CUOTA"
        myTextColumNumero.Width = 120
        columtablePrestamo.GridColumnStyles.Add(myTextColumNumero)

        myTextColumNumero = New DataGridTextBoxColumn()
        myTextColumNumero.MappingName = "TOTAL"
        myTextColumNumero.HeaderText = "TOTAL"
        myTextColumNumero.Width = 118
        columtablePrestamo.GridColumnStyles.Add(myTextColumNumero)

        myTextColumNumero = New DataGridTextBoxColumn()
        myTextColumNumero.MappingName = "AFECTADO"
        myTextColumNumero.HeaderText = "AFECTADO"
        myTextColumNumero.Width = 118
        columtablePrestamo.GridColumnStyles.Add(myTextColumNumero)

        columtablePrestamo.SelectionBackColor = Color.LightSteelBlue
        columtablePrestamo.PreferredRowHeight = 15
        dgprestamo.ReadOnly = True
        dgprestamo.TableStyles.Clear()
        dgprestamo.TableStyles.Add(columtablePrestamo)

    End Sub

#End Region

#Region " Agregar/Actualizar "

    ''' <summary>
    ''' Validates the detail input and commits it to dtDetalle, then rebinds dgDetalle. The checks
    ''' run in order: employee, then days and hours, then VAT, then amount. The first failure shows
    ''' a popup and focuses the offending field.
    ''' </summary>
    Private Sub AgregarDetalle()

        If TextBox4.Text = "" Then
            Mensaje("Ingrese un Empleado", WinPopup1)
            TextBox4.Focus()
            Exit Sub
        End If

        ' Blank or non-numeric days and hours become 0 instead of blocking the line. VAT and
        ' amount, by contrast, are required.
        If Not IsNumeric(TxtMoneda3.Text) Then TxtMoneda3.TextoSQL(0)
        If Not IsNumeric(TxtMoneda4.Text) Then TxtMoneda4.TextoSQL(0)

        If TextBox7.Text = "" Then
            Mensaje("Ingrese un Iva", WinPopup1)
            TextBox7.Focus()
            Exit Sub
        End If

        If Not IsNumeric(TxtMoneda5.Text) Then
            Mensaje("Ingrese un importe", WinPopup1)
            TxtMoneda5.Focus()
            Exit Sub
        End If


        ' Depending on estadoDetalle, this either appends a line or overwrites row linea.
        MakeDatasetDetalle()

        Dim dv As System.Data.DataView
        If dtDetalle.Rows.Count <> 0 Then
            ' The grid shows a sorted view of a copy, so grid positions can differ from dtDetalle
            ' indices. For example, lines added as "Perez" and then "Alvarez" show "Alvarez" at
            ' grid index 0, although it is row 1 in dtDetalle. To map a grid row back to
            ' dtDetalle, use LIN rather than the grid index.
            dv = dtDetalle.Copy.DefaultView


            dv.Sort = "DESCRIPCION"
            If dv.Count = 0 Then
                dgDetalle.DataSource = Nothing
                dgDetalle.TableStyles.Clear()
            Else
                MakeStyleDetalle()
                dgDetalle.DataSource = dv
                ' After each add the selection returns to the first line alphabetically.
                dgDetalle.CurrentRowIndex = 0
            End If

        Else
            dgDetalle.TableStyles.Clear()
            dgDetalle.DataSource = Nothing
        End If
        ' Mono's grid fails when the focus leaves it unbound: no focus while it has no lines.
        dgDetalle.Enabled = dgDetalle.DataSource IsNot Nothing
        ' The total is recomputed first. The inputs are then cleared for the next line, and the
        ' header is locked once a line has been committed.
        Total()
        AgregarNuevoDetalle()
        BloquearCabecera(True)
    End Sub

    ''' <summary>
    ''' Applies part of an invoice's amount. The applied amount must not exceed the invoice total:
    ''' with a total of 1500, an amount of 2000 is rejected and cleared, while 1500 is accepted. On
    ''' success the row is committed, the grid is rebound, the total is recomputed, the panel inputs
    ''' are cleared and the header is locked.
    ''' </summary>
    Private Sub ActualizaDetallePanel()
        If TxtMoneda8.Text = "" Then
            Mensaje("Ingrese el Importe a Descontar de esta Factura ", WinPopup1)
            TxtMoneda8.Focus()
            Exit Sub
        End If

        ' The check compares the currency boxes' base values, not their displayed text.
        If CDec(TxtMoneda8.TxtMonedaBase) > CDec(TxtMoneda7.TxtMonedaBase) Then
            Mensaje("El Importe a descontar no puede ser mayor al Importe Total", WinPopup1)
            TxtMoneda8.Text = ""
            TxtMoneda8.Focus()
            Exit Sub
        End If

        ' The style is rebuilt before binding so that the key columns stay hidden.
        MakeDatasetPanel()
        MakeStylePanel()

        If dtpanel.Rows.Count <> 0 Then
            dgpanel.DataSource = dtpanel
            Dim row As Integer = dtpanel.Rows.Count - 1
            Dim cell As New DataGridCell(row, 0)
            ' The last row is selected even after an edit, so the selection can move away from the
            ' row that was just changed.
            dgpanel.CurrentCell = cell
        Else
            dgpanel.TableStyles.Clear()
            dgpanel.DataSource = Nothing
        End If
        TotalPanel()
        limpiarpanel()
        BloquearCabecera(True)
    End Sub

#End Region

End Class
