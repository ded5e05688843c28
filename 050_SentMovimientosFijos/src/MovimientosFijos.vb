Imports System.Data.SqlClient
Imports VelneLin
''' <summary>
''' The movements each employee has every period (table MOVIMIENTOSFIJOS): a movement type with
''' its amount and VAT code, from a start date to a due date. Each write opens the connection,
''' runs one transaction with its audit entry and closes it again. One connection, command and
''' set of result tables serve every method, so calls on one instance must not overlap.
''' </summary>
Public Class MovimientosFijos

    Dim funcion As New Funcion.Funcion
    Dim auditoria As New Auditoria
    Dim ser As New BD.ABD

    Private sqlc As SqlConnection
    Dim cmd As SqlCommand
    Dim myTrans As SqlTransaction
    Dim sql As String

    Dim dtCodigo As New DataTable("CODIGO")
    Dim dtMovimientos As New DataTable("MOVIMIENTOSFIJOS")
    Dim da As SqlDataAdapter

    Public Sub New()
        cmd = New SqlCommand
        sqlc = New SqlConnection
    End Sub

    ''' <summary>
    ''' Adds movement type codTipoMov (named desTipoMov) for employee codEmpleado from inicio to
    ''' vencimiento (dd/MM/yyyy), for importe (the screen's amount) with VAT code codIva. The new
    ''' CODMOVIMIENTOFIJO is MAX + 1.
    ''' </summary>
    Public Function Insertar(ByVal codEmpleado As Long, ByVal codTipoMov As Long, ByVal desTipoMov As String, ByVal inicio As String, ByVal vencimiento As String, _
                             ByVal importe As String, ByVal codIva As Long, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarMovimientoFijo")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            sql = "DECLARE @CODIGO AS NUMERIC(18) " & _
                  "SET @CODIGO = (SELECT ISNULL(MAX(CODMOVIMIENTOFIJO), 0) + 1 FROM MOVIMIENTOSFIJOS) " & _
                  "INSERT INTO MOVIMIENTOSFIJOS(CODMOVIMIENTOFIJO, CODEMPLEADO, CODTIPOMOV, FECHAINICIO, FECHAVENCIMIENTO, IMPORTE, CODIVA, CODEMPRESA, CODUSUARIO, FECGRA) " & _
                  "VALUES(@CODIGO, @CODEMPLEADO, @CODTIPOMOV, @INICIO, @VENCIMIENTO, @IMPORTE, @CODIVA, @CODEMPRESA, @CODUSUARIO, GETDATE())"
            Parametros(codTipoMov, inicio, vencimiento, importe, codIva, codUsuario, codEmpresa)
            cmd.Parameters.AddWithValue("@CODEMPLEADO", codEmpleado)
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            auditoria.InsertarTabla("MovimientosFijos", "EMPLEADO " & CStr(codEmpleado), desTipoMov & " " & importe & " desde " & inicio & " hasta " & vencimiento, 1, 0, 0, codUsuario, codEmpresa, cmd)
            myTrans.Commit()
            Return True
        Catch ex As System.Exception
            Try
                myTrans.Rollback("InsertarMovimientoFijo")
            Catch ex_1 As Exception
            End Try
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>Rewrites the fixed movement codigo with the values given, as Insertar takes them.</summary>
    Public Function Modificar(ByVal codigo As Long, ByVal codTipoMov As Long, ByVal desTipoMov As String, ByVal inicio As String, ByVal vencimiento As String, _
                              ByVal importe As String, ByVal codIva As Long, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarMovimientoFijo")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            sql = "UPDATE MOVIMIENTOSFIJOS SET CODTIPOMOV = @CODTIPOMOV, FECHAINICIO = @INICIO, FECHAVENCIMIENTO = @VENCIMIENTO, IMPORTE = @IMPORTE, " & _
                  "CODIVA = @CODIVA, CODUSUARIO = @CODUSUARIO, FECGRA = GETDATE() WHERE CODMOVIMIENTOFIJO = @CODIGO AND CODEMPRESA = @CODEMPRESA"
            Parametros(codTipoMov, inicio, vencimiento, importe, codIva, codUsuario, codEmpresa)
            cmd.Parameters.AddWithValue("@CODIGO", codigo)
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            auditoria.InsertarTabla("MovimientosFijos", "MOVIMIENTO FIJO " & CStr(codigo), desTipoMov & " " & importe & " desde " & inicio & " hasta " & vencimiento, 0, 1, 0, codUsuario, codEmpresa, cmd)
            myTrans.Commit()
            Return True
        Catch ex As System.Exception
            Try
                myTrans.Rollback("ModificarMovimientoFijo")
            Catch ex_1 As Exception
            End Try
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>Deletes the fixed movement codigo of employee codEmpleado, or all of his when codigo is 0.</summary>
    Public Function Eliminar(ByVal codEmpleado As Long, ByVal codigo As Long, ByVal desTipoMov As String, ByVal inicio As String, ByVal vencimiento As String, _
                             ByVal importe As String, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarMovimientoFijo")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            sql = "DELETE FROM MOVIMIENTOSFIJOS WHERE CODEMPLEADO = @CODEMPLEADO AND (@CODIGO = 0 OR CODMOVIMIENTOFIJO = @CODIGO)"
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@CODEMPLEADO", codEmpleado)
            cmd.Parameters.AddWithValue("@CODIGO", codigo)
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            auditoria.InsertarTabla("MovimientosFijos", "EMPLEADO " & CStr(codEmpleado), desTipoMov & " " & importe & " desde " & inicio & " hasta " & vencimiento, 0, 0, 1, codUsuario, codEmpresa, cmd)
            myTrans.Commit()
            Return True
        Catch ex As System.Exception
            Try
                myTrans.Rollback("EliminarMovimientoFijo")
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

    ''' <summary>
    ''' The fixed movements of employee codEmpleado by start date, dates as dd/MM/yyyy, with the
    ''' movement type's and VAT code's number and name.
    ''' </summary>
    Public Function DsRecorrerMovimientosFijos(ByVal codEmpleado As Long) As DataTable
        dtMovimientos.Rows.Clear()
        ser.Abrir(sqlc)
        sql = "SELECT M.CODMOVIMIENTOFIJO AS CODIGO, ISNULL(CONVERT(VARCHAR(10), M.FECHAINICIO, 103), '') AS FECHAINICIO, " & _
              " ISNULL(CONVERT(VARCHAR(10), M.FECHAVENCIMIENTO, 103), '') AS FECHAVENCIMIENTO, ISNULL(M.CODIVA, 0) AS CODIVA, " & _
              " ISNULL(CONVERT(VARCHAR(20), I.NUMIVA), '') AS NUMIVA, ISNULL(RTRIM(I.DESIVA), '') AS DESIVA, M.CODTIPOMOV, " & _
              " ISNULL(RTRIM(T.NUMTIPOMOV), '') AS NUMTIPOMOV, ISNULL(RTRIM(T.DESTIPOMOV), '') AS DESTIPOMOV, ISNULL(M.IMPORTE, 0) AS IMPORTE " & _
              "FROM MOVIMIENTOSFIJOS M LEFT JOIN IVA I ON M.CODIVA = I.CODIVA " & _
              " LEFT JOIN TIPOMOVIMIENTOSUELDO T ON M.CODTIPOMOV = T.CODTIPOMOV " & _
              "WHERE M.CODEMPLEADO = @CODEMPLEADO ORDER BY M.FECHAINICIO, M.CODMOVIMIENTOFIJO"
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@CODEMPLEADO", codEmpleado)
            da = New SqlDataAdapter(cmd)
            da.Fill(dtMovimientos)
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtMovimientos
    End Function

    ''' <summary>The values that Insertar and Modificar write, as parameters of the shared command.</summary>
    Private Sub Parametros(ByVal codTipoMov As Long, ByVal inicio As String, ByVal vencimiento As String, ByVal importe As String, _
                           ByVal codIva As Long, ByVal codUsuario As Long, ByVal codEmpresa As Long)
        cmd.Parameters.Clear()
        cmd.Parameters.AddWithValue("@CODTIPOMOV", codTipoMov)
        cmd.Parameters.AddWithValue("@INICIO", If(inicio, ""))
        cmd.Parameters.AddWithValue("@VENCIMIENTO", If(String.IsNullOrEmpty(vencimiento), CObj(DBNull.Value), vencimiento))
        cmd.Parameters.AddWithValue("@IMPORTE", If(String.IsNullOrEmpty(importe), 0D, CDec(importe)))
        cmd.Parameters.AddWithValue("@CODIVA", codIva)
        cmd.Parameters.AddWithValue("@CODEMPRESA", codEmpresa)
        cmd.Parameters.AddWithValue("@CODUSUARIO", codUsuario)
    End Sub

End Class
