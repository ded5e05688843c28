Imports System.Data.SqlClient
Imports VelneLin
''' <summary>
''' The working days of each month (table DIASHABILESPORMES, one row per year and month of a
''' company). Each write runs one named transaction with its audit entry; calls on one instance
''' must not overlap.
''' </summary>
Public Class DiasHabiliesMes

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

    Public Function Insertar(ByVal anual As Long, ByVal mes As Long, ByVal dias As Long, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        sql = "INSERT INTO DIASHABILESPORMES(ANUAL, MES, CODDIAS, CODEMPRESA) VALUES(@ANUAL, @MES, @CODDIAS, @CODEMPRESA)"
        Return Ejecutar("InsertarDiasHabiles", mes & "/" & anual, dias & " Dias", 1, 0, 0, codUsuario, codEmpresa, _
            New SqlParameter("@ANUAL", anual), New SqlParameter("@MES", mes), New SqlParameter("@CODDIAS", dias), New SqlParameter("@CODEMPRESA", codEmpresa))
    End Function

    ''' <summary>The row is the company's one of that year and month.</summary>
    Public Function Modificar(ByVal anual As Long, ByVal mes As Long, ByVal dias As Long, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        sql = "UPDATE DIASHABILESPORMES SET CODDIAS = @CODDIAS WHERE ANUAL = @ANUAL AND MES = @MES AND CODEMPRESA = @CODEMPRESA"
        Return Ejecutar("ModificarDiasHabiles", mes & "/" & anual, dias & " Dias", 0, 1, 0, codUsuario, codEmpresa, _
            New SqlParameter("@ANUAL", anual), New SqlParameter("@MES", mes), New SqlParameter("@CODDIAS", dias), New SqlParameter("@CODEMPRESA", codEmpresa))
    End Function

    Public Function Eliminar(ByVal anual As Long, ByVal mes As Long, ByVal dias As Long, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        sql = "DELETE FROM DIASHABILESPORMES WHERE ANUAL = @ANUAL AND MES = @MES AND CODEMPRESA = @CODEMPRESA"
        Return Ejecutar("EliminarDiasHabiles", mes & "/" & anual, dias & " Dias", 0, 0, 1, codUsuario, codEmpresa, _
            New SqlParameter("@ANUAL", anual), New SqlParameter("@MES", mes), New SqlParameter("@CODEMPRESA", codEmpresa))
    End Function

    ''' <summary>The years and months that the company has rows for, in order.</summary>
    Public Function DsRecorrerCodigo(ByVal codEmpresa As Long) As DataTable
        dtCodigo.Rows.Clear()
        Return Leer(dtCodigo, "SELECT ANUAL, MES FROM DIASHABILESPORMES WHERE CODEMPRESA = @CODEMPRESA ORDER BY ANUAL, MES", _
            New SqlParameter("@CODEMPRESA", codEmpresa))
    End Function

    ''' <summary>The working days of one year and month.</summary>
    Public Function DsRecorrerDescripcion(ByVal anual As Long, ByVal mes As Long) As DataTable
        dtDescripcion.Rows.Clear()
        Return Leer(dtDescripcion, "SELECT ISNULL(CODDIAS,0) AS CODDIAS FROM DIASHABILESPORMES WHERE ANUAL = @ANUAL AND MES = @MES", _
            New SqlParameter("@ANUAL", anual), New SqlParameter("@MES", mes))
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
            auditoria.InsertarTabla("Dias Habiles", codigo, descripcion, insertar, modificar, eliminar, codUsuario, codEmpresa, cmd)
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
