' Stores, changes and lists an employee's dated nomenclature rows in NOMENCLATURAPORDIA. Each
' write method opens the shared connection with ser.Abrir and starts a named transaction. It binds
' the shared command to that transaction, runs its SQL and then passes the same command to
' auditoria.InsertarTabla before committing. The read methods refill reused DataTables. Every
' method closes the connection with ser.Cerrar in Finally. All methods share the connection,
' command, transaction and sql fields, so calls on one instance must not overlap.
Imports System.Data.SqlClient
Imports BD
Imports Funcion
Imports VelneLin
Public Class NomenclaturaPorDia
    Dim objFuncion As New Funcion.Funcion
    Dim auditoria As New VelneLin.Auditoria
#Region "Declaraciones"
    Dim ser As New BD.ABD
    Dim sqlc As SqlConnection
    Dim cmd As SqlCommand
    ''' <summary>
    ''' Reassigned by each write method. Its Catch block rolls it back by the same name that was
    ''' passed to BeginTransaction.
    ''' </summary>
    Dim myTrans As SqlClient.SqlTransaction
    Dim sql As String
    Dim dtCodigo, dtDescripcion As DataTable
    Dim dtHorario As DataTable
    Dim dr As SqlDataReader
    Dim da As SqlDataAdapter
#End Region
    Public Sub New()
        dtCodigo = New DataTable("CODIGO")
        dtDescripcion = New DataTable("DESCRIPCION")
        dtHorario = New DataTable("NOMENCLATURAPORDIA")
        cmd = New SqlCommand
        sqlc = New SqlClient.SqlConnection
    End Sub

#Region "Metodos"
    ''' <summary>
    ''' Turns the text "NULL", in any letter case and with surrounding spaces, into DBNull so the
    ''' column is stored as SQL NULL. For example, " null " gives DBNull.Value. Every other value,
    ''' including an empty string, is returned unchanged.
    ''' </summary>
    Private Function ValorSucursal(ByVal codSucursal As String) As Object
        If codSucursal IsNot Nothing AndAlso codSucursal.Trim.ToUpper = "NULL" Then
            Return DBNull.Value
        End If
        Return codSucursal
    End Function

    Public Function Insertar(ByVal codigo As Long, ByVal fechadesde As String, ByVal coddepartamento As Long,
                              ByVal CODDIVISION As Long, ByVal CODSUCURSAL As String, ByVal codUsuario As Long, _
                         ByVal codEmpresa As Long, ByVal descripcion As String) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarNomenclaturaPorDia")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            sql = ""
            ' The new key is MAX(CODNOMENCLATURADIA)+1, read inside the transaction. UPDLOCK with
            ' HOLDLOCK keeps the read locked until commit, so two inserts running at once cannot
            ' both take the same maximum. On an empty table ISNULL yields 0, giving key 1; with a
            ' current maximum of 41 the new key is 42. Numeric arguments are concatenated into the
            ' SQL, while the three text values travel as parameters.
            sql = " DECLARE @CODIGO AS NUMERIC(18)   " & vbCrLf & _
                  " SET @CODIGO = (SELECT ISNULL(MAX(CODNOMENCLATURADIA), 0) + 1 FROM NOMENCLATURAPORDIA WITH (UPDLOCK, HOLDLOCK))  " & vbCrLf & _
                  " INSERT INTO NOMENCLATURAPORDIA(CODNOMENCLATURADIA, CODEMPLEADO, FECHADESDE, CODDEPARTAMENTO,  " & vbCrLf & _
                  " CODDIVISION,CODSUCURSAL,CODUSUARIO,CODEMPRESA, FECGRA,DESNOMENCLATURADIA) " & vbCrLf & _
                  "VALUES(@CODIGO, " & codigo & ", @FECHADESDE_NPD, " & vbCrLf & _
                  " " & coddepartamento & "," & CODDIVISION & ", @CODSUCURSAL_NPD, '" & codUsuario & "'  " & vbCrLf & _
                  ", " & codEmpresa & ", GETDATE(), @DESNOMENCLATURADIA_NPD ) " & vbCrLf
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            ' A Nothing date or description is sent as an empty string rather than as a null
            ' parameter.
            cmd.Parameters.AddWithValue("@FECHADESDE_NPD", If(fechadesde, ""))
            cmd.Parameters.AddWithValue("@CODSUCURSAL_NPD", ValorSucursal(CODSUCURSAL))
            cmd.Parameters.AddWithValue("@DESNOMENCLATURADIA_NPD", If(descripcion, ""))
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()
            ' The audit call runs before Commit with cmd still bound to the open transaction. If
            ' it throws, Catch rolls back the insert as well. Its three flag arguments are 1,0,0
            ' here, 0,1,0 in Modificar and 0,0,1 in Eliminar.
            auditoria.InsertarTabla("NOMENCLATURAPORDIA", "EMPLEADO " & objFuncion.Descripcion_Tabla("DOCUMENTOIDENTIDAD", "EMPLEADO", "CODEMPLEADO", CStr(codigo), codEmpresa) & " - Dias que se cargo una nomenclatura -", "Fecha = " & fechadesde & " fue el dia que se ingreso la nomencletura del empleado codigo" & codigo & " de la division codigo = " & CODDIVISION & " departamento codigo = " & coddepartamento & " de la sucursal codigo " & CODSUCURSAL & " guardado por el usuario codigo " & codUsuario, 1, 0, 0, codUsuario, codEmpresa, cmd, "", 0)
            myTrans.Commit()
            Insertar = True
        Catch ex As Exception
            ' If the rollback itself throws while the transaction still reports a connection, the
            ' method returns False at once. Otherwise it falls through and sets False. Finally
            ' closes the connection in both cases.
            Try
                myTrans.Rollback("InsertarNomenclaturaPorDia")
            Catch
                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If
            End Try
            Insertar = False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

    Public Function Modificar(ByVal codNomenclatura As Long, ByVal fechadesde As String, ByVal coddepartamento As Long,
                              ByVal CODDIVISION As Long, ByVal CODSUCURSAL As String, ByVal codUsuario As Long, _
                         ByVal codEmpresa As Long, ByVal descripcion As String) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarNomenclaturaPorDia")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        Try
            sql = ""
            ' Only the row with this CODNOMENCLATURADIA changes; the employee column is left as it
            ' is. FECGRA is reset to the server time on every update.
            sql = "UPDATE NOMENCLATURAPORDIA "
            sql &= " SET FECHADESDE = @FECHADESDE_NPD," & vbCrLf & _
                  "CODDEPARTAMENTO = " & coddepartamento & ", CODDIVISION = " & CODDIVISION & ", " & vbCrLf & _
                  "CODSUCURSAL = @CODSUCURSAL_NPD, " & vbCrLf & _
                  "CODUSUARIO = " & codUsuario & ", FECGRA = GETDATE(), " & vbCrLf & _
                  " DESNOMENCLATURADIA = @DESNOMENCLATURADIA_NPD " & vbCrLf & _
                  " WHERE CODNOMENCLATURADIA = " & codNomenclatura & vbCrLf
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@FECHADESDE_NPD", If(fechadesde, ""))
            cmd.Parameters.AddWithValue("@CODSUCURSAL_NPD", ValorSucursal(CODSUCURSAL))
            cmd.Parameters.AddWithValue("@DESNOMENCLATURADIA_NPD", If(descripcion, ""))
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()
            ' The caller passes only the nomenclature code, so the employee code is read back
            ' inside the same transaction to build the audit text. Convert.ToString turns a
            ' missing row (a null scalar) or DBNull into an empty string.
            cmd.CommandText = "SELECT CODEMPLEADO FROM NOMENCLATURAPORDIA WHERE CODNOMENCLATURADIA = @CODNOMENCLATURADIA_NPD"
            cmd.Parameters.AddWithValue("@CODNOMENCLATURADIA_NPD", codNomenclatura)
            Dim codEmpleado As String = Convert.ToString(cmd.ExecuteScalar())
            cmd.Parameters.Clear()
            auditoria.InsertarTabla("NOMENCLATURAPORDIA", "EMPLEADO " & objFuncion.Descripcion_Tabla("DOCUMENTOIDENTIDAD", "EMPLEADO", "CODEMPLEADO", codEmpleado, codEmpresa) & " - Dias que se cargo una nomenclatura -", "Fecha = " & fechadesde & " fue el dia que se ingreso la nomencletura del empleado codigo" & codNomenclatura & " de la division codigo = " & CODDIVISION & " departamento codigo = " & coddepartamento & " de la sucursal codigo " & CODSUCURSAL & " guardado por el usuario codigo " & codUsuario, 0, 1, 0, codUsuario, codEmpresa, cmd, "", 0)
            myTrans.Commit()
            Modificar = True
        Catch ex As Exception
            Try
                myTrans.Rollback("ModificarNomenclaturaPorDia")
            Catch
                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If
            End Try
            ' Unlike Insertar and Eliminar, this method shows the exception text in a message box
            ' before returning False.
            MsgBox(ex.ToString)
            Modificar = False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>
    ''' A codNomenclatura of zero deletes every row for employee codigo. Any other value deletes only
    ''' the row with that CODNOMENCLATURADIA.
    ''' </summary>
    Public Function Eliminar(ByVal codigo As Long, ByVal codNomenclatura As Long, ByVal coddepartamento As Long, _
                              ByVal CODDIVISION As Long, ByVal CODSUCURSAL As String, ByVal codUsuario As Long, _
                         ByVal codEmpresa As Long, ByVal descripcion As String) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarNomenclaturaPorDia")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            ' Zero selects the delete-all branch. The audit call in each branch is made before the
            ' DELETE executes, and both happen before Commit. A failure in either one reaches the
            ' Catch and the rollback.
            If codNomenclatura = 0 Then
                sql = ""
                sql = "DELETE FROM NOMENCLATURAPORDIA WHERE CODEMPLEADO = " & codigo & " "
                auditoria.InsertarTabla("Dias con ingreso de Nomenclatura", "EMPLEADO " & objFuncion.Descripcion_Tabla("DOCUMENTOIDENTIDAD", "EMPLEADO", "CODEMPLEADO", CStr(codigo), codEmpresa) & " - Todos los Dias con ingreso de Nomenclatura", "", 0, 0, 1, codUsuario, codEmpresa, cmd, "", 0)
            Else
                sql = ""
                sql = "DELETE FROM NOMENCLATURAPORDIA WHERE CODNOMENCLATURADIA = " & codNomenclatura & " "
                auditoria.InsertarTabla("NOMENCLATURAPORDIA", "EMPLEADO " & objFuncion.Descripcion_Tabla("DOCUMENTOIDENTIDAD", "EMPLEADO", "CODEMPLEADO", CStr(codigo), codEmpresa) & " - Dias que se cargo una nomenclatura -", "Fecha = " & codNomenclatura & " fue el dia que se ingreso la nomencletura del empleado codigo" & codigo & " de la division codigo = " & CODDIVISION & " departamento codigo = " & coddepartamento & " de la sucursal codigo " & CODSUCURSAL & " guardado por el usuario codigo " & codUsuario, 0, 0, 1, codUsuario, codEmpresa, cmd, "", 0)
            End If
            ' This command carries no parameters; any left on cmd are not cleared first.
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            myTrans.Commit()
            Eliminar = True
        Catch ex As Exception
            Try
                myTrans.Rollback("EliminarNomenclaturaPorDia")
            Catch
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
    ''' Returns every employee of the company ordered by NUMEMPLEADO, filled into the same dtCodigo
    ''' instance each call. Rows are cleared first, and exceptions are caught without action, so a
    ''' failed query returns the table with no rows.
    ''' </summary>
    Public Function DsRecorrerCodigo(ByVal codEmpresa As Long) As DataTable
        dtCodigo.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        ' LTRIM drops the leading space when APELLIDO is empty.
        sql = "SELECT CODEMPLEADO, NUMEMPLEADO, LTRIM(APELLIDO +' '+ NOMBRE) AS EMPLEADO " & vbCrLf & _
        "FROM EMPLEADO WHERE CODEMPRESA = " & codEmpresa & " " & vbCrLf & _
        "ORDER BY /*CONVERT(NUMERIC,*/NUMEMPLEADO/*)*/ " & vbCrLf
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            ' A new adapter wraps the shared command on each call. Fill adds rows to the existing
            ' table rather than creating a new one.
            da = New SqlDataAdapter(cmd)
            da.Fill(dtCodigo)
        Catch ex As Exception
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtCodigo
    End Function
    ''' <summary>
    ''' Lists one employee's nomenclature rows into the reused dtHorario table. Style 103 formats
    ''' the date as dd/mm/yyyy; for example, a date of 5 March 2024 becomes "05/03/2024". A null
    ''' date or description becomes an empty string. The inner join keeps only rows whose
    ''' CODEMPLEADO exists in EMPLEADO.
    ''' </summary>
    Public Function DsRecorrerDiasInsertadasConNomenclatura(ByVal codigo As Long) As DataTable
        dtHorario.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""

        sql = " SELECT N.CODNOMENCLATURADIA AS CODIGO, " & vbCrLf & _
              " ISNULL(CONVERT(VARCHAR,N.FECHADESDE,103),'') AS FECHADESDE  " & vbCrLf & _
              " ,ISNULL(N.DESNOMENCLATURADIA,'') as DESCRIPCION " & vbCrLf & _
              " FROM NOMENCLATURAPORDIA N " & vbCrLf & _
              " INNER JOIN EMPLEADO E ON E.CODEMPLEADO = N.CODEMPLEADO " & vbCrLf & _
              " WHERE N.CODEMPLEADO = " & codigo & vbCrLf

        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(dtHorario)
        Catch ex As Exception
            ' On failure the exception text is shown, and the cleared table is still returned.
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtHorario
    End Function

#End Region
End Class
