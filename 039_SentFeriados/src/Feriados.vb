Imports System.Data.SqlClient
Imports VelneLin
''' <summary>
''' The company's holidays (table FERIADOS): a date and its reason. Each write opens the
''' connection, runs one named transaction with its audit entry and closes it again. One
''' connection, command and set of result tables serve every method, so calls on one instance must
''' not overlap.
''' </summary>
Public Class Feriados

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

    ''' <summary>A new holiday; fecha is dd/MM/yyyy, read under the server's DATEFORMAT dmy.</summary>
    Public Function Insertar(ByVal fecha As String, ByVal motivo As String, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        ' The new key is the highest CODFERIADO of the whole table plus 1.
        sql = "DECLARE @CODIGO AS NUMERIC(18) " & _
        "SET @CODIGO = (SELECT ISNULL(MAX(CODFERIADO), 0) + 1 FROM FERIADOS) " & _
        "INSERT INTO FERIADOS(CODFERIADO, FECHA, DESFERIADO, CODUSUARIO, CODEMPRESA, FECGRA) " & _
        "VALUES(@CODIGO, @FECHA, @DESFERIADO, @CODUSUARIO, @CODEMPRESA, GETDATE())"
        Return Ejecutar("InsertarFeriado", fecha, motivo, 1, 0, 0, codUsuario, codEmpresa, _
            New SqlParameter("@FECHA", If(fecha, "")), New SqlParameter("@DESFERIADO", If(motivo, "")), _
            New SqlParameter("@CODUSUARIO", codUsuario), New SqlParameter("@CODEMPRESA", codEmpresa))
    End Function

    Public Function Modificar(ByVal fecha As String, ByVal motivo As String, ByVal codigo As Long, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        sql = "UPDATE FERIADOS SET FECHA = @FECHA, DESFERIADO = @DESFERIADO, CODUSUARIO = @CODUSUARIO, FECGRA = GETDATE() " & _
        "WHERE CODFERIADO = @CODFERIADO"
        Return Ejecutar("ModificarFeriado", fecha, motivo, 0, 1, 0, codUsuario, codEmpresa, _
            New SqlParameter("@FECHA", If(fecha, "")), New SqlParameter("@DESFERIADO", If(motivo, "")), _
            New SqlParameter("@CODUSUARIO", codUsuario), New SqlParameter("@CODFERIADO", codigo))
    End Function

    Public Function Eliminar(ByVal codigo As Long, ByVal fecha As String, ByVal motivo As String, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        sql = "DELETE FROM FERIADOS WHERE CODFERIADO = @CODFERIADO"
        Return Ejecutar("EliminarFeriado", fecha, motivo, 0, 0, 1, codUsuario, codEmpresa, New SqlParameter("@CODFERIADO", codigo))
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
            auditoria.InsertarTabla("Feriados", codigo, descripcion, insertar, modificar, eliminar, codUsuario, codEmpresa, cmd)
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

    ''' <summary>The keys of the company's holidays, in the order of their date.</summary>
    Public Function DsRecorrerCodigo(ByVal codEmpresa As Long) As DataTable
        dtCodigo.Rows.Clear()
        Return Leer(dtCodigo, "SELECT CODFERIADO AS CODIGO FROM FERIADOS WHERE CODEMPRESA = @CODEMPRESA ORDER BY FECHA", _
            New SqlParameter("@CODEMPRESA", codEmpresa))
    End Function

    ''' <summary>One holiday: its date as dd/MM/yyyy and its reason.</summary>
    Public Function DsRecorrerDescripcion(ByVal codigo As Long) As DataTable
        dtDescripcion.Rows.Clear()
        Return Leer(dtDescripcion, "SELECT CONVERT(VARCHAR(10), FECHA, 103) AS FECHA, RTRIM(ISNULL(DESFERIADO,'')) AS MOTIVO FROM FERIADOS WHERE CODFERIADO = @CODFERIADO", _
            New SqlParameter("@CODFERIADO", codigo))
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
