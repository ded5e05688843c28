Imports System.Data.SqlClient
''' <summary>
''' The payment forms recorded for a payroll settlement (LIQUIDACIONFORMAPAGO): which employee was
''' paid under a payment code, for which period and on which day. Each read opens the connection,
''' fills a new table and closes it again.
''' </summary>
Public Class LiquidacionFormaPago

    Dim ser As New BD.ABD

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

End Class
