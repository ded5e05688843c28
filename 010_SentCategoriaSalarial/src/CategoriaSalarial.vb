' Keeps the salary category table (CATEGORIASALARIAL) in step with an audit trail and reads its
' rows back for the caller. Each write method opens the shared connection, starts a named
' transaction, runs its SQL on the shared command, then hands that same command to the audit
' object so the audit row joins the same transaction. Commit happens only after both succeed, and
' the connection is closed in every case. The two read methods fill DataTables that live in fields
' and are reused on every call, so calls on one instance must not overlap.
Imports System.Data.SqlClient
Imports Funcion
Imports BD
Imports VelneLin

Public Class CategoriaSalarial

    Dim objFuncion As New Funcion.Funcion
    Dim objAuditoria As New VelneLin.Auditoria()
    Dim ser As New BD.ABD()
    Dim sqlc As SqlConnection
    Dim cmd As SqlCommand
    ''' <summary>
    ''' Holds the transaction of the write in progress, replaced by each write call; cmd and sqlc
    ''' are likewise shared by all methods.
    ''' </summary>
    Dim myTrans As SqlTransaction
    Dim sql As String
    ''' <summary>
    ''' These tables are returned to the caller and then cleared and refilled by the next call, so a
    ''' caller keeping one sees it change.
    ''' </summary>
    Dim dtCodigo As New DataTable("CODIGO")
    Dim dtDescripcion As New DataTable("DESCRIPCION")
    Dim dr As SqlDataReader
    Dim da As SqlDataAdapter
    Dim canDecimales As Integer

    Public Sub New()
        cmd = New SqlCommand
        sqlc = New SqlConnection
    End Sub

    '/////////////////////////////////////////////////////////////////////////////////////////////////
    '//////////////////////////// INSERTAR CATEGORIA SALARIAL //////////////////////////////////////
    '///////////////////////////////////////////////////////////////////////////////////////////////

    Public Function Insertar(ByVal codigo As String, ByVal codUsuario As Long, ByVal codEmpresa As Long, _
                            ByVal descripcion As String, ByVal SALARIO As Long) As Boolean
        ser.Abrir(sqlc)
        ' BeginTransaction needs an open connection, so ser.Abrir must run first; the name given
        ' here is the one Rollback uses below.
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadUncommitted, "InsertarCategoriaSalarial")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        Try
            sql = ""
            ' The new key is the current maximum plus one, e.g. max 7 gives 8 and an empty table
            ' gives ISNULL(0)+1 = 1. UPDLOCK with HOLDLOCK keeps the range locked until commit, so
            ' two concurrent inserts cannot read the same maximum.
            sql = "DECLARE @CODIGO AS NUMERIC(18) " & _
                  "SET @CODIGO = (SELECT ISNULL(MAX(CODCATEGORIASA), 0) + 1 FROM CATEGORIASALARIAL WITH (UPDLOCK, HOLDLOCK)) " & _
                  "INSERT INTO CATEGORIASALARIAL(CODCATEGORIASA,CODUSUARIO,CODEMPRESA,NUMCATEGORIA,DESCATEGORIA,SALARIOMINIMO,FECGRA) " & _
                  "VALUES(@CODIGO, " & codUsuario & ", " & codEmpresa & ", @NUMCATEGORIA, @DESCATEGORIA," & SALARIO & " , GETDATE())"

            cmd.CommandText = sql
            cmd.Parameters.Clear()
            ' If() turns a Nothing argument into an empty string.
            cmd.Parameters.AddWithValue("@NUMCATEGORIA", If(codigo, ""))
            cmd.Parameters.AddWithValue("@DESCATEGORIA", If(descripcion, ""))
            cmd.ExecuteNonQuery()
            ' Parameters are cleared before the audit call, so it gets the command without this
            ' statement's values.
            cmd.Parameters.Clear()

            ' The flags 1,0,0 mark an insert; Modificar passes 0,1,0 and Eliminar 0,0,1. Since cmd
            ' carries myTrans, a failure here rolls back the inserted row too.
            objAuditoria.InsertarTabla("CategoriaSalarial", codigo, descripcion, 1, 0, 0, codUsuario, codEmpresa, cmd)

            myTrans.Commit()
            Return True

        Catch ex As Exception

            Try
                ' Whether rollback works or throws, the method ends up returning False.
                myTrans.Rollback("InsertarCategoriaSalarial")
            Catch ex2 As Exception

                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If

            End Try

            Return False

        Finally
            ' Finally runs after the Return statements, so the connection is closed on success and
            ' on failure.
            ser.Cerrar(sqlc)
        End Try

    End Function

    '/////////////////////////////////////////////////////////////////////////////////////////////////
    '//////////////////////////// MODIFICAR CATEGORIA SALARIAL /////////////////////////////////////
    '///////////////////////////////////////////////////////////////////////////////////////////////

    Public Function Modificar(ByVal codigo As Long, ByVal numCodigo As String, ByVal descripcion As String, ByVal SALARIO As Long, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadUncommitted, "ModificarCategoriaSalarial")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        Try
            sql = ""
            ' The row is found by the numeric key codigo; NUMCATEGORIA and CODEMPRESA are not
            ' changed, and numCodigo is used only for the audit row. A key that matches no row
            ' updates nothing and throws nothing, so the audit is still written and True returned.
            sql = "UPDATE CATEGORIASALARIAL SET DESCATEGORIA= @DESCATEGORIA, " & _
                  "CODUSUARIO = " & codUsuario & ", SALARIOMINIMO = " & SALARIO & _
                  ",FECGRA = GETDATE() WHERE CODCATEGORIASA = " & codigo & ""

            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@DESCATEGORIA", If(descripcion, ""))
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()

            objAuditoria.InsertarTabla("CategoriaSalarial", numCodigo, descripcion, 0, 1, 0, codUsuario, codEmpresa, cmd)
            myTrans.Commit()
            Return True
        Catch ex As Exception

            Try
                myTrans.Rollback("ModificarCategoriaSalarial")

            Catch ex2 As Exception

                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If

            End Try
            ' The error is shown only after rollback has been tried.
            MsgBox(ex.ToString)

            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try

    End Function

    '/////////////////////////////////////////////////////////////////////////////////////////////////
    '//////////////////////////// ELIMINAR CATEGORIA SALARIAL //////////////////////////////////////
    '///////////////////////////////////////////////////////////////////////////////////////////////

    Public Function Eliminar(ByVal codigo As Long, ByVal numCodigo As String,
                             ByVal descripcion As String, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadUncommitted, "EliminarCategoriaSalarial")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        Try
            sql = ""
            sql = "DELETE FROM CATEGORIASALARIAL WHERE CODCATEGORIASA = " & codigo & " "
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()

            ' The row is already deleted at this point, so the audit relies on numCodigo and
            ' descripcion from the caller.
            objAuditoria.InsertarTabla("CategoriaSalarial", numCodigo, descripcion, 0, 0, 1, codUsuario, codEmpresa, cmd)

            myTrans.Commit()
            Return True
        Catch ex As Exception

            Try
                myTrans.Rollback("EliminarCategoriaSalarial")
            Catch ex2 As Exception

                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If

            End Try

            Return False

        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

    '/////////////////////////////////////////////////////////////////////////////////////////////////
    '//////////////////////////// RECORREER TABLA CATEGORIA SALARIAL ///////////////////////////////
    '///////////////////////////////////////////////////////////////////////////////////////////////

    Public Function DsRecorrerCodigo(ByVal codEmpresa As Long) As DataTable

        ' Clearing rows keeps the columns from the last fill, and Fill adds rows under them. If
        ' the query fails, the exception is swallowed and the table comes back empty.
        dtCodigo.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        ' This lists every category key of one company.
        sql = "SELECT CODCATEGORIASA FROM CATEGORIASALARIAL WHERE CODEMPRESA = " & codEmpresa & ""
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(dtCodigo)
        Catch ex As Exception
        Finally
            ser.Cerrar(sqlc)
        End Try

        Return dtCodigo
    End Function

    Public Function DsRecorrerDescripcion(ByVal codigo As Long) As DataTable

        dtDescripcion.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        sql = "SELECT NUMCATEGORIA, DESCATEGORIA,SALARIOMINIMO FROM CATEGORIASALARIAL WHERE CODCATEGORIASA= " & codigo & ""
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(dtDescripcion)
        Catch ex As Exception
            ' Unlike DsRecorrerCodigo, a failure reaches the caller here; Finally still closes the
            ' connection first.
            Throw
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtDescripcion
    End Function

End Class
