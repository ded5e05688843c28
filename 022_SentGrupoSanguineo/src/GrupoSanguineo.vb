' Maintains the GRUPOSANGUINEO table: inserting, updating and deleting rows, and reading back the
' codes for a company or the number and description of one row. The three write methods follow one
' pattern: open the shared connection, start a named ReadCommitted transaction, run the statement
' and an audit entry through the same command, then commit, or roll back and return False. Every
' method reuses the class-level connection, command, SQL string and adapter, so calls on one
' instance must not overlap.
Imports Funcion 'Libreria
Imports VelneLin 'Libreria
Imports BD 'Libreria
Imports System.Data.SqlClient 'Libreria
Imports System.Data 'Libreria


Public Class GrupoSanguineo
    Dim funcion As New Funcion.Funcion
    Dim auditoria As New VelneLin.Auditoria
    Dim ser As New BD.ABD
    ''' <summary>
    ''' The same table instance is cleared and refilled on each call, so a reference kept by a
    ''' caller changes on the next query.
    ''' </summary>
    Dim dtCodigo As New DataTable("CODIGO")
    Dim dtDescripcion As New DataTable("DESCRIPCION")
    Dim cmd As New SqlCommand
    Dim sqlc As New SqlConnection
    Dim myTrans As SqlTransaction
    Dim sql As String
    Dim dr As SqlDataReader
    Dim da As SqlDataAdapter

    Public Function Insertar(ByVal codigo As String, ByVal descripcion As String,
                             ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean

        ' BeginTransaction needs an open connection, so the connection must be opened before the
        ' transaction starts.
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarCategoria")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        Try

            sql = ""
            ' The new key is MAX+1, with 1 for an empty table through ISNULL (rows 1, 2 and 5 give
            ' 6). UPDLOCK and HOLDLOCK keep the locks until commit, so two concurrent inserts
            ' cannot read the same maximum.
            sql = "DECLARE @CODIGO AS NUMERIC(18) " & _
                  "SET @CODIGO = (SELECT ISNULL(MAX(CODGRUPOSAN), 0) + 1 FROM GRUPOSANGUINEO WITH (UPDLOCK, HOLDLOCK)) " & _
                  "INSERT INTO GRUPOSANGUINEO(CODGRUPOSAN, NUMGRUPOSAN, DESGRUPOSAN, " & _
                  "CODUSUARIO, CODEMPRESA, FECGRA) VALUES(@CODIGO, @NUMGRUPOSAN, " & _
                  "@DESGRUPOSAN, " & codUsuario & ", " & codEmpresa & ", GETDATE())"
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@NUMGRUPOSAN", If(codigo, ""))
            cmd.Parameters.AddWithValue("@DESGRUPOSAN", If(descripcion, ""))
            cmd.ExecuteNonQuery()
            ' Parameters are cleared before the audit call because the audit reuses this command,
            ' and with it the open transaction.
            cmd.Parameters.Clear()

            ' The audit runs inside the transaction, so a failure here also undoes the insert.
            ' Across the three write methods, a single 1 moves position: first for Insertar,
            ' second for Modificar, third for Eliminar.
            auditoria.InsertarTabla("GrupoSanguineo", codigo, descripcion, 1, 0, 0, _
                                    codUsuario, codEmpresa, cmd, "", 0)
            myTrans.Commit()
            Return True

        Catch ex As Exception
            MsgBox(ex.ToString)
            Try
                ' Either branch of the nested catch ends in False, so the caller sees only the
                ' Boolean.
                myTrans.Rollback("InsertarCategoria")
            Catch ex1 As System.Exception
                If Not myTrans.Connection Is Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try

    End Function

    Public Function Modificar(ByVal codigo As Long, ByVal numCodigo As String,
                              ByVal descripcion As String, ByVal codUsuario As Long,
                              ByVal codEmpresa As Long) As Boolean

        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarCategoria")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        Try

            sql = ""
            ' Only the description, user and timestamp change. NUMGRUPOSAN and CODEMPRESA stay as
            ' stored, and numCodigo reaches only the audit.
            sql = "UPDATE GRUPOSANGUINEO " & _
                  "SET DESGRUPOSAN= @DESGRUPOSAN, " & _
                  "CODUSUARIO = " & codUsuario & ", FECGRA = GETDATE() WHERE CODGRUPOSAN = " & codigo & ""
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@DESGRUPOSAN", If(descripcion, ""))
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()

            auditoria.InsertarTabla("GrupoSanguineo", numCodigo, descripcion, 0, 1, 0, codUsuario, codEmpresa, cmd, "", 0)
            myTrans.Commit()
            Return True

        Catch ex As Exception
            Try
                myTrans.Rollback("ModificarCategoria")
            Catch ex1 As System.Exception
                If Not myTrans.Connection Is Nothing Then
                    Return False
                End If
            End Try
            MsgBox(ex.ToString)
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try

    End Function

    Public Function Eliminar(ByVal codigo As Long, ByVal numCodigo As String,
                             ByVal descripcion As String, ByVal codUsuario As Long,
                             ByVal codEmpresa As Long) As Boolean

        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarCategoria")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        Try

            sql = ""
            ' If no row matches the key, nothing is deleted, but the audit entry is still written
            ' and True is returned.
            sql = "DELETE FROM GRUPOSANGUINEO WHERE CODGRUPOSAN= " & codigo & " "
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()

            auditoria.InsertarTabla("GrupoSanguineo", numCodigo, descripcion, 0, 0, 1, codUsuario, codEmpresa, cmd, "", 0)
            myTrans.Commit()
            Return True

        Catch ex As Exception
            Try
                myTrans.Rollback("EliminarCategoria")
            Catch ex1 As System.Exception
                If Not myTrans.Connection Is Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try

    End Function

    Public Function DsRecorrerCodigo(ByVal codigo As Long) As DataTable

        dtCodigo.Rows.Clear()
        ser.Abrir(sqlc)

        sql = ""
        ' Despite its name, the argument is matched against CODEMPRESA, so all codes of one
        ' company are returned.
        sql = "SELECT CODGRUPOSAN FROM GRUPOSANGUINEO WHERE CODEMPRESA = " & codigo & ""

        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(dtCodigo)
        Catch ex As Exception
            ' Read errors are rethrown to the caller, and Finally still closes the connection.
            Throw

        Finally
            ser.Cerrar(sqlc)
        End Try

        Return dtCodigo

    End Function

    Public Function DsRecorrerDescripcion(ByVal codigo As Long) As DataTable

        dtDescripcion.Rows.Clear()
        ser.Abrir(sqlc)

        sql = ""
        ' When the key does not exist, the returned table has no rows.
        sql = "SELECT NUMGRUPOSAN, DESGRUPOSAN FROM GRUPOSANGUINEO WHERE CODGRUPOSAN = " & codigo & ""

        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(dtDescripcion)
        Catch ex As Exception
            Throw

        Finally
            ser.Cerrar(sqlc)
        End Try

        Return dtDescripcion

    End Function

End Class
