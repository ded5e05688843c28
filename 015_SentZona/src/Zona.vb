' Maintains rows of the ZONA table in SQL Server and reads zones and cities back for the caller.
' Insertar, Modificar and Eliminar open the shared connection through ser and begin a named
' ReadCommitted transaction. Each then runs one statement plus an audit record on the same command
' and commits, or rolls back and returns False. ser.Cerrar runs in Finally on every path. The
' reader methods clear and refill DataTables held as fields, and every method reuses the same
' connection, command and sql fields.
Imports System.Data.SqlClient
Imports VelneLin
Public Class Zona

    Dim funcion As New Funcion.Funcion
    Dim auditoria As New Auditoria
    Dim ser As New BD.ABD

    Private sqlc As SqlConnection
    Dim cmd As SqlCommand
    Dim myTrans As SqlTransaction
    Dim sql As String

    ''' <summary>
    ''' Result tables live for the object's lifetime and are returned by reference, so a later call
    ''' to the same reader clears and refills a table the caller already holds.
    ''' </summary>
    Dim dtCodigo As New DataTable("CODIGO")
    Dim dtDescripcion As New DataTable("DESCRIPCION")
    Dim dtCargarCiudad As New DataTable("CIUDAD")
    Dim dr As SqlDataReader
    Dim da As SqlDataAdapter

    ''' <summary>
    ''' The command and connection made here are shared by every method; each call rebinds
    ''' cmd.Connection and replaces its CommandText.
    ''' </summary>
    Public Sub New()
        cmd = New SqlCommand
        sqlc = New SqlConnection
    End Sub

    Public Function Insertar(ByVal codigo As String, ByVal descripcion As String, ByVal codCiudad As Long, _
    ByVal codUsuario As Long, ByVal codEmpresa As Long, ByVal marcacuota As Long, ByVal CODSUCURSAL As Long) As Boolean
        ser.Abrir(sqlc)
        ' BeginTransaction needs an open connection, so ser.Abrir must come first; the name
        ' InsertarZona is passed again to Rollback below.
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarZona")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            ' Only -1 is mapped to 1; any other value, such as 0 or 2, is stored unchanged in
            ' MARCA.
            If marcacuota = -1 Then marcacuota = 1
            sql = ""
            ' The new key is computed inside the statement: with MAX(CODZONA) of 7 the row gets 8,
            ' and on an empty table ISNULL turns NULL into 0, so the first zone gets 1. Numeric
            ' values are inlined, while the two text values travel as parameters.
            sql = "DECLARE @CODIGO AS NUMERIC(18) " & " " & _
            "SET @CODIGO = (SELECT ISNULL(MAX(CODZONA), 0) + 1 FROM ZONA) " & _
            " " & _
            "INSERT INTO ZONA(CODZONA, NUMZONA, DESZONA, CODCIUDAD, CODSUCURSAL, CODUSUARIO, CODEMPRESA, FECGRA, MARCA) " & _
            "VALUES(@CODIGO, @NUMZONA, @DESZONA,  " & codCiudad & ", " & CODSUCURSAL & ", " & codUsuario & _
            ", " & codEmpresa & ", GETDATE(), " & marcacuota & " )"

            ' Clearing drops parameters left on the shared command by an earlier call.
            cmd.Parameters.Clear()
            ' A Nothing argument is stored as an empty string.
            cmd.Parameters.AddWithValue("@NUMZONA", If(codigo, ""))
            cmd.Parameters.AddWithValue("@DESZONA", If(descripcion, ""))
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            ' Flags 1,0,0 mark an insert; Modificar passes 0,1,0 and Eliminar 0,0,1. The audit
            ' receives cmd, already bound to myTrans, before Commit, so an exception from it
            ' reaches the Catch and the insert is rolled back.
            auditoria.InsertarTabla("Zona", codigo, descripcion, 1, 0, 0, codUsuario, codEmpresa, cmd)
            myTrans.Commit()
            Return True
        Catch ex As System.Exception
            ' If Rollback itself throws, both branches still end in False, so the caller sees only
            ' False.
            Try
                myTrans.Rollback("InsertarZona")
            Catch ex_1 As Exception
                If myTrans.Connection IsNot Nothing Then
                    Return False 'oops, some other error 
                End If
            End Try
            Return False
        Finally
            ' ser.Cerrar runs after the return value is set, on success and failure alike.
            ser.Cerrar(sqlc)
        End Try
    End Function

    Public Function Modificar(ByVal codigo As Long, ByVal numcodigo As String, ByVal descripcion As String, _
    ByVal codZona As Long, ByVal codUsuario As Long, ByVal codEmpresa As Long, ByVal marcacuota As Long, ByVal CODSUCURSAL As Long) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarZona")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            If marcacuota = -1 Then marcacuota = 1
            sql = ""
            ' Only DESZONA is a parameter. The argument codZona is written into CODCIUDAD, and
            ' NUMZONA is left unchanged; numcodigo goes only to the audit record.
            sql = "UPDATE ZONA SET DESZONA = @DESZONA" & _
            ", CODCIUDAD = " & codZona & ", CODUSUARIO = " & codUsuario & ", FECGRA = GETDATE(), MARCA=" & marcacuota & ", CODSUCURSAL=" & CODSUCURSAL & " WHERE CODZONA = " & codigo & ""

            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@DESZONA", If(descripcion, ""))
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            auditoria.InsertarTabla("Zona", numcodigo, descripcion, 0, 1, 0, codUsuario, codEmpresa, cmd)
            myTrans.Commit()
            Return True
        Catch ex As System.Exception
            Try
                myTrans.Rollback("ModificarZona")
            Catch ex_1 As Exception
                If myTrans.Connection IsNot Nothing Then
                    Return False 'oops, some other error 
                End If
            End Try
            ' Modificar, unlike Insertar and Eliminar, shows the exception text in a message box
            ' before returning False.
            MsgBox(ex.ToString)
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

    Public Function Eliminar(ByVal codigo As Long, ByVal numcodigo As String, ByVal descripcion As String, _
    ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarZona")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            sql = ""
            ' If no row has this CODZONA, ExecuteNonQuery affects zero rows, and the method still
            ' audits, commits and returns True.
            sql = "DELETE FROM ZONA WHERE CODZONA = " & codigo & " "

            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            auditoria.InsertarTabla("Zona", numcodigo, descripcion, 0, 0, 1, codUsuario, codEmpresa, cmd)
            myTrans.Commit()
            Return True
        Catch ex As System.Exception
            Try
                myTrans.Rollback("EliminarZona")
            Catch ex_1 As Exception
                If myTrans.Connection IsNot Nothing Then
                    Return False 'oops, some other error 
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
        ' Here the argument codigo is compared with CODEMPRESA, so this returns every zone key of
        ' one company.
        sql = "SELECT CODZONA FROM ZONA WHERE CODEMPRESA = " & codigo & ""
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            ' The Catch is empty, so on an exception the method returns whatever rows were filled,
            ' possibly none, with no message.
            da.Fill(dtCodigo)
            Return dtCodigo
        Catch ex As System.Exception
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtCodigo
    End Function


    Public Function DsRecorrerDescripcion(ByVal codigo As Long) As DataTable
        dtDescripcion.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        ' The LEFT JOINs keep a zone that has no matching city or branch. ISNULL then yields 0 or
        ' '' for those columns, and 0 for a missing MARCA. RTRIM strips trailing blanks from the
        ' text columns.
        sql = " SELECT RTRIM(Z.NUMZONA) AS NUMZONA, RTRIM(Z.DESZONA) AS DESZONA, " & vbCrLf & _
        " ISNULL(Z.CODCIUDAD,0) AS CODCIUDAD, ISNULL(RTRIM(C.DESCIUDAD),'') AS DESCIUDAD," & vbCrLf & _
        " ISNULL(S.CODSUCURSAL,0) AS CODSUCURSAL ,ISNULL(NUMSUCURSAL,'') AS NUMSUCURSAL,ISNULL(RTRIM(S.DESSUCURSAL),'') AS DESSUCURSAL, ISNULL(MARCA,0) AS MARCA" & vbCrLf & _
        " FROM ZONA Z  WITH(NOLOCK) LEFT JOIN  CIUDAD C WITH(NOLOCK) ON Z.CODCIUDAD = C.CODCIUDAD " & vbCrLf & _
        " LEFT JOIN SUCURSAL S ON Z.CODSUCURSAL=S.CODSUCURSAL" & vbCrLf & _
        " WHERE Z.CODZONA = " & codigo & ""
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(dtDescripcion)
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtDescripcion
    End Function

    Public Function Ciudad(ByVal codempresa As Long) As DataTable
        dtCargarCiudad.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        ' Columns are aliased to CODIGO and DESCRIPCION in the returned table.
        sql = "SELECT CODCIUDAD AS CODIGO, DESCIUDAD AS DESCRIPCION FROM CIUDAD WHERE CODEMPRESA = " & codempresa & " "
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(dtCargarCiudad)
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtCargarCiudad
    End Function

    Public Function Departamento(ByVal codempresa As Long) As DataTable
        ' Departamento runs the same CIUDAD query as Ciudad and fills the same dtCargarCiudad, so
        ' a table returned by one is cleared and refilled by a call to the other.
        dtCargarCiudad.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        sql = "SELECT CODCIUDAD AS CODIGO, DESCIUDAD AS DESCRIPCION FROM CIUDAD WHERE CODEMPRESA = " & codempresa & " "
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(dtCargarCiudad)
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtCargarCiudad
    End Function

End Class
