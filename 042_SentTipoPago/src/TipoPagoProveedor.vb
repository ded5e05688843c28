Imports System.Data.SqlClient
Imports VelneLin
''' <summary>
''' The forms of payment (table TIPOPAGO) with the accounting account they are booked to
''' (PLANCUENTAS) and whether each is the default one (PRIORIDAD 1). The reads return data sets
''' whose table is "Table", as the screen binds them. One connection and command serve every
''' method, so calls on one instance must not overlap.
''' </summary>
Public Class TipoPagoProveedor

    Dim auditoria As New Auditoria
    Dim ser As New BD.ABD

    Private sqlc As SqlConnection
    Dim cmd As SqlCommand
    Dim myTrans As SqlTransaction
    Dim sql As String
    Dim da As SqlDataAdapter

    Public Sub New()
        cmd = New SqlCommand
        sqlc = New SqlConnection
    End Sub

    ''' <summary>
    ''' A new form of payment. cuenta is the account number as the account box shows it (levels
    ''' separated by "."); the account is found by its number without them. Returns the new
    ''' CODTIPOPAGO, or 0 when nothing was saved.
    ''' </summary>
    Public Function Insertar(ByVal numero As String, ByVal descripcion As String, ByVal cuenta As String, ByVal prioridad As Long, _
    ByVal codUsuario As Long, ByVal codEmpresa As Long) As Long
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarTipoPago")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            ' The new key is the highest CODTIPOPAGO of the whole table plus 1.
            cmd.Parameters.Clear()
            cmd.CommandText = "SELECT ISNULL(MAX(CODTIPOPAGO), 0) + 1 FROM TIPOPAGO"
            Dim codigo As Long = CLng(cmd.ExecuteScalar())
            sql = "INSERT INTO TIPOPAGO(CODTIPOPAGO, NUMTIPOPAGO, DESTIPOPAGO, CODPLANCUENTA, PRIORIDAD, CODUSUARIO, CODEMPRESA, FECGRA) " & _
            "VALUES(@CODTIPOPAGO, @NUMTIPOPAGO, @DESTIPOPAGO, " & _
            "ISNULL((SELECT MAX(CODPLANCUENTA) FROM PLANCUENTAS WHERE NUMPLANCUENTA = @NUMPLANCUENTA AND CODEMPRESA = @CODEMPRESA), 0), " & _
            "@PRIORIDAD, @CODUSUARIO, @CODEMPRESA, GETDATE())"
            cmd.Parameters.AddWithValue("@CODTIPOPAGO", codigo)
            cmd.Parameters.AddWithValue("@NUMTIPOPAGO", If(numero, ""))
            cmd.Parameters.AddWithValue("@DESTIPOPAGO", If(descripcion, ""))
            cmd.Parameters.AddWithValue("@NUMPLANCUENTA", If(cuenta, "").Replace(".", "").Trim)
            cmd.Parameters.AddWithValue("@PRIORIDAD", prioridad)
            cmd.Parameters.AddWithValue("@CODUSUARIO", codUsuario)
            cmd.Parameters.AddWithValue("@CODEMPRESA", codEmpresa)
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()
            auditoria.InsertarTabla("Tipo de Pago", numero, descripcion, 1, 0, 0, codUsuario, codEmpresa, cmd)
            myTrans.Commit()
            Return codigo
        Catch ex As System.Exception
            Deshacer("InsertarTipoPago")
            Return 0
        Finally
            cmd.Parameters.Clear()
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>
    ''' Changes the company's form of payment with that number; codPlanCuenta is the account's key.
    ''' Returns the number of rows changed.
    ''' </summary>
    Public Function Modificar(ByVal numero As String, ByVal descripcion As String, ByVal codPlanCuenta As Long, ByVal prioridad As Long, _
    ByVal codUsuario As Long, ByVal codEmpresa As Long) As Long
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarTipoPago")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            sql = "UPDATE TIPOPAGO SET DESTIPOPAGO = @DESTIPOPAGO, CODPLANCUENTA = @CODPLANCUENTA, PRIORIDAD = @PRIORIDAD, " & _
            "CODUSUARIO = @CODUSUARIO, FECGRA = GETDATE() WHERE NUMTIPOPAGO = @NUMTIPOPAGO AND CODEMPRESA = @CODEMPRESA"
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@DESTIPOPAGO", If(descripcion, ""))
            cmd.Parameters.AddWithValue("@CODPLANCUENTA", codPlanCuenta)
            cmd.Parameters.AddWithValue("@PRIORIDAD", prioridad)
            cmd.Parameters.AddWithValue("@CODUSUARIO", codUsuario)
            cmd.Parameters.AddWithValue("@NUMTIPOPAGO", If(numero, ""))
            cmd.Parameters.AddWithValue("@CODEMPRESA", codEmpresa)
            cmd.CommandText = sql
            Dim filas As Long = cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()
            auditoria.InsertarTabla("Tipo de Pago", numero, descripcion, 0, 1, 0, codUsuario, codEmpresa, cmd)
            myTrans.Commit()
            Return filas
        Catch ex As System.Exception
            Deshacer("ModificarTipoPago")
            Return 0
        Finally
            cmd.Parameters.Clear()
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>Deletes the form of payment with that key (CODTIPOPAGO).</summary>
    Public Function Eliminar(ByVal codigo As Long) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarTipoPago")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@CODTIPOPAGO", codigo)
            cmd.CommandText = "DELETE FROM TIPOPAGO WHERE CODTIPOPAGO = @CODTIPOPAGO"
            cmd.ExecuteNonQuery()
            myTrans.Commit()
            Return True
        Catch ex As System.Exception
            Deshacer("EliminarTipoPago")
            Return False
        Finally
            cmd.Parameters.Clear()
            ser.Cerrar(sqlc)
        End Try
    End Function

    Private Sub Deshacer(ByVal transaccion As String)
        ' The name given to BeginTransaction undoes the whole transaction.
        Try
            myTrans.Rollback(transaccion)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>The keys of the company's forms of payment, in the order of their number.</summary>
    Public Function DsRecorrerCodigo(ByVal codEmpresa As Long) As DataSet
        Return Leer("SELECT CODTIPOPAGO FROM TIPOPAGO WHERE CODEMPRESA = @CODEMPRESA ORDER BY NUMTIPOPAGO", _
            New SqlParameter("@CODEMPRESA", codEmpresa))
    End Function

    ''' <summary>One form of payment with its account (number, key and name) and default flag.</summary>
    Public Function DsRecorrerDescripcion(ByVal codigo As Long, ByVal codEmpresa As Long) As DataSet
        Return Leer("SELECT RTRIM(T.NUMTIPOPAGO) AS NUMTIPOPAGO, RTRIM(T.DESTIPOPAGO) AS DESTIPOPAGO, " & _
            "ISNULL(RTRIM(P.NUMPLANCUENTA),'') AS NUMPLANCUENTA, ISNULL(T.CODPLANCUENTA,0) AS CODPLANCUENTA, " & _
            "ISNULL(RTRIM(P.DESPLANCUENTA),'') AS DESPLANCUENTA, ISNULL(T.PRIORIDAD,0) AS PRIORIDAD " & _
            "FROM TIPOPAGO T LEFT JOIN PLANCUENTAS P ON T.CODPLANCUENTA = P.CODPLANCUENTA " & _
            "WHERE T.CODTIPOPAGO = @CODTIPOPAGO AND T.CODEMPRESA = @CODEMPRESA", _
            New SqlParameter("@CODTIPOPAGO", codigo), New SqlParameter("@CODEMPRESA", codEmpresa))
    End Function

    ''' <summary>A new data set whose table "Table" holds the rows; on error it comes back empty.</summary>
    Private Function Leer(ByVal consulta As String, ByVal ParamArray parametros() As SqlParameter) As DataSet
        Dim ds As New DataSet
        ser.Abrir(sqlc)
        Try
            cmd.Connection = sqlc
            cmd.Transaction = Nothing
            cmd.CommandText = consulta
            cmd.Parameters.Clear()
            cmd.Parameters.AddRange(parametros)
            da = New SqlDataAdapter(cmd)
            da.Fill(ds, "Table")
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            cmd.Parameters.Clear()
            ser.Cerrar(sqlc)
        End Try
        Return ds
    End Function

End Class
