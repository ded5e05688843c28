' Runs the complement closing for one company and date range in a single SQL transaction: it
' deletes earlier closing rows for the same company, closing type and dates, calls
' P_CIERRE_COMPLEMENTO to generate new rows and return their closing code, then deletes each
' employee whose net total under that code is not positive. The work goes through sqlc, cmd,
' myTrans and da, which are not declared here, so the Finally block clears the command's
' parameters and closes the connection on every exit. A separate helper reads a MAC address from
' the IP-enabled network adapters through WMI.
Imports System.Management
Imports System.Windows.Forms

Partial Public Class Generacion

    ''' <summary>
    ''' Returns a status message rather than throwing. The dates are expected as day/month/year
    ''' strings with two-digit day and month, because the month and year are cut from fixed
    ''' positions.
    ''' </summary>
    Public Function InsertarprocesocierreComplemento(ByVal fechainicio As String, ByVal fechafin As String, ByVal sueldos As Long, ByVal diasLaborales As String, ByVal horasLaborales As String, ByVal HORAS As Decimal, ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal horasextras30 As Long, ByVal aguinaldo As Long, ByVal vacaciones As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornalero As Long, ByVal diashabiles As Long, ByVal IPS As Byte, ByVal canDecimales As Integer, ByVal codmoneda As Long, ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal codusuario As Long, ByVal empcodigo As Long, ByVal condiciones As String, ByVal CodPago As Long, ByVal Tipo As Integer, ByVal CierreMensual As Long, ByVal barra As ProgressBar)
        ser.Abrir(sqlc)
        Dim dt As New DataTable
        Dim ultimodia As String

        Dim fecha As Date
        ' Converts the string to a Date using the current culture, so the text must parse in that
        ' culture.
        fecha = fechafin

        ultimodia = DateTime.DaysInMonth(Year(fecha), Month(fecha))
        ' Builds the month's last day as a string. For a fechafin in a 30-day month, ultimodia
        ' becomes "30/" plus characters 3-4 (month) and 6-9 (year) of fechafin.
        ultimodia = ultimodia + "/" + fechafin.Substring(3, 2) + "/" + fechafin.Substring(6, 4)
        Try
            ' The transaction is named so that the rollback below can refer to it by name.
            myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ProcesarCierre")
            cmd.Connection = sqlc
            cmd.Transaction = myTrans

            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@FECHAINICIO", fechainicio)
            cmd.Parameters.AddWithValue("@FECHAFIN", fechafin)
            cmd.Parameters.AddWithValue("@ULTIMODIA", ultimodia)

            sqlInsertar = ""
            ' Clearing rows that match these keys lets a rerun for the same company, type and
            ' dates replace the earlier result.
            sqlInsertar = " DELETE PROCESOCIERRE WHERE CODEMPRESA = " & empcodigo & " AND TIPOCIERRE = " & Tipo & " AND FECHADESDE = CAST(@FECHAINICIO AS DATETIME)  AND FECHAHASTA = CAST(@FECHAFIN AS DATETIME) " & vbCrLf
            cmd.CommandText = sqlInsertar
            ' CommandTimeout is in seconds, so 300000 allows more than three days.
            cmd.CommandTimeout = 300000
            cmd.ExecuteNonQuery()

            sql = ""
            ' The procedure's return code is captured in @RETORNO and selected as VALOR, so the
            ' adapter receives it as a one-row table.
            sql = "DECLARE @RETORNO Numeric(25) " & _
                  " EXEC @RETORNO = [DBO].[P_CIERRE_COMPLEMENTO] " & empcodigo & ", @FECHAINICIO, @FECHAFIN, @ULTIMODIA," & codusuario & "," & Tipo & "," & CodPago & ", " & CierreMensual & " " & _
                  " SELECT @RETORNO AS VALOR "

            cmd.Connection = sqlc
            cmd.CommandTimeout = 300000
            cmd.CommandText = sql
            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dt)
            ' This return leaves the transaction uncommitted. Finally still clears the parameters,
            ' hides the bar's parent and closes the connection.
            If dt.Rows.Count = 0 Then
                Return "No existen registros de Empleados para realizar la generación"
            End If
            Dim retorno As String
            retorno = dt.Rows(0).Item("VALOR")

            ' The date parameters added earlier stay on the command, so the cursor batch can use
            ' them along with @VALORCIERRE.
            cmd.Parameters.AddWithValue("@VALORCIERRE", retorno)

            sqlInsertar = ""
            ' An employee is dropped when the SUMARESTA = 1 total minus the SUMARESTA = 0 total is
            ' zero or less, so 500 against 500 is dropped. A sum with no rows counts as zero.
            sqlInsertar = " DECLARE @CODEMPLEADO NUMERIC(25), @CODCIERRE NUMERIC(25) " & _
                          " SET @CODCIERRE  = @VALORCIERRE " & _
                          " DECLARE CURSOR_CIERRE CURSOR STATIC FOR " & _
                          " SELECT P.CODEMPLEADO FROM PROCESOCIERRE P WHERE P.CODCIERRE =@CODCIERRE " & _
                          " GROUP BY P.CODEMPLEADO " & _
                          " HAVING  ((SELECT ISNULL(SUM(PP.IMPORTEMOV),0) FROM PROCESOCIERRE PP " & _
                          " WHERE PP.CODEMPLEADO = P.CODEMPLEADO " & _
                          " AND PP.CODCIERRE = @CODCIERRE AND PP.SUMARESTA = 1) " & _
                          " - (SELECT ISNULL(SUM(PP.IMPORTEMOV),0) FROM PROCESOCIERRE PP " & _
                          " WHERE PP.CODEMPLEADO = P.CODEMPLEADO " & _
                          " AND PP.CODCIERRE = @CODCIERRE AND PP.SUMARESTA = 0)) <=0 " & _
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
            ' The cursor is STATIC, so its employee list is fixed when opened, and the deletes
            ' inside the loop do not change which rows it walks.
            cmd.CommandText = sqlInsertar
            cmd.CommandTimeout = 300000
            cmd.ExecuteNonQuery()

            ' Commit happens only after the first delete, the procedure call and the pruning all
            ' succeed.
            myTrans.Commit()
            Return "El Proceso de Generación ha terminado"
        Catch ex As Exception
            MsgBox(ex.ToString)
            Try
                myTrans.Rollback("ProcesarCierre")
            Catch ex2 As Exception
                ' Both branches return the same message, so a failed rollback does not change what
                ' the caller sees.
                If myTrans.Connection IsNot Nothing Then
                    Return "Ha ocurrido un error! El proceso de Generación ha sido cancelado."
                End If
            End Try
            Return "Ha ocurrido un error! El proceso de Generación ha sido cancelado."
        Finally
            cmd.Parameters.Clear()
            ' Hides the container that holds the progress bar, not only the bar itself.
            barra.Parent.Visible = False
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>
    ''' Returns the first non-Nothing MacAddress among the adapters the query yields, or an empty
    ''' string if there is none.
    ''' </summary>
    Private Shared Function GetMacAddress() As String
        Dim consulta As String = "SELECT * FROM Win32_NetworkAdapterConfiguration where IPEnabled = true"
        For Each mo As ManagementObject In New ManagementObjectSearcher(consulta).Get()
            Dim strMacAddress As String = CStr(mo("MacAddress"))
            If strMacAddress IsNot Nothing Then Return strMacAddress
        Next
        Return ""
    End Function

End Class
