' Reads and writes employee vacation-charge rows in SQL Server. It lists a company's active
' employees, lists one employee's CARGAVACACION rows, builds six monthly pay totals for the
' average, and inserts or deletes charge rows, writing one AUDITORIACARGAVACACION row per line
' inside a transaction. Every method shares one SqlCommand, one SqlConnection and the class-level
' DataTables, so an instance serves one call at a time. Each method resets what it reuses: the
' parameter list, or the rows of the table it fills. CalculoPromedioVacaciones runs two queries in
' order: the first finds a base month, and the second is built from six months derived from it.
Imports System.Data.SqlClient

Public Class CargaVacaciones

    ''' <summary>
    ''' Only its ExecuteScalar is used, to compute the next CODCARGA and CODAUDITORIA keys before
    ''' the inserts and audit rows.
    ''' </summary>
    Dim funcion As New Funcion.Funcion
    Dim auditoria As New VelneLin.Auditoria
    Dim ser As New BD.ABD
    ''' <summary>
    ''' The constructor creates the connection and command once and every method reuses them. Calls
    ''' on one instance must therefore not overlap: each call sets the command's Connection,
    ''' Transaction, CommandText and Parameters for its own use.
    ''' </summary>
    Dim sqlc As SqlConnection
    Dim cmd As SqlCommand
    ''' <summary>
    ''' Holds the transaction of the latest InsertarVacaciones or Eliminar call. Those methods also
    ''' assign it to cmd.Transaction, which keeps that value after the call ends.
    ''' </summary>
    Dim myTrans As SqlTransaction
    Dim sql As String
    ''' <summary>
    ''' Filled only by DsRecorrerCodigo, which returns this same object on every call, so a result
    ''' held by a caller is cleared and refilled by the next call.
    ''' </summary>
    Dim dtCodigo As New DataTable("CODIGO")
    ''' <summary>
    ''' Shared by DsRecorrerCargaVacaciones and CalculoPromedioVacaciones, which both return this
    ''' object. Rows.Clear keeps the columns, so once both methods have filled it the table carries
    ''' the columns of both queries, with nulls in those the latest query did not return.
    ''' </summary>
    Dim dtDescripcion As New DataTable("DESCRIPCION")
    Dim dr As SqlDataReader
    ''' <summary>
    ''' Recreated around cmd before every Fill, so it always uses the command text and parameters
    ''' set just before it.
    ''' </summary>
    Dim da As SqlDataAdapter

    ''' <summary>
    ''' Sets no connection string or command text. Each method assigns cmd.Connection and
    ''' CommandText itself, and hands sqlc to ser.Abrir before running SQL.
    ''' </summary>
    Public Sub New()
        cmd = New SqlCommand
        sqlc = New SqlConnection
    End Sub

    ''' <summary>
    ''' Returns the employees of company codigo that have no FECHASALIDA, with both entry dates as
    ''' dd/mm/yyyy text. The Catch is empty, so a failed query returns the table with its rows
    ''' cleared and nothing or only part added.
    ''' </summary>
    Public Function DsRecorrerCodigo(ByVal codigo As Long) As DataTable

        ' Clears earlier rows so repeated calls do not append to the last result. The columns
        ' created by the first Fill stay in place.
        dtCodigo.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        ' Style 103 yields day/month/year text, for example 05/03/2019 for the fifth of March.
        ' LTRIM drops the leading space when APELLIDO is empty. codigo is a Long, so only digits
        ' enter the text.
        sql = "SELECT E.CODEMPLEADO, E.NUMEMPLEADO, LTRIM(E.APELLIDO +' '+ E.NOMBRE) AS EMPLEADO,  " & vbCrLf & _
        " convert(varchar(10),e.FECHAINGRESO,103)AS INGRESOEMPRESA," & vbCrLf & _
        " convert(varchar(10),e.FECHAINGRESOIPS,103)AS INGRESOIPS" & vbCrLf & _
           " FROM EMPLEADO E " & vbCrLf & _
           " WHERE E.CODEMPRESA = " & codigo & " and E.FECHASALIDA IS NULL  "

        Try

            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(dtCodigo)

        Catch ex As Exception

        Finally
            ' Runs on success and failure alike, after ser.Abrir was called before the query.
            ser.Cerrar(sqlc)
        End Try
        Return dtCodigo
    End Function

    ''' <summary>
    ''' Lists the charge rows of employee CODEMPLEADO = codigo. Null amounts come back as 0. MARCA
    ''' turns GENERACION 0 or null into the "No Generado" text and 1 into the "Generado" text; any
    ''' other value gives null because the CASE has no ELSE.
    ''' </summary>
    Public Function DsRecorrerCargaVacaciones(ByVal codigo As Long) As DataTable

        dtDescripcion.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        ' The ORDER BY is qualified with C., so it sorts on the date column rather than the
        ' dd/mm/yyyy alias of the same name. Sorted as text, 02/01 would come before 15/12
        ' whatever the years.
        sql = " SELECT CODCARGA AS CODIGOCARGA,CONVERT(VARCHAR(10),FECHAVIGENCIADESDE,103) AS FECHAVIGENCIADESDE," & vbCrLf & _
            " CONVERT(VARCHAR(10),FECHAVIGENCIAHASTA,103) AS FECHAVIGENCIAHASTA," & _
            "  ISNULL(TOTALDIA,0) AS TOTALDIA," & vbCrLf & _
            " ISNULL(MONTOPROMEDIOULTIMO6,0) AS MONTOPROMEDIOSEIS,ISNULL(MONTOPORMES,0) AS MONTOPORMES," & vbCrLf & _
            " ISNULL(MONTOTOTAL,0) AS MONTOTOTALVACACION, " & vbCrLf & _
            " CASE ISNULL(GENERACION,0) WHEN 0 THEN 'No Generado en Carga de Movimiento'" & vbCrLf & _
            " WHEN 1 THEN 'Generado en Carga de Movimiento' END AS MARCA" & vbCrLf & _
            " FROM CARGAVACACION C" & vbCrLf & _
            " INNER JOIN EMPLEADO E ON C.CODEMPLEADO =E.CODEMPLEADO " & vbCrLf & _
            " WHERE C.CODEMPLEADO = " & codigo & "  ORDER BY C.FECHAVIGENCIADESDE"

        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(dtDescripcion)
        Catch ex As Exception
            ' Shows the error and still returns the table, empty or partly filled, so callers
            ' cannot tell a failure from an employee with no rows.
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtDescripcion
    End Function

    ''' <summary>
    ''' Has no declared return type, so it returns Object, which holds dtDescripcion. codigo is
    ''' matched against NUMEMPLEADO, not CODEMPLEADO. desdeFecha bounds both the closure search and
    ''' the entry-date filter. vacaciones and sueldos are CODTIPOMOV values, and incluir picks which
    ''' entry date is checked.
    ''' </summary>
    Public Function CalculoPromedioVacaciones(ByVal codigoempresa As String, ByVal desdeFecha As String, ByVal codigo As String, ByVal vacaciones As String, ByVal sueldos As String, ByVal incluir As String)
        dtDescripcion.Rows.Clear()
        sql = ""
        Dim desde As Date
        Dim fechabase As String
        ' With a blank desdeFecha, desde keeps the default Date, so the year spliced into
        ' IMPORTEUSADO and DIASUSADOS is 1.
        If desdeFecha.Trim.Length > 0 Then
            desde = CDate(desdeFecha)
            ' Goes from Date to short-date string and back to Date under the current culture,
            ' which drops any time part.
            desde = desde.ToShortDateString
        End If
        cmd.Connection = sqlc
        ' The command is shared, so parameters left by an earlier call are removed first. The five
        ' parameters added next serve both queries of this method, which is why @vacaciones and
        ' @sueldos are bound before the first query, which does not use them.
        cmd.Parameters.Clear()
        cmd.Parameters.AddWithValue("@codigo", codigo)
        cmd.Parameters.AddWithValue("@desdeFecha", desdeFecha)
        cmd.Parameters.AddWithValue("@codigoempresa", codigoempresa)
        cmd.Parameters.AddWithValue("@vacaciones", vacaciones)
        cmd.Parameters.AddWithValue("@sueldos", sueldos)
        ' Yields one month after the latest closure FECHADESDE before @desdeFecha for this
        ' employee number and company, as dd/mm/yyyy. The inner joins drop closure rows whose
        ' employee lacks a department, division, salary type or branch row. @desdeFecha is passed
        ' as a string, so the server converts it under its session date format.
        cmd.CommandText = "select convert(varchar(10),DATEADD(month, 1, max(fechadesde)),103)   " & vbCrLf & _
                                          " FROM EMPLEADO E with(nolock)  " & vbCrLf & _
                                          " INNER JOIN DEPARTAMENTOEMPRESA D with(nolock) ON E.CODDEPARTAMENTO=D.CODDEPARTAMENTO  " & vbCrLf & _
                                          " INNER JOIN DIVISIONEMPRESA DI with(nolock) ON E.CODDIVISION=DI.CODDIVISION " & vbCrLf & _
                                          " INNER JOIN TIPOSALARIO T with(nolock) ON E.CODTIPOSALARIO=T.CODTIPOSALARIO " & vbCrLf & _
                                          " INNER JOIN PROCESOCIERRE p with(nolock) on E.CODEMPLEADO=P.CODEMPLEADO " & vbCrLf & _
                                          " INNER JOIN SUCURSAL SS  with(nolock)  ON P.CODSUCURSAL = SS.CODSUCURSAL" & _
                                          " WHERE E.NUMEMPLEADO=@codigo " & _
                                          " AND  p.FECHADESDE<@desdeFecha " & _
                                          " and  P.CODEMPRESA=@codigoempresa  "
        ser.Abrir(sqlc)
        Try
            ' With no matching closure rows MAX is null, ExecuteScalar returns DBNull, and
            ' Convert.ToString gives an empty string. CDate then throws on the next line, and
            ' there is no Catch, so the exception reaches the caller.
            fechabase = Convert.ToString(cmd.ExecuteScalar())
        Finally
            ser.Cerrar(sqlc)
        End Try
        ' CDate reads the dd/mm/yyyy text with the current culture, so it is taken day-first only
        ' where the culture orders dates that way.
        Dim fecha As Date = CDate(fechabase)
        ' The six months end at the latest closure month. If that closure is in month 8, fechabase
        ' is in month 9, fecha01 in month 3, and fecha02 through fecha06 in months 4 to 8. Each
        ' value is kept as a culture-formatted string because it is spliced into the SQL text.
        Dim fecha01 As String = fecha.AddMonths(-6)
        fecha = CDate(fecha01)
        ' Each step reparses the previous string and adds a month. AddMonths clamps the day, for
        ' example 31 becomes 30 in a 30-day month, which is harmless because the query compares
        ' only month and year.
        Dim fecha02 As String = fecha.AddMonths(1)
        fecha = CDate(fecha02)
        Dim fecha03 As String = fecha.AddMonths(1)
        fecha = CDate(fecha03)
        Dim fecha04 As String = fecha.AddMonths(1)
        fecha = CDate(fecha04)
        Dim fecha05 As String = fecha.AddMonths(1)
        fecha = CDate(fecha05)
        Dim fecha06 As String = fecha.AddMonths(1)

        sql = ""

        ' For each month UNO to SEIS, and when CODTIPOSALARIO and CODLIQUIDACION both differ from
        ' 1, the column is sueldos movements + movements whose header type is vacaciones with
        ' SUMARESTA 1 − those with SUMARESTA 0, all as IMPORTEMOV*COTIZACION1. Otherwise the
        ' subtraction is left out. For example 3000 + 200 − 50 gives 3150, or 3200 in the ELSE
        ' branch. The month strings go into MONTH('...') literals, which the server reads with its
        ' own day/month order.
        sql = " SELECT E.CODEMPLEADO AS CODEMPLEADO,CONVERT(VARCHAR(10),FECHAINGRESO,103) AS FECHAINGRESO, " & vbCrLf & _
        " RTRIM(E.NUMEMPLEADO) AS NUMEMPLEADO, ISNULL(RTRIM(E.LEGAJO),'') AS LEGAJO, " & vbCrLf & _
        " RTRIM(E.APELLIDO) + ' ' + RTRIM(E.NOMBRE) AS EMPLEADO, " & vbCrLf & _
        " ISNULL(E.FECHAINGRESOIPS,'') AS FECHAIPS, ISNULL(E.FECHAINGRESO,'') AS FECHAINGRESO, " & vbCrLf & _
        " ISNULL(RTRIM(SS.NUMSUCURSAL),'') AS NUMSUCURSAL, ISNULL(RTRIM(SS.DESSUCURSAL),'') AS SUCURSAL, " & vbCrLf & _
        " ISNULL(RTRIM(D.NUMDEPARTAMENTO),'') AS NUMDEPARTAMENTO, ISNULL(RTRIM(D.DESDEPARTAMENTO),'') AS DEPARTAMENTO, " & vbCrLf & _
        " ISNULL(RTRIM(DI.NUMDIVISION),'') AS NUMDIVISION, ISNULL(RTRIM(DI.DESDIVISION),'') AS DIVISION, " & vbCrLf & _
        " ISNULL((SELECT SUM(MD.IMPORTE) FROM MOVISUELDO MS, MOVISUELDODETALLE MD " & vbCrLf & _
        " WHERE MS.CODMOVI = MD.CODMOVI And MD.CODEMPLEADO = E.CODEMPLEADO " & vbCrLf & _
        " AND MS.CODTIPOMOV =@vacaciones AND YEAR(MS.FECHAMOVI)=" & desde.Year & "),0) " & vbCrLf & _
        " AS IMPORTEUSADO, " & vbCrLf & _
        " ISNULL((SELECT SUM(MD.DIAS) FROM MOVISUELDO MS, MOVISUELDODETALLE MD " & vbCrLf & _
        " WHERE MS.CODMOVI = MD.CODMOVI " & vbCrLf & _
        " AND MD.CODEMPLEADO=E.CODEMPLEADO AND MS.CODTIPOMOV =@vacaciones " & vbCrLf & _
        " AND YEAR(MS.FECHAMOVI) =" & desde.Year & " ),0) AS DIASUSADOS, " & vbCrLf & _
        " case when E.CODTIPOSALARIO <>1  AND E.CODLIQUIDACION <> 1 THEN " & vbCrLf & _
        " ISNULL((SELECT SUM(PC.IMPORTEMOV * PC.COTIZACION1 ) AS IMPORTE FROM PROCESOCIERRE PC " & vbCrLf & _
        " WHERE PC.CODEMPLEADO = E.CODEMPLEADO " & vbCrLf & _
        " AND MONTH('" & fecha01 & "') = MONTH(PC.FECHADESDE) AND YEAR('" & fecha01 & "') = YEAR(PC.FECHADESDE) " & vbCrLf & _
        " AND PC.CODTIPOMOV = @sueldos),0) " & vbCrLf & _
        " + ISNULL((SELECT SUM(PC.IMPORTEMOV * PC.COTIZACION1 ) AS IMPORTE FROM PROCESOCIERRE PC " & vbCrLf & _
        " INNER JOIN CONCEPTOTIPOMOVIMIENTOS CM ON PC.CODTIPOMOV = CM.CODTIPOMOV AND CODTIPOMOVCABECERA =@vacaciones " & vbCrLf & _
        " WHERE PC.CODEMPLEADO = E.CODEMPLEADO And PC.SUMARESTA = 1 " & vbCrLf & _
        " AND MONTH('" & fecha01 & "') = MONTH(PC.FECHADESDE) AND YEAR('" & fecha01 & "') = YEAR(PC.FECHADESDE)),0) " & vbCrLf & _
        " - ISNULL((SELECT SUM(PC.IMPORTEMOV * PC.COTIZACION1 ) AS IMPORTE FROM PROCESOCIERRE PC  " & vbCrLf & _
        " INNER JOIN CONCEPTOTIPOMOVIMIENTOS CM ON PC.CODTIPOMOV = CM.CODTIPOMOV AND CODTIPOMOVCABECERA = @vacaciones " & vbCrLf & _
        " WHERE PC.CODEMPLEADO = E.CODEMPLEADO And PC.SUMARESTA = 0 " & vbCrLf & _
        " AND MONTH('" & fecha01 & "') = MONTH(PC.FECHADESDE) AND YEAR('" & fecha01 & "') = YEAR(PC.FECHADESDE)),0) " & vbCrLf & _
        " else " & vbCrLf & _
        " ISNULL((SELECT SUM(PC.IMPORTEMOV * PC.COTIZACION1 ) AS IMPORTE FROM PROCESOCIERRE PC " & vbCrLf & _
        " WHERE PC.CODEMPLEADO = E.CODEMPLEADO " & vbCrLf & _
        " AND MONTH('" & fecha01 & "') = MONTH(PC.FECHADESDE) AND YEAR('" & fecha01 & "') = YEAR(PC.FECHADESDE) " & vbCrLf & _
        " AND PC.CODTIPOMOV = @sueldos),0) " & vbCrLf & _
        " + ISNULL((SELECT SUM(PC.IMPORTEMOV * PC.COTIZACION1 ) AS IMPORTE FROM PROCESOCIERRE PC " & vbCrLf & _
        " INNER JOIN CONCEPTOTIPOMOVIMIENTOS CM ON PC.CODTIPOMOV = CM.CODTIPOMOV AND CODTIPOMOVCABECERA =@vacaciones " & vbCrLf & _
        " WHERE PC.CODEMPLEADO = E.CODEMPLEADO And PC.SUMARESTA = 1 " & vbCrLf & _
        " AND MONTH('" & fecha01 & "') = MONTH(PC.FECHADESDE) AND YEAR('" & fecha01 & "') = YEAR(PC.FECHADESDE)),0) end AS UNO, " & vbCrLf & _
        " case when E.CODTIPOSALARIO <>1  AND E.CODLIQUIDACION <> 1 THEN " & vbCrLf & _
        " ISNULL((SELECT SUM(PC.IMPORTEMOV * PC.COTIZACION1 ) AS IMPORTE FROM PROCESOCIERRE PC " & vbCrLf & _
        " WHERE PC.CODEMPLEADO = E.CODEMPLEADO " & vbCrLf & _
        " AND MONTH('" & fecha02 & "') = MONTH(PC.FECHADESDE) AND YEAR('" & fecha02 & "') = YEAR(PC.FECHADESDE)" & vbCrLf & _
        " AND PC.CODTIPOMOV = @sueldos),0)  " & vbCrLf & _
        " + ISNULL((SELECT SUM(PC.IMPORTEMOV * PC.COTIZACION1 ) AS IMPORTE FROM PROCESOCIERRE PC " & vbCrLf & _
        " INNER JOIN CONCEPTOTIPOMOVIMIENTOS CM ON PC.CODTIPOMOV = CM.CODTIPOMOV AND CODTIPOMOVCABECERA = @vacaciones " & vbCrLf & _
        " WHERE PC.CODEMPLEADO = E.CODEMPLEADO And PC.SUMARESTA = 1 " & vbCrLf & _
        " AND MONTH('" & fecha02 & "') = MONTH(PC.FECHADESDE) AND YEAR('" & fecha02 & "') = YEAR(PC.FECHADESDE)),0)  " & vbCrLf & _
        " - ISNULL((SELECT SUM(PC.IMPORTEMOV * PC.COTIZACION1 ) AS IMPORTE FROM PROCESOCIERRE PC  " & vbCrLf & _
        " INNER JOIN CONCEPTOTIPOMOVIMIENTOS CM ON PC.CODTIPOMOV = CM.CODTIPOMOV AND CODTIPOMOVCABECERA = @vacaciones " & vbCrLf & _
        " WHERE PC.CODEMPLEADO = E.CODEMPLEADO And PC.SUMARESTA = 0 " & vbCrLf & _
        " AND MONTH('" & fecha02 & "') = MONTH(PC.FECHADESDE) AND YEAR('" & fecha02 & "') = YEAR(PC.FECHADESDE)),0)" & vbCrLf & _
        " else " & vbCrLf & _
        " ISNULL((SELECT SUM(PC.IMPORTEMOV * PC.COTIZACION1 ) AS IMPORTE FROM PROCESOCIERRE PC " & vbCrLf & _
        " WHERE PC.CODEMPLEADO = E.CODEMPLEADO " & vbCrLf & _
        " AND MONTH('" & fecha02 & "') = MONTH(PC.FECHADESDE) AND YEAR('" & fecha02 & "') = YEAR(PC.FECHADESDE)" & vbCrLf & _
        " AND PC.CODTIPOMOV = @sueldos),0)  " & vbCrLf & _
        " + ISNULL((SELECT SUM(PC.IMPORTEMOV * PC.COTIZACION1 ) AS IMPORTE FROM PROCESOCIERRE PC " & vbCrLf & _
        " INNER JOIN CONCEPTOTIPOMOVIMIENTOS CM ON PC.CODTIPOMOV = CM.CODTIPOMOV AND CODTIPOMOVCABECERA = @vacaciones " & vbCrLf & _
        " WHERE PC.CODEMPLEADO = E.CODEMPLEADO And PC.SUMARESTA = 1 " & vbCrLf & _
        " AND MONTH('" & fecha02 & "') = MONTH(PC.FECHADESDE) AND YEAR('" & fecha02 & "') = YEAR(PC.FECHADESDE)),0)  end AS DOS, " & vbCrLf & _
        " case when E.CODTIPOSALARIO <>1  AND E.CODLIQUIDACION <> 1 THEN " & vbCrLf & _
        " ISNULL((SELECT SUM(PC.IMPORTEMOV * PC.COTIZACION1 ) AS IMPORTE FROM PROCESOCIERRE PC  " & vbCrLf & _
        " WHERE PC.CODEMPLEADO = E.CODEMPLEADO " & vbCrLf & _
        " AND MONTH('" & fecha03 & "')= MONTH(PC.FECHADESDE) AND YEAR('" & fecha03 & "') = YEAR(PC.FECHADESDE) " & vbCrLf & _
        " AND PC.CODTIPOMOV = @sueldos),0)  " & vbCrLf & _
        " + ISNULL((SELECT SUM(PC.IMPORTEMOV * PC.COTIZACION1 ) AS IMPORTE FROM PROCESOCIERRE PC  " & vbCrLf & _
        " INNER JOIN CONCEPTOTIPOMOVIMIENTOS CM ON PC.CODTIPOMOV = CM.CODTIPOMOV AND CODTIPOMOVCABECERA = @vacaciones " & vbCrLf & _
        " WHERE PC.CODEMPLEADO = E.CODEMPLEADO And PC.SUMARESTA = 1 " & vbCrLf & _
        " AND MONTH('" & fecha03 & "') = MONTH(PC.FECHADESDE) AND YEAR('" & fecha03 & "') = YEAR(PC.FECHADESDE)),0)  " & vbCrLf & _
        " - ISNULL((SELECT SUM(PC.IMPORTEMOV * PC.COTIZACION1 ) AS IMPORTE FROM PROCESOCIERRE PC  " & vbCrLf & _
        " INNER JOIN CONCEPTOTIPOMOVIMIENTOS CM ON PC.CODTIPOMOV = CM.CODTIPOMOV AND CODTIPOMOVCABECERA = @vacaciones " & vbCrLf & _
        " WHERE PC.CODEMPLEADO = E.CODEMPLEADO And PC.SUMARESTA = 0 " & vbCrLf & _
        " AND MONTH('" & fecha03 & "') = MONTH(PC.FECHADESDE) AND YEAR('" & fecha03 & "') = YEAR(PC.FECHADESDE)),0) " & vbCrLf & _
        " else " & vbCrLf & _
        " ISNULL((SELECT SUM(PC.IMPORTEMOV * PC.COTIZACION1 ) AS IMPORTE FROM PROCESOCIERRE PC  " & vbCrLf & _
        " WHERE PC.CODEMPLEADO = E.CODEMPLEADO " & vbCrLf & _
        " AND MONTH('" & fecha03 & "')= MONTH(PC.FECHADESDE) AND YEAR('" & fecha03 & "') = YEAR(PC.FECHADESDE) " & vbCrLf & _
        " AND PC.CODTIPOMOV = @sueldos),0)  " & vbCrLf & _
        " + ISNULL((SELECT SUM(PC.IMPORTEMOV * PC.COTIZACION1 ) AS IMPORTE FROM PROCESOCIERRE PC  " & vbCrLf & _
        " INNER JOIN CONCEPTOTIPOMOVIMIENTOS CM ON PC.CODTIPOMOV = CM.CODTIPOMOV AND CODTIPOMOVCABECERA = @vacaciones " & vbCrLf & _
        " WHERE PC.CODEMPLEADO = E.CODEMPLEADO And PC.SUMARESTA = 1 " & vbCrLf & _
        " AND MONTH('" & fecha03 & "') = MONTH(PC.FECHADESDE) AND YEAR('" & fecha03 & "') = YEAR(PC.FECHADESDE)),0)   end  AS TRES, " & vbCrLf & _
        " case when E.CODTIPOSALARIO <>1  AND E.CODLIQUIDACION <> 1 THEN " & vbCrLf & _
        " ISNULL((SELECT SUM(PC.IMPORTEMOV * PC.COTIZACION1 ) AS IMPORTE FROM PROCESOCIERRE PC  " & vbCrLf & _
        " WHERE PC.CODEMPLEADO = E.CODEMPLEADO " & vbCrLf & _
        " AND MONTH('" & fecha04 & "') = MONTH(PC.FECHADESDE) AND YEAR('" & fecha04 & "') = YEAR(PC.FECHADESDE) " & vbCrLf & _
        " AND PC.CODTIPOMOV = @sueldos),0)  " & vbCrLf & _
        " + ISNULL((SELECT SUM(PC.IMPORTEMOV * PC.COTIZACION1 ) AS IMPORTE FROM PROCESOCIERRE PC  " & vbCrLf & _
        " INNER JOIN CONCEPTOTIPOMOVIMIENTOS CM ON PC.CODTIPOMOV = CM.CODTIPOMOV AND CODTIPOMOVCABECERA = @vacaciones " & vbCrLf & _
        " WHERE PC.CODEMPLEADO = E.CODEMPLEADO And PC.SUMARESTA = 1 " & vbCrLf & _
        " AND MONTH('" & fecha04 & "')= MONTH(PC.FECHADESDE) AND YEAR('" & fecha04 & "') = YEAR(PC.FECHADESDE)),0)  " & vbCrLf & _
        " - ISNULL((SELECT SUM(PC.IMPORTEMOV * PC.COTIZACION1 ) AS IMPORTE FROM PROCESOCIERRE PC  " & vbCrLf & _
        " INNER JOIN CONCEPTOTIPOMOVIMIENTOS CM ON PC.CODTIPOMOV = CM.CODTIPOMOV AND CODTIPOMOVCABECERA = @vacaciones " & vbCrLf & _
        " WHERE(PC.CODEMPLEADO = E.CODEMPLEADO And PC.SUMARESTA = 0) " & vbCrLf & _
        " AND MONTH('" & fecha04 & "') = MONTH(PC.FECHADESDE) AND YEAR('" & fecha04 & "') = YEAR(PC.FECHADESDE)),0) " & vbCrLf & _
        " else " & vbCrLf & _
        " ISNULL((SELECT SUM(PC.IMPORTEMOV * PC.COTIZACION1 ) AS IMPORTE FROM PROCESOCIERRE PC  " & vbCrLf & _
        " WHERE PC.CODEMPLEADO = E.CODEMPLEADO " & vbCrLf & _
        " AND MONTH('" & fecha04 & "') = MONTH(PC.FECHADESDE) AND YEAR('" & fecha04 & "') = YEAR(PC.FECHADESDE) " & vbCrLf & _
        " AND PC.CODTIPOMOV = @sueldos),0)  " & vbCrLf & _
        " + ISNULL((SELECT SUM(PC.IMPORTEMOV * PC.COTIZACION1 ) AS IMPORTE FROM PROCESOCIERRE PC  " & vbCrLf & _
        " INNER JOIN CONCEPTOTIPOMOVIMIENTOS CM ON PC.CODTIPOMOV = CM.CODTIPOMOV AND CODTIPOMOVCABECERA = @vacaciones " & vbCrLf & _
        " WHERE PC.CODEMPLEADO = E.CODEMPLEADO And PC.SUMARESTA = 1 " & vbCrLf & _
        " AND MONTH('" & fecha04 & "')= MONTH(PC.FECHADESDE) AND YEAR('" & fecha04 & "') = YEAR(PC.FECHADESDE)),0) end AS CUATRO, " & vbCrLf & _
        " case when E.CODTIPOSALARIO <>1  AND E.CODLIQUIDACION <> 1 THEN " & vbCrLf & _
        " ISNULL((SELECT SUM(PC.IMPORTEMOV * PC.COTIZACION1 ) AS IMPORTE FROM PROCESOCIERRE PC  " & vbCrLf & _
        " WHERE PC.CODEMPLEADO = E.CODEMPLEADO " & vbCrLf & _
        " AND MONTH('" & fecha05 & "') = MONTH(PC.FECHADESDE) AND YEAR('" & fecha05 & "') = YEAR(PC.FECHADESDE) " & vbCrLf & _
        " AND PC.CODTIPOMOV = @sueldos),0)  " & vbCrLf & _
        " + ISNULL((SELECT SUM(PC.IMPORTEMOV * PC.COTIZACION1 ) AS IMPORTE FROM PROCESOCIERRE PC  " & vbCrLf & _
        " INNER JOIN CONCEPTOTIPOMOVIMIENTOS CM ON PC.CODTIPOMOV = CM.CODTIPOMOV AND CODTIPOMOVCABECERA = @vacaciones " & vbCrLf & _
        " WHERE PC.CODEMPLEADO = E.CODEMPLEADO And PC.SUMARESTA = 1 " & vbCrLf & _
        " AND MONTH('" & fecha05 & "') = MONTH(PC.FECHADESDE) AND YEAR('" & fecha05 & "') = YEAR(PC.FECHADESDE)),0)  " & vbCrLf & _
        " - ISNULL((SELECT SUM(PC.IMPORTEMOV * PC.COTIZACION1 ) AS IMPORTE FROM PROCESOCIERRE PC  " & vbCrLf & _
        " INNER JOIN CONCEPTOTIPOMOVIMIENTOS CM ON PC.CODTIPOMOV = CM.CODTIPOMOV AND CODTIPOMOVCABECERA = @vacaciones " & vbCrLf & _
        " WHERE PC.CODEMPLEADO = E.CODEMPLEADO And PC.SUMARESTA = 0 " & vbCrLf & _
        " AND MONTH('" & fecha05 & "') = MONTH(PC.FECHADESDE) AND YEAR('" & fecha05 & "') = YEAR(PC.FECHADESDE)),0)  " & vbCrLf & _
        " ELSE " & vbCrLf & _
        " ISNULL((SELECT SUM(PC.IMPORTEMOV * PC.COTIZACION1 ) AS IMPORTE FROM PROCESOCIERRE PC  " & vbCrLf & _
        " WHERE PC.CODEMPLEADO = E.CODEMPLEADO " & vbCrLf & _
        " AND MONTH('" & fecha05 & "') = MONTH(PC.FECHADESDE) AND YEAR('" & fecha05 & "') = YEAR(PC.FECHADESDE) " & vbCrLf & _
        " AND PC.CODTIPOMOV = @sueldos),0)  " & vbCrLf & _
        " + ISNULL((SELECT SUM(PC.IMPORTEMOV * PC.COTIZACION1 ) AS IMPORTE FROM PROCESOCIERRE PC  " & vbCrLf & _
        " INNER JOIN CONCEPTOTIPOMOVIMIENTOS CM ON PC.CODTIPOMOV = CM.CODTIPOMOV AND CODTIPOMOVCABECERA = @vacaciones " & vbCrLf & _
        " WHERE PC.CODEMPLEADO = E.CODEMPLEADO And PC.SUMARESTA = 1 " & vbCrLf & _
        " AND MONTH('" & fecha05 & "') = MONTH(PC.FECHADESDE) AND YEAR('" & fecha05 & "') = YEAR(PC.FECHADESDE)),0) END  AS CINCO, " & vbCrLf & _
        " case when E.CODTIPOSALARIO <>1  AND E.CODLIQUIDACION <> 1 THEN " & vbCrLf & _
        " ISNULL((SELECT SUM(PC.IMPORTEMOV * PC.COTIZACION1 ) AS IMPORTE FROM PROCESOCIERRE PC  " & vbCrLf & _
        " WHERE PC.CODEMPLEADO = E.CODEMPLEADO " & vbCrLf & _
        " AND MONTH('" & fecha06 & "') = MONTH(PC.FECHADESDE) AND YEAR('" & fecha06 & "') = YEAR(PC.FECHADESDE) " & vbCrLf & _
        " AND PC.CODTIPOMOV = @sueldos),0)  " & vbCrLf & _
        " + ISNULL((SELECT SUM(PC.IMPORTEMOV * PC.COTIZACION1 ) AS IMPORTE FROM PROCESOCIERRE PC  " & vbCrLf & _
        " INNER JOIN CONCEPTOTIPOMOVIMIENTOS CM ON PC.CODTIPOMOV = CM.CODTIPOMOV AND CODTIPOMOVCABECERA = @vacaciones " & vbCrLf & _
        " WHERE PC.CODEMPLEADO = E.CODEMPLEADO And PC.SUMARESTA = 1 " & vbCrLf & _
        " AND MONTH('" & fecha06 & "') = MONTH(PC.FECHADESDE) AND YEAR('" & fecha06 & "') = YEAR(PC.FECHADESDE)),0)  " & vbCrLf & _
        " - ISNULL((SELECT SUM(PC.IMPORTEMOV * PC.COTIZACION1 ) AS IMPORTE FROM PROCESOCIERRE PC  " & vbCrLf & _
        " INNER JOIN CONCEPTOTIPOMOVIMIENTOS CM ON PC.CODTIPOMOV = CM.CODTIPOMOV AND CODTIPOMOVCABECERA = @vacaciones " & vbCrLf & _
        " WHERE PC.CODEMPLEADO = E.CODEMPLEADO And PC.SUMARESTA = 0 " & vbCrLf & _
        " AND MONTH('" & fecha06 & "') = MONTH(PC.FECHADESDE) AND YEAR('" & fecha06 & "') = YEAR(PC.FECHADESDE)),0) " & vbCrLf & _
        " ELSE " & vbCrLf & _
        " ISNULL((SELECT SUM(PC.IMPORTEMOV * PC.COTIZACION1 ) AS IMPORTE FROM PROCESOCIERRE PC  " & vbCrLf & _
        " WHERE PC.CODEMPLEADO = E.CODEMPLEADO " & vbCrLf & _
        " AND MONTH('" & fecha06 & "') = MONTH(PC.FECHADESDE) AND YEAR('" & fecha06 & "') = YEAR(PC.FECHADESDE) " & vbCrLf & _
        " AND PC.CODTIPOMOV = @sueldos),0)  " & vbCrLf & _
        " + ISNULL((SELECT SUM(PC.IMPORTEMOV * PC.COTIZACION1 ) AS IMPORTE FROM PROCESOCIERRE PC  " & vbCrLf & _
        " INNER JOIN CONCEPTOTIPOMOVIMIENTOS CM ON PC.CODTIPOMOV = CM.CODTIPOMOV AND CODTIPOMOVCABECERA = @vacaciones " & vbCrLf & _
        " WHERE PC.CODEMPLEADO = E.CODEMPLEADO And PC.SUMARESTA = 1 " & vbCrLf & _
        " AND MONTH('" & fecha06 & "') = MONTH(PC.FECHADESDE) AND YEAR('" & fecha06 & "') = YEAR(PC.FECHADESDE)),0)  END  AS SEIS " & vbCrLf & _
        " ,E.CODTIPOSALARIO,T.NUMTIPOSALARIO " & vbCrLf & _
        " FROM EMPLEADO E " & vbCrLf & _
        " INNER JOIN SUCURSAL SS ON E.CODSUCURSAL = SS.CODSUCURSAL " & vbCrLf & _
        " INNER JOIN DEPARTAMENTOEMPRESA D ON E.CODDEPARTAMENTO=D.CODDEPARTAMENTO " & vbCrLf & _
        " INNER JOIN DIVISIONEMPRESA DI ON E.CODDIVISION=DI.CODDIVISION " & vbCrLf & _
        " INNER JOIN TIPOSALARIO T ON E.CODTIPOSALARIO=T.CODTIPOSALARIO " & vbCrLf & _
        " WHERE E.CODEMPRESA =@codigoempresa " & vbCrLf

        ' incluir is a String compared with 0, so it is converted to a number. Non-numeric text
        ' throws before the query runs. 0 requires a social-security entry date before desdeFecha.
        ' Any other number requires a company entry date on or before desdeFecha. Both filters
        ' keep only employees without FECHASALIDA.
        If incluir = 0 Then
            sql = sql & "AND E.FECHAINGRESOIPS IS NOT NULL AND E.FECHAINGRESOIPS < CAST( @desdeFecha AS DATETIME)" & vbCrLf & _
                        " AND E.FECHASALIDA IS NULL" & vbCrLf & _
            " AND (E.FECHAINGRESOIPS IS NOT NULL AND E.FECHAINGRESOIPS < CAST( @desdeFecha AS DATETIME))  AND  E.NUMEMPLEADO= @codigo " & vbCrLf & _
                        " ORDER BY EMPLEADO " & vbCrLf
        Else
            sql = sql & "AND E.FECHAINGRESO <= CAST( @desdeFecha AS DATETIME) AND E.FECHASALIDA IS NULL " & _
                        " AND  E.NUMEMPLEADO= @codigo " & vbCrLf & _
                        " ORDER BY EMPLEADO " & vbCrLf
        End If
        Try
            ' The connection is opened inside this Try, unlike the first query, so a failure to
            ' open is also caught by the MsgBox handler.
            ser.Abrir(sqlc)
            cmd.Connection = sqlc
            cmd.CommandText = sql
            ' The adapter runs on the same parameter collection filled for the first query, so all
            ' named parameters in the second query are already bound.
            da = New SqlDataAdapter(cmd)
            da.Fill(dtDescripcion)
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtDescripcion
    End Function
    ''' <summary>
    ''' Inserts, inside one transaction, every detvacaciones row whose CODIGOCARGA is not yet in
    ''' CARGAVACACION. All inserted lines share one new CODCARGA and one new CODAUDITORIA and are
    ''' told apart by LINEA. It returns True after commit and False after any error once the Try has
    ''' begun.
    ''' </summary>
    Public Function InsertarVacaciones(ByVal codigoempleado As Long, ByVal codEmpresa As Long, ByVal codUsuario As Long, ByVal desde As String, ByVal detvacaciones As DataTable, ByVal importepromedio As String, ByVal tipoc As Long) As Boolean

        Dim sentencias As String
        ser.Abrir(sqlc)
        ' The transaction name given here is the one passed to Rollback below.
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarCargaVacaciones")

        cmd.Connection = sqlc
        ' SqlCommand requires its Transaction to match the connection's pending local transaction,
        ' or execution throws. It is set before any statement runs.
        cmd.Transaction = myTrans
        ' Takes the current maximum plus one, or 1 when the table is empty. For example, a maximum
        ' of 41 gives 42.
        Dim codigoCarga As String = funcion.ExecuteScalar(" SELECT ISNULL(MAX(CODCARGA), 0) + 1 FROM CARGAVACACION")
        Dim codAuditoria As String = funcion.ExecuteScalar(" SELECT ISNULL(MAX(CODAUDITORIA), 0) + 1 FROM  AUDITORIACARGAVACACION ")
        Try

            Dim mes As String
            Dim anho As String
            Dim periodo As String
            Dim dias As String
            Dim montoprom As String
            Dim montomes As String
            Dim total As Decimal = 0
            Dim existentes As String
            Dim montoTotal As String
            sql = ""
            ' mes and anho are Strings filled from numbers. The mes < 10 test converts back to a
            ' number, so month 3 gives "03/" plus the year, and month 11 gives "11/" plus the
            ' year.
            mes = Month(CDate(desde))
            anho = Year(CDate(desde))
            If mes < 10 Then
                periodo = "0" & mes & "/" & anho
            Else
                periodo = mes & "/" & anho
            End If

            ' Expects ',' as the decimal mark and '.' as grouping. "1.234,50" becomes "1234.50",
            ' the text then bound as a parameter for the server to convert.
            importepromedio = importepromedio.Replace(".", "")
            importepromedio = importepromedio.Replace(",", ".")
            ' Cleared once before the loop. Each row then adds parameters suffixed with its index
            ' (@desde0, @desde1, ...), so all rows' values coexist for the single batched
            ' statement.
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@importepromedio", importepromedio)
            Dim q As Integer = 0
            ' If the table is empty, or every row already exists, sentencias stays Nothing.
            ' ExecuteNonQuery then throws because CommandText is empty, and the method rolls back
            ' and returns False.
            For q = 0 To detvacaciones.Rows.Count - 1

                dias = CStr(detvacaciones.Rows(q).Item("TOTALDIA"))
                dias = dias.Replace(".", "")
                dias = dias.Replace(",", ".")

                montoprom = CStr(detvacaciones.Rows(q).Item("MONTOPROMEDIOULTIMO6"))
                montoprom = montoprom.Replace(".", "")
                montoprom = montoprom.Replace(",", ".")

                montomes = CStr(detvacaciones.Rows(q).Item("MONTOPORMES"))
                montomes = montomes.Replace(".", "")
                montomes = montomes.Replace(",", ".")

                montoTotal = CStr(0)
                montoTotal = montoTotal.Replace(".", "")
                montoTotal = montoTotal.Replace(",", ".")
                ' Used only by the existence check below. The inserted rows get the new
                ' codigoCarga, not this value.
                cmd.Parameters.AddWithValue("@codigocarga" & q, detvacaciones.Rows(q).Item("CODIGOCARGA"))
                cmd.Parameters.AddWithValue("@desde" & q, detvacaciones.Rows(q).Item("FECHAVIGENCIADESDE"))
                cmd.Parameters.AddWithValue("@hasta" & q, detvacaciones.Rows(q).Item("FECHAVIGENCIAHASTA"))
                cmd.Parameters.AddWithValue("@dias" & q, dias)
                cmd.Parameters.AddWithValue("@montoprom" & q, montoprom)
                cmd.Parameters.AddWithValue("@montomes" & q, montomes)
                cmd.CommandText = "select  COUNT(*)  from CARGAVACACION WHERE CODCARGA=@codigocarga" & q & " "
                existentes = Convert.ToString(cmd.ExecuteScalar())

                If existentes = "0" Then

                    ' LINEA is q + 1 counted over every row, including skipped ones. If rows 0 and
                    ' 2 are new and row 1 exists, the lines are 1 and 3. GENERACION is 0 and
                    ' PROMEDIOMENOR is the same @importepromedio on every line.
                    sql = "INSERT INTO CARGAVACACION(" & _
                       "CODCARGA,CODEMPLEADO,LINEA,CODEMPRESA,CODUSUARIO," & _
                       "FECHAVIGENCIADESDE,FECHAVIGENCIAHASTA,TOTALDIA," & _
                       "MONTOPROMEDIOULTIMO6,MONTOPORMES,MONTOTOTAL,FECGRA,GENERACION,ACREDITACIONMES,PROMEDIOMENOR, TIPO) " & _
                    "VALUES( " & codigoCarga & " ," & codigoempleado & " ," & q + 1 & ", " & codEmpresa & ", " & _
                    codUsuario & ", @desde" & q & ",  " & _
                    "@hasta" & q & " ," & " @dias" & q & ", @montoprom" & q & _
                    ", @montomes" & q & ", " & montoTotal & ",GETDATE(),0, '" & periodo & "', @importepromedio, " & _
                    tipoc & " ) "

                    ' The audit copy carries INSERTAR 1 and ELIMINAR NULL, and reuses the single
                    ' codAuditoria for every line of this charge.
                    sql = sql & "INSERT INTO  AUDITORIACARGAVACACION (CODAUDITORIA,CODCARGA,CODEMPLEADO,LINEA,CODEMPRESA,CODUSUARIO,FECHAVIGENCIADESDE," & vbCrLf & _
                    " FECHAVIGENCIAHASTA,TOTALDIA,MONTOPROMEDIOULTIMO6,	MONTOPORMES,MONTOTOTAL,	FECGRA, GENERACION,	INSERTAR, ELIMINAR) " & vbCrLf & _
                    " VALUES(" & codAuditoria & "  ," & codigoCarga & ",  " & codigoempleado & "," & q + 1 & " , " & codEmpresa & ", " & codUsuario & " , " & vbCrLf & _
                    "@desde" & q & ",  @hasta" & q & ",@dias" & q & ", @montoprom" & q & ", @montomes" & q & ", " & montoTotal & ",GETDATE(),0,1,NULL  )"

                    ' Statements are joined without a separator, which SQL Server accepts as one
                    ' batch. Concatenating onto Nothing acts as an empty string in Visual Basic.
                    sentencias &= sql

                    ' total sums MONTOPORMES of the inserted rows only, e.g. 1500 and 2000 give
                    ' 3500. MONTOTOTAL is inserted as 0 and set from total before the commit.
                    total = total + Decimal.Parse(montomes, System.Globalization.CultureInfo.InvariantCulture)

                End If

            Next

            cmd.CommandText = sentencias
            ' All inserts and audit rows go in one round trip, so a failure in any of them lands
            ' in the Catch and the whole set is rolled back.
            cmd.ExecuteNonQuery()

            ' MONTOTOTAL is set inside the same transaction, before Commit.
            cmd.CommandText = " UpDATE  CARGAVACACION SET MONTOTOTAL= " & total.ToString(System.Globalization.CultureInfo.InvariantCulture) & " WHERE CODCARGA=" & codigoCarga & "  "
            ' The WHERE matches every line of the new charge, so each line gets the same
            ' MONTOTOTAL. Two lines of 1500 and 2000 both store 3500. InvariantCulture makes the
            ' decimal point a '.' in the SQL text.
            cmd.ExecuteNonQuery()

            myTrans.Commit()

            Return True
        Catch ex As Exception
            ' If Rollback itself throws, for example on a broken connection, the inner Catch stops
            ' it escaping. Both paths then return False.
            Try
                myTrans.Rollback("InsertarCargaVacaciones")
            Catch
                If Not myTrans.Connection Is Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            ' Runs after either Return, so ser.Cerrar is reached on success and failure.
            ser.Cerrar(sqlc)
        End Try

    End Function
    ''' <summary>
    ''' For each DETALLE row, writes an audit row with ELIMINAR 1 and that row's values, then
    ''' deletes every CARGAVACACION row of codigoCarga. The first pass removes all lines, and later
    ''' deletes match none. With an empty DETALLE nothing is written or deleted, the empty
    ''' transaction commits, and True is returned.
    ''' </summary>
    Public Function Eliminar(ByVal CODIGOEMPLEADO As Long, ByVal codUsuario As Long, ByVal codEmpresa As Long, ByVal codigoCarga As Long, ByVal DETALLE As DataTable) As Boolean

        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarCargaVacaciones")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        ' One key, the current maximum plus one, is shared by every audit row of this deletion,
        ' and LINEA tells them apart.
        Dim codAuditoria As String = funcion.ExecuteScalar(" SELECT ISNULL(MAX(CODAUDITORIA), 0) + 1 FROM AUDITORIACARGAVACACION")
        Dim montoTotal As String

        Try
            Dim totalDia As String
            Dim montoprom As String
            Dim montomes As String
            For i As Integer = 0 To DETALLE.Rows.Count - 1

                sql = ""

                ' Amounts get the same conversion as in InsertarVacaciones: '.' is removed and ','
                ' becomes '.'. "2.000,00" becomes "2000.00".
                totalDia = CStr(DETALLE.Rows(i).Item("TOTALDIA"))
                totalDia = totalDia.Replace(".", "")
                totalDia = totalDia.Replace(",", ".")

                montoprom = CStr(DETALLE.Rows(i).Item("MONTOPROMEDIOULTIMO6"))
                montoprom = montoprom.Replace(".", "")
                montoprom = montoprom.Replace(",", ".")

                montomes = CStr(DETALLE.Rows(i).Item("MONTOPORMES"))
                montomes = montomes.Replace(".", "")
                montomes = montomes.Replace(",", ".")
                montoTotal = CStr(DETALLE.Rows(i).Item("MONTOTOTALVACACION"))
                montoTotal = montoTotal.Replace(".", "")
                montoTotal = montoTotal.Replace(",", ".")
                ' Parameter names carry no index here, so they are cleared each pass before the
                ' row's values are bound.
                cmd.Parameters.Clear()
                ' The audit row records the row's own CODIGOCARGA, while the DELETE uses the
                ' codigoCarga argument. The two agree only if DETALLE holds lines of that one
                ' charge.
                cmd.Parameters.AddWithValue("@codigocarga", DETALLE.Rows(i).Item("CODIGOCARGA"))
                cmd.Parameters.AddWithValue("@desde", DETALLE.Rows(i).Item("FECHAVIGENCIADESDE"))
                cmd.Parameters.AddWithValue("@hasta", DETALLE.Rows(i).Item("FECHAVIGENCIAHASTA"))
                cmd.Parameters.AddWithValue("@totaldia", totalDia)
                cmd.Parameters.AddWithValue("@montoprom", montoprom)
                cmd.Parameters.AddWithValue("@montomes", montomes)
                cmd.Parameters.AddWithValue("@montototal", montoTotal)
                sql = "INSERT INTO  AUDITORIACARGAVACACION (CODAUDITORIA,CODCARGA,CODEMPLEADO,LINEA,CODEMPRESA,CODUSUARIO,FECHAVIGENCIADESDE," & vbCrLf & _
                " FECHAVIGENCIAHASTA,TOTALDIA,MONTOPROMEDIOULTIMO6,	MONTOPORMES,MONTOTOTAL,	FECGRA, GENERACION,	INSERTAR, ELIMINAR) " & vbCrLf & _
                " VALUES(" & codAuditoria & "  ,@codigocarga,  " & CODIGOEMPLEADO & "," & (i + 1) & " , " & codEmpresa & ", " & codUsuario & " , " & vbCrLf & _
                "@desde,  @hasta,@totaldia, @montoprom, @montomes, @montototal,GETDATE(),0,NULL, 1  )"
                ' The audit insert and the delete run as one batch per row inside the transaction,
                ' so a failure on any row undoes every earlier audit row and the delete.
                sql = sql & "DELETE FROM CARGAVACACION WHERE CODCARGA = " & codigoCarga & " "
                cmd.CommandText = sql
                cmd.ExecuteNonQuery()

            Next

            myTrans.Commit()

            Return True
        Catch ex As Exception
            Try
                ' The error text is shown before Rollback, and either path returns False.
                MsgBox(ex.ToString)
                myTrans.Rollback("EliminarCargaVacaciones")
            Catch
                If Not myTrans.Connection Is Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            ' Runs after either Return, matching the ser.Abrir call made before the transaction
            ' began.
            ser.Cerrar(sqlc)
        End Try
    End Function

End Class
