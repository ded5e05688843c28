' Builds a closing run for one company and date range. It reads payroll movements grouped per
' employee and movement type, then rewrites the matching PROCESOCIERRE rows in one transaction.
' Both generation functions follow the same sequence: open the connection, fill a DataTable
' through the shared command and adapter, begin a transaction, build one batch that deletes the
' earlier run for that closing type and dates and inserts a row per result row, execute it, and
' commit. They differ in which movements they select and the TIPOCIERRE they write (2 or 5). They
' share the connection, command, adapter, transaction and SQL-string variables, so one call must
' finish before another starts.
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports Funcion
Imports BD
Partial Public Class Generacion

    ''' <summary>
    ''' Returns a status message string: success, no data, or a generic error. fechainicio and
    ''' fechafin are sent as SQL parameters and cast to DATETIME on the server, so they must be text
    ''' SQL Server can parse. Anticipo, empcodigo, codusuario and CodPago are concatenated into the
    ''' SQL as numbers. HORAS is stored in every inserted row as HORASLABORALES.
    ''' </summary>
    Function InsertarprocesocierreAnticipo(ByVal fechainicio As String, ByVal fechafin As String, ByVal diasLaborales As String, ByVal horasLaborales As String, ByVal HORAS As Decimal, ByVal Anticipo As Long, ByVal codusuario As Long, ByVal empcodigo As Long, ByVal condiciones As String, ByVal CodPago As Long, ByVal barra As ProgressBar)
        ' Opened before the Try. From here on the Finally block closes it on each exit path,
        ' including the early no-data return.
        ser.Abrir(sqlc)
        Dim dtdatos As New DataTable
        ' Turns comma-decimal text into dot-decimal form: "1.234,5" becomes "1234,5" and then
        ' "1234.5".
        diasLaborales = diasLaborales.Replace(".", "")
        diasLaborales = diasLaborales.Replace(",", ".")
        horasLaborales = horasLaborales.Replace(".", "")
        horasLaborales = horasLaborales.Replace(",", ".")
        Try

            sql = ""
            ' Yields one row per employee and movement type. Rows of the Anticipo code and of
            ' ANCOM get SUMARESTA forced to 1; other types use their TIPOMOVIMIENTOSUELDO setting.
            ' Rows are limited to M.TIPO = 1 or those two codes and to movements dated in the
            ' range. Employees must be hired by the end date and either have no exit date, leave
            ' on or after it, or leave in its calendar month and year, so someone who left earlier
            ' that month is still included. The inner joins drop employees without a matching
            ' liquidation type, department, division or branch.
            sql = " DECLARE @EMPRESA NUMERIC(18), @ANTICIPO NUMERIC(18,5), @FECHA1 DATETIME, @FECHA2 DATETIME, @ANCOM NUMERIC(18,5) " & _
                  " SET @ANCOM = (SELECT CODTIPOMOV FROM TIPOMOVIMIENTOSUELDO WHERE NUMTIPOMOV = 'ANCOM') " & _
                  " SET @ANTICIPO = " & Anticipo & " " & _
                  " SET @EMPRESA = " & empcodigo & " " & _
                  " SET @FECHA1 = CAST(@FECHAINICIO AS DATETIME) " & _
                  " SET @FECHA2 =  CAST(@FECHAFIN AS DATETIME) " & _
                  " SELECT E.CODEMPLEADO AS CODEMPLEADO, MAX(E.CODLIQUIDACION) AS CODLIQUIDACION, " & _
                  " MAX(E.FECHAINGRESOIPS) AS FECHAIPS, ISNULL(M.CODTIPOMOV,0) AS CODTIPOMOV, " & _
                  " ISNULL(SUM(ME.HORAS),0) AS HORAMOV, ISNULL(SUM(ME.IMPORTE),0) AS IMPORTE, " & _
                  " ISNULL(MAX(M.CODMONEDA),0) AS CODMONEDA, " & _
                  " ISNULL(MAX(M.COTIZACION1),0) AS COTIZACION1,ISNULL(MAX(M.COTIZACION2),0) AS COTIZACION2, " & _
                  " 0 AS SALARIO, 0 AS NETO, " & _
                  " CASE MAX(TM.CODTIPOMOV) " & _
                  " WHEN @ANTICIPO THEN 1  " & _
                  " WHEN @ANCOM THEN 1 " & _
                  " ELSE  MAX(TM.SUMARESTA) " & _
                  " END AS SUMARESTA, " & _
                  " ISNULL(MAX(E.CODCATEGORIA),0) AS CODCATEGORIA, " & _
                  " ISNULL(MAX(E.CODSUCURSAL),0) AS CODSUCURSAL, " & _
                  " ISNULL(MAX(E.CODTIPOSALARIO),0) AS CODTIPOSALARIO, " & _
                  " 2 AS TIPOCIERRE " & _
                  " FROM " & _
                  " EMPLEADO E " & _
                  " INNER JOIN TIPOLIQUIDACION TL ON E.CODLIQUIDACION=TL.CODLIQUIDACION " & _
                  " INNER JOIN DEPARTAMENTOEMPRESA D ON D.CODDEPARTAMENTO = E.CODDEPARTAMENTO " & _
                  " INNER JOIN DIVISIONEMPRESA DI ON DI.CODDIVISION = E.CODDIVISION " & _
                  " INNER JOIN SUCURSAL SS ON E.CODSUCURSAL = SS.CODSUCURSAL " & _
                  " INNER JOIN MOVISUELDODETALLE ME ON E.CODEMPLEADO = ME.CODEMPLEADO " & _
                  " INNER JOIN MOVISUELDO M ON ME.CODMOVI = M.CODMOVI " & _
                  " INNER JOIN TIPOMOVIMIENTOSUELDO TM ON M.CODTIPOMOV = TM.CODTIPOMOV " & _
                  " LEFT OUTER JOIN TIPOPAGO TP ON E.CODTIPOPAGO = TP.CODTIPOPAGO " & _
                  " WHERE E.CODEMPRESA = @EMPRESA AND (M.TIPO = 1 OR M.CODTIPOMOV IN (@ANTICIPO,@ANCOM)) " & _
                  " AND M.FECHAMOVI BETWEEN @FECHA1 AND @FECHA2 " & _
                  " AND E.FECHAINGRESO <= @FECHA2 AND((E.FECHASALIDA >= @FECHA2) OR (E.FECHASALIDA IS NULL) " & _
                  " OR (MONTH(E.FECHASALIDA) = MONTH(@FECHA2) AND YEAR(E.FECHASALIDA) = YEAR(@FECHA2))) " & _
                  " GROUP BY E.CODEMPLEADO, M.CODTIPOMOV " & _
                  " ORDER BY M.CODTIPOMOV, E.CODEMPLEADO "

            cmd.Connection = sqlc
            ' CommandTimeout is in seconds, so this allows very long runs. It stays set for the
            ' insert batch as well.
            cmd.CommandTimeout = 300000
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            ' These two parameters stay on the command after the fill, and the DELETE and INSERT
            ' batch below reuses them. That is why they are cleared only in Finally.
            cmd.Parameters.AddWithValue("@FECHAINICIO", If(fechainicio, ""))
            cmd.Parameters.AddWithValue("@FECHAFIN", If(fechafin, ""))
            da = New SqlDataAdapter(cmd)
            ' The fill runs before the transaction begins, so this read is not part of it.
            da.Fill(dtdatos)
            Dim nc1, nc2 As String
            ' Converting the Decimal to String uses the current culture. With a comma decimal
            ' separator, 8,5 hours becomes "8,5", and the replaces in the loop turn it into "8.5".
            Dim strHoras1 As String = HORAS
            ' The name given here is the one passed to Rollback in the Catch block.
            myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ProcesarCierreAnticipo")
            cmd.Connection = sqlc
            cmd.Transaction = myTrans
            sqlInsertar = ""

            ' The batch first removes any earlier closing with TIPOCIERRE 2 and exactly these
            ' from/to dates. Re-running the same range therefore replaces that closing rather than
            ' duplicating it.
            sqlInsertar = " DELETE PROCESOCIERRE WHERE TIPOCIERRE = 2 AND FECHADESDE = CAST(@FECHAINICIO AS DATETIME) " & _
                          " AND FECHAHASTA = CAST(@FECHAFIN AS DATETIME) " & vbCrLf

            ' Returning here leaves the previous run's rows in place, because the DELETE has only
            ' been built, not executed.
            If dtdatos.Rows.Count = 0 Then
                Return "No existen registros de Empleados para realizar la generación"
            End If

            ' The bar is configured only if its container is hidden. Maximum equals the row count,
            ' and the loop moves Value from 0 to count − 1.
            If barra.Parent.Visible = False Then
                barra.Maximum = dtdatos.Rows.Count
                barra.Step = 1
                barra.Value = 0
                barra.Parent.Visible = True
            End If

            For i = 0 To dtdatos.Rows.Count - 1
                ii = dtdatos.Rows.Count - 1
                If i = 0 Then
                    ' Computed once, after the DELETE in the same batch. Every row of this run
                    ' therefore shares one CODCIERRE equal to the highest remaining code plus one.
                    ' If the deleted rows held the highest code, that value is reused.
                    sqlInsertar = sqlInsertar & "DECLARE @CODIGO NUMERIC(18) SET @CODIGO = (SELECT ISNULL(MAX(CODCIERRE), 0) + 1 FROM PROCESOCIERRE) "
                End If
                barra.Value = i
                strHoras1 = HORAS
                ' Each numeric value goes through the same two replaces: thousands dots are
                ' removed and the decimal comma becomes a dot. For example, "1.500,25" becomes
                ' "1500.25", which reads as a SQL numeric literal.
                strHoras1 = strHoras1.Replace(".", "")
                strHoras1 = strHoras1.Replace(",", ".")
                ' Assigning these result values to strings formats them with the current culture
                ' before the replaces run.
                nc1 = dtdatos.Rows(i).Item("COTIZACION1")
                nc1 = nc1.Replace(".", "")
                nc1 = nc1.Replace(",", ".")
                nc2 = dtdatos.Rows(i).Item("COTIZACION2")
                nc2 = nc2.Replace(".", "")
                nc2 = nc2.Replace(",", ".")
                strHoras = dtdatos.Rows(i).Item("HORAMOV")
                strHoras = strHoras.Replace(".", "")
                strHoras = strHoras.Replace(",", ".")
                ' SALARIO is always written as 0 in this run; the replaces leave "0" unchanged.
                strsalario = 0
                strsalario = strsalario.Replace(".", "")
                strsalario = strsalario.Replace(",", ".")
                strImporte = dtdatos.Rows(i).Item("IMPORTE")
                strImporte = strImporte.Replace(".", "")
                strImporte = strImporte.Replace(",", ".")
                ' The VALUES order must match the INSERT column list. FECHADESDE and FECHAHASTA
                ' reuse the @FECHAINICIO and @FECHAFIN parameters. FECHAIPS is a quoted literal
                ' from FormatoFechaIps, NETO is 0, and TIPOCIERRE is 2 to match the DELETE.
                ' HORASLABORALES takes the caller's HORAS, not the per-row hours.
                sqlInsertar = sqlInsertar & "INSERT INTO PROCESOCIERRE(CODCIERRE, FECHADESDE, FECHAHASTA, FECHAIPS, CODLIQUIDACION, CODEMPLEADO, CODTIPOMOV, HORAMOV, IMPORTEMOV, CODMONEDA, COTIZACION1, " & _
                              " COTIZACION2, SALARIO, NETO, SUMARESTA, CODCATEGORIA, CODSUCURSAL, HORASLABORALES, CODEMPRESA, CODUSUARIO, FECGRA, CODTIPOSALARIO, TIPOCIERRE, CODPAGO)" & _
                              " VALUES(@CODIGO, @FECHAINICIO, @FECHAFIN, '" & FormatoFechaIps(dtdatos.Rows(i).Item("FECHAIPS")) & "', " & _
                               " " & dtdatos.Rows(i).Item("CODLIQUIDACION") & ", " & dtdatos.Rows(i).Item("CODEMPLEADO") & ", " & dtdatos.Rows(i).Item("CODTIPOMOV") & ", " & _
                                  strHoras & ",  " & _
                               " " & strImporte & ", " & dtdatos.Rows(i).Item("CODMONEDA") & ", " & nc1 & ", " & nc2 & ", " & _
                               strsalario & ",  " & _
                               " 0,  " & _
                               dtdatos.Rows(i).Item("SUMARESTA") & "," & _
                                  " " & dtdatos.Rows(i).Item("CODCATEGORIA") & ", " & dtdatos.Rows(i).Item("CODSUCURSAL") & ", " & strHoras1 & ", " & empcodigo & ", " & _
                                  " " & codusuario & ", GETDATE(), " & dtdatos.Rows(i).Item("CODTIPOSALARIO") & ",2, " & CodPago & " ) " & _
                                 vbCrLf & _
                              vbCrLf
            Next
            ' The DELETE, the @CODIGO declaration and all INSERTs run as one command inside the
            ' transaction. Either the whole run is replaced or, on error, none of it.
            cmd.CommandText = sqlInsertar
            cmd.ExecuteNonQuery()
            myTrans.Commit()
            Return "Actualizado Correctamente"

        Catch ex As Exception
            ' The full exception text is shown to the user before the rollback.
            MsgBox(ex.ToString)
            Try
                ' Rolls back by the name given to BeginTransaction.
                If myTrans IsNot Nothing Then myTrans.Rollback("ProcesarCierreAnticipo")
            Catch ex2 As Exception
                ' If Rollback itself throws, the same cancellation message is returned on both
                ' branches.
                If Not myTrans.Connection Is Nothing Then
                    Return "Ha ocurrido un error! El proceso de Generación ha sido cancelado."
                End If
            End Try
            Return "Ha ocurrido un error! El proceso de Generación ha sido cancelado."
        Finally

            ' Runs on every return, including the no-data and error paths. It hides the progress
            ' container and detaches the date parameters, so the shared command starts clean on
            ' the next call.
            barra.Parent.Visible = False
            If cmd IsNot Nothing Then cmd.Parameters.Clear()
            ser.Cerrar(sqlc)
        End Try
    End Function


    ''' <summary>
    ''' Follows the same flow as InsertarprocesocierreAnticipo, but selects only movements with
    ''' M.TIPO = 2 and has no ANCOM override. It deletes and writes rows with TIPOCIERRE 5, reuses
    ''' the transaction name "ProcesarCierreAnticipo" and returns the same status strings.
    ''' </summary>
    Function InsertarprocesocierreAguinaldo(ByVal fechainicio As String, ByVal fechafin As String, ByVal diasLaborales As String, ByVal horasLaborales As String, ByVal HORAS As Decimal, ByVal Anticipo As Long, ByVal codusuario As Long, ByVal empcodigo As Long, ByVal condiciones As String, ByVal CodPago As Long, ByVal barra As ProgressBar)
        ser.Abrir(sqlc)
        Dim dtdatos As New DataTable
        diasLaborales = diasLaborales.Replace(".", "")
        diasLaborales = diasLaborales.Replace(",", ".")
        horasLaborales = horasLaborales.Replace(".", "")
        horasLaborales = horasLaborales.Replace(",", ".")
        Try

            sql = ""
            ' Here SUMARESTA is forced to 1 only for the Anticipo code, and the filter is M.TIPO =
            ' 2 alone. The 2 AS TIPOCIERRE column is not read; the insert writes 5.
            sql = " DECLARE @EMPRESA NUMERIC(18), @ANTICIPO NUMERIC(18,5), @FECHA1 DATETIME, @FECHA2 DATETIME " & _
                  " SET @ANTICIPO = " & Anticipo & " " & _
                  " SET @EMPRESA = " & empcodigo & " " & _
                  " SET @FECHA1 = CAST(@FECHAINICIO AS DATETIME) " & _
                  " SET @FECHA2 =  CAST(@FECHAFIN AS DATETIME) " & _
                  " SELECT E.CODEMPLEADO AS CODEMPLEADO, MAX(E.CODLIQUIDACION) AS CODLIQUIDACION, " & _
                  " MAX(E.FECHAINGRESOIPS) AS FECHAIPS, ISNULL(M.CODTIPOMOV,0) AS CODTIPOMOV, " & _
                  " ISNULL(SUM(ME.HORAS),0) AS HORAMOV, ISNULL(SUM(ME.IMPORTE),0) AS IMPORTE, " & _
                  " ISNULL(MAX(M.CODMONEDA),0) AS CODMONEDA, " & _
                  " ISNULL(MAX(M.COTIZACION1),0) AS COTIZACION1,ISNULL(MAX(M.COTIZACION2),0) AS COTIZACION2, " & _
                  " 0 AS SALARIO, 0 AS NETO, " & _
                  " CASE MAX(TM.CODTIPOMOV) WHEN @ANTICIPO THEN 1" & _
                  " ELSE MAX(TM.SUMARESTA) END AS SUMARESTA, " & _
                  " ISNULL(MAX(E.CODCATEGORIA),0) AS CODCATEGORIA, " & _
                  " ISNULL(MAX(E.CODSUCURSAL),0) AS CODSUCURSAL, " & _
                  " ISNULL(MAX(E.CODTIPOSALARIO),0) AS CODTIPOSALARIO, " & _
                  " 2 AS TIPOCIERRE " & _
                  " FROM " & _
                  " EMPLEADO E " & _
                  " INNER JOIN TIPOLIQUIDACION TL ON E.CODLIQUIDACION=TL.CODLIQUIDACION " & _
                  " INNER JOIN DEPARTAMENTOEMPRESA D ON D.CODDEPARTAMENTO = E.CODDEPARTAMENTO " & _
                  " INNER JOIN DIVISIONEMPRESA DI ON DI.CODDIVISION = E.CODDIVISION " & _
                  " INNER JOIN SUCURSAL SS ON E.CODSUCURSAL = SS.CODSUCURSAL " & _
                  " INNER JOIN MOVISUELDODETALLE ME ON E.CODEMPLEADO = ME.CODEMPLEADO " & _
                  " INNER JOIN MOVISUELDO M ON ME.CODMOVI = M.CODMOVI " & _
                  " INNER JOIN TIPOMOVIMIENTOSUELDO TM ON M.CODTIPOMOV = TM.CODTIPOMOV " & _
                  " LEFT OUTER JOIN TIPOPAGO TP ON E.CODTIPOPAGO = TP.CODTIPOPAGO " & _
                  " WHERE E.CODEMPRESA = @EMPRESA AND M.TIPO = 2 " & _
                  " AND M.FECHAMOVI BETWEEN @FECHA1 AND @FECHA2 " & _
                  " AND E.FECHAINGRESO <= @FECHA2 AND((E.FECHASALIDA >= @FECHA2) OR (E.FECHASALIDA IS NULL) " & _
                  " OR (MONTH(E.FECHASALIDA) = MONTH(@FECHA2) AND YEAR(E.FECHASALIDA) = YEAR(@FECHA2))) " & _
                  " GROUP BY E.CODEMPLEADO, M.CODTIPOMOV " & _
                  " ORDER BY M.CODTIPOMOV, E.CODEMPLEADO "


            cmd.Connection = sqlc
            cmd.CommandTimeout = 300000
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@FECHAINICIO", If(fechainicio, ""))
            cmd.Parameters.AddWithValue("@FECHAFIN", If(fechafin, ""))
            da = New SqlDataAdapter(cmd)
            da.Fill(dtdatos)
            Dim nc1, nc2 As String
            Dim strHoras1 As String = HORAS
            myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ProcesarCierreAnticipo")
            cmd.Connection = sqlc
            cmd.Transaction = myTrans
            sqlInsertar = ""

            ' Removes earlier closings with TIPOCIERRE 5 and exactly these from/to dates. Closings
            ' with TIPOCIERRE 2 for the same range are left alone.
            sqlInsertar = " DELETE PROCESOCIERRE WHERE TIPOCIERRE = 5 AND FECHADESDE = CAST(@FECHAINICIO AS DATETIME) " & _
                          " AND FECHAHASTA = CAST(@FECHAFIN AS DATETIME) " & vbCrLf

            If dtdatos.Rows.Count = 0 Then
                Return "No existen registros de Empleados para realizar la generación"
            End If

            If barra.Parent.Visible = False Then
                barra.Maximum = dtdatos.Rows.Count
                barra.Step = 1
                barra.Value = 0
                barra.Parent.Visible = True
            End If

            For i = 0 To dtdatos.Rows.Count - 1
                ii = dtdatos.Rows.Count - 1
                If i = 0 Then
                    ' As in the TIPOCIERRE 2 run, every inserted row shares one code, computed
                    ' after the DELETE.
                    sqlInsertar = sqlInsertar & "DECLARE @CODIGO NUMERIC(18) SET @CODIGO = (SELECT ISNULL(MAX(CODCIERRE), 0) + 1 FROM PROCESOCIERRE) "
                End If
                barra.Value = i
                strHoras1 = HORAS
                strHoras1 = strHoras1.Replace(".", "")
                strHoras1 = strHoras1.Replace(",", ".")
                nc1 = dtdatos.Rows(i).Item("COTIZACION1")
                nc1 = nc1.Replace(".", "")
                nc1 = nc1.Replace(",", ".")
                nc2 = dtdatos.Rows(i).Item("COTIZACION2")
                nc2 = nc2.Replace(".", "")
                nc2 = nc2.Replace(",", ".")
                strHoras = dtdatos.Rows(i).Item("HORAMOV")
                strHoras = strHoras.Replace(".", "")
                strHoras = strHoras.Replace(",", ".")
                strsalario = 0
                strsalario = strsalario.Replace(".", "")
                strsalario = strsalario.Replace(",", ".")
                strImporte = dtdatos.Rows(i).Item("IMPORTE")
                strImporte = strImporte.Replace(".", "")
                strImporte = strImporte.Replace(",", ".")
                ' Mirrors the other INSERT. The literal 5 after CODTIPOSALARIO must stay in step
                ' with the DELETE filter above.
                sqlInsertar = sqlInsertar & "INSERT INTO PROCESOCIERRE(CODCIERRE, FECHADESDE, FECHAHASTA, FECHAIPS, CODLIQUIDACION, CODEMPLEADO, CODTIPOMOV, HORAMOV, IMPORTEMOV, CODMONEDA, COTIZACION1, " & _
                              " COTIZACION2, SALARIO, NETO, SUMARESTA, CODCATEGORIA, CODSUCURSAL, HORASLABORALES, CODEMPRESA, CODUSUARIO, FECGRA, CODTIPOSALARIO, TIPOCIERRE, CODPAGO)" & _
                              " VALUES(@CODIGO, @FECHAINICIO, @FECHAFIN, '" & FormatoFechaIps(dtdatos.Rows(i).Item("FECHAIPS")) & "', " & _
                               " " & dtdatos.Rows(i).Item("CODLIQUIDACION") & ", " & dtdatos.Rows(i).Item("CODEMPLEADO") & ", " & dtdatos.Rows(i).Item("CODTIPOMOV") & ", " & _
                                  strHoras & ",  " & _
                               " " & strImporte & ", " & dtdatos.Rows(i).Item("CODMONEDA") & ", " & nc1 & ", " & nc2 & ", " & _
                               strsalario & ",  " & _
                               " 0,  " & _
                               dtdatos.Rows(i).Item("SUMARESTA") & "," & _
                                  " " & dtdatos.Rows(i).Item("CODCATEGORIA") & ", " & dtdatos.Rows(i).Item("CODSUCURSAL") & ", " & strHoras1 & ", " & empcodigo & ", " & _
                                  " " & codusuario & ", GETDATE(), " & dtdatos.Rows(i).Item("CODTIPOSALARIO") & ",5, " & CodPago & " ) " & _
                                 vbCrLf & _
                              vbCrLf
            Next
            ' Runs the whole delete-and-insert batch as a single command in the transaction.
            cmd.CommandText = sqlInsertar
            cmd.ExecuteNonQuery()
            myTrans.Commit()
            Return "Actualizado Correctamente"

        Catch ex As Exception
            MsgBox(ex.ToString)
            Try
                ' Uses the same named rollback as the other function.
                If myTrans IsNot Nothing Then myTrans.Rollback("ProcesarCierreAnticipo")
            Catch ex2 As Exception
                If Not myTrans.Connection Is Nothing Then
                    Return "Ha ocurrido un error! El proceso de Generación ha sido cancelado."
                End If
            End Try
            Return "Ha ocurrido un error! El proceso de Generación ha sido cancelado."
        Finally

            ' Same cleanup as the other function: hides the progress container, clears the reused
            ' parameters and closes the connection.
            barra.Parent.Visible = False
            If cmd IsNot Nothing Then cmd.Parameters.Clear()
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>
    ''' Produces the text placed inside quotes for FECHAIPS in the INSERT.
    ''' </summary>
    Private Function FormatoFechaIps(ByVal valor As Object) As String
        If TypeOf valor Is Date Then
            ' SQL Server reads the unseparated yyyyMMdd form the same way whatever its language or
            ' date-format settings. The invariant culture keeps the digits and separators fixed,
            ' so a 14:05 time renders as "14:05:00".
            Return DirectCast(valor, Date).ToString("yyyyMMdd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture)
        End If
        ' Values that are not Date, including DBNull when FECHAINGRESOIPS is NULL, fall back to
        ' their own ToString.
        Return valor.ToString()
    End Function

End Class
