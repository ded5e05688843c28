Imports System.Data.SqlClient
Imports VelneLin
''' <summary>
''' The minimum wages (table SALARIOSMINIMOS): an amount in a currency, in force from one date to
''' another (dd/MM/yyyy, read under the server's DATEFORMAT dmy). Each write runs one named
''' transaction with its audit entry; calls on one instance must not overlap.
''' </summary>
Public Class SalariosMinimos

    Dim auditoria As New Auditoria
    Dim ser As New BD.ABD

    Private sqlc As SqlConnection
    Dim cmd As SqlCommand
    Dim myTrans As SqlTransaction
    Dim sql As String

    Dim dtCodigo As New DataTable("CODIGO")
    Dim dtDescripcion As New DataTable("DESCRIPCION")
    Dim da As SqlDataAdapter

    Public Sub New()
        cmd = New SqlCommand
        sqlc = New SqlConnection
    End Sub

    Public Function Insertar(ByVal fechaDesde As String, ByVal fechaHasta As String, ByVal codMoneda As Long, ByVal importe As Decimal, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        ' The new key is the highest CODSALARIO of the whole table plus 1.
        sql = "DECLARE @CODIGO AS NUMERIC(18) " & _
        "SET @CODIGO = (SELECT ISNULL(MAX(CODSALARIO), 0) + 1 FROM SALARIOSMINIMOS) " & _
        "INSERT INTO SALARIOSMINIMOS(CODSALARIO, FECHADESDE, FECHAHASTA, CODMONEDA, IMPORTE, CODEMPRESA) " & _
        "VALUES(@CODIGO, @FECHADESDE, @FECHAHASTA, @CODMONEDA, @IMPORTE, @CODEMPRESA)"
        Return Ejecutar("InsertarSalarioMinimo", fechaDesde & " - " & fechaHasta, CStr(importe), 1, 0, 0, codUsuario, codEmpresa, _
            New SqlParameter("@FECHADESDE", If(fechaDesde, "")), New SqlParameter("@FECHAHASTA", If(fechaHasta, "")), _
            New SqlParameter("@CODMONEDA", codMoneda), New SqlParameter("@IMPORTE", importe), New SqlParameter("@CODEMPRESA", codEmpresa))
    End Function

    Public Function Modificar(ByVal codigo As Long, ByVal fechaDesde As String, ByVal fechaHasta As String, ByVal codMoneda As Long, ByVal importe As Decimal, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        sql = "UPDATE SALARIOSMINIMOS SET FECHADESDE = @FECHADESDE, FECHAHASTA = @FECHAHASTA, CODMONEDA = @CODMONEDA, IMPORTE = @IMPORTE " & _
        "WHERE CODSALARIO = @CODSALARIO"
        Return Ejecutar("ModificarSalarioMinimo", fechaDesde & " - " & fechaHasta, CStr(importe), 0, 1, 0, codUsuario, codEmpresa, _
            New SqlParameter("@FECHADESDE", If(fechaDesde, "")), New SqlParameter("@FECHAHASTA", If(fechaHasta, "")), _
            New SqlParameter("@CODMONEDA", codMoneda), New SqlParameter("@IMPORTE", importe), New SqlParameter("@CODSALARIO", codigo))
    End Function

    Public Function Eliminar(ByVal codigo As Long, ByVal fechaDesde As String, ByVal fechaHasta As String, ByVal codMoneda As Long, ByVal importe As Decimal, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        sql = "DELETE FROM SALARIOSMINIMOS WHERE CODSALARIO = @CODSALARIO"
        Return Ejecutar("EliminarSalarioMinimo", fechaDesde & " - " & fechaHasta, CStr(importe), 0, 0, 1, codUsuario, codEmpresa, New SqlParameter("@CODSALARIO", codigo))
    End Function

    ''' <summary>The keys of the company's minimum wages, in the order of their start date.</summary>
    Public Function DsRecorrerCodigo(ByVal codEmpresa As Long) As DataTable
        dtCodigo.Rows.Clear()
        Return Leer(dtCodigo, "SELECT CODSALARIO FROM SALARIOSMINIMOS WHERE CODEMPRESA = @CODEMPRESA ORDER BY FECHADESDE", _
            New SqlParameter("@CODEMPRESA", codEmpresa))
    End Function

    ''' <summary>One minimum wage: its dates as dd/MM/yyyy, its currency and its amount.</summary>
    Public Function DsRecorrerDescripcion(ByVal codigo As Long) As DataTable
        dtDescripcion.Rows.Clear()
        Return Leer(dtDescripcion, "SELECT CONVERT(VARCHAR(10), S.FECHADESDE, 103) AS FECHADESDE, CONVERT(VARCHAR(10), S.FECHAHASTA, 103) AS FECHAHASTA, " & _
            "S.CODMONEDA, RTRIM(M.NUMMONEDA) AS NUMMONEDA, RTRIM(M.DESMONEDA) AS DESMONEDA, S.IMPORTE " & _
            "FROM SALARIOSMINIMOS S LEFT JOIN MONEDA M ON S.CODMONEDA = M.CODMONEDA WHERE S.CODSALARIO = @CODSALARIO", _
            New SqlParameter("@CODSALARIO", codigo))
    End Function

    ''' <summary>
    ''' Runs sql with its parameters and the audit entry in one transaction of that name; on any
    ''' error the whole transaction is undone and False comes back.
    ''' </summary>
    Private Function Ejecutar(ByVal transaccion As String, ByVal codigo As String, ByVal descripcion As String, _
    ByVal insertar As Byte, ByVal modificar As Byte, ByVal eliminar As Byte, ByVal codUsuario As Long, ByVal codEmpresa As Long, _
    ByVal ParamArray parametros() As SqlParameter) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, transaccion)
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            cmd.Parameters.Clear()
            cmd.Parameters.AddRange(parametros)
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()
            auditoria.InsertarTabla("Salarios Minimos", codigo, descripcion, insertar, modificar, eliminar, codUsuario, codEmpresa, cmd)
            myTrans.Commit()
            Return True
        Catch ex As System.Exception
            Try
                myTrans.Rollback(transaccion)
            Catch ex_1 As Exception
            End Try
            Return False
        Finally
            cmd.Parameters.Clear()
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>Fills the table given (the same instance on every call) and returns it; on error it comes back empty.</summary>
    Private Function Leer(ByVal dt As DataTable, ByVal consulta As String, ByVal ParamArray parametros() As SqlParameter) As DataTable
        ser.Abrir(sqlc)
        Try
            cmd.Connection = sqlc
            cmd.Transaction = Nothing
            cmd.CommandText = consulta
            cmd.Parameters.Clear()
            cmd.Parameters.AddRange(parametros)
            da = New SqlDataAdapter(cmd)
            da.Fill(dt)
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            cmd.Parameters.Clear()
            ser.Cerrar(sqlc)
        End Try
        Return dt
    End Function

End Class
