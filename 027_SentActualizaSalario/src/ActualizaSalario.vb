' Runs a salary-update stored procedure and edits, deletes and reads rows of the CARGO table, each
' through one connection and command kept as instance fields. Each write method opens the
' connection through the ABD helper, starts a named ReadCommitted transaction and runs its
' statement. It then writes an audit row through Auditoria on the same command, so the audit joins
' the transaction, and commits. On any failure it rolls back, and its Finally block closes the
' connection. Because the connection, command and transaction are shared fields, calls on one
' instance must not overlap.
Imports Funcion
Imports VelneLin
Imports BD
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Public Class ActualizaSalario

#Region "Propiedades"

    Dim funcion As New Funcion.Funcion()
    Dim auditoria As New VelneLin.Auditoria()
    Dim ser As New BD.ABD
    ''' <summary>
    ''' Reused across calls: each read method clears and refills its table, so a table returned
    ''' earlier changes on the next call.
    ''' </summary>
    Dim dtCodigo As New DataTable("CODIGO")
    Dim dtDescripcion As New DataTable("DESCRIPCION")
    ''' <summary>
    ''' Shared by every method, and each call resets its Connection and CommandText before use.
    ''' </summary>
    Dim cmd As New SqlCommand
    Dim sqlc As New SqlConnection
    Dim myTrans As SqlTransaction
    Dim sql As String
    Dim dr As SqlDataReader
    Dim da As SqlDataAdapter

#End Region

#Region "Sentencias SQL"

    ''' <summary>
    ''' Returns a confirmation text on success and an empty string on any failure, so callers judge
    ''' the outcome by whether the result is empty.
    ''' </summary>
    Public Function Insertar(ByVal mensaje As String, _
                             ByVal codviejo As Long, _
                             ByVal tiposalarioanterior As String, _
                             ByVal fechaH As String, _
                             ByVal codnuevo As Long, _
                             ByVal fechaD As String, _
                             ByVal codusu As Long, _
                             ByVal codEmpresa As Long, _
                             ByVal import As String) As String

        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarCargo")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        Try
            sql = ""
            ' The Long codes are joined into the EXEC text, while the string arguments go through
            ' parameters. The procedure's return code is stored in @RV but never read back.
            sql = " DECLARE @RV INT " & _
                  " EXEC @RV = [DBO].[P_SALARIONUEVOVIGENTE] " & _
                  "   @mensaje, " & _
                  " " & codviejo & " , " & _
                  " @tiposalarioanterior , " & _
                  " @fechaH , " & _
                  " " & codnuevo & ", " & _
                  " @fechaD, " & _
                  " " & codusu & ", " & _
                  " " & codEmpresa & ", " & _
                  " @import "
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            ' Nothing becomes an empty string, because a parameter added with a null value is sent
            ' as not supplied and the call would fail.
            cmd.Parameters.AddWithValue("@mensaje", If(mensaje, ""))
            cmd.Parameters.AddWithValue("@tiposalarioanterior", If(tiposalarioanterior, ""))
            cmd.Parameters.AddWithValue("@fechaH", If(fechaH, ""))
            cmd.Parameters.AddWithValue("@fechaD", If(fechaD, ""))
            cmd.Parameters.AddWithValue("@import", If(import, ""))
            ' CommandTimeout is in seconds, so the client waits a very long time for the procedure
            ' before giving up.
            cmd.CommandTimeout = 6000000
            cmd.ExecuteNonQuery()
            ' Clears the parameters so the audit call receives the shared command with none left
            ' over.
            cmd.Parameters.Clear()

            ' No space follows the labels: with codviejo 12 the text starts "codigo anterior12
            ' fecha hasta".
            Dim valor As String = "codigo anterior" + CStr(codviejo) + " fecha hasta " + CStr(fechaH) + " "
            Dim valor2 As String = "codigo nuevo" + CStr(codnuevo) + " fecha nuevo vigente " + CStr(fechaD) + " importe nuevo " + CStr(import)
            ' Passing cmd keeps the audit insert inside myTrans. The three flags are 1,0,0 here,
            ' 0,1,0 in Modificar and 0,0,1 in Eliminar.
            auditoria.InsertarTabla("Actualiza Salario", valor, valor2, 1, 0, 0, codusu, codEmpresa, cmd, "", 0)

            myTrans.Commit()

            Return "Se han actualizado los registros...."
        Catch ex As Exception
            Try
                ' Rolls back to the name given at BeginTransaction. Whether or not the rollback
                ' itself throws, the result is an empty string.
                myTrans.Rollback("InsertarCargo")
            Catch ex2 As Exception
                If myTrans.Connection IsNot Nothing Then
                    Return ""
                End If
            End Try
            Return ""
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>
    ''' Updates the description of one CARGO row and audits it, returning True on commit and False
    ''' on any failure.
    ''' </summary>
    Public Function Modificar(ByVal codigo As Long, _
                              ByVal numCodigo As String, _
                              ByVal descripcion As String, _
                              ByVal codUsuario As Long, _
                              ByVal codEmpresa As Long) As Boolean

        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarCargo")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        Try
            sql = ""
            ' FECGRA takes the server's clock, and the user and row codes are joined in as
            ' numbers.
            sql = "UPDATE CARGO SET DESCARGO = @DESCARGO, CODUSUARIO = " & codUsuario & ", FECGRA = GETDATE() WHERE CODCARGO = " & codigo & ""
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@DESCARGO", If(descripcion, ""))
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()

            auditoria.InsertarTabla("Cargo", numCodigo, descripcion, 0, _
                                    1, 0, codUsuario, codEmpresa, cmd, "", 0)

            myTrans.Commit()
            Return True
        Catch ex As Exception
            Try
                myTrans.Rollback("ModificarCargo")
            Catch ex2 As Exception
                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If
            End Try
            ' Reached when the rollback succeeded, or when it threw and the transaction had no
            ' connection left. In both cases the full error is shown before returning False.
            MsgBox(ex.ToString)
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>
    ''' Deletes one CARGO row by code and audits it in the same transaction, returning True on
    ''' commit.
    ''' </summary>
    Public Function Eliminar(ByVal codigo As Long, _
                             ByVal numCodigo As String, _
                             ByVal descripcion As String, _
                             ByVal codUsuario As Long, _
                             ByVal codEmpresa As Long) As Boolean

        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarCargo")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        Try
            sql = ""
            sql = "DELETE FROM CARGO WHERE CODCARGO = " & codigo & " "
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()

            auditoria.InsertarTabla("Cargo", numCodigo, descripcion, 0, _
                                    0, 1, codUsuario, codEmpresa, cmd, "", 0)

            myTrans.Commit()
            Return True
        Catch ex As Exception
            Try
                myTrans.Rollback("EliminarCargo")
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

    ''' <summary>
    ''' Errors are swallowed here, so a failed query returns an empty table rather than throwing.
    ''' </summary>
    Public Function DsRecorrerCodigo(ByVal codEmpresa As Long) As DataTable
        dtCodigo.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        sql = "SELECT CODCARGO FROM CARGO WHERE CODEMPRESA = " & codEmpresa & ""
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

    ''' <summary>
    ''' Unlike DsRecorrerCodigo, this method rethrows query errors to the caller once the Finally
    ''' block has closed the connection.
    ''' </summary>
    Public Function DsRecorrerDescripcion(ByVal codigo As Long) As DataTable
        dtDescripcion.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        ' Gives at most the rows matching one code, with their NUMCARGO and DESCARGO columns.
        sql = "SELECT NUMCARGO, DESCARGO FROM CARGO WHERE CODCARGO = " & codigo & ""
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

#End Region

End Class
