' Computes year-to-date amounts for one employee and rebuilds the closing records of a company for
' a period on SQL Server. The two amount functions build a batch whose range runs from 1 January
' of the given date's year up to that date, then read a single IMPORTE value. The two closing
' functions open the connection, start a transaction, delete the period's existing PROCESOCIERRE
' rows, run a stored procedure, and commit. The monthly closing also removes employees whose net
' result is negative. All of them share the class-level command, reader, adapter, connection and
' transaction fields, and they clear the command parameters around each use.
Imports System.Data.SqlClient
Imports BD.Funciones
Imports BD.FechaHora
Imports VelneLin
Partial Public Class Generacion
#Region " Variables miembros"
#End Region

  
#Region "LIQUIDACION POR TIPO IMPORTE AGUINALDO (SISTEMA MOLINO)"
    ''' <summary>
    ''' Sums IMPORTEMOV times COTIZACION1 over the employee's PROCESOCIERRE rows for movement type
    ''' sueldo in closings of type 1. Only rows whose period lies inside the year-to-date range are
    ''' counted. The hour, day and pay-type arguments do not affect the query.
    ''' </summary>
    Public Function TipoImporteAguinaldoMolino(ByVal fecha As String, ByVal empleado As Int64, ByVal sueldo As Int64, ByVal tipoliquidacion As Integer, ByVal horasLaborales As String, ByVal diasLaborales As String, ByVal mensual As Int64, ByVal destajo As Int64, ByVal jornal As Int64, ByVal canDecimales As Integer) As Decimal
        ' Turns a formatted number such as "1.234,5" into "1234.5" by removing the dots first and
        ' then changing the comma.
        horasLaborales = horasLaborales.Replace(".", "")
        horasLaborales = horasLaborales.Replace(",", ".")
        diasLaborales = diasLaborales.Replace(".", "")
        diasLaborales = diasLaborales.Replace(",", ".")
        Dim anho As String = Month(fecha)
        sql = ""
        ' The literal '01/01/' is read as 1 January under either day-first or month-first
        ' settings. So a fecha in June of some year gives a range from 1 January of that year to
        ' fecha.
        sql = " DECLARE @FECHADESDE AS DATETIME, " & _
        " @FECHAHASTA AS DATETIME, " & _
        " @FECHAULTIMO AS DATETIME, " & _
        " @AUX AS VARCHAR(2), " & _
        " @CANDECIMALES AS INTEGER " & _
        " SET @CANDECIMALES = " & canDecimales & " " & _
        "  SET @FECHADESDE = CAST('01/01/" & CDate(fecha).Year & "' AS DATETIME) " & _
        " SET @FECHAHASTA = CAST(@PFECHA AS DATETIME) " & _
        " SET @FECHAULTIMO = CAST(@PFECHA AS DATETIME) " & _
        " SELECT ISNULL(SUM(IMPORTEMOV * COTIZACION1),0) AS IMPORTE FROM PROCESOCIERRE  " & _
        " WHERE CODEMPLEADO = " & empleado & " AND CODTIPOMOV = " & sueldo & _
        " AND TIPOCIERRE = 1 " & _
        " AND FECHADESDE >= @FECHADESDE AND FECHAHASTA <= @FECHAHASTA "
        Try
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            ' Only @PFECHA is sent as a parameter. The employee, movement type and decimal count
            ' are concatenated into the SQL text.
            cmd.Parameters.AddWithValue("@PFECHA", fecha)
            dr = cmd.ExecuteReader()
            ' The aggregate with ISNULL yields 0 when no closing rows match, so a missing employee
            ' reads as zero.
            If Not dr.HasRows Then
                Return 0
            End If
            Dim IMPORTE As Decimal
            dr.Read()
            IMPORTE = CDec(dr("IMPORTE"))
            Return IMPORTE
        Catch ex As Exception
            Throw
        Finally
            ' The reader is closed here because the shared command is reused by later calls, and a
            ' connection allows only one open reader at a time.
            If dr IsNot Nothing Then dr.Close()
            cmd.Parameters.Clear()


        End Try
    End Function

    ''' <summary>
    ''' Picks the source by pay type. When tipoliquidacion equals mensual, the result comes from the
    ''' FNIMPORTEAGUINALDO function using the working hours and days. When it equals destajo, the
    ''' result is the sum of the overlapping SALARIO amounts. Otherwise, it is the closing-record
    ''' total without a closing-type filter.
    ''' </summary>
    Public Function TipoImporteAguinaldo2Molino(ByVal fecha As String, ByVal empleado As Int64, ByVal sueldo As Int64, ByVal tipoliquidacion As Integer, ByVal horasLaborales As String, ByVal diasLaborales As String, ByVal mensual As Int64, ByVal destajo As Int64, ByVal jornal As Int64, ByVal canDecimales As Integer) As Decimal
        horasLaborales = horasLaborales.Replace(".", "")
        horasLaborales = horasLaborales.Replace(",", ".")
        diasLaborales = diasLaborales.Replace(".", "")
        diasLaborales = diasLaborales.Replace(",", ".")
        Dim anho As String = Month(fecha)
        If tipoliquidacion = mensual Then
            sql = ""
            ' The function runs once per SALARIO row of the employee. If no row exists, the reader
            ' is empty and the method returns 0. If several exist, only the first is read.
            sql = " DECLARE @FECHADESDE AS DATETIME, " & _
        " @FECHAHASTA AS DATETIME, " & _
        " @FECHAULTIMO AS DATETIME, " & _
        " @HORASLABORALES AS NUMERIC(18,5), " & _
        " @DIASLABORALES AS NUMERIC(18,5), " & _
        " @CANDECIMALES AS INTEGER, " & _
        " @AUX AS VARCHAR(2) " & _
        " SET @FECHADESDE = CAST('01/01/" & CDate(fecha).Year & "' AS DATETIME) " & _
        " SET @HORASLABORALES = CAST(@PHORASLABORALES AS NUMERIC(18,5)) " & _
        " SET @DIASLABORALES = CAST(@PDIASLABORALES AS NUMERIC(18,5)) " & _
        " SET @CANDECIMALES = " & canDecimales & " " & _
        " SET @FECHAHASTA = CAST(@PFECHA AS DATETIME) " & _
        " SET @FECHAULTIMO = CAST(@PFECHA AS DATETIME) " & _
            " SELECT DBO.FNIMPORTEAGUINALDO(S.CODEMPLEADO, @FECHADESDE, @FECHAHASTA, " & _
            " @HORASLABORALES, @DIASLABORALES, @CANDECIMALES, @FECHAULTIMO) AS IMPORTE " & _
            " FROM SALARIO S " & _
            " WHERE S.CODEMPLEADO = " & empleado & " "

        ElseIf tipoliquidacion = destajo Then
            sql = ""
            ' A salary row counts when its validity overlaps the range. An open end, meaning a
            ' null FECHAVIGENCIAHASTA, is treated as ending on fecha.
            sql = " DECLARE @FECHADESDE AS DATETIME, " & _
          " @FECHAHASTA AS DATETIME, " & _
          " @FECHAULTIMO AS DATETIME, " & _
          " @AUX AS VARCHAR(2), " & _
              " @CANDECIMALES AS INTEGER " & _
              " SET @CANDECIMALES = " & canDecimales & " " & _
          "  SET @FECHADESDE = CAST('01/01/" & CDate(fecha).Year & "' AS DATETIME) " & _
          " SET @FECHAHASTA = CAST(@PFECHA AS DATETIME) " & _
          " SET @FECHAULTIMO = CAST(@PFECHA AS DATETIME) " & _
          " SELECT ISNULL(SUM(IMPORTE),0) AS IMPORTE FROM SALARIO  " & _
          " WHERE CODEMPLEADO = " & empleado & "  AND( " & _
          " ( @FECHADESDE BETWEEN FECHAVIGENCIADESDE AND ISNULL(FECHAVIGENCIAHASTA, @FECHAULTIMO)) " & _
          " OR  " & _
          " (@FECHAHASTA BETWEEN FECHAVIGENCIADESDE AND ISNULL(FECHAVIGENCIAHASTA, @FECHAULTIMO)) " & _
          " OR  (FECHAVIGENCIADESDE BETWEEN @FECHADESDE AND @FECHAHASTA)) "

        Else
            sql = ""
            ' Same total as TipoImporteAguinaldoMolino, but closings of every TIPOCIERRE are
            ' included.
            sql = " DECLARE @FECHADESDE AS DATETIME, " & _
          " @FECHAHASTA AS DATETIME, " & _
          " @FECHAULTIMO AS DATETIME, " & _
          " @AUX AS VARCHAR(2), " & _
              " @CANDECIMALES AS INTEGER " & _
              " SET @CANDECIMALES = " & canDecimales & " " & _
          "  SET @FECHADESDE = CAST('01/01/" & CDate(fecha).Year & "' AS DATETIME) " & _
          " SET @FECHAHASTA = CAST(@PFECHA AS DATETIME) " & _
          " SET @FECHAULTIMO = CAST(@PFECHA AS DATETIME) " & _
        " SELECT ISNULL(SUM(IMPORTEMOV * COTIZACION1),0) AS IMPORTE FROM PROCESOCIERRE  " & _
        " WHERE CODEMPLEADO = " & empleado & " AND CODTIPOMOV = " & sueldo & _
        "  AND FECHADESDE >= @FECHADESDE AND FECHAHASTA <= @FECHAHASTA "

        End If
        Try
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@PFECHA", fecha)
            ' All three parameters are attached in every branch. Only the mensual batch reads the
            ' hours and days, and the other batches ignore the extra parameters.
            cmd.Parameters.AddWithValue("@PHORASLABORALES", horasLaborales)
            cmd.Parameters.AddWithValue("@PDIASLABORALES", diasLaborales)
            dr = cmd.ExecuteReader()
            If Not dr.HasRows Then
                Return 0
            End If
            Dim IMPORTE As Decimal
            dr.Read()
            IMPORTE = CDec(dr("IMPORTE"))
            Return IMPORTE
        Catch ex As Exception
            Throw
        Finally
            If dr IsNot Nothing Then dr.Close()
            cmd.Parameters.Clear()


        End Try
    End Function


#End Region

#Region "CIERRE MENSUAL"

    ''' <summary>
    ''' Rebuilds a monthly closing. Many of the arguments are not used in the body. The function
    ''' returns a status message as a string, and the progress bar's container is always hidden when
    ''' it finishes.
    ''' </summary>
    Public Function InsertarprocesocierreMensualOtro(ByVal fechainicio As String, ByVal fechafin As String, _
                                              ByVal sueldos As Int64, ByVal diasLaborales As String, _
                                              ByVal horasLaborales As String, ByVal HORAS As Decimal, _
                                              ByVal ausencia As Int64, ByVal extraNormal As Int64, _
                                              ByVal extraNocturna As Int64, ByVal horasextras30 As Int64, _
                                              ByVal aguinaldo As Int64, ByVal vacaciones As Int64, _
                                              ByVal mensual As Int64, ByVal destajo As Int64, _
                                              ByVal jornalero As Int64, ByVal diashabiles As Int64, _
                                              ByVal IPS As Byte, ByVal canDecimales As Integer, _
                                              ByVal codmoneda As Int64, ByVal cotizacion1 As String, _
                                              ByVal cotizacion2 As String, ByVal codusuario As Int64, _
                                              ByVal empcodigo As Int64, ByVal condiciones As String, _
                                              ByVal CodPago As Int64, ByVal Tipo As Integer, ByVal barra As Windows.Forms.ProgressBar)

        ' Opens the shared connection. The Finally block below closes it again on every exit path.
        ser.Abrir(sqlc)
        Dim tabla As New DataTable
        Dim ultimoDia As String
        Dim fecha As Date
        fecha = CDate(fechafin)
        ultimoDia = Date.DaysInMonth(Year(fecha), Month(fecha))
        ' The substrings require fechafin in dd/mm/yyyy form with two-digit day and month. For
        ' example, "dd/02/yyyy" in a non-leap year gives 28 days and "28/02/yyyy".
        ultimoDia = ultimoDia & "/" & fechafin.Substring(3, 2) & "/" & fechafin.Substring(6, 4)
        Try
            ' The command must be attached to this transaction before it executes. The named
            ' transaction is the one rolled back in the Catch block.
            myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ProcesarCierre")
            cmd.Connection = sqlc
            cmd.Transaction = myTrans
            cmd.Parameters.Clear()
            ' These parameters stay attached for the DELETE and the EXEC that follow. They are
            ' cleared only in Finally.
            cmd.Parameters.AddWithValue("@PFECHAINICIO", fechainicio)
            cmd.Parameters.AddWithValue("@PFECHAFIN", fechafin)
            cmd.Parameters.AddWithValue("@PULTIMODIA", ultimoDia)
            sqlInsertar = ""

            ''CUANDO SE PROCESA UN CIERRE, PRIMERO HACEMOS UN DELETE ANTES DE INSERTAR, ESTO ES, 
            ''CUANDO BORRAMOS UN PROCESO, ENTONCES, SE BORRA EL CIERRE CORRESPONDIENTE
            sqlInsertar = " DELETE PROCESOCIERRE WHERE CODEMPRESA = " & empcodigo & " AND TIPOCIERRE = " & Tipo & _
                " AND FECHADESDE = CAST(@PFECHAINICIO AS DATETIME) " & _
                " AND FECHAHASTA = CAST(@PFECHAFIN AS DATETIME) " & vbCrLf
            ' Deleting the company's rows for this closing type and exact period first means that
            ' rerunning a period replaces its rows instead of duplicating them.
            cmd.CommandText = sqlInsertar
            ' The timeout is set very high so that long-running closings are not cut off by the
            ' command timeout.
            cmd.CommandTimeout = 999999999
            cmd.ExecuteNonQuery()

            sql = ""
            ' The procedure's return value is selected as VALOR. That value is used as CODCIERRE,
            ' the closing code, in the pruning batch below.
            sql = "DECLARE @RETORNO Numeric(25) " &
                  " EXEC @RETORNO = [DBO].[P_CIERRE_MENSUAL] " & empcodigo & ", @PFECHAINICIO," & _
                  "@PFECHAFIN,@PULTIMODIA," & codusuario & "," & Tipo & "," & CodPago & " " & _
                  " SELECT @RETORNO AS VALOR "
            cmd.Connection = sqlc
            cmd.CommandTimeout = 999999999
            cmd.CommandText = sql
            ' The adapter uses the shared command, so the procedure call runs inside the same
            ' transaction.
            da = New sqlClient.SqlDataAdapter(cmd)
            da.Fill(tabla)
            If tabla.Rows.Count = 0 Then
                ' This message is returned before Commit is reached.
                Return "No existen registros de Empleados para realizar la generación"
            End If
            Dim valor As String
            ' Converts VALOR to text so it can be inserted into the SQL of the next batch.
            valor = tabla.Rows(0)("VALOR")


            sqlInsertar = ""

            ' Cursor over employees in this closing whose SUMARESTA = 1 total minus SUMARESTA = 0
            ' total is below zero; all their rows in the closing are deleted. For example, 1,000
            ' minus 1,200 gives -200 and the employee is removed. A sum with no rows counts as zero.
            sqlInsertar = " DECLARE @CODEMPLEADO NUMERIC(25), @CODCIERRE NUMERIC(25) " & _
" SET @CODCIERRE  = " & valor & " " & _
" DECLARE CURSOR_CIERRE CURSOR STATIC FOR " & _
" SELECT P.CODEMPLEADO FROM PROCESOCIERRE P WHERE P.CODCIERRE =@CODCIERRE " & _
" GROUP BY P.CODEMPLEADO " & _
" HAVING " & _
" ((SELECT ISNULL(SUM(PP.IMPORTEMOV),0) FROM PROCESOCIERRE PP " & _
" WHERE PP.CODEMPLEADO = P.CODEMPLEADO " & _
" AND PP.CODCIERRE = @CODCIERRE AND PP.SUMARESTA = 1) " & _
" - (SELECT ISNULL(SUM(PP.IMPORTEMOV),0) FROM PROCESOCIERRE PP " & _
" WHERE PP.CODEMPLEADO = P.CODEMPLEADO " & _
" AND PP.CODCIERRE = @CODCIERRE AND PP.SUMARESTA = 0)) <0 " & _
" ORDER BY P.CODEMPLEADO " & _
" OPEN CURSOR_CIERRE " & _
" FETCH NEXT FROM CURSOR_CIERRE INTO @CODEMPLEADO " & _
" WHILE @@FETCH_STATUS = 0 " & _
" BEGIN " & _
" DELETE PROCESOCIERRE WHERE CODEMPLEADO = @CODEMPLEADO AND CODCIERRE = @CODCIERRE " & _
" FETCH NEXT FROM CURSOR_CIERRE INTO @CODEMPLEADO " & _
" END " & _
" CLOSE CURSOR_CIERRE " & _
" DEALLOCATE CURSOR_CIERRE "


            ' This runs after the procedure has written the closing rows and before Commit. As a
            ' result, the pruning is committed together with the rest of the closing.
            cmd.CommandText = sqlInsertar
            cmd.CommandTimeout = 999999999
            cmd.ExecuteNonQuery()

            myTrans.Commit()
            Return "El Proceso de Generación ha terminado"

        Catch ex As Exception
            ' Shows the full exception and then rolls back. If the rollback itself fails, the same
            ' cancellation message is returned either way.
            MsgBox(ex.ToString)
            Try
                myTrans.Rollback("ProcesarCierre")
            Catch
                If Not myTrans.Connection Is Nothing Then
                    Return "Ha ocurrido un error! El proceso de Generación ha sido cancelado."
                End If
            End Try
            Return "Ha ocurrido un error! El proceso de Generación ha sido cancelado."

        Finally
            cmd.Parameters.Clear()
            ' Hides the control that contains the progress bar, whether the closing succeeded or
            ' failed.
            barra.Parent.Visible = False
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>
    ''' Follows the same delete-then-procedure sequence as the monthly closing, but calls
    ''' P_CIERRE_EXTRAORDINARIO with shorter timeouts. It has no negative-net pruning step. The
    ''' returned VALOR is only read and is not used further.
    ''' </summary>
    Public Function InsertarprocesocierreExtraordinario(ByVal fechainicio As String, ByVal fechafin As String, _
                                               ByVal sueldos As Int64, ByVal diasLaborales As String, _
                                               ByVal horasLaborales As String, ByVal HORAS As Decimal, _
                                               ByVal ausencia As Int64, ByVal extraNormal As Int64, _
                                               ByVal extraNocturna As Int64, ByVal horasextras30 As Int64, _
                                               ByVal aguinaldo As Int64, ByVal vacaciones As Int64, _
                                               ByVal mensual As Int64, ByVal destajo As Int64, _
                                               ByVal jornalero As Int64, ByVal diashabiles As Int64, _
                                               ByVal IPS As Byte, ByVal canDecimales As Integer, _
                                               ByVal codmoneda As Int64, ByVal cotizacion1 As String, _
                                               ByVal cotizacion2 As String, ByVal codusuario As Int64, _
                                               ByVal empcodigo As Int64, ByVal condiciones As String, _
                                               ByVal CodPago As Int64, ByVal Tipo As Integer, ByVal barra As Windows.Forms.ProgressBar)

        ser.Abrir(sqlc)
        Dim tabla As New DataTable
        Dim ultimoDia As String
        Dim fecha As Date
        fecha = CDate(fechafin)
        ultimoDia = Date.DaysInMonth(Year(fecha), Month(fecha))
        ' Requires fechafin in dd/mm/yyyy form, as in the monthly closing.
        ultimoDia = ultimoDia & "/" & fechafin.Substring(3, 2) & "/" & fechafin.Substring(6, 4)
        Try
            ' Uses the same transaction name as the monthly closing, and the rollback below
            ' depends on that name.
            myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ProcesarCierre")
            cmd.Connection = sqlc
            cmd.Transaction = myTrans
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@PFECHAINICIO", fechainicio)
            cmd.Parameters.AddWithValue("@PFECHAFIN", fechafin)
            cmd.Parameters.AddWithValue("@PULTIMODIA", ultimoDia)
            sqlInsertar = ""

            ''CUANDO SE PROCESA UN CIERRE, PRIMERO HACEMOS UN DELETE ANTES DE INSERTAR, ESTO ES, 
            ''CUANDO BORRAMOS UN PROCESO, ENTONCES, SE BORRA EL CIERRE CORRESPONDIENTE
            sqlInsertar = " DELETE PROCESOCIERRE WHERE CODEMPRESA = " & empcodigo & " AND TIPOCIERRE = " & Tipo & _
                " AND FECHADESDE = CAST(@PFECHAINICIO AS DATETIME) " & _
                " AND FECHAHASTA = CAST(@PFECHAFIN AS DATETIME) " & vbCrLf
            cmd.CommandText = sqlInsertar
            ' This timeout of 300000 seconds is lower than the one used by the monthly closing.
            cmd.CommandTimeout = 300000
            cmd.ExecuteNonQuery()

            sql = ""
            sql = "DECLARE @RETORNO Numeric(25) " &
                  " EXEC @RETORNO = [DBO].[P_CIERRE_EXTRAORDINARIO] " & empcodigo & ", @PFECHAINICIO," & _
                  "@PFECHAFIN,@PULTIMODIA," & codusuario & "," & Tipo & "," & CodPago & " " & _
                   " SELECT @RETORNO AS VALOR "
            cmd.Connection = sqlc
            cmd.CommandTimeout = 300000
            cmd.CommandText = sql
            da = New sqlClient.SqlDataAdapter(cmd)
            ' Runs the procedure inside the transaction through the shared command, together with
            ' the three date parameters.
            da.Fill(tabla)
            If tabla.Rows.Count = 0 Then
                Return "No existen registros de Empleados para realizar la generación"
            End If
            Dim valor As String
            ' Leaves valor holding the last row's VALOR. Nothing after the loop reads it.
            For i = 0 To tabla.Rows.Count - 1
                valor = tabla.Rows(i)("VALOR")
            Next

            ' Commits the delete and the procedure's writes together.
            myTrans.Commit()
            Return "El Proceso de Generación ha terminado"

        Catch ex As Exception
            MsgBox(ex.ToString)
            Try
                ' The rollback names "ProcesarCierre". If it throws, that error is swallowed and
                ' the cancellation message is still returned.
                myTrans.Rollback("ProcesarCierre")
            Catch
                If Not myTrans.Connection Is Nothing Then
                    Return "Ha ocurrido un error! El proceso de Generación ha sido cancelado."
                End If
            End Try
            Return "Ha ocurrido un error! El proceso de Generación ha sido cancelado."

        Finally
            cmd.Parameters.Clear()
            barra.Parent.Visible = False
            ' Closes the connection that was opened at the start, after the parameters are cleared
            ' and the progress container is hidden.
            ser.Cerrar(sqlc)
        End Try
    End Function

#End Region

End Class
