' Handles create, update and delete of TIPOANALISIS rows plus two lookups, sharing one connection,
' command, transaction and two reusable DataTables held in fields, so calls on one instance must
' not overlap. Each write method opens the connection, begins a named ReadCommitted transaction,
' runs its SQL, then passes the same command (still carrying that transaction) to
' Auditoria.InsertarTabla before committing. On any exception the named transaction is rolled back
' and False is returned. The Finally block hands the connection to Cerrar in every write and
' lookup.
Imports Funcion
Imports System.Data.SqlClient
Imports VelneLin
Imports BD

Public Class tipoanalisis

    Dim funcion As New Funcion.Funcion
    Dim auditoria As New VelneLin.Auditoria
    Dim ser As New BD.ABD
    Dim sqlc As New SqlConnection
    Dim cmd As New SqlCommand
    Dim myTrans As SqlTransaction
    Dim sql As String
    Dim dtCodigo As New DataTable("CODIGO")
    Dim dtDescripcion As New DataTable("DESCRIPCION")
    Dim dr As SqlDataReader
    Dim da As SqlDataAdapter

    ''' <summary>
    ''' Returns True only after the row and its audit call both commit; numTIPOANALISIS and
    ''' description fall back to empty strings when Nothing.
    ''' </summary>
    Public Function Insertar_Analisis(ByVal codigo As String, ByVal descripcion As String, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarTIPOANALISIS")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            sql = ""
            ' The new key is MAX+1 read under UPDLOCK and HOLDLOCK, which keep the range locked
            ' until commit so concurrent inserts serialize; an empty table gives ISNULL(NULL,0)+1
            ' = 1, a maximum of 7 gives 8.
            sql = "DECLARE @CODIGO AS NUMERIC(18) " & _
                    "SET @CODIGO = (SELECT ISNULL(MAX(CODTIPOANALISIS), 0) + 1 FROM TIPOANALISIS WITH (UPDLOCK, HOLDLOCK)) " & _
                    "INSERT INTO TIPOANALISIS(CODTIPOANALISIS, CODUSUARIO, CODEMPRESA, " & _
                    "NUMTIPOANALISIS, DESCRIPCION, FECGRA) " & _
                    "VALUES(@CODIGO, " & codUsuario & "," & codEmpresa & ", @NUMTIPOANALISIS, @DESCRIPCION, GETDATE())"
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@NUMTIPOANALISIS", If(codigo, ""))
            cmd.Parameters.AddWithValue("@DESCRIPCION", If(descripcion, ""))
            cmd.ExecuteNonQuery()
            ' Parameters are cleared before the command is reused by the audit call.
            cmd.Parameters.Clear()
            ' The three flag arguments are 1,0,0 here, 0,1,0 in Modificar_TipoAnalisis and 0,0,1
            ' in Eliminar.
            auditoria.InsertarTabla("TipoAnalisis", codigo, descripcion, 1, 0, 0, codUsuario, codEmpresa, cmd, "", 0)
            myTrans.Commit()
            Return True
        Catch ex As Exception
            MsgBox(ex.ToString)
            Try
                myTrans.Rollback("InsertarTIPOANALISIS")
            Catch ex2 As Exception
                ' If rollback itself fails while the transaction still has a connection, False is
                ' returned without the second message.
                If Not myTrans.Connection Is Nothing Then
                    Return False
                Else
                End If
            End Try
            MsgBox(ex.ToString)
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>
    ''' Only DESCRIPCION, CODUSUARIO and FECGRA change; numcodigo and codEmpresa reach only the
    ''' audit call.
    ''' </summary>
    Public Function Modificar_TipoAnalisis(ByVal codigo As Long, ByVal numcodigo As String, ByVal descripcion As String, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        ' Opening and beginning the transaction are guarded separately, so a failure there closes
        ' the connection and returns False before any SQL runs.
        Try
            ser.Abrir(sqlc)
            myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarTipoAnalisis")
            cmd.Connection = sqlc
            cmd.Transaction = myTrans
        Catch ex As Exception
            MsgBox(ex.ToString)
            ser.Cerrar(sqlc)
            Return False
        End Try
        Try
            sql = ""
            sql = "UPDATE TIPOANALISIS SET DESCRIPCION = @DESCRIPCION, CODUSUARIO = " & codUsuario & ", FECGRA = GETDATE() " & _
                  "WHERE CODTIPOANALISIS = " & codigo & ""
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@DESCRIPCION", If(descripcion, ""))
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()
            auditoria.InsertarTabla("TIPOANALISIS", numcodigo, descripcion, 0, 1, 0, codUsuario, codEmpresa, cmd, "", 0)
            myTrans.Commit()
            Return True
        Catch ex As Exception
            Try
                myTrans.Rollback("ModificarTipoAnalisis")
            Catch ex2 As Exception
                If Not myTrans.Connection Is Nothing Then
                    Return False
                Else
                End If
            End Try
            MsgBox(ex.ToString)
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>
    ''' Failures return False without any message box.
    ''' </summary>
    Public Function Eliminar(ByVal codigo As Long, ByVal numCodigo As String, ByVal descripcion As String, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarTIPOANALISIS")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            sql = ""
            sql = "DELETE FROM TIPOANALISIS WHERE CODTIPOANALISIS = " & codigo & " "
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            auditoria.InsertarTabla("TIPOANALISIS", numCodigo, descripcion, 0, 0, 1, codUsuario, codEmpresa, cmd, "", 0)
            myTrans.Commit()
            Return True
        Catch ex As Exception
            Try
                myTrans.Rollback("EliminarTIPOANALISIS")
            Catch ex2 As Exception
                If Not myTrans.Connection Is Nothing Then
                    Return False
                Else
                End If
            End Try
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>
    ''' The argument is matched against CODEMPRESA; the same DataTable instance is returned each
    ''' call, so rows from an earlier result are cleared by the next call.
    ''' </summary>
    Public Function DsRecorrerCodigo(ByVal codigo As Long) As DataTable
        dtCodigo.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        sql = "SELECT CODTIPOANALISIS FROM TIPOANALISIS " & _
              "WHERE CODEMPRESA = " & codigo & ""
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(dtCodigo)
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtCodigo
    End Function

    ''' <summary>
    ''' Errors are swallowed, leaving the returned table empty or partly filled.
    ''' </summary>
    Public Function DsRecorrerDescripcion(ByVal codigo As Long) As DataTable
        dtDescripcion.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        sql = "SELECT NUMTIPOANALISIS, DESCRIPCION FROM TIPOANALISIS " & _
              "WHERE CODTIPOANALISIS = " & codigo & ""
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(dtDescripcion)
        Catch ex As Exception
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtDescripcion
    End Function

End Class
