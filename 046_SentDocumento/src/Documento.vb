Imports System.Data.SqlClient
Imports VelneLin
''' <summary>
''' The documents of each employee (table DOCUMENTOEMPLEADO): a description, dated when it is
''' written, with a picture and a file (an RTF text) stored as their bytes. The screen hands the
''' picture and the file as paths on this machine; their contents are read when the document is
''' saved. Each write opens the connection, runs one transaction with its audit entry and closes
''' it again. One connection, command and set of result tables serve every method, so calls on
''' one instance must not overlap.
''' </summary>
Public Class Documento

    Dim funcion As New Funcion.Funcion
    Dim auditoria As New Auditoria
    Dim ser As New BD.ABD

    Private sqlc As SqlConnection
    Dim cmd As SqlCommand
    Dim myTrans As SqlTransaction
    Dim sql As String

    Dim dtCodigo As New DataTable("CODIGO")
    Dim dtDocumento As New DataTable("DOCUMENTO")
    Dim da As SqlDataAdapter

    Public Sub New()
        cmd = New SqlCommand
        sqlc = New SqlConnection
    End Sub

    ''' <summary>The bytes of the file at direccion as a parameter value; no path, or no file there, gives NULL.</summary>
    Private Shared Function Contenido(ByVal direccion As String) As Object
        If If(direccion, "").Trim = "" OrElse Not System.IO.File.Exists(direccion) Then Return DBNull.Value
        Return System.IO.File.ReadAllBytes(direccion)
    End Function

    Private Sub ParametrosArchivos(ByVal direccionImagen As String, ByVal direccionArchivo As String)
        cmd.Parameters.Add("@IMAGEN", SqlDbType.Image).Value = Contenido(direccionImagen)
        cmd.Parameters.Add("@ARCHIVO", SqlDbType.Image).Value = Contenido(direccionArchivo)
    End Sub

    ''' <summary>
    ''' Adds a document to employee codEmpleado, dated today, with the picture at direccionImagen
    ''' and the file at direccionArchivo (either may be empty). The new CODDOCUMENTO is MAX + 1.
    ''' </summary>
    Public Function Insertar(ByVal codEmpleado As Long, ByVal descripcion As String, ByVal codUsuario As Long, ByVal codEmpresa As Long, _
    ByVal direccionImagen As String, ByVal direccionArchivo As String) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarDocumento")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            sql = "DECLARE @CODIGO AS NUMERIC(18) " & _
                  "SET @CODIGO = (SELECT ISNULL(MAX(CODDOCUMENTO), 0) + 1 FROM DOCUMENTOEMPLEADO) " & _
                  "INSERT INTO DOCUMENTOEMPLEADO(CODDOCUMENTO, CODEMPLEADO, DESCRIPCION, FECHA, IMAGEN, ARCHIVO, CODEMPRESA, CODUSUARIO, FECGRA) " & _
                  "VALUES(@CODIGO, @CODEMPLEADO, @DESCRIPCION, CONVERT(DATETIME, CONVERT(VARCHAR(10), GETDATE(), 103), 103), @IMAGEN, @ARCHIVO, @CODEMPRESA, @CODUSUARIO, GETDATE())"
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@CODEMPLEADO", codEmpleado)
            cmd.Parameters.AddWithValue("@DESCRIPCION", If(descripcion, ""))
            cmd.Parameters.AddWithValue("@CODEMPRESA", codEmpresa)
            cmd.Parameters.AddWithValue("@CODUSUARIO", codUsuario)
            ParametrosArchivos(direccionImagen, direccionArchivo)
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            auditoria.InsertarTabla("Documentos", "EMPLEADO " & CStr(codEmpleado), Left(If(descripcion, ""), 200), 1, 0, 0, codUsuario, codEmpresa, cmd)
            myTrans.Commit()
            Return True
        Catch ex As System.Exception
            Try
                myTrans.Rollback("InsertarDocumento")
            Catch ex_1 As Exception
            End Try
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>
    ''' Rewrites the document codigo of employee codEmpleado: its description, and its picture and
    ''' file from the paths given (an empty path leaves none); its date stays.
    ''' </summary>
    Public Function Modificar(ByVal codEmpleado As Long, ByVal codigo As String, ByVal descripcion As String, ByVal codUsuario As Long, ByVal codEmpresa As Long, _
    ByVal direccionImagen As String, ByVal direccionArchivo As String) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarDocumento")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            sql = "UPDATE DOCUMENTOEMPLEADO SET DESCRIPCION = @DESCRIPCION, IMAGEN = @IMAGEN, ARCHIVO = @ARCHIVO, CODUSUARIO = @CODUSUARIO, FECGRA = GETDATE() " & _
                  "WHERE CODDOCUMENTO = @CODDOCUMENTO AND CODEMPLEADO = @CODEMPLEADO"
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@DESCRIPCION", If(descripcion, ""))
            cmd.Parameters.AddWithValue("@CODUSUARIO", codUsuario)
            cmd.Parameters.AddWithValue("@CODDOCUMENTO", CLng(Val(codigo)))
            cmd.Parameters.AddWithValue("@CODEMPLEADO", codEmpleado)
            ParametrosArchivos(direccionImagen, direccionArchivo)
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            auditoria.InsertarTabla("Documentos", "EMPLEADO " & CStr(codEmpleado), Left(If(descripcion, ""), 200), 0, 1, 0, codUsuario, codEmpresa, cmd)
            myTrans.Commit()
            Return True
        Catch ex As System.Exception
            Try
                myTrans.Rollback("ModificarDocumento")
            Catch ex_1 As Exception
            End Try
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>Deletes the document codigo of employee codEmpleado, or all his documents when codigo is 0.</summary>
    Public Function Eliminar(ByVal codEmpleado As Long, ByVal codigo As Long, ByVal descripcion As String, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarDocumento")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            sql = "DELETE FROM DOCUMENTOEMPLEADO WHERE CODEMPLEADO = @CODEMPLEADO AND (@CODDOCUMENTO = 0 OR CODDOCUMENTO = @CODDOCUMENTO)"
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@CODEMPLEADO", codEmpleado)
            cmd.Parameters.AddWithValue("@CODDOCUMENTO", codigo)
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            auditoria.InsertarTabla("Documentos", "EMPLEADO " & CStr(codEmpleado), Left(If(descripcion, ""), 200), 0, 0, 1, codUsuario, codEmpresa, cmd)
            myTrans.Commit()
            Return True
        Catch ex As System.Exception
            Try
                myTrans.Rollback("EliminarDocumento")
            Catch ex_1 As Exception
            End Try
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>The company's employees in order of their code, for the screen to move through.</summary>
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

    ''' <summary>
    ''' The documents of employee codEmpleado in the order they were written (table DOCUMENTO, as
    ''' the screen's grid style names it): CODIGO, DESCRIPCION, FECHA as dd/MM/yyyy, the bytes of
    ''' IMAGEN and ARCHIVO, and CARCHIVO, "RTF" where a file is stored.
    ''' </summary>
    Public Function DsRecorrerDocumento(ByVal codEmpleado As Long) As DataTable
        dtDocumento.Rows.Clear()
        ser.Abrir(sqlc)
        sql = "SELECT CODDOCUMENTO AS CODIGO, ISNULL(DESCRIPCION, '') AS DESCRIPCION, ISNULL(CONVERT(VARCHAR(10), FECHA, 103), '') AS FECHA, " & _
              "IMAGEN, ARCHIVO, CASE WHEN ARCHIVO IS NULL THEN '' ELSE 'RTF' END AS CARCHIVO " & _
              "FROM DOCUMENTOEMPLEADO WHERE CODEMPLEADO = @CODEMPLEADO ORDER BY CODDOCUMENTO"
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@CODEMPLEADO", codEmpleado)
            da = New SqlDataAdapter(cmd)
            da.Fill(dtDocumento)
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtDocumento
    End Function

End Class
