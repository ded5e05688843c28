Imports System.Data.SqlClient
Imports VelneLin
''' <summary>
''' The notes of each employee's file (table LEGAJOEMPLEADO), dated when they are written. Each
''' write opens the connection, runs one transaction with its audit entry and closes it again.
''' One connection, command and set of result tables serve every method, so calls on one instance
''' must not overlap.
''' </summary>
Public Class Legajo

    Dim funcion As New Funcion.Funcion
    Dim auditoria As New Auditoria
    Dim ser As New BD.ABD

    Private sqlc As SqlConnection
    Dim cmd As SqlCommand
    Dim myTrans As SqlTransaction
    Dim sql As String

    Dim dtCodigo As New DataTable("CODIGO")
    Dim dtLegajo As New DataTable("LEGAJO")
    Dim da As SqlDataAdapter

    Public Sub New()
        cmd = New SqlCommand
        sqlc = New SqlConnection
    End Sub

    ''' <summary>Adds a note to employee codEmpleado's file, dated today. The new CODLEGAJO is MAX + 1.</summary>
    Public Function Insertar(ByVal codEmpleado As Long, ByVal observacion As String, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarLegajo")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            sql = "DECLARE @CODIGO AS NUMERIC(18) " & _
                  "SET @CODIGO = (SELECT ISNULL(MAX(CODLEGAJO), 0) + 1 FROM LEGAJOEMPLEADO) " & _
                  "INSERT INTO LEGAJOEMPLEADO(CODLEGAJO, CODEMPLEADO, OBSERVACION, FECHA, CODEMPRESA, CODUSUARIO, FECGRA) " & _
                  "VALUES(@CODIGO, @CODEMPLEADO, @OBSERVACION, CONVERT(DATETIME, CONVERT(VARCHAR(10), GETDATE(), 103), 103), @CODEMPRESA, @CODUSUARIO, GETDATE())"
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@CODEMPLEADO", codEmpleado)
            cmd.Parameters.AddWithValue("@OBSERVACION", If(observacion, ""))
            cmd.Parameters.AddWithValue("@CODEMPRESA", codEmpresa)
            cmd.Parameters.AddWithValue("@CODUSUARIO", codUsuario)
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            auditoria.InsertarTabla("Legajo", "EMPLEADO " & CStr(codEmpleado), Left(If(observacion, ""), 200), 1, 0, 0, codUsuario, codEmpresa, cmd)
            myTrans.Commit()
            Return True
        Catch ex As System.Exception
            Try
                myTrans.Rollback("InsertarLegajo")
            Catch ex_1 As Exception
            End Try
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>Rewrites the note codigo of employee codEmpleado; its date stays.</summary>
    Public Function Modificar(ByVal codEmpleado As Long, ByVal codigo As Long, ByVal observacion As String, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarLegajo")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            sql = "UPDATE LEGAJOEMPLEADO SET OBSERVACION = @OBSERVACION, CODUSUARIO = @CODUSUARIO, FECGRA = GETDATE() " & _
                  "WHERE CODLEGAJO = @CODLEGAJO AND CODEMPLEADO = @CODEMPLEADO"
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@OBSERVACION", If(observacion, ""))
            cmd.Parameters.AddWithValue("@CODUSUARIO", codUsuario)
            cmd.Parameters.AddWithValue("@CODLEGAJO", codigo)
            cmd.Parameters.AddWithValue("@CODEMPLEADO", codEmpleado)
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            auditoria.InsertarTabla("Legajo", "EMPLEADO " & CStr(codEmpleado), Left(If(observacion, ""), 200), 0, 1, 0, codUsuario, codEmpresa, cmd)
            myTrans.Commit()
            Return True
        Catch ex As System.Exception
            Try
                myTrans.Rollback("ModificarLegajo")
            Catch ex_1 As Exception
            End Try
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>Deletes the note codigo of employee codEmpleado, or all his notes when codigo is 0.</summary>
    Public Function Eliminar(ByVal codEmpleado As Long, ByVal codigo As Long, ByVal observacion As String, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarLegajo")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            sql = "DELETE FROM LEGAJOEMPLEADO WHERE CODEMPLEADO = @CODEMPLEADO AND (@CODLEGAJO = 0 OR CODLEGAJO = @CODLEGAJO)"
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@CODEMPLEADO", codEmpleado)
            cmd.Parameters.AddWithValue("@CODLEGAJO", codigo)
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            auditoria.InsertarTabla("Legajo", "EMPLEADO " & CStr(codEmpleado), Left(If(observacion, ""), 200), 0, 0, 1, codUsuario, codEmpresa, cmd)
            myTrans.Commit()
            Return True
        Catch ex As System.Exception
            Try
                myTrans.Rollback("EliminarLegajo")
            Catch ex_1 As Exception
            End Try
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>The company's employees in order of their number, for the screen to move through.</summary>
    Public Function DsRecorrerCodigo(ByVal codEmpresa As Long) As DataTable
        dtCodigo.Rows.Clear()
        ser.Abrir(sqlc)
        sql = "SELECT CODEMPLEADO, RTRIM(NUMEMPLEADO) AS NUMEMPLEADO, LTRIM(RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)) AS EMPLEADO " & _
              "FROM EMPLEADO WHERE CODEMPRESA = @CODEMPRESA ORDER BY CODEMPLEADO"
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@CODEMPRESA", codEmpresa)
            da = New SqlDataAdapter(cmd)
            da.Fill(dtCodigo)
        Catch ex As System.Exception
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtCodigo
    End Function

    ''' <summary>The notes of employee codEmpleado in the order they were written, dates as dd/MM/yyyy.</summary>
    Public Function DsRecorrerLegajo(ByVal codEmpleado As Long) As DataTable
        dtLegajo.Rows.Clear()
        ser.Abrir(sqlc)
        sql = "SELECT CODLEGAJO AS CODIGO, ISNULL(OBSERVACION, '') AS OBSERVACION, ISNULL(CONVERT(VARCHAR(10), FECHA, 103), '') AS FECHA " & _
              "FROM LEGAJOEMPLEADO WHERE CODEMPLEADO = @CODEMPLEADO ORDER BY CODLEGAJO"
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@CODEMPLEADO", codEmpleado)
            da = New SqlDataAdapter(cmd)
            da.Fill(dtLegajo)
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtLegajo
    End Function

End Class
