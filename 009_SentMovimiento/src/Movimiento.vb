' Reads and writes payroll movements, a MOVISUELDO header with its MOVISUELDODETALLE lines, in SQL
' Server, and works out the amounts a movement charges to an employee. The read methods open the
' shared connection through ser, run one query on the shared cmd into a reused DataTable or a
' single-row reader, and close the connection in Finally; most of them show a failure with MsgBox
' and return what was loaded, or 0. The amount methods send one T-SQL batch that turns the flags
' of the movement type into a code and then reads SALARIO or dbo.fnImporteSalario. Insertar,
' Modificar and Eliminar run every statement, including those of InsertarDetalle,
' ActualizarAfectados and the audit record, on cmd under one transaction that they commit only at
' the end. Because the connection, command, reader, SQL text and tables are instance fields, calls
' on one instance rely on running one at a time.
Imports System.Data.SqlClient
Imports System.Management

''' -----------------------------------------------------------------------------
''' <summary>
'''     Clase encargada de la gestion de movimiento
''' </summary>
''' -----------------------------------------------------------------------------
Public Class Movimiento

    '/*********************************************/'
    '/*		     Declaraciones de Variable	     */'
    '/*********************************************/'
    Dim funcion As New Funcion.Funcion
    ''' <summary>
    ''' Receives the audit row of each save, edit or delete; it is handed cmd while cmd still
    ''' carries the open transaction, so that row is committed or rolled back with the movement.
    ''' </summary>
    Dim auditoria As New VelneLin.Auditoria
    ''' <summary>
    ''' Every public method calls ser.Abrir(sqlc) before its work and ser.Cerrar(sqlc) in Finally,
    ''' so the connection is open only for the length of one call.
    ''' </summary>
    Dim ser As New BD.ABD
    ''' <summary>
    ''' One connection per instance. BeginTransaction needs it open, which is why the write methods
    ''' call ser.Abrir before starting the transaction.
    ''' </summary>
    Private sqlc As New SqlConnection
    ''' <summary>
    ''' One command reused by every method. Its CommandText, Parameters, Connection, Transaction and
    ''' CommandTimeout stay as the last call left them, so each method that binds parameters clears
    ''' the list first.
    ''' </summary>
    Dim cmd As New SqlCommand
    ''' <summary>
    ''' Set by Insertar, Modificar and Eliminar; each names its transaction and rolls back by that
    ''' name.
    ''' </summary>
    Private myTrans As SqlTransaction
    Dim sql As String
    ''' <summary>
    ''' These tables are returned by reference and emptied with Rows.Clear at the start of the next
    ''' call to the same method, so a table a caller already holds changes under it.
    ''' </summary>
    Dim dtCodigo As New DataTable("CODIGO")
    Dim dtMovimiento As New DataTable("MOVIMIENTO")
    ''' <summary>
    ''' Filled by DsRecorrerDetalle, DsRecorrerDetallePanel, DsRecorrerDetallePrestamo,
    ''' DsRecorrerDetalleCompra and DsRecorrerDetalleRetencion alike: calling any one of them clears
    ''' and replaces what another returned. Fill adds columns only when they are missing, so the
    ''' columns from an earlier query stay on the table.
    ''' </summary>
    Dim dtDetalle As New DataTable("DETALLE")
    Dim dtpanel As New DataTable("PANEL")
    Dim dtPrestamo As New DataTable("PRESTAMO")
    ''' <summary>
    ''' Shared reader. The amount methods close it in Finally, and Insertar closes it before running
    ''' more commands, because an open reader blocks other commands on the same connection.
    ''' </summary>
    Dim dr As SqlDataReader
    Dim da As SqlDataAdapter
    Dim i As Integer
    Dim ii As Integer
	''' <summary>
	''' Asks WMI for the network adapters that have IP enabled and returns the MacAddress of the
	''' first one that has a value; when no adapter has one it returns an empty string.
	''' </summary>
	Private Shared Function GetMacAddress() As String
		Const Query As String = "SELECT * FROM Win32_NetworkAdapterConfiguration where IPEnabled = true"
		Dim result As String
		Dim searcher As New ManagementObjectSearcher(Query)
		For Each WmiObject As ManagementObject In searcher.Get()
			result = CType(WmiObject("MacAddress"), String)
			If result IsNot Nothing Then
				Return result
			End If
		Next
		Return ""
	End Function
    Dim dias As String
    Dim horas As String
    Dim importe As String
    Dim total As Decimal

    Dim dttipo As DataTable
    Dim dtconcepto As DataTable

    '/*********************************************/'
    '/*			       Metodos Publicos          */'
    '/*********************************************/'
    Public Function DsRecorrerCodigo(ByVal codigo As Long) As DataTable
        ' Clears the rows first, so a failed query returns an empty table, or only the rows Fill
        ' loaded before the failure.
        dtCodigo.Rows.Clear()
        ser.Abrir(sqlc)
        da = New SqlDataAdapter
        sql = ""
        ' Lists the CODMOVI of CODEMPRESA 1, leaving out movements whose type appears in
        ' PROCESOCIERRE for the first employee of their detail, with a period equal to the
        ' movement's month. The period start is the movement's year and month plus '01'. The end
        ' adds one month and then subtracts that later date's day number: a movement on the 15th
        ' goes to the 15th of the next month, minus 15 days, which is the last day of the
        ' movement's month. A movement on the 31st, before a 30-day month, goes to the 30th minus
        ' 30 days, also the last day.
        sql = " SELECT M.CODMOVI FROM MOVISUELDO M WHERE CODEMPRESA = 1 AND M.CODTIPOMOV NOT IN " _
                & " (SELECT CODTIPOMOV FROM PROCESOCIERRE WHERE CODEMPLEADO IN " _
                & " (SELECT TOP 1 CODEMPLEADO FROM MOVISUELDODETALLE WHERE CODMOVI = M.CODMOVI)" _
                & " AND FECHADESDE IN (CAST(convert(char(6), FECHAMOVI, 112) + '01' AS DATE)) " _
                & " AND FECHAHASTA  IN (CAST(CONVERT(DATE,DATEADD(dd,-(DAY(DATEADD(mm,1,FECHAMOVI))),DATEADD(mm,1,FECHAMOVI)),112)AS DATE)))" _
                & " ORDER BY CODMOVI"

        Try
            cmd.Connection = sqlc
            ' The timeout stays on the shared cmd, so every later query of this instance runs with
            ' it too.
            cmd.CommandTimeout = 999999999
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(dtCodigo)
        Catch ex As Exception
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtCodigo
    End Function
    Public Function CargarCantidaddetalle(ByVal codigo As Long) As DataTable
        ' Unlike the other readers, this one builds a new table on each call, so the table it
        ' returns is not cleared by later calls; it holds every column of every detail line of the
        ' movement.
        Dim Consultacantidaddetalle As New DataTable

        ser.Abrir(sqlc)
        da = New SqlDataAdapter
        sql = ""
        sql = "SELECT * FROM MOVISUELDODETALLE " _
                & " WHERE " _
                & "CODMOVI = " & codigo & " "
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(Consultacantidaddetalle)
        Catch ex As Exception
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return Consultacantidaddetalle
    End Function

    Public Function DsRecorrerMovimiento(ByVal codigo As Long) As DataTable
        ' The query below expects one row for the movement; TIPO comes back as 0 when MOVISUELDO
        ' has NULL, and FECHAMOVI as text in dd/mm/yyyy (style 103).
        dtMovimiento.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        sql = " SELECT  TM.CODTIPOMOV, TM.NUMTIPOMOV, TM.DESTIPOMOV, " & vbCrLf _
                & " M.CODMONEDA, RTRIM(M.NUMMONEDA) AS NUMMONEDA, RTRIM(M.DESMONEDA) AS DESMONEDA, " & vbCrLf _
                & " COTIZACION1, COTIZACION2, ISNULL(MS.TIPO,0) AS TIPO, " & vbCrLf _
                & " NUMMOVI, CONVERT(VARCHAR(10), FECHAMOVI, 103) AS FECHAMOVI " & vbCrLf _
                & " FROM MOVISUELDO MS  with(nolock) INNER JOIN TIPOMOVIMIENTOSUELDO TM with(nolock) ON TM.CODTIPOMOV = MS.CODTIPOMOV " & vbCrLf _
                & " INNER JOIN MONEDA M ON M.CODMONEDA = MS.CODMONEDA " & vbCrLf _
                & " WHERE MS.CODMOVI = " & codigo & " "
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(dtMovimiento)
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtMovimiento
    End Function
    Public Function DsRecorrerDetalle(ByVal codigo As Long) As DataTable
        dtDetalle.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        ' The LEFT OUTER JOIN keeps lines without an IVA, which then show CODIVA 0 and an empty
        ' IVA; empty dates come back as '' instead of NULL, and the employee name is surname,
        ' space, name, trimmed on the left. Lines whose employee is missing from EMPLEADO are left
        ' out by the inner join.
        sql = " SELECT  MSD.CODMOVIDETALLE, " & vbCrLf _
            & " E.CODEMPLEADO, E.NUMEMPLEADO, LTRIM(E.APELLIDO +' '+ E.NOMBRE) AS EMPLEADO, " & vbCrLf _
            & " MSD.IMPORTE AS IMPORTE, MSD.DIAS, MSD.HORAS, ISNULL(I.CODIVA, 0) AS CODIVA, ISNULL(RTRIM(I.NUMIVA), '') AS IVA, " & vbCrLf _
            & " ISNULL(CONVERT(VARCHAR(10), MSD.FECHADESDE, 103), '') AS FECHADESDE, " & vbCrLf _
            & " ISNULL(CONVERT(VARCHAR(10), MSD.FECHAHASTA, 103), '') AS FECHAHASTA, " & vbCrLf _
            & " MSD.OBSERVACION " & vbCrLf _
            & " FROM MOVISUELDODETALLE MSD with(nolock)  INNER JOIN EMPLEADO E with(nolock) ON E.CODEMPLEADO = MSD.CODEMPLEADO " & vbCrLf _
            & " LEFT OUTER JOIN IVA I with(nolock) ON MSD.CODIVA = I.CODIVA " & vbCrLf _
            & " WHERE MSD.CODMOVI = " & codigo & " " & vbCrLf _
            & " ORDER BY EMPLEADO "
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(dtDetalle)
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtDetalle
    End Function

    Public Function DsRecorrerDetallePanel(ByVal Codtipomov As Long, ByVal Codmovi As Long, ByVal EMPRESA As Long) As DataTable
        ' Reuses dtDetalle, so the detail table returned by DsRecorrerDetalle is cleared by this
        ' call.
        dtDetalle.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        ' Joins two sets with the same columns: TIPO 'D' rows tied to VENTAS, and TIPO 'P' rows
        ' tied to PAGARE, whose code and number fill the CODVENTA and NUMVENTA columns. The final
        ' ORDER BY applies to the whole UNION ALL, so rows of both kinds are mixed in CODAFECTADA
        ' order.
        sql = " SELECT RH.CODAFECTADA, ISNULL(RTRIM(RH.TIPO),'') AS TIPO, RH.CODEMPLEADO AS CODEMPLEADO,  " _
            & " V.CODCOMPROBANTE AS CODCOMPROBANTE, ISNULL(TC.NUMTIPOCOMPRO,'') AS NUMTIPOCOMPRO,  " _
            & " RH.CODNUMEROCUOTA  AS NUMEROCUOTA,  " _
            & " V.CODVENTA AS CODVENTA, ISNULL(CONVERT(VARCHAR(18),V.NUMVENTA),'') AS NUMVENTA,  " _
            & " ISNULL(RH.IMPORTETOTAL,0) AS IMPORTETOTAL, ISNULL(RH.IMPORTEAFECTADO,0) AS IMPORTEAFECTADO  " _
            & " FROM FACTURAAFECTADARRHH RH  " _
            & " INNER JOIN EMPLEADO E ON  RH.CODEMPLEADO = E.CODEMPLEADO  " _
            & " INNER JOIN VENTAS V ON RH.CODVENTA = V.CODVENTA  " _
            & " INNER JOIN TIPOCOMPROBANTE TC ON V.CODCOMPROBANTE = TC.CODCOMPROBANTE  " _
            & " WHERE RH.CODMOVI = " & Codmovi & " AND RH.CODTIPOMOV = " & Codtipomov & "  AND RH.CODEMPRESA = " & EMPRESA & " " _
            & " AND RH.TIPO = 'D' " _
            & " UNION ALL " _
            & " SELECT RH.CODAFECTADA, ISNULL(RTRIM(RH.TIPO),'') AS TIPO, RH.CODEMPLEADO, " _
            & " P.CODCOMPROBANTE AS CODCOMPROBANTE, ISNULL(TC.NUMTIPOCOMPRO,'') AS NUMTIPOCOMPRO,  " _
            & " RH.CODNUMEROCUOTA AS NUMEROCUOTA,  " _
            & " P.CODPAGARE AS CODVENTA, ISNULL(P.NUMPAGARE,0) AS NUMVENTA,  " _
            & " ISNULL(RH.IMPORTETOTAL,0) AS IMPORTETOTAL, ISNULL(RH.IMPORTEAFECTADO,0) AS IMPORTEAFECTADO  " _
            & " FROM FACTURAAFECTADARRHH RH  " _
            & " INNER JOIN EMPLEADO E ON  RH.CODEMPLEADO = E.CODEMPLEADO  " _
            & " INNER JOIN PAGARE P ON RH.CODVENTA = P.CODPAGARE " _
            & " INNER JOIN TIPOCOMPROBANTE TC ON P.CODCOMPROBANTE = TC.CODCOMPROBANTE " _
            & " WHERE RH.CODMOVI = " & Codmovi & " AND RH.CODTIPOMOV = " & Codtipomov & "  AND RH.CODEMPRESA = " & EMPRESA & " AND RH.TIPO = 'P' " _
            & " ORDER BY RH.CODAFECTADA "
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(dtDetalle)
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtDetalle
    End Function
    Public Function DsRecorrerDetallePrestamo(ByVal CODTIPOMOVI As String, ByVal NUMMOVI As String, ByVal EMPRESA As Long) As DataTable
        dtDetalle.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        ' NUMMOVI and CODTIPOMOVI are matched through parameters and the company is appended to
        ' the text; the rows are not ordered.
        sql = " SELECT PA.CODAFECTADO, PA.CODEMPLEADO AS CODEMPLEADO, " _
            & " PA.CODNUMEROCUOTA  AS NUMEROCUOTA,  " _
            & " PA.CODPRESTAMO AS CODPRESTAMO, ISNULL(CONVERT(VARCHAR(18),PE.NUMPRESTAMO),'') AS NUMPRESTAMO,  " _
            & " ISNULL(PA.IMPORTETOTAL,0) AS IMPORTETOTAL, ISNULL(PA.IMPORTEAFECTADO,0) AS IMPORTEAFECTADO  " _
            & " FROM PRESTAMOAFECTADO PA " _
            & " INNER JOIN EMPLEADO E ON  PA.CODEMPLEADO = E.CODEMPLEADO  " _
            & " INNER JOIN PRESTAMOEMPLEADO PE ON PA.CODPRESTAMO = PE.CODPRESTAMO " _
            & " WHERE PA.NUMMOVI = @pNumMovi And PA.CODTIPOMOVI =  @pCodTipoMovi  AND PA.CODEMPRESA = " & EMPRESA & " "
        cmd.Parameters.Clear()
        ' If(x, "") turns a Nothing argument into an empty string, because AddWithValue with
        ' Nothing leaves the parameter without a value and the query fails.
        cmd.Parameters.AddWithValue("@pNumMovi", If(NUMMOVI, ""))
        cmd.Parameters.AddWithValue("@pCodTipoMovi", If(CODTIPOMOVI, ""))
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(dtDetalle)
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtDetalle
    End Function


    Public Function DsRecorrerDetalleCompra(ByVal CodEmpresa As Long, ByVal CodMovi As Long) As DataTable
        dtDetalle.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        ' Purchases tied to the movement through CODMOVI; a row whose CODCOMPRA has no row in
        ' COMPRAS, or whose employee is missing from EMPLEADO, is left out by the inner joins.
        sql = " SELECT C.CODEMPLEADO AS CODEMPLEADO, ISNULL(C.CODCOMPRA,0) AS CODCOMPRA, " _
            & " ISNULL(C.CODRETEN,0) AS CODRETEN, C.GENERADO, ISNULL(C.IMPORTECOMPRA,0) AS IMPORTE, ISNULL(RTRIM(CC.NUMCOMPRA),'') AS NUMERO " _
            & " FROM COMPRASRRHH C " _
            & " INNER JOIN COMPRAS CC ON C.CODCOMPRA = CC.CODCOMPRA " _
            & " INNER JOIN EMPLEADO E ON  C.CODEMPLEADO = E.CODEMPLEADO " _
            & " WHERE C.CODEMPRESA = " & CodEmpresa & " AND C.CODMOVI = " & CodMovi & " "
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(dtDetalle)
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtDetalle
    End Function
   
    ''' <summary>
    ''' Returns the amount an employee earns for a movement type on a date, chosen by the flags of
    ''' TIPOMOVIMIENTOSUELDO; fecha must be text that SQL Server can cast to DATETIME.
    ''' </summary>
    Public Function RecuperaImporte(ByVal empleado As Long, ByVal movimiento As Long, ByVal fecha As String) As Decimal
        ser.Abrir(sqlc)
        sql = ""
        ' The CASE takes the first flag that is 1, so a type with both SALARIOMINIMO and
        ' TOTALSALARIO set gets 0. When the type has no row, @TIPO is NULL, the later CASE @TIPO
        ' matches nothing and the result is its ELSE 0.
        sql = " /*DEFINICION DE TIPO  0 = MINIMO  1 = BASICO  2 = TOTAL  3 = NINGUNO */ " _
                & " DECLARE @TIPO AS NUMERIC(9), " _
                & " @CODEMPLEADO AS NUMERIC(18), " _
                & " @CODTIPOMOV AS NUMERIC(18), " _
                & " @FECHAMOV AS DATETIME " _
                & " SET @CODEMPLEADO = " & empleado & " " _
                & " SET @CODTIPOMOV = " & movimiento & " " _
                & " SET @FECHAMOV = CAST(@pFecha AS DATETIME) " _
                & " SET @TIPO = (SELECT CASE " _
                                & " WHEN SALARIOMINIMO = 1 THEN " _
                                    & " 0 " _
                                & " WHEN SALARIOBASICO = 1 THEN " _
                                    & " 1 " _
                                & " WHEN TOTALSALARIO = 1 THEN " _
                                    & " 2 " _
                                & " WHEN NINGUNO = 1 THEN 3 "

        ' Codes 0 and 1 read the same single SALARIO row of TIPOSALARIO 1 valid on the date, while
        ' code 2 adds up every row valid on the date. A NULL FECHAVIGENCIAHASTA counts as still
        ' valid. If more than one row matches for code 0 or 1, the subquery raises an error, which
        ' lands in the Catch below.
        sql = sql & " ELSE 3 END " _
                & " FROM TIPOMOVIMIENTOSUELDO WHERE CODTIPOMOV = @CODTIPOMOV) " _
                & " SELECT ISNULL((CASE @TIPO " _
                & " WHEN 0 THEN (SELECT ISNULL(IMPORTE, 0) FROM SALARIO " _
                & " WHERE CODEMPLEADO = @CODEMPLEADO " _
                & " AND TIPOSALARIO = 1 " _
                & " AND @FECHAMOV >= FECHAVIGENCIADESDE " _
                & " AND @FECHAMOV <= ISNULL(FECHAVIGENCIAHASTA, @FECHAMOV)) " _
                & " WHEN 1 THEN (SELECT ISNULL(IMPORTE, 0) FROM SALARIO " _
                & " WHERE CODEMPLEADO = @CODEMPLEADO " _
                & " AND TIPOSALARIO = 1 " _
                & " AND @FECHAMOV >= FECHAVIGENCIADESDE " _
                & " AND @FECHAMOV <= ISNULL(FECHAVIGENCIAHASTA, @FECHAMOV)) " _
                & " WHEN 2 THEN (SELECT ISNULL(SUM(IMPORTE), 0) FROM SALARIO " _
                & " WHERE CODEMPLEADO = @CODEMPLEADO " _
                & " AND @FECHAMOV >= FECHAVIGENCIADESDE " _
                & " AND @FECHAMOV <= ISNULL(FECHAVIGENCIAHASTA, @FECHAMOV)) " _
                & " ELSE 0 " _
                & " END), 0)AS IMPORTE"
        cmd.Parameters.Clear()
        cmd.Parameters.AddWithValue("@pFecha", If(fecha, ""))

        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            dr = cmd.ExecuteReader
            ' The final SELECT has no FROM, so the batch returns exactly one row and the Else
            ' branch is not reached in practice.
            If dr.HasRows Then
                dr.Read()
                Return dr.Item("IMPORTE")
            Else
                Return 0
            End If
        Catch ex As Exception
            ' After the message the function ends without a Return, so the caller gets the Decimal
            ' default, 0.
            MsgBox(ex.ToString)
        Finally
            If dr IsNot Nothing Then dr.Close()
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>
    ''' Works out the salary owed to an employee from the first day of fecha's month up to fecha,
    ''' through dbo.fnImporteSalario, with the hours and days as the screen gives them.
    ''' </summary>
    Public Function RecuperaImporteSueldo(ByVal empleado As Long, ByVal fecha As String, ByVal HorasLaborales As String, ByVal DiasLaborales As String, ByVal Candecimales As Integer) As Decimal
        ser.Abrir(sqlc)
        Dim fechadesdeSalario As String
        fechadesdeSalario = fecha
        ' fecha must be dd/MM/yyyy: Substring(3, 7) takes MM/yyyy, so day 15 of a month becomes
        ' day 01 of the same month. A shorter string throws here, outside the Try, with the
        ' connection already open.
        fechadesdeSalario = "01/" & fecha.Substring(3, 7)
        ' Turns the screen's number into the form CAST expects: "1.234,5" loses the thousands
        ' point to give "1234,5", then the comma becomes a point to give "1234.5". The order
        ' matters: swapping the two Replace calls would remove the decimal point as well.
        DiasLaborales = DiasLaborales.Replace(".", "")
        DiasLaborales = DiasLaborales.Replace(",", ".")

        HorasLaborales = HorasLaborales.Replace(".", "")
        HorasLaborales = HorasLaborales.Replace(",", ".")

        sql = ""
        ' @HORASLABORALES and @DIASLABORALES keep five decimals, as the function takes them: 7,5
        ' hours reaches it as 7.5.
        sql = " DECLARE @CODEMPLEADO AS NUMERIC(18), " _
            & " @FECHAINICIO AS DATETIME, @FECHAFIN DATETIME, @HORASLABORALES NUMERIC(18,5), @DIASLABORALES NUMERIC(18,5), @CANDECIMALES INTEGER " _
            & " SET @CODEMPLEADO = " & empleado & " " _
            & " SET @FECHAINICIO = CAST(@pFechaInicio AS DATETIME) " _
            & " SET @FECHAFIN = CAST(@pFecha AS DATETIME) " _
            & " SET @HORASLABORALES = CAST(@pHoras AS NUMERIC(38,10)) " _
            & " SET @DIASLABORALES = CAST(@pDias AS NUMERIC(38,10)) " _
            & " SET @CANDECIMALES = " & Candecimales & " " _
            & " SELECT DBO.FNIMPORTESALARIO(@CODEMPLEADO, @FECHAINICIO, @FECHAFIN, @HORASLABORALES, @DIASLABORALES, @CANDECIMALES, @FECHAFIN) AS IMPORTE "
        cmd.Parameters.Clear()
        ' The dates and numbers travel as strings and are turned into DATETIME and NUMERIC by the
        ' CASTs in the batch, so their form has to match the server's date format and use a point
        ' for decimals.
        cmd.Parameters.AddWithValue("@pFechaInicio", fechadesdeSalario)
        cmd.Parameters.AddWithValue("@pFecha", fecha)
        cmd.Parameters.AddWithValue("@pHoras", HorasLaborales)
        cmd.Parameters.AddWithValue("@pDias", DiasLaborales)

        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            dr = cmd.ExecuteReader
            If dr.HasRows Then
                dr.Read()
                ' dr.Item returns Object; the Return converts it to Decimal, and a NULL from the
                ' function would fail this conversion and end in the Catch.
                Return dr.Item("IMPORTE")
            Else
                Return 0
            End If

        Catch ex As Exception
            MsgBox(ex.ToString)
            Return 0
        Finally
            If dr IsNot Nothing Then dr.Close()
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>
    ''' Works out the amount of a movement type for an employee over the part of fecha's month that
    ''' falls between the IPS entry date and the exit date.
    ''' </summary>
    Public Function RecuperaImporteIPS(ByVal tipo As Long, ByVal empleado As Long, ByVal fecha As String, ByVal fechaips As String, ByVal fechasalida As String) As Decimal
        ' "0" stands for no exit date, and fecha then becomes the upper limit, so the exit date
        ' never cuts the period.
        If fechasalida = "0" Then
            fechasalida = fecha
        End If
        ser.Abrir(sqlc)
        sql = ""
        ' The period starts on day 1 of fecha's month and ends on fecha, and the four IF branches
        ' cover every case. If the IPS entry date falls within it, the start moves to that date,
        ' and if fecha is after the exit date, the end moves back to the exit date. With an entry
        ' on the 10th, an exit on the 20th and fecha on the 30th, the period is the 10th to the
        ' 20th. '01/' + month + '/' + year is read in the session's date format, so it assumes day
        ' first.
        sql = " /*DEFINICION DE TIPO  0 = MINIMO  1 = BASICO  2 = TOTAL  3 = NINGUNO */ " _
                & " DECLARE @CODEMPLEADO AS NUMERIC(18), " _
                & " @CODTIPOMOV AS NUMERIC(18), " _
                & " @CODEMPRESA AS NUMERIC(9), " _
                & " @FECHAINICIO DATETIME, " _
                & " @FECHAINGRESOIPS DATETIME, " _
                & " @FECHASALIDA DATETIME, " _
                & " @FECHAMOV AS DATETIME, " _
                & " @HORASLABORALES NUMERIC(18,5), " _
                & " @DIASLABORALES NUMERIC (18,5), " _
                & " @CANDECIMALES INTEGER, " _
                & " @FECHAULTIMO DATETIME, " _
                & " @TIPO AS NUMERIC(9) " _
                & " SET @CODEMPLEADO = " & empleado & " " _
                & " SET @CODTIPOMOV = " & tipo & " " _
                & " SET @FECHAINGRESOIPS = CAST(@pFechaIps AS DATETIME) " _
                & " SET @FECHAINICIO = '01/' + CAST(MONTH(@pFecha) AS VARCHAR(2)) + '/' + CAST(YEAR(@pFecha) AS VARCHAR (4)) " _
                & " SET @FECHAMOV = CAST(@pFecha AS DATETIME) " _
                & " SET @FECHASALIDA = CAST(@pFechaSalida AS DATETIME) " _
                & " IF (@FECHAINGRESOIPS BETWEEN  @FECHAINICIO AND @FECHAMOV) AND @FECHAMOV <= @FECHASALIDA " _
                & " BEGIN " _
                & " SET @FECHAINICIO = @FECHAINGRESOIPS " _
                & " SET @FECHAMOV = @FECHAMOV " _
                    & " End " _
                    & " ELSE IF (@FECHAINGRESOIPS BETWEEN  @FECHAINICIO AND @FECHAMOV) AND @FECHAMOV > @FECHASALIDA " _
                & " BEGIN " _
                & " SET @FECHAINICIO = @FECHAINGRESOIPS " _
                & " SET @FECHAMOV = @FECHASALIDA " _
                    & " End " _
                    & " ELSE IF (@FECHAINGRESOIPS NOT BETWEEN  @FECHAINICIO AND @FECHAMOV) AND @FECHAMOV <= @FECHASALIDA " _
                & " BEGIN " _
                & " SET @FECHAINICIO = @FECHAINICIO " _
                & " SET @FECHAMOV = @FECHAMOV " _
                    & " End " _
                    & " ELSE IF (@FECHAINGRESOIPS NOT BETWEEN  @FECHAINICIO AND @FECHAMOV) AND @FECHAMOV > @FECHASALIDA " _
                    & " BEGIN " _
                & " SET @FECHAINICIO = @FECHAINICIO " _
                & " SET @FECHAMOV = @FECHASALIDA " _
                    & " END " _
                & " SET @HORASLABORALES = 8 " _
                & " SET @DIASLABORALES = 30 " _
                & " SET @CANDECIMALES = 0  " _
                & " SET @FECHAULTIMO = CAST(@pFecha AS DATETIME) " _
                & " SET @TIPO = (SELECT CASE " _
                                & " WHEN SALARIOMINIMO = 1 THEN " _
                                    & " 0 " _
                                & " WHEN SALARIOBASICO = 1 THEN " _
                                    & " 1 " _
                                & " WHEN TOTALSALARIO = 1 THEN " _
                                    & " 2 " _
                                & " WHEN NINGUNO = 1 THEN 3 "
        ' Code 0 returns the full TIPOSALARIO 1 amount and code 2 the sum of every valid row. Code
        ' 1 prorates the period through fnImporteSalario with 8 hours, 30 days and 0 decimals,
        ' while @FECHAULTIMO keeps the untrimmed fecha; a row is returned only when a TIPOSALARIO
        ' 1 salary is valid on the possibly trimmed end date. More than one matching row raises an
        ' error.
        sql = sql & " ELSE 3 END " _
                & " FROM TIPOMOVIMIENTOSUELDO " _
                & " WHERE CODTIPOMOV = @CODTIPOMOV) " _
                & " SELECT ISNULL((CASE @TIPO " _
                & " WHEN 0 THEN (SELECT ISNULL(IMPORTE, 0) FROM SALARIO S " _
                & " WHERE S.CODEMPLEADO = @CODEMPLEADO " _
                & " AND TIPOSALARIO = 1 " _
                & " AND @FECHAMOV >= FECHAVIGENCIADESDE " _
                & " AND @FECHAMOV <= ISNULL(FECHAVIGENCIAHASTA, @FECHAMOV)) " _
                & " WHEN 1 THEN (SELECT ISNULL(DBO.FNIMPORTESALARIO(@CODEMPLEADO, @FECHAINICIO, @FECHAMOV, " _
                & " @HORASLABORALES, @DIASLABORALES, @CANDECIMALES, @FECHAULTIMO), 0) AS IMPORTE " _
                & " FROM SALARIO S " _
                & " WHERE S.CODEMPLEADO = @CODEMPLEADO " _
                & " AND TIPOSALARIO = 1 " _
                & " AND @FECHAMOV >= FECHAVIGENCIADESDE " _
                & " AND @FECHAMOV <= ISNULL(FECHAVIGENCIAHASTA, @FECHAMOV)) " _
                & " WHEN 2 THEN (SELECT ISNULL(SUM(IMPORTE), 0) FROM SALARIO S " _
                & " WHERE S.CODEMPLEADO = @CODEMPLEADO " _
                & " AND @FECHAMOV >= FECHAVIGENCIADESDE " _
                & " AND @FECHAMOV <= ISNULL(FECHAVIGENCIAHASTA, @FECHAMOV)) " _
                & " ELSE 0 " _
                & " END), 0)AS IMPORTE "
        cmd.Parameters.Clear()
        ' The three dates go as parameters; fechasalida has already been replaced by fecha when it
        ' was "0".
        cmd.Parameters.AddWithValue("@pFechaIps", If(fechaips, ""))
        cmd.Parameters.AddWithValue("@pFecha", If(fecha, ""))
        cmd.Parameters.AddWithValue("@pFechaSalida", If(fechasalida, ""))
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            dr = cmd.ExecuteReader
            If dr.HasRows Then
                dr.Read()
                Return dr.Item("IMPORTE")
            Else
                Return 0
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return 0
        Finally
            If dr IsNot Nothing Then dr.Close()
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>
    ''' Returns the amount per child for the month of fecha: a percentage of the company's legal
    ''' minimum salary, times the children under the age limit, paid only when the employee's salary
    ''' stays under twice that minimum.
    ''' </summary>
    Public Function RecuperaImporteBonificacion(ByVal empleado As Long, ByVal movimiento As Long, _
                                                ByVal fecha As String, ByVal porcentaje As String, _
                                                ByVal HORASLABORALES As String, ByVal DIASLABORALES As String, _
                                                ByVal canDecimales As Integer, ByVal codEmpresa As Long) As Decimal
        ser.Abrir(sqlc)
        ' Same separator conversion as in RecuperaImporteSueldo: "2,5" percent becomes "2.5".
        porcentaje = porcentaje.Replace(".", "")
        porcentaje = porcentaje.Replace(",", ".")
        HORASLABORALES = HORASLABORALES.Replace(".", "")
        HORASLABORALES = HORASLABORALES.Replace(",", ".")
        DIASLABORALES = DIASLABORALES.Replace(".", "")
        DIASLABORALES = DIASLABORALES.Replace(",", ".")
        sql = ""
        ' @FECHAMOV is moved to the last day of fecha's month: 31 for months 1, 3, 5, 7, 8, 10 and
        ' 12, 30 for 4, 6, 9 and 11, and for February 29 when the year divides by 4, 28 otherwise.
        ' A child counts when fewer than 17 years separate the birth year from that date, or
        ' exactly 17 with a birth month later than the month. With a minimum of 1000, 5 percent
        ' and 0 decimals, each child is worth 50, and three children give 150. This holds while
        ' the salary is below 2000: at 2000 or more, the WHERE returns no row. A minimum from
        ' SALARIOSMINIMOS that matches more than one row raises an error.
        sql = " DECLARE @CODEMPLEADO AS NUMERIC(18), " _
            & " @CODEMPRESA AS NUMERIC(18), " _
            & " @FECHAMOV AS DATETIME, " _
            & " @FECHAINICIO AS DATETIME, " _
            & " @FECHAINGRESOIPS AS DATETIME, " _
            & " @FECHAULTIMO AS DATETIME, " _
            & " @PORCENTAJE AS NUMERIC(18, 5), " _
            & " @IMPORTEMINIMO AS NUMERIC(18, 5), " _
            & " @IMPORTEVIGENTE AS NUMERIC(18,5), " _
            & " @CANTIDADHIJOS AS NUMERIC(9), " _
            & " @HORASLABORALES NUMERIC(18,5), " _
            & " @DIASLABORALES NUMERIC(18,5), " _
            & " @CANDECIMALES AS NUMERIC(5) " _
            & " SET @CODEMPLEADO = " & empleado & " " _
            & " SET @CODEMPRESA = " & codEmpresa & " " _
            & " SET @PORCENTAJE = CAST(@pPorcentaje AS NUMERIC(38,10)) " _
            & " SET @CANDECIMALES = " & canDecimales & " " _
            & " SET @HORASLABORALES = CAST(@pHoras AS NUMERIC(38,10)) " _
            & " SET @DIASLABORALES = CAST(@pDias AS NUMERIC(38,10)) " _
            & " SET @FECHAINICIO = '01/' + CAST(MONTH(@pFecha) AS VARCHAR(2)) + '/' + CAST(YEAR(@pFecha) AS VARCHAR (4)) " _
            & " SET @FECHAMOV = CAST(@pFecha AS DATETIME) " _
            & " IF MONTH(@pFecha) = 1 OR MONTH(@pFecha) = 3 OR MONTH(@pFecha) = 5 " _
            & " OR MONTH(@pFecha) = 7 OR MONTH(@pFecha) = 8 OR MONTH(@pFecha) = 10 " _
            & " OR MONTH(@pFecha) = 12 " _
            & " BEGIN " _
            & " SET @FECHAMOV = '31/' + CAST(MONTH(@pFecha) AS VARCHAR(2)) + '/' + CAST(YEAR(@pFecha) AS VARCHAR (4)) " _
            & " END " _
            & " ELSE IF MONTH(@pFecha) = 4 OR MONTH(@pFecha) = 6 " _
            & " OR MONTH(@pFecha) = 9 OR MONTH(@pFecha) = 11 " _
            & " BEGIN " _
            & " SET @FECHAMOV = '30/' + CAST(MONTH(@pFecha) AS VARCHAR(2)) + '/' + CAST(YEAR(@pFecha) AS VARCHAR (4)) " _
            & " END " _
            & " ELSE IF YEAR(@FECHAMOV)% 4 = 0  " _
            & " BEGIN " _
            & " SET @FECHAMOV = '29/' + CAST(MONTH(@pFecha) AS VARCHAR(2)) + '/' + CAST(YEAR(@pFecha) AS VARCHAR (4)) " _
            & " END " _
            & " ELSE " _
            & " BEGIN " _
            & " SET @FECHAMOV = '28/' + CAST(MONTH(@pFecha) AS VARCHAR(2)) + '/' + CAST(YEAR(@pFecha) AS VARCHAR (4)) " _
            & " END " _
            & " SET @FECHAULTIMO = @FECHAMOV " _
            & " SET @IMPORTEMINIMO = ISNULL((SELECT IMPORTE AS IMPORTE " _
            & " FROM SALARIOSMINIMOS S " _
            & " WHERE CODEMPRESA = @CODEMPRESA " _
            & " AND @FECHAMOV >= FECHADESDE " _
            & " AND @FECHAMOV <= ISNULL(FECHAHASTA, @FECHAMOV)), 0) " _
            & " SET @CANTIDADHIJOS = ISNULL((SELECT COUNT(*) FROM HIJOS " _
            & " WHERE CODEMPLEADO = @CODEMPLEADO " _
            & " AND ((DATEDIFF(YEAR, FECHANACIMIENTO, @FECHAMOV) < 17) " _
            & " OR  (DATEDIFF(YEAR, FECHANACIMIENTO, @FECHAMOV) = 17 " _
            & " AND MONTH(FECHANACIMIENTO) > MONTH(@FECHAMOV)))), 0) " _
            & " /* SE COMPARA EL SALARIO QUE PERCIBE EL EMPLEADO CON EL SALARIO MINIMO " _
            & " LEGAL QUE NO SUPERE EL 200% O SEA QUE NO SEA MAYOR A 2 SALARIO MINIMO LEGAL */ " _
            & " SET @IMPORTEVIGENTE = dbo.fnImporteSalario(@CODEMPLEADO,@FECHAINICIO,@FECHAMOV, " _
                    & " @HORASLABORALES,@DIASLABORALES,@CANDECIMALES,@FECHAULTIMO) " _
                    & " SELECT @IMPORTEMINIMO AS IMPORTEMINIMO, @IMPORTEVIGENTE AS SALARIO, @CANTIDADHIJOS AS CANTIDADHIJOS, " _
                        & " (ROUND((@IMPORTEMINIMO * @PORCENTAJE / 100), @CANDECIMALES) * @CANTIDADHIJOS) AS IMPORTE " _
                    & " WHERE @IMPORTEVIGENTE < (@IMPORTEMINIMO * 2) "
        cmd.Parameters.Clear()
        cmd.Parameters.AddWithValue("@pPorcentaje", porcentaje)
        cmd.Parameters.AddWithValue("@pHoras", HORASLABORALES)
        cmd.Parameters.AddWithValue("@pDias", DIASLABORALES)
        cmd.Parameters.AddWithValue("@pFecha", If(fecha, ""))
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            dr = cmd.ExecuteReader
            ' No row means the salary reached twice the minimum, and the method then returns 0,
            ' the same as an employee with no qualifying children.
            If dr.HasRows Then
                dr.Read()
                Return dr.Item("IMPORTE")
            Else
                Return 0
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            If dr IsNot Nothing Then dr.Close()
            ser.Cerrar(sqlc)
        End Try
    End Function
    ''' <summary>
    ''' Returns the greatest HORASLABORALES among the employee's HORARIO rows valid on fecha, not an
    ''' amount; a NULL FECHAHASTA means still valid.
    ''' </summary>
    Public Function RecuperaImportejornal(ByVal empleado As Long, ByVal fecha As String) As Decimal
        ser.Abrir(sqlc)
        sql = ""
        ' MAX over no rows is NULL and ISNULL turns it into 0, so the batch always returns one row
        ' and employees without a schedule get 0.
        sql = " DECLARE @CODEMPLEADO AS INTEGER " _
            & " DECLARE @FECHA AS DATETIME " _
            & " DECLARE @MONTO AS DECIMAL " _
            & " SET @CODEMPLEADO = " & empleado & " " _
            & " SET @FECHA = @pFecha " _
            & " select ISNULL(max(horaslaborales),0) AS HORAS from horario where codempleado = @codempleado " _
            & " and @fecha between fechadesde and isnull(fechahasta, @fecha) "
        cmd.Parameters.Clear()
        cmd.Parameters.AddWithValue("@pFecha", If(fecha, ""))
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            dr = cmd.ExecuteReader
            If dr.HasRows Then
                dr.Read()
                Return dr.Item("HORAS")
            Else
                Return 0
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            If dr IsNot Nothing Then dr.Close()
            ser.Cerrar(sqlc)
        End Try
    End Function

    Public Function DsRecorrerDetalleRetencion(ByVal CodEmpresa As Long, ByVal CodMovi As Long) As DataTable
        dtDetalle.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        ' Withholdings tied to the movement through CODMOVIRETEN, the column Eliminar clears, not
        ' through CODMOVI; rows without a PAGORETENCION match are left out by the inner join.
        sql = " SELECT C.CODEMPLEADO AS CODEMPLEADO,  ISNULL(C.CODRETEN,0) AS CODRETEN, C.GENERADO, ISNULL(C.IMPORTERETENCION,0) AS IMPORTE, ISNULL(RTRIM(CC.NUMRETEN),'') AS NUMERO " _
            & " FROM COMPRASRRHH C " _
            & " INNER JOIN PAGORETENCION CC ON C.CODRETEN = CC.CODRETEN " _
            & " INNER JOIN EMPLEADO E ON  C.CODEMPLEADO = E.CODEMPLEADO " _
            & " WHERE C.CODEMPRESA = " & CodEmpresa & " AND C.CODMOVIRETEN = " & CodMovi & " "
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(dtDetalle)
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtDetalle
    End Function

    '/*********************************************/'
    '/*		  Alta, modificación y baja          */'
    '/*********************************************/'

    ''' <summary>
    ''' Saves a new movement: the header in MOVISUELDO, with the next CODMOVI of the table and the
    ''' next NUMMOVI of the company (the number the screen shows on Nuevo), and one MOVISUELDODETALLE
    ''' line per row of dtDetalle (CODIGO = employee; DIAS, HORAS and IMPORTE as the screen shows
    ''' them; empty dates stay NULL). iva is kept in TIPO.
    ''' </summary>
    Public Function Insertar(ByVal codTipoMov As Long, ByVal fecha As String, ByVal codMoneda As Long, _
                             ByVal cotizacion1 As Decimal, ByVal cotizacion2 As Decimal, ByVal dtDetalle As DataTable, _
                             ByVal iva As Integer, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        ' The connection is opened before the Try, so a failure to open leaves this method by
        ' exception, without the MsgBox and without a False result.
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarMovimiento")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            ' Both numbers are worked out inside the transaction, in the same batch as the INSERT.
            ' CODMOVI is one more than the largest in the whole table, for example 41 gives 42,
            ' and NUMMOVI is one more than the largest of this company only. An empty table or
            ' company starts at 1. The closing SELECT hands both values back to the code.
            sql = " DECLARE @CODIGO AS NUMERIC(18), @NUMERO AS NUMERIC(18) " _
                & " SET @CODIGO = (SELECT ISNULL(MAX(CODMOVI), 0) + 1 FROM MOVISUELDO) " _
                & " SET @NUMERO = (SELECT ISNULL(MAX(NUMMOVI), 0) + 1 FROM MOVISUELDO WHERE CODEMPRESA = @pCodEmpresa) " _
                & " INSERT INTO MOVISUELDO(CODMOVI, NUMMOVI, CODTIPOMOV, FECHAMOVI, CODMONEDA, COTIZACION1, COTIZACION2, TIPO, CODUSUARIO, CODEMPRESA, FECGRA) " _
                & " VALUES(@CODIGO, @NUMERO, @pCodTipoMov, @pFecha, @pCodMoneda, @pCotizacion1, @pCotizacion2, @pTipo, @pCodUsuario, @pCodEmpresa, GETDATE()) " _
                & " SELECT @CODIGO AS CODIGO, @NUMERO AS NUMERO "
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@pCodTipoMov", codTipoMov)
            cmd.Parameters.AddWithValue("@pFecha", If(fecha, ""))
            cmd.Parameters.AddWithValue("@pCodMoneda", codMoneda)
            cmd.Parameters.AddWithValue("@pCotizacion1", cotizacion1)
            cmd.Parameters.AddWithValue("@pCotizacion2", cotizacion2)
            cmd.Parameters.AddWithValue("@pTipo", iva)
            cmd.Parameters.AddWithValue("@pCodUsuario", codUsuario)
            cmd.Parameters.AddWithValue("@pCodEmpresa", codEmpresa)
            Dim codigo As Long, numero As Long
            ' The batch ends in one SELECT without FROM, so there is exactly one row to Read.
            dr = cmd.ExecuteReader
            dr.Read()
            codigo = dr.Item("CODIGO")
            numero = dr.Item("NUMERO")
            ' The reader must be closed before InsertarDetalle runs commands on the same
            ' connection.
            dr.Close()

            ' New lines are stored with GENERADO 0, unlike Modificar, which passes hora.
            InsertarDetalle(codigo, dtDetalle, 0, codEmpresa)
            ' Clearing the parameters first gives the audit an empty list. The 1, 0, 0 in these
            ' positions is where Modificar passes 0, 1, 0 and Eliminar 0, 0, 1.
            cmd.Parameters.Clear()
            auditoria.InsertarTabla("MOVISUELDO", CStr(numero), "Movimiento " & codTipoMov & " - Fecha " & fecha, 1, 0, 0, codUsuario, codEmpresa, cmd)
            myTrans.Commit()
            Return True
        Catch ex As Exception
            ' A reader left open by a failure would block the Rollback on this connection, so it
            ' is closed first.
            If dr IsNot Nothing AndAlso Not dr.IsClosed Then dr.Close()
            Try
                ' If the rollback itself fails and the transaction still has a connection, the
                ' method returns False without showing the first error; otherwise the first error
                ' is shown. Either way nothing is committed.
                myTrans.Rollback("InsertarMovimiento")
            Catch ex_1 As Exception
                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If
            End Try
            MsgBox(ex.ToString)
            Return False
        Finally
            ' Runs on every path, including the early Return True and Return False, so the
            ' connection is always handed back to ser.Cerrar.
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>
    ''' Saves the changes of a movement: the header, its detail lines again (with the GENERADO mark
    ''' the lines had, hora), and what its side panels show: the amounts taken from invoices and
    ''' notes (dtpanel, FACTURAAFECTADARRHH) for a CTACTE movement, from advances and loans
    ''' (dtPrestamo, PRESTAMOAFECTADO) for an ANTICIPO or PRESTAMOS one, and the purchases and
    ''' withholdings (dtCompras, dtRetencion, COMPRASRRHH). Lines taken out of a panel are freed.
    ''' </summary>
    Public Function Modificar(ByVal codMovi As Long, ByVal codTipoMov As Long, ByVal numMovi As String, ByVal fecha As String, _
                              ByVal codMoneda As Long, ByVal cotizacion1 As Decimal, ByVal cotizacion2 As Decimal, _
                              ByVal dtDetalle As DataTable, ByVal dtpanel As DataTable, ByVal dtPrestamo As DataTable, _
                              ByVal iva As Integer, ByVal codUsuario As Long, ByVal codEmpresa As Long, _
                              ByVal CTACTE As Long, ByVal ANTICIPO As Long, ByVal PRESTAMOS As Long, ByVal hora As Integer, _
                              ByVal dtCompras As DataTable, ByVal dtRetencion As DataTable, ByVal descripcion As String) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarMovimiento")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            ' The header update and the removal of every detail line go in one batch, and
            ' InsertarDetalle then writes the lines again, numbered from 1. A line the screen
            ' removed simply is not written back.
            sql = " UPDATE MOVISUELDO SET CODTIPOMOV = @pCodTipoMov, FECHAMOVI = @pFecha, CODMONEDA = @pCodMoneda, " _
                & " COTIZACION1 = @pCotizacion1, COTIZACION2 = @pCotizacion2, TIPO = @pTipo, CODUSUARIO = @pCodUsuario, FECGRA = GETDATE() " _
                & " WHERE CODMOVI = @pCodMovi " _
                & " DELETE FROM MOVISUELDODETALLE WHERE CODMOVI = @pCodMovi "
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@pCodTipoMov", codTipoMov)
            cmd.Parameters.AddWithValue("@pFecha", If(fecha, ""))
            cmd.Parameters.AddWithValue("@pCodMoneda", codMoneda)
            cmd.Parameters.AddWithValue("@pCotizacion1", cotizacion1)
            cmd.Parameters.AddWithValue("@pCotizacion2", cotizacion2)
            cmd.Parameters.AddWithValue("@pTipo", iva)
            cmd.Parameters.AddWithValue("@pCodUsuario", codUsuario)
            cmd.Parameters.AddWithValue("@pCodMovi", codMovi)
            cmd.ExecuteNonQuery()

            ' Every line gets hora as its GENERADO mark, whatever the line had before.
            InsertarDetalle(codMovi, dtDetalle, hora, codEmpresa)

            ' Each panel is written only when the movement type equals the code the caller passes
            ' for that kind and the table is not Nothing; a Nothing table leaves its rows as they
            ' are, instead of deleting them.
            If codTipoMov = CTACTE AndAlso dtpanel IsNot Nothing Then
                ActualizarAfectados("FACTURAAFECTADARRHH", "CODAFECTADA", "CODMOVI = @pCodMovi AND CODTIPOMOV = @pCodTipoMov", dtpanel, "CODAFECTADA", "AFECTADO", codMovi, codTipoMov)
            End If
            If (codTipoMov = ANTICIPO OrElse codTipoMov = PRESTAMOS) AndAlso dtPrestamo IsNot Nothing Then
                ' The loan rows are matched by NUMMOVI, CODTIPOMOVI and company rather than by
                ' CODMOVI, which is why numMovi and codEmpresa go through here.
                ActualizarAfectados("PRESTAMOAFECTADO", "CODAFECTADO", "NUMMOVI = @pNumMovi AND CODTIPOMOVI = @pCodTipoMov AND CODEMPRESA = @pCodEmpresa", dtPrestamo, "CODAFECTADA", "AFECTADO", codMovi, codTipoMov, numMovi, codEmpresa)
            End If
            If dtCompras IsNot Nothing Then
                ' Purchases and withholdings share COMPRASRRHH: the panel's IMPORTE column goes to
                ' IMPORTECOMPRA for rows tied by CODMOVI, and to IMPORTERETENCION for rows tied by
                ' CODMOVIRETEN. Rows dropped from dtRetencion are deleted here by
                ' ActualizarAfectados, while Eliminar only clears their retention columns.
                ActualizarAfectados("COMPRASRRHH", "CODCOMPRA", "CODMOVI = @pCodMovi AND CODEMPRESA = @pCodEmpresa", dtCompras, "CODCOMPRA", "IMPORTE", codMovi, codTipoMov, numMovi, codEmpresa, "IMPORTECOMPRA")
            End If
            If dtRetencion IsNot Nothing Then
                ActualizarAfectados("COMPRASRRHH", "CODRETEN", "CODMOVIRETEN = @pCodMovi AND CODEMPRESA = @pCodEmpresa", dtRetencion, "CODRETEN", "IMPORTE", codMovi, codTipoMov, numMovi, codEmpresa, "IMPORTERETENCION")
            End If

            cmd.Parameters.Clear()
            ' Audited with numMovi and the caller's text; the parameter list is cleared first, as
            ' in Insertar.
            auditoria.InsertarTabla("MOVISUELDO", numMovi, descripcion, 0, 1, 0, codUsuario, codEmpresa, cmd)
            myTrans.Commit()
            Return True
        Catch ex As Exception
            Try
                myTrans.Rollback("ModificarMovimiento")
            Catch ex_1 As Exception
                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If
            End Try
            MsgBox(ex.ToString)
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>
    ''' Deletes a movement with its detail lines and what it took from other tables: the invoices
    ''' and notes of a CTACTE movement, the advance and loan instalments of an ANTICIPO or PRESTAMOS
    ''' one, its purchases, and the withholdings it carried (freed for a new generation).
    ''' </summary>
    Public Function Eliminar(ByVal codMovi As Long, ByVal codTipoMov As Long, ByVal numMovi As String, ByVal fecha As String, _
                             ByVal codMoneda As Long, ByVal cotizacion1 As Decimal, ByVal cotizacion2 As Decimal, _
                             ByVal dtDetalle As DataTable, ByVal codUsuario As Long, ByVal codEmpresa As Long, _
                             ByVal CTACTE As Long, ByVal ANTICIPO As Long, ByVal PRESTAMOS As Long, _
                             ByVal dtCompras As DataTable, ByVal dtRetencion As DataTable, ByVal descripcion As String) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarMovimiento")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            ' Detail lines go before the header, and purchases are deleted. Rows that only carried
            ' this movement's withholding stay in COMPRASRRHH, with CODMOVIRETEN and CODRETEN set
            ' to NULL and IMPORTERETENCION set to 0.
            sql = " DELETE FROM MOVISUELDODETALLE WHERE CODMOVI = @pCodMovi " _
                & " DELETE FROM MOVISUELDO WHERE CODMOVI = @pCodMovi " _
                & " DELETE FROM COMPRASRRHH WHERE CODMOVI = @pCodMovi AND CODEMPRESA = @pCodEmpresa " _
                & " UPDATE COMPRASRRHH SET CODMOVIRETEN = NULL, CODRETEN = NULL, IMPORTERETENCION = 0 " _
                & " WHERE CODMOVIRETEN = @pCodMovi AND CODEMPRESA = @pCodEmpresa "
            ' The CTACTE and loan deletes are added only for matching types, so the batch grows to
            ' at most two more statements; all of them run in one ExecuteNonQuery inside the
            ' transaction.
            If codTipoMov = CTACTE Then
                sql = sql & " DELETE FROM FACTURAAFECTADARRHH WHERE CODMOVI = @pCodMovi AND CODTIPOMOV = @pCodTipoMov "
            End If
            If codTipoMov = ANTICIPO OrElse codTipoMov = PRESTAMOS Then
                sql = sql & " DELETE FROM PRESTAMOAFECTADO WHERE NUMMOVI = @pNumMovi AND CODTIPOMOVI = @pCodTipoMov AND CODEMPRESA = @pCodEmpresa "
            End If
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            ' Binds all four keys at once; a statement that does not name a key simply ignores its
            ' parameter.
            AgregarClaves(codMovi, codTipoMov, numMovi, codEmpresa)
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()
            auditoria.InsertarTabla("MOVISUELDO", numMovi, descripcion, 0, 0, 1, codUsuario, codEmpresa, cmd)
            myTrans.Commit()
            Return True
        Catch ex As Exception
            Try
                myTrans.Rollback("EliminarMovimiento")
            Catch ex_1 As Exception
                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If
            End Try
            MsgBox(ex.ToString)
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>The detail lines of a movement, inside the caller's transaction.</summary>
    Private Sub InsertarDetalle(ByVal codMovi As Long, ByVal dtDetalle As DataTable, ByVal generado As Integer, ByVal codEmpresa As Long)
        ' linea counts only rows that are written, so the CODMOVIDETALLE values run 1, 2, 3 with
        ' no gaps. Three rows with the middle one deleted give 1 and 2.
        Dim linea As Integer = 0
        For Each fila As DataRow In dtDetalle.Rows
            ' A row marked Deleted cannot be read by column and would throw, so it is skipped; the
            ' DataTable rows must carry the columns CODIGO, DIAS, HORAS, IMPORTE, CODIVA,
            ' FECHADESDE, FECHAHASTA and OBSERVACION.
            If fila.RowState = DataRowState.Deleted Then Continue For
            linea = linea + 1
            sql = " INSERT INTO MOVISUELDODETALLE(CODMOVIDETALLE, CODMOVI, CODEMPLEADO, DIAS, HORAS, IMPORTE, CODIVA, FECHADESDE, FECHAHASTA, OBSERVACION, GENERADO, CODEMPRESA, FECGRA) " _
                & " VALUES(@pLinea, @pCodMovi, @pCodEmpleado, @pDias, @pHoras, @pImporte, @pCodIva, @pFechaDesde, @pFechaHasta, @pObservacion, @pGenerado, @pCodEmpresa, GETDATE()) "
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@pLinea", linea)
            cmd.Parameters.AddWithValue("@pCodMovi", codMovi)
            ' A missing or non-numeric employee code becomes 0 through Numero, and CLng then
            ' rounds a fractional code to a whole number.
            cmd.Parameters.AddWithValue("@pCodEmpleado", CLng(Numero(fila("CODIGO"))))
            cmd.Parameters.AddWithValue("@pDias", Numero(fila("DIAS")))
            cmd.Parameters.AddWithValue("@pHoras", Numero(fila("HORAS")))
            cmd.Parameters.AddWithValue("@pImporte", Numero(fila("IMPORTE")))
            cmd.Parameters.AddWithValue("@pCodIva", CLng(Numero(fila("CODIVA"))))
            ' Empty or NULL dates are stored as NULL; any other text is sent as it stands and
            ' converted by the server in its own date format.
            cmd.Parameters.AddWithValue("@pFechaDesde", FechaONulo(fila("FECHADESDE")))
            cmd.Parameters.AddWithValue("@pFechaHasta", FechaONulo(fila("FECHAHASTA")))
            cmd.Parameters.AddWithValue("@pObservacion", If(IsDBNull(fila("OBSERVACION")), "", CStr(fila("OBSERVACION"))))
            cmd.Parameters.AddWithValue("@pGenerado", generado)
            cmd.Parameters.AddWithValue("@pCodEmpresa", codEmpresa)
            cmd.ExecuteNonQuery()
        Next
    End Sub

    ''' <summary>
    ''' Writes the amounts of a side panel back to the rows it was loaded from (columnaClave of
    ''' tabla = the panel's clave column) and frees, by deleting, the rows of this movement that
    ''' the panel no longer holds.
    ''' </summary>
    Private Sub ActualizarAfectados(ByVal tabla As String, ByVal columnaClave As String, ByVal condicion As String, _
                                    ByVal panel As DataTable, ByVal clave As String, ByVal importe As String, _
                                    ByVal codMovi As Long, ByVal codTipoMov As Long, _
                                    Optional ByVal numMovi As String = "0", Optional ByVal codEmpresa As Long = 0, _
                                    Optional ByVal columnaImporte As String = "IMPORTEAFECTADO")
        ' claves collects the key of each row that is still in the panel, so the final DELETE can
        ' keep them.
        Dim claves As New List(Of String)
        For Each fila As DataRow In panel.Rows
            If fila.RowState = DataRowState.Deleted Then Continue For
            ' Keys go through CLng before they become text, so the list can hold only whole
            ' numbers and never a quote or separator.
            claves.Add(CStr(CLng(Numero(fila(clave)))))
            ' The table and column names are pasted into the text and come only from the literals
            ' passed in Modificar. The condition uses @pCodMovi, @pCodTipoMov, @pNumMovi and
            ' @pCodEmpresa, which is why AgregarClaves adds them again after each Clear.
            sql = " UPDATE " & tabla & " SET " & columnaImporte & " = @pImporte WHERE " & columnaClave & " = @pClave AND " & condicion
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@pImporte", Numero(fila(importe)))
            cmd.Parameters.AddWithValue("@pClave", CLng(Numero(fila(clave))))
            AgregarClaves(codMovi, codTipoMov, numMovi, codEmpresa)
            cmd.ExecuteNonQuery()
        Next
        ' With panel keys 5 and 8 the statement ends in NOT IN (5, 8), so every other row of the
        ' movement is deleted. An empty panel adds no NOT IN and deletes every row the condition
        ' matches. ISNULL makes a NULL key count as 0, so such rows are deleted unless 0 is in the
        ' list.
        sql = " DELETE FROM " & tabla & " WHERE " & condicion
        If claves.Count > 0 Then
            sql = sql & " AND ISNULL(" & columnaClave & ", 0) NOT IN (" & String.Join(", ", claves) & ")"
        End If
        cmd.CommandText = sql
        cmd.Parameters.Clear()
        AgregarClaves(codMovi, codTipoMov, numMovi, codEmpresa)
        cmd.ExecuteNonQuery()
    End Sub

    Private Sub AgregarClaves(ByVal codMovi As Long, ByVal codTipoMov As Long, ByVal numMovi As String, ByVal codEmpresa As Long)
        cmd.Parameters.AddWithValue("@pCodMovi", codMovi)
        cmd.Parameters.AddWithValue("@pCodTipoMov", codTipoMov)
        ' Val reads the leading number of the text: "" gives 0 and "12abc" gives 12; it returns a
        ' Double, so the parameter is sent as a float.
        cmd.Parameters.AddWithValue("@pNumMovi", Val(numMovi))
        cmd.Parameters.AddWithValue("@pCodEmpresa", codEmpresa)
    End Sub

    ''' <summary>An amount as the screens show it ("1.500,50"), or 0 when empty.</summary>
    Private Shared Function Numero(ByVal valor As Object) As Decimal
        ' IsNumeric and CDec both read the separators of the current culture, so a screen value
        ' such as "1.500,50" gives 1500.50 only under a culture that uses a comma for decimals.
        ' Anything that is not a number gives 0 instead of an exception.
        If valor Is Nothing OrElse IsDBNull(valor) OrElse Not IsNumeric(valor) Then Return 0
        Return CDec(valor)
    End Function

    Private Shared Function FechaONulo(ByVal valor As Object) As Object
        ' Blank text counts as empty; any other value is returned as text, and the database
        ' converts it when it is stored.
        If valor Is Nothing OrElse IsDBNull(valor) OrElse CStr(valor).Trim = "" Then Return DBNull.Value
        Return CStr(valor)
    End Function

End Class
