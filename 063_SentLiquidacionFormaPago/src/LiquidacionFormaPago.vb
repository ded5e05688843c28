Imports System.Data.SqlClient
''' <summary>
''' The payment forms recorded for a payroll settlement (LIQUIDACIONFORMAPAGO): which employee was
''' paid under a payment code, for which period and on which day. Each read opens the connection,
''' fills a new table and closes it again.
''' </summary>
Public Class LiquidacionFormaPago

    Dim ser As New BD.ABD
    Dim auditoria As New VelneLin.Auditoria
    Dim myTrans As SqlTransaction

    Private sqlc As SqlConnection
    Dim cmd As SqlCommand
    Dim da As SqlDataAdapter
    Dim sql As String

    Public Sub New()
        cmd = New SqlCommand
        sqlc = New SqlConnection
    End Sub

    ''' <summary>
    ''' The rows of the payment code whose period lies within desde and hasta, in the order of the
    ''' employees.
    ''' </summary>
    Public Function DsRecorrerFormasPago1(ByVal codPago As Long, ByVal desde As Date, ByVal hasta As Date) As DataTable
        Dim dt As New DataTable("FORMAPAGO")
        sql = "SELECT CODPAGO, CODEMPLEADO, FECHADESDE, FECHAHASTA, FECHAPAGO, TIPOLIQUIDACION, CODEMPRESA " & _
        " FROM LIQUIDACIONFORMAPAGO WITH(NOLOCK) " & _
        " WHERE CODPAGO = @CODPAGO AND FECHADESDE >= @DESDE AND FECHAHASTA <= @HASTA " & _
        " ORDER BY CODEMPLEADO"
        Try
            ser.Abrir(sqlc)
            cmd.Connection = sqlc
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@CODPAGO", codPago)
            cmd.Parameters.AddWithValue("@DESDE", desde)
            cmd.Parameters.AddWithValue("@HASTA", hasta)
            da = New SqlDataAdapter(cmd)
            da.Fill(dt)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' The payment lines of the payment code, in their order, with the columns of the screens' payment
    ''' table (LiquidacionFormaPago, LiquidacionFinal): the type, currency and bank by code and number,
    ''' the rates and amount, the cash-box, concept and egress references and the payment date
    ''' (dd/mm/yyyy). An unknown code gives no rows.
    ''' </summary>
    Public Function DsRecorrerFormasPago(ByVal codPago As Long) As DataTable
        Dim dt As New DataTable("FORMAPAGO")
        sql = "SELECT D.LIN, ISNULL(D.CODTIPOPAGO, 0) AS CODTIPOPAGO, ISNULL(RTRIM(T.NUMTIPOPAGO), '') AS NUMTIPOPAGO, " & _
        " ISNULL(D.CODMONEDA, 0) AS CODMONEDA, ISNULL(RTRIM(M.NUMMONEDA), '') AS NUMMONEDA, " & _
        " ISNULL(D.COTIZACION1, 0) AS COTIZACION1, ISNULL(D.COTIZACION2, 0) AS COTIZACION2, ISNULL(D.IMPORTE, 0) AS IMPORTE, " & _
        " ISNULL(D.NUMCAJA, 0) AS NUMCAJA, ISNULL(RTRIM(D.NUMEROCAJA), '') AS NUMEROCAJA, ISNULL(D.CODCONCEPTO, 0) AS CODCONCEPTO, " & _
        " ISNULL(RTRIM(D.NUMCONCEPTO), '') AS NUMCONCEPTO, ISNULL(RTRIM(D.DESCONCEPTO), '') AS DESCONCEPTO, " & _
        " ISNULL(RTRIM(D.NUMEROEGRESO), '') AS NUMEROEGRESO, ISNULL(D.CODBANCO, 0) AS CODBANCO, ISNULL(RTRIM(B.NUMBANCO), '') AS NUMBANCO, " & _
        " ISNULL(RTRIM(B.DESBANCO), '') AS DESBANCO, ISNULL(RTRIM(D.CUENTABANCARIA), '') AS CUENTABANCARIA, ISNULL(D.CODDEBITO, 0) AS CODDEBITO, " & _
        " ISNULL(CONVERT(VARCHAR(10), D.FECHAPAGO, 103), '') AS FECHAPAGO " & _
        " FROM LIQUIDACIONFORMAPAGODETALLE D " & _
        " LEFT JOIN TIPOPAGO T ON T.CODTIPOPAGO = D.CODTIPOPAGO " & _
        " LEFT JOIN MONEDA M ON M.CODMONEDA = D.CODMONEDA " & _
        " LEFT JOIN BANCO B ON B.CODBANCO = D.CODBANCO " & _
        " WHERE D.CODPAGO = @CODPAGO ORDER BY D.LIN"
        Try
            ser.Abrir(sqlc)
            cmd.Connection = sqlc
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@CODPAGO", codPago)
            da = New SqlDataAdapter(cmd)
            da.Fill(dt)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Saves the payment of a settlement of type tipo (2 advance ... 7 final settlement) for the
    ''' period desde..hasta: the header (LIQUIDACIONFORMAPAGO, with the employee for a final
    ''' settlement) and one line per row of detFormaPago (the screen's payment table, amounts and
    ''' rates as it shows them). With the code of an earlier payment (codPago &gt; 0) that payment is
    ''' written again under its code. Gives the payment's code, or 0 when nothing was saved.
    ''' </summary>
    Public Function Insertar(ByVal desde As String, ByVal hasta As String, ByVal tipo As Integer, ByVal detFormaPago As DataTable, _
    ByVal codPago As Long, ByVal codUsuario As Long, ByVal codEmpresa As Long, ByVal codEmpleado As String, ByVal fechaPago As String) As Long
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarFormaPago")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            cmd.Parameters.Clear()
            If codPago > 0 Then
                cmd.CommandText = "DELETE FROM LIQUIDACIONFORMAPAGODETALLE WHERE CODPAGO = @CODPAGO " & _
                " DELETE FROM LIQUIDACIONFORMAPAGO WHERE CODPAGO = @CODPAGO "
                cmd.Parameters.AddWithValue("@CODPAGO", codPago)
                cmd.ExecuteNonQuery()
            Else
                cmd.CommandText = "SELECT ISNULL(MAX(CODPAGO), 0) + 1 FROM LIQUIDACIONFORMAPAGO"
                codPago = CLng(cmd.ExecuteScalar())
            End If
            cmd.Parameters.Clear()
            cmd.CommandText = "INSERT INTO LIQUIDACIONFORMAPAGO(CODPAGO, CODEMPLEADO, FECHADESDE, FECHAHASTA, FECHAPAGO, TIPOLIQUIDACION, CODEMPRESA) " & _
            " VALUES(@CODPAGO, @CODEMPLEADO, CAST(@DESDE AS DATETIME), CAST(@HASTA AS DATETIME), CAST(@FECHAPAGO AS DATETIME), @TIPO, @CODEMPRESA)"
            cmd.Parameters.AddWithValue("@CODPAGO", codPago)
            cmd.Parameters.AddWithValue("@CODEMPLEADO", CLng(Val(codEmpleado)))
            cmd.Parameters.AddWithValue("@DESDE", If(desde, ""))
            cmd.Parameters.AddWithValue("@HASTA", If(hasta, ""))
            cmd.Parameters.AddWithValue("@FECHAPAGO", If(fechaPago, ""))
            cmd.Parameters.AddWithValue("@TIPO", tipo)
            cmd.Parameters.AddWithValue("@CODEMPRESA", codEmpresa)
            cmd.ExecuteNonQuery()
            Dim lin As Integer = 0
            For Each fila As DataRow In detFormaPago.Rows
                If fila.RowState = DataRowState.Deleted Then Continue For
                lin += 1
                cmd.Parameters.Clear()
                cmd.CommandText = "INSERT INTO LIQUIDACIONFORMAPAGODETALLE(CODPAGO, LIN, CODTIPOPAGO, CODMONEDA, COTIZACION1, COTIZACION2, IMPORTE, " & _
                " NUMCAJA, NUMEROCAJA, CODCONCEPTO, NUMCONCEPTO, DESCONCEPTO, NUMEROEGRESO, CODBANCO, CUENTABANCARIA, CODDEBITO, FECHAPAGO, " & _
                " CODEMPRESA, CODUSUARIO, FECGRA) VALUES(@CODPAGO, @LIN, @CODTIPOPAGO, @CODMONEDA, @COTIZACION1, @COTIZACION2, @IMPORTE, " & _
                " @NUMCAJA, @NUMEROCAJA, @CODCONCEPTO, @NUMCONCEPTO, @DESCONCEPTO, @NUMEROEGRESO, @CODBANCO, @CUENTABANCARIA, @CODDEBITO, " & _
                " CAST(NULLIF(@FECHAPAGO, '') AS DATETIME), @CODEMPRESA, @CODUSUARIO, GETDATE())"
                cmd.Parameters.AddWithValue("@CODPAGO", codPago)
                cmd.Parameters.AddWithValue("@LIN", lin)
                cmd.Parameters.AddWithValue("@CODTIPOPAGO", Numero(fila("CODTIPOPAGO")))
                cmd.Parameters.AddWithValue("@CODMONEDA", Numero(fila("CODMONEDA")))
                cmd.Parameters.AddWithValue("@COTIZACION1", Numero(fila("COTIZACION1")))
                cmd.Parameters.AddWithValue("@COTIZACION2", Numero(fila("COTIZACION2")))
                cmd.Parameters.AddWithValue("@IMPORTE", Numero(fila("IMPORTE")))
                cmd.Parameters.AddWithValue("@NUMCAJA", Numero(fila("NUMCAJA")))
                cmd.Parameters.AddWithValue("@NUMEROCAJA", Texto(fila("NUMEROCAJA")))
                cmd.Parameters.AddWithValue("@CODCONCEPTO", Numero(fila("CODCONCEPTO")))
                cmd.Parameters.AddWithValue("@NUMCONCEPTO", Texto(fila("NUMCONCEPTO")))
                cmd.Parameters.AddWithValue("@DESCONCEPTO", Texto(fila("DESCONCEPTO")))
                cmd.Parameters.AddWithValue("@NUMEROEGRESO", Texto(fila("NUMEROEGRESO")))
                cmd.Parameters.AddWithValue("@CODBANCO", Numero(fila("CODBANCO")))
                cmd.Parameters.AddWithValue("@CUENTABANCARIA", Texto(fila("CUENTABANCARIA")))
                cmd.Parameters.AddWithValue("@CODDEBITO", Numero(fila("CODDEBITO")))
                cmd.Parameters.AddWithValue("@FECHAPAGO", If(detFormaPago.Columns.Contains("FECHAPAGO"), Texto(fila("FECHAPAGO")), If(fechaPago, "")))
                cmd.Parameters.AddWithValue("@CODEMPRESA", codEmpresa)
                cmd.Parameters.AddWithValue("@CODUSUARIO", codUsuario)
                cmd.ExecuteNonQuery()
            Next
            cmd.Parameters.Clear()
            auditoria.InsertarTabla("LiquidacionFormaPago", CStr(codPago), "Tipo " & tipo & " " & desde & " - " & hasta, 1, 0, 0, codUsuario, codEmpresa, cmd)
            myTrans.Commit()
            Return codPago
        Catch ex As Exception
            Try
                myTrans.Rollback("InsertarFormaPago")
            Catch ex_1 As Exception
                If myTrans.Connection IsNot Nothing Then
                    Return 0
                End If
            End Try
            MsgBox(ex.ToString)
            Return 0
        Finally
            cmd.Parameters.Clear()
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>An amount or code as the screens keep it ("1.500.000", "7.300,50", "12"); 0 if empty.</summary>
    Private Function Numero(ByVal valor As Object) As Decimal
        If valor Is Nothing OrElse IsDBNull(valor) Then Return 0
        Dim texto As String = CStr(valor).Trim
        If texto = "" OrElse Not IsNumeric(texto) Then Return 0
        Return CDec(texto)
    End Function

    Private Function Texto(ByVal valor As Object) As String
        If valor Is Nothing OrElse IsDBNull(valor) Then Return ""
        Return CStr(valor).Trim
    End Function

End Class
