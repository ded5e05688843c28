' Maintains rows of the CATEGORIASALARIO table. Insertar, Modificar and Eliminar each run their
' statement in a named ReadCommitted transaction and write an auditoria record through the same
' command, so the data change and its audit row commit or roll back together. Two read methods
' fill reused DataTables: one with the category keys of a company, the other with the number,
' description and amount for one key. Every method shares the instance's connection, command,
' transaction and sql fields, so calls on one instance must not overlap. Each method passes sqlc
' to ser.Abrir before use and to ser.Cerrar in its Finally block.
Imports system.Data.SqlClient


Public Class CategoriaSalario

    Dim funcion As New Funcion.Funcion
    Dim auditoria As New VelneLin.Auditoria
    Dim ser As New BD.ABD

    ''' <summary>
    ''' cmd keeps the Connection and Transaction set by the last caller, and the two read methods
    ''' reuse it as it stands.
    ''' </summary>
    Dim sqlc As New SqlConnection()
    Dim cmd As New SqlCommand()
    Dim myTrans As SqlTransaction
    Dim sql As String


    ''' <summary>
    ''' Rows are cleared at the start of each read, so a table returned earlier is emptied by the
    ''' next call of the same method. Columns created by the first Fill remain.
    ''' </summary>
    Dim dtCodigo As New DataTable("CODIGO")
    Dim dtDescripcion As New DataTable("DESCRIPCION")
    Dim dr As SqlDataReader
    Dim da As SqlDataAdapter
    Dim canDecimales As Integer

    Public Function Insertar(ByVal codigo As String, ByVal codUsuario As Long, ByVal codEmpresa As Long, ByVal descripcion As String, ByVal SALARIO As Long) As Boolean

        ser.Abrir(sqlc)

        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarCategoriaSalarial")

        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        Try

            sql = ""
            ' The new key is the table-wide MAX plus one. For example, keys 1, 2 and 7 give 8, and
            ' an empty table gives 1. UPDLOCK with HOLDLOCK keeps that range locked until commit,
            ' so two concurrent inserts cannot read the same maximum.
            sql = "DECLARE @CODIGO AS NUMERIC(18) " & _
                    "SET @CODIGO = (SELECT ISNULL(MAX(CODCATEGORIASALARIO), 0) + 1 FROM CATEGORIASALARIO WITH (UPDLOCK, HOLDLOCK)) " & _
                    "INSERT INTO CATEGORIASALARIO(CODCATEGORIASALARIO,CODUSUARIO,CODEMPRESA,NUMCATEGORIA,DESCATEGORIA,IMPORTE,FECGRA) " & _
                    "VALUES(@CODIGO, " & codUsuario & ", " & codEmpresa & ", @NUMCATEGORIA, @DESCATEGORIA," & SALARIO & " , GETDATE())"

            cmd.CommandText = sql
            cmd.Parameters.Clear()
            ' A null codigo or descripcion is stored as an empty string, since a parameter added
            ' with Nothing would carry no value.
            cmd.Parameters.AddWithValue("@NUMCATEGORIA", If(codigo, ""))
            cmd.Parameters.AddWithValue("@DESCATEGORIA", If(descripcion, ""))
            cmd.ExecuteNonQuery()
            ' Parameters are cleared so the command handed to auditoria carries none of the
            ' insert's values.
            cmd.Parameters.Clear()

            ' The three numeric flags differ by method: 1,0,0 here, 0,1,0 in Modificar and 0,0,1
            ' in Eliminar. Passing cmd keeps the audit write inside myTrans.
            auditoria.InsertarTabla("CategoriaSalario", codigo, descripcion, 1, 0, 0, codUsuario, codEmpresa, cmd)
            myTrans.Commit()
            Insertar = True

        Catch e As Exception
            Try
                myTrans.Rollback("InsertarCategoriaSalarial")
            Catch ex As Exception
                ' Both branches end with a False result. The Finally block still runs on the early
                ' Return.
                If myTrans.Connection IsNot Nothing Then

                    Return False

                End If
            End Try
            Insertar = False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function


    ''' <summary>
    ''' codigo selects the row. numCodigo and codEmpresa reach only the audit record, and
    ''' NUMCATEGORIA and CODEMPRESA are left unchanged.
    ''' </summary>
    Public Function Modificar(ByVal codigo As Long, ByVal numCodigo As String, ByVal descripcion As String, _
                              ByVal SALARIO As Long, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean

        ser.Abrir(sqlc)

        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarCategoriaSalarial")

        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        Try

            sql = ""
            sql = "UPDATE CATEGORIASALARIO SET DESCATEGORIA= @DESCATEGORIA, CODUSUARIO = " & codUsuario & _
                  ", importe = " & SALARIO & ",FECGRA = GETDATE() WHERE CODCATEGORIASALARIO = " & codigo & ""
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@DESCATEGORIA", If(descripcion, ""))
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()

            auditoria.InsertarTabla("CategoriaSalario", numCodigo, descripcion, 0, 1, 0, codUsuario, codEmpresa, cmd)
            myTrans.Commit()
            Modificar = True

        Catch e As Exception
            Try
                myTrans.Rollback("ModificarCategoriaSalarial")
            Catch ex As Exception
                If myTrans.Connection IsNot Nothing Then

                    Return False

                End If
            End Try
            ' Only Modificar shows the exception text in a message box before returning False.
            MsgBox(e.ToString)
            Modificar = False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

    Public Function Eliminar(ByVal codigo As Long, ByVal numCodigo As String, ByVal descripcion As String, _
                             ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean

        ser.Abrir(sqlc)

        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarCategoriaSalarial")

        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        Try

            sql = ""
            ' The delete uses the key alone. The audit row records the numCodigo and descripcion
            ' passed by the caller, not values read from the deleted row.
            sql = "DELETE FROM CATEGORIASALARIO WHERE CODCATEGORIASALARIO = " & codigo & " "
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()

            auditoria.InsertarTabla("CategoriaSalario", numCodigo, descripcion, 0, 0, 1, codUsuario, codEmpresa, cmd)
            myTrans.Commit()
            Eliminar = True

        Catch e As Exception
            Try
                myTrans.Rollback("EliminarCategoriaSalarial")
            Catch ex As Exception
                If myTrans.Connection IsNot Nothing Then

                    Return False

                End If
            End Try
            Eliminar = False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>
    ''' codigo filters on CODEMPRESA, so the result lists every category key of that company.
    ''' </summary>
    Public Function DsRecorrerCodigo(ByVal codigo As Long) As DataTable

        dtCodigo.Rows.Clear()

        ser.Abrir(sqlc)

        sql = ""

        sql = "SELECT CODCATEGORIASALARIO FROM CATEGORIASALARIO WHERE CODEMPRESA = " & codigo & ""

        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql

            da = New SqlDataAdapter(cmd)
            ' Errors are caught and dropped, so a failed query returns the cleared table with no
            ' rows.
            da.Fill(dtCodigo)


        Catch ex As Exception
        Finally
            ser.Cerrar(sqlc)
        End Try

        Return dtCodigo
    End Function


    ''' <summary>
    ''' codigo matches CODCATEGORIASALARIO. NUMCATEGORIA and DESCATEGORIA come back right-trimmed,
    ''' and a null description comes back as an empty string.
    ''' </summary>
    Public Function DsRecorrerDescripcion(ByVal codigo As Long) As DataTable
        dtDescripcion.Rows.Clear()

        ser.Abrir(sqlc)

        sql = ""
        sql = "SELECT RTRIM(NUMCATEGORIA) AS NUMCATEGORIA, RTRIM(ISNULL(DESCATEGORIA,''))AS DESCATEGORIA,IMPORTE " & _
              "FROM CATEGORIASALARIO " & _
              "WHERE CODCATEGORIASALARIO= " & codigo & ""


        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql

            da = New SqlDataAdapter(cmd)
            da.Fill(dtDescripcion)


        Catch ex As Exception
            ' Unlike DsRecorrerCodigo, this method passes errors to the caller after Finally has
            ' run.
            Throw
        Finally
            ser.Cerrar(sqlc)
        End Try

        Return dtDescripcion
    End Function


End Class
