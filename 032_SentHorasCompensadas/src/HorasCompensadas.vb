' Keeps the HORASCOMPENSADAS rows of compensated hours for each employee. It inserts, updates and
' deletes rows, each inside its own named SQL Server transaction, and reads employee lists and one
' employee's compensated hours into DataTables. Each write also records an audit entry through
' auditoria.InsertarTabla using the same command, so the audit row and the data change commit or
' roll back together. All methods share one connection, one command and one transaction field, and
' each call opens the connection at its start and closes it in Finally. One call must therefore
' end before another begins on the same instance.
Imports BD.ABD
Imports Funcion.Funcion
Imports System.Data.SqlClient
Imports VelneLin.Auditoria

Public Class HorasCompensadas

    Private funcion As New Funcion.Funcion
    Private auditoria As New VelneLin.Auditoria

    '*** variable de la base de dato ***
    Private ser As New BD.ABD
    ''' <summary>
    ''' One connection reused by every method. It goes to ser.Abrir at the start of a call and to
    ''' ser.Cerrar in each Finally.
    ''' </summary>
    Private sqlc As New SqlConnection
    ''' <summary>
    ''' Shared command. Each method resets its Connection and CommandText, and the write methods
    ''' also attach myTrans before running anything.
    ''' </summary>
    Private cmd As New SqlCommand

#Region "Variables para Transacciones"
    ''' <summary>
    ''' Holds the transaction of the write in progress. Each Insertar, Modificar or Eliminar call
    ''' overwrites it.
    ''' </summary>
    Private myTrans As SqlTransaction
#End Region

    '*** variable para consulta sql ***
    Private sql As String

    '*** variable para info devuelta de la base de dato ****
    Private dtCodigo As New DataTable("CODIGO")
    Private dtDescripcion As New DataTable("DESCRIPCION")
    ''' <summary>
    ''' DsRecorrerDiasCompensados returns this same instance on every call, so a later call clears
    ''' rows that a caller may still hold.
    ''' </summary>
    Private dtHorario As New DataTable("DIASCOMPENSADOS")
    Private dr As SqlDataReader
    Private da As SqlDataAdapter
    '------------------ Agreagar un nuevo dia compensado  ---------------
    Public Function Insertar(ByVal codigo As Long, ByVal fechadesde As String, ByVal coddepartamento As Long, ByVal CODDIVISION As Long, ByVal CODSUCURSAL As String, ByVal codUsuario As Long, ByVal codEmpresa As Long, ByVal cantidadhora As String) As Boolean
        ser.Abrir(sqlc)
        ' BeginTransaction needs an open connection, so ser.Abrir must run first. The name given
        ' here is the one passed to Rollback below.
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarDiaHoraCompensado")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        Try
            sql = ""
            ' The new key is MAX(CODHORACOMPENSADA)+1, so a maximum of 41 gives 42 and an empty
            ' table gives 1. UPDLOCK with HOLDLOCK keeps the locks until commit, so two inserts
            ' running at once cannot read the same maximum.
            sql = "DECLARE @CODIGO AS NUMERIC(18) " & _
                  "SET @CODIGO = (SELECT ISNULL(MAX(CODHORACOMPENSADA), 0) + 1 FROM HORASCOMPENSADAS WITH (UPDLOCK, HOLDLOCK)) " & _
                  "INSERT INTO HORASCOMPENSADAS(CODHORACOMPENSADA, CODEMPLEADO, FECHA,CANTIDADHORA, CODDEPARTAMENTO, CODDIVISION,CODSUCURSAL,CODUSUARIO,CODEMPRESA, FECGRA) " & _
                  "VALUES(@CODIGO, " & codigo & ", " & _
                  "@FECHA, " & _
                  "@CANTIDADHORA,  " & coddepartamento & "," & CODDIVISION & ", @CODSUCURSAL, " & codUsuario & "  , " & codEmpresa & ", GETDATE()) "

            cmd.CommandText = sql
            cmd.Parameters.Clear()
            ' A Nothing date is sent as an empty string, because a Nothing value would leave
            ' @FECHA without a value when the command runs.
            cmd.Parameters.AddWithValue("@FECHA", If(fechadesde, ""))
            cmd.Parameters.AddWithValue("@CANTIDADHORA", cantidadhora)
            cmd.Parameters.AddWithValue("@CODSUCURSAL", CODSUCURSAL)
            cmd.ExecuteNonQuery()
            ' Parameters are cleared before the audit call reuses cmd inside the same transaction.
            cmd.Parameters.Clear()
            '-----------
            auditoria.InsertarTabla("HORASCOMPENSADAS", "EMPLEADO " & funcion.Descripcion_Tabla("DOCUMENTOIDENTIDAD", "EMPLEADO", "CODEMPLEADO", codigo, codEmpresa) & " - HOras Compensadas -", _
                                    "Fecha = " & fechadesde & " fue el dia compensado del empleado codigo" & codigo & " de la division codigo = " & CODDIVISION & " departamento codigo = " & coddepartamento & " de la sucursal codigo " & CODSUCURSAL & " guardado por el usuario codigo " & codUsuario, _
                                    1, 0, 0, codUsuario, codEmpresa, cmd, "", 0)
            '------------
            myTrans.Commit()
            ' Returns only after the commit succeeds, and the Finally block still closes the
            ' connection.
            Return True
        Catch ex As Exception
            Try
                ' If Rollback itself throws, both paths still return False, so the caller learns
                ' only that the insert failed, not why.
                myTrans.Rollback("InsertarDiaHoraCompensado")
            Catch e2 As Exception
                If Not myTrans.Connection Is Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try

    End Function

    Public Function Modificar(ByVal codHoraCompensada As Long, ByVal fechadesde As String, ByVal coddepartamento As Long, ByVal CODDIVISION As Long, ByVal CODSUCURSAL As String, ByVal codUsuario As Long, ByVal codEmpresa As Long, ByVal cantidadhora As String) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarDiaHoraCompensado")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            sql = ""
            ' CODEMPRESA and CODEMPLEADO are left unchanged.
            sql = "UPDATE HORASCOMPENSADAS "

            sql = sql & " SET FECHA = @FECHA, CANTIDADHORA = @CANTIDADHORA, CODDEPARTAMENTO = " & coddepartamento & ", CODDIVISION = " & CODDIVISION & ", CODSUCURSAL = @CODSUCURSAL, CODUSUARIO = " & codUsuario & _
                     ", FECGRA = GETDATE() WHERE CODHORACOMPENSADA = " & codHoraCompensada & ""

            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@FECHA", If(fechadesde, ""))
            cmd.Parameters.AddWithValue("@CANTIDADHORA", cantidadhora)
            cmd.Parameters.AddWithValue("@CODSUCURSAL", CODSUCURSAL)
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()
            ' The caller passes only the row key, so the employee is read back inside the same
            ' transaction to build the audit description.
            cmd.CommandText = "SELECT CODEMPLEADO FROM HORASCOMPENSADAS WHERE CODHORACOMPENSADA = @CODHORACOMPENSADA"
            cmd.Parameters.AddWithValue("@CODHORACOMPENSADA", codHoraCompensada)
            ' If no row has this key, the update touched nothing and ExecuteScalar returns
            ' Nothing. CLng turns that into 0, so the audit text is built for employee 0.
            Dim codEmpleado As Long = CLng(cmd.ExecuteScalar())
            cmd.Parameters.Clear()

            '---------------------  auditoria ----------------------
            auditoria.InsertarTabla("HORASCOMPENSADAS", "EMPLEADO " & funcion.Descripcion_Tabla("DOCUMENTOIDENTIDAD", "EMPLEADO", "CODEMPLEADO", codEmpleado, codEmpresa) & " - HOras Compensadas -", _
                                    "Fecha = " & fechadesde & " fue el dia compensado del empleado codigo" & codHoraCompensada & " de la division codigo = " & CODDIVISION & " departamento codigo = " & coddepartamento & " de la sucursal codigo " & CODSUCURSAL & " guardado por el usuario codigo " & codUsuario, _
                                    0, 1, 0, codUsuario, codEmpresa, cmd, "", 0)
            '-------------------- fin de la auditoria ---------------------

            myTrans.Commit()
            Return True
        Catch ex As Exception
            Try
                myTrans.Rollback("ModificarDiaHoraCompensado")
            Catch e2 As Exception
                If Not myTrans.Connection Is Nothing Then
                    Return False
                End If
            End Try
            ' Unlike Insertar and Eliminar, a failure here is also shown to the user after the
            ' rollback attempt.
            MsgBox(ex.ToString)
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try

    End Function

    Public Function Eliminar(ByVal codigo As Long, ByVal codHoraCompensada As Long, ByVal coddepartamento As Long, ByVal CODDIVISION As Long, ByVal CODSUCURSAL As String, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        ser.Abrir(sqlc)

        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarDiaCompensa")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            ' A codHoraCompensada of 0 deletes every row of employee codigo. Any other value is taken as
            ' the CODHORACOMPENSADA of the single row to delete.
            If codHoraCompensada = 0 Then
                sql = ""
                sql = "DELETE FROM HORASCOMPENSADAS WHERE CODEMPLEADO = " & codigo & " "
                ' The audit entry is written before the DELETE runs. Both go through cmd under
                ' myTrans, so a failing DELETE rolls the audit entry back as well.
                auditoria.InsertarTabla("Horas Compensadas", "EMPLEADO " & funcion.Descripcion_Tabla("DOCUMENTOIDENTIDAD", "EMPLEADO", "CODEMPLEADO", codigo, codEmpresa) & " - Dias Compensados", "", _
                        0, 0, 1, codUsuario, codEmpresa, cmd, "", 0)
            Else
                sql = ""
                sql = "DELETE FROM HORASCOMPENSADAS WHERE CODHORACOMPENSADA = " & codHoraCompensada & " "
                auditoria.InsertarTabla("HORASCOMPENSADAS", "EMPLEADO " & funcion.Descripcion_Tabla("DOCUMENTOIDENTIDAD", "EMPLEADO", "CODEMPLEADO", codigo, codEmpresa) & " - Horas Compensadas -", _
                                        "Fecha = " & codHoraCompensada & " fue el dia compensado del empleado codigo" & codigo & " de la division codigo = " & CODDIVISION & " departamento codigo = " & coddepartamento & " de la sucursal codigo " & CODSUCURSAL & " guardado por el usuario codigo " & codUsuario, _
                                        0, 0, 1, codUsuario, codEmpresa, cmd, "", 0)
            End If

            ' CommandText is set only after the audit call, which shares cmd, so the DELETE chosen
            ' above is what runs here.
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            myTrans.Commit()
            Return True
        Catch ex As Exception
            Try
                myTrans.Rollback("EliminarDiaCompensa")
            Catch e2 As Exception
                If Not myTrans.Connection Is Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try

    End Function

    ''' <summary>
    ''' codigo is compared with CODEMPRESA, so this lists the employees of one company. It returns
    ''' the same dtCodigo instance each time, after clearing its rows.
    ''' </summary>
    Public Function DsRecorrerCodigo(ByVal codigo As Long) As DataTable
        dtCodigo.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        ' Converting NUMEMPLEADO to a number sorts 9 before 10 rather than after 1. A value that
        ' cannot convert makes the whole query fail. LTRIM drops the leading space left when
        ' APELLIDO is empty.
        sql = "SELECT CODEMPLEADO, NUMEMPLEADO, LTRIM(APELLIDO +' '+ NOMBRE) AS EMPLEADO FROM EMPLEADO WHERE CODEMPRESA = " & codigo & " ORDER BY CONVERT(NUMERIC,NUMEMPLEADO) "
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            ' A failure here is swallowed without any message, and the caller gets the cleared
            ' table with whatever rows were loaded.
            da.Fill(dtCodigo)
        Catch ex As Exception

        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtCodigo
    End Function

    ''' <summary>
    ''' codigo is an employee code here. Style 103 formats FECHA as dd/mm/yyyy, and a NULL date
    ''' becomes an empty string. The INNER JOIN drops rows whose employee has no EMPLEADO row.
    ''' </summary>
    Public Function DsRecorrerDiasCompensados(ByVal codigo As Long) As DataTable
        dtHorario.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        sql = "SELECT CODHORACOMPENSADA AS CODIGO, ISNULL(CONVERT(VARCHAR,H.FECHA,103),'') AS FECHADESDE, H.CANTIDADHORA AS CANTIDAD " & _
              " FROM HORASCOMPENSADAS H " & _
              " INNER JOIN EMPLEADO E ON E.CODEMPLEADO = H.CODEMPLEADO " & _
              " WHERE H.CODEMPLEADO = " & codigo & ""
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(dtHorario)


        Catch ex As Exception
            ' The error is shown to the user, and the method still returns dtHorario with whatever
            ' rows were loaded.
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtHorario
    End Function

End Class
