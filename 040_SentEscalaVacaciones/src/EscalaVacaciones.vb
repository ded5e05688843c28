Imports System.Data.SqlClient
Imports VelneLin
''' <summary>
''' The vacation scale (table ESCALAVACACIONES): from how many years to how many years of service
''' an employee gets how many days of leave. Each write runs one named transaction with its audit
''' entry; calls on one instance must not overlap.
''' </summary>
Public Class EscalaVacaciones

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

    Public Function Insertar(ByVal desde As Long, ByVal hasta As Long, ByVal dias As Long, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        ' The new key is the highest CODVACACION of the whole table plus 1.
        sql = "DECLARE @CODIGO AS NUMERIC(18) " & _
        "SET @CODIGO = (SELECT ISNULL(MAX(CODVACACION), 0) + 1 FROM ESCALAVACACIONES) " & _
        "INSERT INTO ESCALAVACACIONES(CODVACACION, DESDE, HASTA, CANTIDADDIAS, CODUSUARIO, CODEMPRESA, FECGRA) " & _
        "VALUES(@CODIGO, @DESDE, @HASTA, @CANTIDADDIAS, @CODUSUARIO, @CODEMPRESA, GETDATE())"
        Return Ejecutar("InsertarEscala", desde & " a " & hasta, dias & " Dias", 1, 0, 0, codUsuario, codEmpresa, _
            New SqlParameter("@DESDE", desde), New SqlParameter("@HASTA", hasta), New SqlParameter("@CANTIDADDIAS", dias), _
            New SqlParameter("@CODUSUARIO", codUsuario), New SqlParameter("@CODEMPRESA", codEmpresa))
    End Function

    Public Function Modificar(ByVal codigo As Long, ByVal desde As Long, ByVal hasta As Long, ByVal dias As Long, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        sql = "UPDATE ESCALAVACACIONES SET DESDE = @DESDE, HASTA = @HASTA, CANTIDADDIAS = @CANTIDADDIAS, CODUSUARIO = @CODUSUARIO, FECGRA = GETDATE() " & _
        "WHERE CODVACACION = @CODVACACION"
        Return Ejecutar("ModificarEscala", desde & " a " & hasta, dias & " Dias", 0, 1, 0, codUsuario, codEmpresa, _
            New SqlParameter("@DESDE", desde), New SqlParameter("@HASTA", hasta), New SqlParameter("@CANTIDADDIAS", dias), _
            New SqlParameter("@CODUSUARIO", codUsuario), New SqlParameter("@CODVACACION", codigo))
    End Function

    Public Function Eliminar(ByVal codigo As Long, ByVal desde As Long, ByVal hasta As Long, ByVal dias As Long, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        sql = "DELETE FROM ESCALAVACACIONES WHERE CODVACACION = @CODVACACION"
        Return Ejecutar("EliminarEscala", desde & " a " & hasta, dias & " Dias", 0, 0, 1, codUsuario, codEmpresa, New SqlParameter("@CODVACACION", codigo))
    End Function

    ''' <summary>The keys of the company's scale rows, in the order of their years.</summary>
    Public Function DsRecorrerCodigo(ByVal codEmpresa As Long) As DataTable
        dtCodigo.Rows.Clear()
        Return Leer(dtCodigo, "SELECT CODVACACION FROM ESCALAVACACIONES WHERE CODEMPRESA = @CODEMPRESA ORDER BY DESDE", _
            New SqlParameter("@CODEMPRESA", codEmpresa))
    End Function

    Public Function DsRecorrerDescripcion(ByVal codigo As Long) As DataTable
        dtDescripcion.Rows.Clear()
        Return Leer(dtDescripcion, "SELECT ISNULL(DESDE,0) AS DESDE, ISNULL(HASTA,0) AS HASTA, ISNULL(CANTIDADDIAS,0) AS CANTIDADDIAS FROM ESCALAVACACIONES WHERE CODVACACION = @CODVACACION", _
            New SqlParameter("@CODVACACION", codigo))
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
            auditoria.InsertarTabla("Escala de Vacaciones", codigo, descripcion, insertar, modificar, eliminar, codUsuario, codEmpresa, cmd)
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
