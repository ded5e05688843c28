' Keeps employee days off in the DIASLIBRES table. It can insert, update and delete them, and it
' can read them back into DataTables for display. Each write method opens the shared connection
' through ser.Abrir and starts a named ReadCommitted transaction. It then runs its SQL and an
' audit entry through the same command, so both commit or roll back together, and closes the
' connection in Finally. Every method reuses the connection, command, transaction and SQL fields,
' so one instance must not run two methods at once.
Imports System.Data.SqlClient
Imports BD.ABD
Public Class DiasLibres

    Dim funcion As New Funcion.Funcion
    Dim auditoria As New VelneLin.Auditoria
    Dim ser As New BD.ABD

    Dim sqlc As SqlConnection
    Dim cmd As SqlCommand
    Dim myTrans As SqlTransaction
    Dim sql As String

    ''' <summary>
    ''' The read methods clear these tables and return the same objects, so a table a caller already
    ''' holds gets refilled by the next call.
    ''' </summary>
    Dim dtCodigo As New DataTable("CODIGO")
    Dim dtDescripcion As New DataTable("DESCRIPCION")
    Dim dtHorario As New DataTable("DIASLIBRES")

    Dim dr As SqlDataReader
    Dim da As SqlDataAdapter

    ''' <summary>
    ''' The command and connection are created once here and are only tied together inside each
    ''' method, after ser.Abrir has opened the connection.
    ''' </summary>
    Public Sub New()
        cmd = New SqlCommand
        sqlc = New SqlConnection
    End Sub


    Public Function Insertar(ByVal codigo As Long, _
                             ByVal fechadesde As String, _
                             ByVal coddepartamento As Long, _
                             ByVal CODDIVISION As Long, _
                             ByVal CODSUCURSAL As String, _
                             ByVal codUsuario As Long, _
                             ByVal codEmpresa As Long) As Boolean

        ser.Abrir(sqlc)

        ' The name given here must match the one passed to Rollback in the Catch block.
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarDiaLibre")

        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        Try
            sql = ""
            ' The new key is computed inside the same batch as MAX plus one. UPDLOCK and HOLDLOCK
            ' keep the range locked until commit, so two concurrent inserts cannot read the same
            ' maximum. A table whose highest key is 41 gets 42, and an empty table gets 0 + 1 = 1.
            sql = "DECLARE @CODIGO AS NUMERIC(18) SET @CODIGO = (SELECT ISNULL(MAX(CODDIASLIBRES), 0) + 1 FROM DIASLIBRES WITH (UPDLOCK, HOLDLOCK)) INSERT INTO DIASLIBRES" & _
                  "(CODDIASLIBRES, CODEMPLEADO, FECHADESDE, CODDEPARTAMENTO, CODDIVISION,CODSUCURSAL,CODUSUARIO,CODEMPRESA, FECGRA) VALUES" & _
                  "(@CODIGO, " & codigo & ", " & _
                    "@FECHADESDE, " & _
                    " " & coddepartamento & "," & CODDIVISION & ", @CODSUCURSAL, '" & codUsuario & "'  , " & codEmpresa & ", GETDATE()) "

            cmd.CommandText = sql
            cmd.Parameters.Clear()
            ' A Nothing date or branch becomes an empty string, so each parameter still carries a
            ' value.
            cmd.Parameters.AddWithValue("@FECHADESDE", If(fechadesde, ""))
            cmd.Parameters.AddWithValue("@CODSUCURSAL", If(CODSUCURSAL, ""))
            cmd.ExecuteNonQuery()
            ' The parameters are cleared again because the audit call below reuses this command.
            cmd.Parameters.Clear()

            ' The audit row goes through cmd and therefore through the open transaction, so it is
            ' undone along with the insert on any failure. The three numeric flags are 1,0,0 here,
            ' 0,1,0 in Modificar and 0,0,1 in Eliminar.
            auditoria.InsertarTabla("DIASLIBRES", "EMPLEADO " & funcion.Descripcion_Tabla("DOCUMENTOIDENTIDAD", "EMPLEADO", "CODEMPLEADO", codigo, codEmpresa) & " - Dias Libres -", "Fecha = " & fechadesde & " fue el dia libre del empleado codigo" & codigo & " de la division codigo = " & CODDIVISION & " departamento codigo = " & coddepartamento & " de la sucursal codigo " & CODSUCURSAL & " guardado por el usuario codigo " & codUsuario, 1, 0, 0, codUsuario, codEmpresa, cmd)
            myTrans.Commit()
            Return True
        Catch ex As Exception
            Try
                ' If the rollback itself throws, both paths still end in a False return.
                myTrans.Rollback("InsertarDiaLibre")
            Catch
                If Not myTrans.Connection Is Nothing Then Return False
            End Try
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

    Public Function Modificar(ByVal codDiaLibre As Long, _
                              ByVal fechadesde As String, _
                              ByVal coddepartamento As Long, _
                              ByVal CODDIVISION As Long, _
                              ByVal CODSUCURSAL As String, _
                              ByVal codUsuario As Long, _
                              ByVal codEmpresa As Long) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarDiaLibre")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        Try
            ' The row's employee is read first because the caller passes only the day-off key and
            ' the audit text needs the employee. If no row matches, ISNULL(MAX(...)) yields 0, and
            ' the update then changes nothing but still commits and audits.
            cmd.CommandText = "SELECT ISNULL(MAX(CODEMPLEADO), 0) FROM DIASLIBRES WHERE CODDIASLIBRES = @CODDIASLIBRES"
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@CODDIASLIBRES", codDiaLibre)
            Dim codEmpleado As Long = Convert.ToInt64(cmd.ExecuteScalar())
            sql = ""
            sql = "UPDATE DIASLIBRES "

            sql = sql & " SET FECHADESDE = @FECHADESDE,CODDEPARTAMENTO = " & coddepartamento & ", CODDIVISION = " & CODDIVISION & ", CODSUCURSAL = @CODSUCURSAL, CODUSUARIO = " & codUsuario & _
                        ", FECGRA = GETDATE() WHERE CODDIASLIBRES = " & codDiaLibre & ""
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@FECHADESDE", If(fechadesde, ""))
            cmd.Parameters.AddWithValue("@CODSUCURSAL", If(CODSUCURSAL, ""))
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()

            auditoria.InsertarTabla("DIASLIBRES", "EMPLEADO " & funcion.Descripcion_Tabla("DOCUMENTOIDENTIDAD", "EMPLEADO", "CODEMPLEADO", codEmpleado, codEmpresa) & " - Dias Libres -", "Fecha = " & fechadesde & " fue el dia libre del empleado codigo" & codEmpleado & " de la division codigo = " & CODDIVISION & " departamento codigo = " & coddepartamento & " de la sucursal codigo " & CODSUCURSAL & " guardado por el usuario codigo " & codUsuario, 0, 1, 0, codUsuario, codEmpresa, cmd)
            myTrans.Commit()
            Return True
        Catch ex As Exception
            Try
                myTrans.Rollback("ModificarDiaLibre")
            Catch
                If Not myTrans.Connection Is Nothing Then Return False
            End Try
            ' Unlike the other writers, this method shows the exception text before returning
            ' False.
            MsgBox(ex.ToString)
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

    Public Function Eliminar(ByVal codigo As Long, _
                             ByVal codDiaLibre As Long, _
                             ByVal coddepartamento As Long, _
                             ByVal CODDIVISION As Long, _
                             ByVal CODSUCURSAL As String, _
                             ByVal codUsuario As Long, _
                             ByVal codEmpresa As Long) As Boolean
        ser.Abrir(sqlc)

        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarDiasLibres")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            ' A zero codDiaLibre removes every day off of employee codigo. Any other value is taken
            ' as a single CODDIASLIBRES.
            If codDiaLibre = 0 Then
                sql = ""
                sql = "DELETE FROM DIASLIBRES WHERE CODEMPLEADO = " & codigo & " "
                ' The audit entry is written before the DELETE runs. Both share the transaction,
                ' so a failing delete also discards the audit entry.
                auditoria.InsertarTabla("Dias Libres", "EMPLEADO " & funcion.Descripcion_Tabla("DOCUMENTOIDENTIDAD", "EMPLEADO", "CODEMPLEADO", codigo, codEmpresa) & " - Todos los Dias Libres", "", 0, 0, 1, codUsuario, codEmpresa, cmd)
            Else
                sql = ""
                sql = "DELETE FROM DIASLIBRES WHERE CODDIASLIBRES = " & codDiaLibre & " "
                auditoria.InsertarTabla("Dias Libres", "EMPLEADO " & funcion.Descripcion_Tabla("DOCUMENTOIDENTIDAD", "EMPLEADO", "CODEMPLEADO", codigo, codEmpresa) & " - Dias Libres -", "Fecha = " & codDiaLibre & " fue el dia libre del empleado codigo" & codigo & " de la division codigo = " & CODDIVISION & " departamento codigo = " & coddepartamento & " de la sucursal codigo " & CODSUCURSAL & " guardado por el usuario codigo " & codUsuario, 0, 0, 1, codUsuario, codEmpresa, cmd)
            End If

            ' The same command runs the audit and then the DELETE. That is why the command text is
            ' only set here, after the branch has chosen the statement.
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            myTrans.Commit()
            Return True
        Catch ex As Exception
            Try
                myTrans.Rollback("EliminarDiasLibres")
            Catch
                If Not myTrans.Connection Is Nothing Then Return False
            End Try
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>
    ''' The argument is a company code. The method returns that company's employees ordered by
    ''' NUMEMPLEADO converted to a number, so "10" sorts after "9". LTRIM removes the leading space
    ''' when APELLIDO is empty. On any error the table is returned with whatever rows were filled,
    ''' possibly none.
    ''' </summary>
    Public Function DsRecorrerCodigo(ByVal codigo As Long) As DataTable
        dtCodigo.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        ' The CONVERT in ORDER BY requires every NUMEMPLEADO in the company to be numeric text;
        ' otherwise the query fails and the Catch leaves the table empty.
        sql = "SELECT CODEMPLEADO, NUMEMPLEADO, LTRIM(APELLIDO +' '+ NOMBRE) AS EMPLEADO FROM EMPLEADO WHERE CODEMPRESA = " & codigo & " ORDER BY CONVERT(NUMERIC,NUMEMPLEADO) "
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
    ''' The argument is an employee code. Each row's CODIGO column is the CODDIASLIBRES key that
    ''' Modificar and Eliminar expect.
    ''' </summary>
    Public Function DsRecorrerDiasLibres(ByVal codigo As Long) As DataTable
        dtHorario.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        ' Style 103 renders the date as day/month/year text, and a null date becomes an empty
        ' string. The inner join leaves out days off whose employee no longer exists in EMPLEADO.
        sql = "SELECT D.CODDIASLIBRES AS CODIGO, ISNULL(CONVERT(VARCHAR,D.FECHADESDE,103),'') AS FECHADESDE " + _
              "  FROM DIASLIBRES D " + _
              " INNER JOIN EMPLEADO E ON E.CODEMPLEADO = D.CODEMPLEADO " + _
              " WHERE D.CODEMPLEADO = " & codigo & ""

        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(dtHorario)
        Catch ex As Exception
            ' Errors are shown to the user, and the table is still returned with any rows filled
            ' before the failure.
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtHorario
    End Function
End Class
