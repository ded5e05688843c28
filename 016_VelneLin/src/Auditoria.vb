Option Explicit On 
Imports BD.ABD
Imports System.Data.SqlClient
Imports System.DateTime
Imports System.String
''' <summary>
''' Writes audit rows to AUDITORIATABLAS, AUDITORIAMOVIMIENTOS and AUDITORIALOGIN and reads them
''' back as DataSets and DataTables. One instance keeps a single command, adapter, SQL string and
''' set of result tables in fields that every method overwrites, so an instance should not run two
''' of its methods at once.
''' </summary>
Public Class Auditoria

    ''' <summary>
    ''' funcion is only used to fetch the user's DESUSUARIO and NIVELCUENTA values, which go into
    ''' each audit row.
    ''' </summary>
    Dim funcion As New Funcion.Funcion
    ''' <summary>
    ''' cnn is used only by InsertarLogin; Monitoreo declares its own cnn parameter, which hides
    ''' this field inside that function.
    ''' </summary>
    Dim cnn As New SqlConnection
    ''' <summary>
    ''' ser brackets each query: Abrir is called on a connection before the command runs and Cerrar
    ''' in a Finally block afterwards.
    ''' </summary>
    Dim ser As New BD.ABD

#Region "VARIABLES"
    ''' <summary>
    ''' sqlc is the connection that the listing, purge and module queries run on; InsertarLogin and
    ''' Monitoreo use other connections.
    ''' </summary>
    Dim sqlc As SqlConnection
    ''' <summary>
    ''' The insert methods take their own cmd parameter, which hides this field, so their
    ''' CommandText and Parameters changes apply to the caller's command.
    ''' </summary>
    Dim cmd As SqlClient.SqlCommand
    ''' <summary>
    ''' myTrans holds the transaction of the latest EliminarHistorial call and is replaced on each
    ''' one.
    ''' </summary>
    Dim myTrans As SqlClient.SqlTransaction
    Dim sql As String
    ''' <summary>
    ''' dtCodigo is shared by DsRecorrerCodigoTablas and DsRecorrerCodigoMovimientos: both return
    ''' this same object, so a call clears the rows of the table that the other returned earlier.
    ''' </summary>
    Dim dtCodigo As New DataTable("CODIGO")
    ''' <summary>
    ''' dtDetalle is shared the same way by both DsRecorrerDescripcion functions. Each Fill can also
    ''' add columns to it, so after both have run it holds the columns of both queries.
    ''' </summary>
    Dim dtDetalle As New DataTable("AUDITORIA")
    Dim dtMonitoreo As New DataTable("MONITOREO")
    Dim dr As SqlClient.SqlDataReader
    Dim da As SqlClient.SqlDataAdapter
    ''' <summary>
    ''' usuario and nivel carry the values from the lookup step into the parameters of the insert
    ''' that follows; only the latest call's values stay here.
    ''' </summary>
    Dim usuario As String
    Dim nivel As String
    Dim dtSistema As New DataTable("SISTEMA")
    Dim dtModulo As New DataTable("MODULO")
    Dim dtModuloUsuario As New DataTable("MODULOUSUARIO")
#End Region

    ''' <summary>
    ''' The constructor creates the command and the connection object that the read methods reuse.
    ''' </summary>
    Public Sub New()
        cmd = New SqlClient.SqlCommand
        sqlc = New SqlConnection
    End Sub

    ''' <summary>
    ''' A Nothing value is sent as an empty string, not as DBNull, so an ip or mac of Nothing is
    ''' stored as ''.
    ''' </summary>
    Private Sub AgregarParametro(ByVal comando As SqlClient.SqlCommand, ByVal nombre As String, ByVal valor As String)
        comando.Parameters.AddWithValue(nombre, If(valor, ""))
    End Sub

    ''' <summary>
    ''' Brackets a name so that it can be used as a column identifier; each ] is doubled, so a]b
    ''' becomes [a]]b].
    ''' </summary>
    Private Function NombreColumna(ByVal nombre As String) As String
        Return "[" & nombre.Replace("]", "]]") & "]"
    End Function

    ''' <summary>
    ''' Passes empty strings for ip and mac to the full overload.
    ''' </summary>
    Public Sub InsertarTabla(ByVal tabla As String, ByVal codigo As String, ByVal descripcion As String, ByVal insertar As Byte, ByVal modificar As Byte, ByVal eliminar As Byte, ByVal codUsuario As Long, ByVal codEmpresa As Long, ByVal cmd As SqlClient.SqlCommand)
        InsertarTabla(tabla, codigo, descripcion, insertar, modificar, eliminar, "", "", codUsuario, codEmpresa, cmd)
    End Sub
    ''' <summary>
    ''' Takes ip and mac last and passes them in the position that the full overload expects.
    ''' </summary>
    Public Sub InsertarTabla(ByVal tabla As String, ByVal codigo As String, ByVal descripcion As String, ByVal insertar As Byte, ByVal modificar As Byte, ByVal eliminar As Byte, ByVal codUsuario As Long, ByVal codEmpresa As Long, ByVal cmd As SqlClient.SqlCommand, ByVal ip As String, ByVal mac As String)
        InsertarTabla(tabla, codigo, descripcion, insertar, modificar, eliminar, ip, mac, codUsuario, codEmpresa, cmd)
    End Sub
    ''' <summary>
    ''' Runs on the caller's command, so the row is written on whatever connection and transaction
    ''' that command already has.
    ''' </summary>
    Public Sub InsertarTabla(ByVal tabla As String, ByVal codigo As String, ByVal descripcion As String, ByVal insertar As Byte, ByVal modificar As Byte, ByVal eliminar As Byte, ByVal ip As String, ByVal mac As String, ByVal codUsuario As Long, ByVal codEmpresa As Long, ByVal cmd As SqlClient.SqlCommand)
        usuario = funcion.Descripcion_Tabla("DESUSUARIO", "USUARIO", "CODUSUARIO", codUsuario, codEmpresa)

        Dim tusuario As String
        ' The NIVELCUENTA text sets the stored level: "1" gives Administrador, "2" gives
        ' Supervisor, and anything else, including an empty string, gives Operador.
        tusuario = funcion.Descripcion_Tabla("NIVELCUENTA", "USUARIO", "CODUSUARIO", codUsuario, codEmpresa)
        If tusuario = CStr(1) Then
            nivel = "Administrador"
        ElseIf tusuario = CStr(2) Then
            nivel = "Supervisor"
        Else
            nivel = "Operador"
        End If

        sql = ""
        ' The next code is MAX(CODIGO)+1, or 1 when the table is empty because ISNULL turns the
        ' NULL MAX into 0. UPDLOCK and HOLDLOCK keep that range locked until the caller's
        ' transaction ends, so a concurrent insert waits rather than reading the same maximum. The
        ' flags and codEmpresa are joined in as numbers.
        sql = "DECLARE @CODIGO AS NUMERIC(25) " & _
            "SET @CODIGO = (SELECT ISNULL(MAX(CODIGO), 0) + 1 FROM AUDITORIATABLAS WITH (UPDLOCK, HOLDLOCK)) " & _
            "INSERT INTO AUDITORIATABLAS(CODIGO, EMPRESA, TABLA, NUMCODIGO, DESCRIPCION, USUARIO, NIVEL, INSERTAR, MODIFICAR, ELIMINAR,IP,MAC)" & _
            " VALUES(@CODIGO, " & codEmpresa & ", @TABLA, @NUMCODIGO, @DESCRIPCION, @USUARIO, @NIVEL, " & insertar & ", " & modificar & ", " & eliminar & ", @IP, @MAC)"
        cmd.CommandText = sql
        ' Parameters left on the caller's command from an earlier use are removed here, before
        ' this statement's own are added.
        cmd.Parameters.Clear()
        AgregarParametro(cmd, "@TABLA", tabla)
        AgregarParametro(cmd, "@NUMCODIGO", codigo)
        AgregarParametro(cmd, "@DESCRIPCION", descripcion)
        AgregarParametro(cmd, "@USUARIO", usuario)
        AgregarParametro(cmd, "@NIVEL", nivel)
        AgregarParametro(cmd, "@IP", ip)
        AgregarParametro(cmd, "@MAC", mac)
        cmd.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Unlike the other inserts, this one runs on the class's own cnn and commits its own
    ''' transaction. The nivel argument is a ByVal parameter that gets overwritten below, so the
    ''' value that the caller passes in is never stored.
    ''' </summary>
    Public Sub InsertarLogin(ByVal codEmpresa As Long, ByVal sistemas As String, ByVal fecha As String, ByVal codUsuario As String, ByVal nivel As String, ByVal ip As String, ByVal mac As String, ByVal sistema As String)
        ' This must run before BeginTransaction below.
        ser.Abrir(cnn)
        usuario = funcion.Descripcion_Tabla("DESUSUARIO", "USUARIO", "CODUSUARIO", codUsuario, codEmpresa)
        Dim tusuario As String

        ' Uses the same level mapping as InsertarTabla; here codUsuario arrives as a String.
        tusuario = funcion.Descripcion_Tabla("NIVELCUENTA", "USUARIO", "CODUSUARIO", codUsuario, codEmpresa)
        If tusuario = CStr(1) Then
            nivel = "Administrador"
        ElseIf tusuario = CStr(2) Then
            nivel = "Supervisor"
        Else
            nivel = "Operador"
        End If

        sql = ""
        ' The column named by sistema is bracketed by NombreColumna and set to '1', so each login
        ' marks the one system column that was passed in. That name must match an existing column,
        ' or the statement fails.
        sql = "DECLARE @CODIGO AS NUMERIC(25) " & _
            "SET @CODIGO = (SELECT ISNULL(MAX(CODIGO), 0) + 1 FROM AUDITORIALOGIN WITH (UPDLOCK, HOLDLOCK)) " & _
            "INSERT INTO AUDITORIALOGIN(CODIGO, EMPRESA,SISTEMA, FECHA,USUARIO,NIVEL,IP,MAC," & NombreColumna(sistema) & " )" & _
            " VALUES(@CODIGO, " & codEmpresa & ", @SISTEMAS, @FECHA, @USUARIO, @NIVEL, @IP, @MAC,'1')"
        ' The cmd field is replaced here, so later calls on this instance reuse this command
        ' object.
        cmd = New SqlCommand(sql, cnn)
        cmd.CommandText = sql
        ' The code is read and the row written in one transaction, so two logins at once cannot take the same code.
        cmd.Transaction = cnn.BeginTransaction
        AgregarParametro(cmd, "@SISTEMAS", sistemas)
        AgregarParametro(cmd, "@FECHA", fecha)
        AgregarParametro(cmd, "@USUARIO", usuario)
        AgregarParametro(cmd, "@NIVEL", nivel)
        AgregarParametro(cmd, "@IP", ip)
        AgregarParametro(cmd, "@MAC", mac)
        cmd.ExecuteNonQuery()
        ' The commit comes before ser.Cerrar. If ExecuteNonQuery throws, neither the commit nor
        ' the Cerrar call is reached.
        cmd.Transaction.Commit()
        ser.Cerrar(cnn)

    End Sub
    ''' <summary>
    ''' Uses the same numbering and level logic as InsertarTabla, on the caller's command. Every
    ''' amount, rate and date is passed as a string parameter, so the column types in the table
    ''' decide how SQL Server converts them.
    ''' </summary>
    Public Sub InsertarMovimiento(ByVal movimiento As String, ByVal sucursal As String, ByVal comprobante As String, ByVal numero As String, ByVal moneda As String, ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal fechaMovimiento As String, ByVal fechaProceso As String, ByVal observacion As String, ByVal importe As String, ByVal detalle As String, ByVal insertar As Byte, ByVal modificar As Byte, ByVal eliminar As Byte, ByVal ip As String, ByVal mac As String, ByVal codUsuario As Long, ByVal codEmpresa As Long, ByVal cmd As SqlClient.SqlCommand)
        usuario = funcion.Descripcion_Tabla("DESUSUARIO", "USUARIO", "CODUSUARIO", codUsuario, codEmpresa)

        Dim tusuario As String
        tusuario = funcion.Descripcion_Tabla("NIVELCUENTA", "USUARIO", "CODUSUARIO", codUsuario, codEmpresa)
        If tusuario = CStr(1) Then
            nivel = "Administrador"
        ElseIf tusuario = CStr(2) Then
            nivel = "Supervisor"
        Else
            nivel = "Operador"
        End If
        sql = ""
        ' UPDLOCK and HOLDLOCK serialize the MAX(CODIGO)+1 read against other inserts, as in
        ' InsertarTabla.
        sql = "DECLARE @CODIGO AS NUMERIC(25) " & _
            "SET @CODIGO = (SELECT ISNULL(MAX(CODIGO), 0) + 1 FROM AUDITORIAMOVIMIENTOS WITH (UPDLOCK, HOLDLOCK)) " & _
            "INSERT INTO AUDITORIAMOVIMIENTOS(CODIGO, EMPRESA, MOVIMIENTO, SUCURSAL, COMPROBANTE, NUMERO, MONEDA, COTIZACION1, COTIZACION2, FECHAMOVIMIENTO, FECHAPROCESO, OBSERVACION, IMPORTE, DETALLE, USUARIO, NIVEL, INSERTAR, MODIFICAR, ELIMINAR,IP,MAC)" & _
            " VALUES(@CODIGO, " & codEmpresa & ", @MOVIMIENTO, @SUCURSAL, @COMPROBANTE, @NUMERO, @MONEDA, @COTIZACION1, @COTIZACION2, @FECHAMOVIMIENTO, @FECHAPROCESO, @OBSERVACION, @IMPORTE, @DETALLE, @USUARIO, @NIVEL, " & insertar & ", " & modificar & ", " & eliminar & ", @IP, @MAC)"
        cmd.CommandText = sql
        cmd.Parameters.Clear()
        AgregarParametro(cmd, "@MOVIMIENTO", movimiento)
        AgregarParametro(cmd, "@SUCURSAL", sucursal)
        AgregarParametro(cmd, "@COMPROBANTE", comprobante)
        AgregarParametro(cmd, "@NUMERO", numero)
        AgregarParametro(cmd, "@MONEDA", moneda)
        AgregarParametro(cmd, "@COTIZACION1", cotizacion1)
        AgregarParametro(cmd, "@COTIZACION2", cotizacion2)
        AgregarParametro(cmd, "@FECHAMOVIMIENTO", fechaMovimiento)
        AgregarParametro(cmd, "@FECHAPROCESO", fechaProceso)
        AgregarParametro(cmd, "@OBSERVACION", observacion)
        AgregarParametro(cmd, "@IMPORTE", importe)
        AgregarParametro(cmd, "@DETALLE", detalle)
        AgregarParametro(cmd, "@USUARIO", usuario)
        AgregarParametro(cmd, "@NIVEL", nivel)
        AgregarParametro(cmd, "@IP", ip)
        AgregarParametro(cmd, "@MAC", mac)
        cmd.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Deletes one CARGO row by code on the caller's command, which keeps whatever transaction it
    ''' carries.
    ''' </summary>
    Public Sub Eliminar(ByVal codigo As Long, ByVal cmd As SqlClient.SqlCommand)
        Try
            sql = ""
            sql = "DELETE FROM CARGO" & _
                  " WHERE CODCARGO = " & codigo & " "
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            ' Throw with no argument rethrows the same exception, so the caller sees the original
            ' failure.
            Throw
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Both returned columns hold the same table name, so a list can bind ARCHIVO for display and
    ''' VALOR as the value. When the query throws, the exception is swallowed, and the caller gets
    ''' an empty or partly filled DataSet.
    ''' </summary>
    Public Function Tablas() As DataSet
        Dim ds As New DataSet
        ser.Abrir(sqlc)
        da = New SqlClient.SqlDataAdapter
        sql = ""
        sql = "SELECT DISTINCT TABLA AS ARCHIVO, TABLA AS VALOR FROM AUDITORIATABLAS"
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(ds)
        Catch ex As Exception
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return ds
    End Function
    ''' <summary>
    ''' Same shape as Tablas, listing the distinct MOVIMIENTO values of AUDITORIAMOVIMIENTOS.
    ''' </summary>
    Public Function Movimientos() As DataSet
        Dim ds As New DataSet
        ser.Abrir(sqlc)
        da = New SqlClient.SqlDataAdapter
        sql = ""
        sql = "SELECT DISTINCT MOVIMIENTO AS ARCHIVO, MOVIMIENTO AS VALOR FROM AUDITORIAMOVIMIENTOS"
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(ds)
        Catch ex As Exception
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return ds
    End Function
    ''' <summary>
    ''' Returns True only after the commit succeeds; any failure rolls back and returns False.
    ''' </summary>
    Public Function EliminarHistorialTablas(ByVal condicion As String, ByVal codEmpresa As Long) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarHistoTablas")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            sql = ""
            ' condicion is appended as raw SQL after the company filter, so it must start with its
            ' own connector, such as " AND TABLA = 'CLIENTES'". An empty condicion deletes every
            ' row of that company.
            sql = "DELETE FROM AUDITORIATABLAS " & _
                " WHERE EMPRESA = " & codEmpresa & " " & condicion & ""
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            myTrans.Commit()
            Return True
        Catch ex As Exception
            ' Rollback uses the savepoint name given to BeginTransaction. If the rollback itself
            ' throws, the result is still False.
            Try
                myTrans.Rollback("EliminarHistoTablas")
            Catch exRoll As Exception
                If Not (myTrans.Connection Is Nothing) Then
                    Return False
                End If
            End Try
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function
    ''' <summary>
    ''' Same flow as EliminarHistorialTablas, against AUDITORIAMOVIMIENTOS, under its own
    ''' transaction name.
    ''' </summary>
    Public Function EliminarHistorialMovimientos(ByVal condicion As String, ByVal codEmpresa As Long) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarHistoMovimientos")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            sql = ""
            sql = "DELETE FROM AUDITORIAMOVIMIENTOS " & _
                " WHERE EMPRESA = " & codEmpresa & " " & condicion & ""
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            myTrans.Commit()
            Return True
        Catch ex As Exception
            Try
                myTrans.Rollback("EliminarHistoMovimientos")
            Catch exRoll As Exception
                If Not (myTrans.Connection Is Nothing) Then
                    Return False
                End If
            End Try
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function
   
   
#Region "Tablas"
    ''' <summary>
    ''' Despite its name, codigo is compared with EMPRESA. Style 103 formats each audit date as
    ''' dd/mm/yyyy, and DISTINCT leaves one row per day.
    ''' </summary>
    Public Function DsRecorrerCodigoTablas(ByVal codigo As Long) As DataTable
        dtCodigo.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        sql = "SELECT DISTINCT CONVERT(VARCHAR(10),FECHA,103) AS FECHA " & _
              " FROM AUDITORIATABLAS WHERE EMPRESA = " & codigo & ""
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dtCodigo)
        Catch ex As Exception
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtCodigo
    End Function

    ''' <summary>
    ''' A time is appended to the fecha text and the result is CAST to DATETIME, so SQL Server's
    ''' session date format decides how a text like dd/mm/yyyy is read. The CASE tests INSERTAR
    ''' first, then MODIFICAR, then ELIMINAR: a row with several flags set shows only the first, and
    ''' a row with none set gets NULL in ABM.
    ''' </summary>
    Public Function DsRecorrerDescripcionTablas(ByVal fecha As String, ByVal codEmpresa As Long) As DataTable
        dtDetalle.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        sql = " SELECT A.CODIGO AS NUMEROABM, E.NOMFANTASIA AS EMPRESA, CONVERT(VARCHAR(10), A.FECHA, 108) AS HORAABM, A.TABLA AS ARCHIVO, " & _
          " A.NUMCODIGO AS CODIGO, A.DESCRIPCION AS DESCRIPCION, " & _
          " A.USUARIO AS USUARIO, A.NIVEL AS NIVEL, " & _
          " CASE  " & _
          " WHEN A.INSERTAR = 1 THEN 'Registro creado' " & _
          " WHEN A.MODIFICAR = 1 THEN 'Registro modificado' " & _
          " WHEN A.ELIMINAR = 1 THEN 'Registro eliminado' " & _
          " END AS ABM, " & _
          " CONVERT(VARCHAR(10), A.FECHA, 103) AS FECHAABM " & _
          " FROM AUDITORIATABLAS A INNER JOIN EMPRESA E ON A.EMPRESA = E.CODEMPRESA " & _
          " WHERE CODEMPRESA = " & codEmpresa & " " & _
          " AND FECHA >= CAST(@FECHA + ' 00:00:00 ' AS DATETIME)" & _
          " AND FECHA <= CAST(@FECHA + ' 23:59:59 ' AS DATETIME) " & _
          " ORDER BY HORAABM, ARCHIVO "

        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            ' The command is reused from earlier calls, so any old @FECHA is cleared before the
            ' new one is added.
            cmd.Parameters.Clear()
            AgregarParametro(cmd, "@FECHA", fecha)
            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dtDetalle)
        Catch ex As Exception
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtDetalle
    End Function
#End Region
#Region "Movimientos"
    ''' <summary>
    ''' Same as DsRecorrerCodigoTablas over AUDITORIAMOVIMIENTOS, and it refills the shared
    ''' dtCodigo.
    ''' </summary>
    Public Function DsRecorrerCodigoMovimientos(ByVal codigo As Long) As DataTable
        dtCodigo.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        sql = "SELECT DISTINCT CONVERT(VARCHAR(10),FECHA,103) AS FECHA " & _
              " FROM AUDITORIAMOVIMIENTOS WHERE EMPRESA = " & codigo & ""
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dtCodigo)
        Catch ex As Exception
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtCodigo
    End Function

    ''' <summary>
    ''' Returns one detail row per movement audit for the given day, with the same date-range and
    ''' CASE rules as DsRecorrerDescripcionTablas, ordered by time of day and then by movement.
    ''' </summary>
    Public Function DsRecorrerDescripcionMovimientos(ByVal fecha As String, ByVal codEmpresa As Long) As DataTable
        dtDetalle.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        sql = " SELECT A.CODIGO AS NUMEROABM, E.NOMFANTASIA AS EMPRESA, A.MOVIMIENTO AS MOVIMIENTO, " & _
          " A.SUCURSAL AS SUCURSAL, A.COMPROBANTE AS COMPROBANTE, " & _
          " A.IMPORTE, " & _
          " A.NUMERO AS NUMERO, A.MONEDA AS MONEDA, A.COTIZACION1, A.COTIZACION2, " & _
          " A.FECHAMOVIMIENTO, A.FECHAPROCESO,A.DETALLE AS LINEASDETALLE, " & _
          " A.USUARIO, A.NIVEL, " & _
          " CASE  " & _
          " WHEN A.INSERTAR = 1 THEN 'Registro creado' " & _
          " WHEN A.MODIFICAR = 1 THEN 'Registro modificado' " & _
          " WHEN A.ELIMINAR = 1 THEN 'Registro eliminado' " & _
          " END AS ABM, " & _
          " CONVERT(VARCHAR(10), A.FECHA, 103) AS FECHAABM, " & _
          " CONVERT(VARCHAR(10), A.FECHA, 108) AS HORAABM " & _
          " FROM AUDITORIAMOVIMIENTOS A INNER JOIN EMPRESA E ON A.EMPRESA = E.CODEMPRESA " & _
          " WHERE CODEMPRESA =  " & _
          " " & codEmpresa & " " & _
          " AND FECHA >= CAST(@FECHA + ' 00:00:00 ' AS DATETIME)" & _
          " AND FECHA <= CAST(@FECHA + ' 23:59:59 ' AS DATETIME) " & _
          " ORDER BY HORAABM, A.MOVIMIENTO  "

        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            AgregarParametro(cmd, "@FECHA", fecha)
            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dtDetalle)
        Catch ex As Exception
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtDetalle
    End Function
#End Region
    ''' <summary>
    ''' Works on the caller's connection and opens it only when it is closed. It never closes it, so
    ''' the caller owns the connection. Errors are swallowed, and whatever was filled is returned.
    ''' </summary>
    Public Function Monitoreo(ByVal codEmpresa As Long, ByVal fecha As String, ByRef cnn As SqlConnection) As DataTable
        dtMonitoreo.Rows.Clear()
        If (cnn.State = ConnectionState.Closed) Then
            ser.Abrir(cnn)
        End If
        sql = ""
        ' UNION ALL merges both audit tables into one timeline, with TABLA aliased as MOVIMIENTO
        ' so that the columns line up. The single @FECHA parameter serves all four date
        ' comparisons, and ORDER BY sorts the combined result by full timestamp.
        sql = " SELECT FECHA, CONVERT(VARCHAR(10), A.FECHA, 108) AS HORAABM, A.MOVIMIENTO AS MOVIMIENTO, " & _
          " A.USUARIO, A.NIVEL, " & _
          " CASE  " & _
          " WHEN A.INSERTAR = 1 THEN 'Registro creado' " & _
          " WHEN A.MODIFICAR = 1 THEN 'Registro modificado' " & _
          " WHEN A.ELIMINAR = 1 THEN 'Registro eliminado' " & _
          " END AS ABM " & _
          " FROM AUDITORIAMOVIMIENTOS A " & _
          " WHERE EMPRESA =  " & _
          " " & codEmpresa & " " & _
          " AND FECHA >= CAST(@FECHA + ' 00:00:00 ' AS DATETIME)" & _
          " AND FECHA <= CAST(@FECHA + ' 23:59:59 ' AS DATETIME) " & _
          " UNION ALL " & _
          " SELECT FECHA, CONVERT(VARCHAR(10), A.FECHA, 108) AS HORAABM, A.TABLA AS MOVIMIENTO, " & _
          " A.USUARIO, A.NIVEL, " & _
          " CASE  " & _
          " WHEN A.INSERTAR = 1 THEN 'Registro creado' " & _
          " WHEN A.MODIFICAR = 1 THEN 'Registro modificado' " & _
          " WHEN A.ELIMINAR = 1 THEN 'Registro eliminado' " & _
          " END AS ABM " & _
          " FROM AUDITORIATABLAS A " & _
          " WHERE EMPRESA =  " & _
          " " & codEmpresa & " " & _
          " AND FECHA >= CAST(@FECHA + ' 00:00:00 ' AS DATETIME)" & _
          " AND FECHA <= CAST(@FECHA + ' 23:59:59 ' AS DATETIME) " & _
          " ORDER BY FECHA, MOVIMIENTO  "

        Try
            cmd.Connection = cnn
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            AgregarParametro(cmd, "@FECHA", fecha)
            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dtMonitoreo)
        Catch ex As Exception
        Finally
        End Try
        Return dtMonitoreo
    End Function

#Region "MODULOS"
    ''' <summary>
    ''' Lists the company's systems. RTRIM drops padding from the fixed-width text columns, and the
    ''' results are ordered by the trimmed description.
    ''' </summary>
    Public Function DsSistemas(ByVal empcodigo As Long) As DataTable
        dtSistema.Rows.Clear()
        ser.Abrir(sqlc)
        sql = " SELECT CODSISTEMAS AS CODIGO, RTRIM(NUMSISTEMAS)  AS NUMSISTEMA, " & _
              " RTRIM(DESSISTEMAS) AS DESCRIPCION FROM SISTEMAS " & _
              " WHERE CODEMPRESA = " & empcodigo & " " & _
              " ORDER BY DESCRIPCION"
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dtSistema)
        Catch ex As Exception
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtSistema
    End Function
    ''' <summary>
    ''' The join to SISTEMAS only keeps modules whose system exists. Rows are filtered by system
    ''' code and by the module's own CODEMPRESA.
    ''' </summary>
    Public Function DsModulos(ByVal codSistema As Long, ByVal empcodigo As Long) As DataTable
        dtModulo.Rows.Clear()
        ser.Abrir(sqlc)
        sql = " SELECT CODMODULO AS CODIGO, RTRIM(DESMODULO) AS DESCRIPCION " & _
              " FROM MODULOS M, SISTEMAS S WHERE M.CODSISTEMAS = S.CODSISTEMAS " & _
              " AND M.CODSISTEMAS = " & codSistema & " AND M.CODEMPRESA = " & empcodigo & " " & _
              " ORDER BY DESCRIPCION "
        Try

            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dtModulo)
        Catch ex As Exception
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtModulo
    End Function
    ''' <summary>
    ''' Reports each permission flag of a user's modules in one system. The names SELECT, INSERT,
    ''' UPDATE, DELETE, PRINT and DESC are bracketed because they are SQL keywords.
    ''' </summary>
    Public Function DsRecorrerModuloUsuario(ByVal CodUsuario As Long, ByVal CodSistema As Long, ByVal codEmpresa As Long) As DataTable
        dtModuloUsuario.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        ' Only 0 maps to 'No'. Any other value, including NULL (since NULL = 0 is not true), shows
        ' as 'Si'.
        sql = " SELECT MU.CODMODULO AS CODMODULO, " & _
          " CASE  WHEN  MU.[SELECT] = 0 THEN 'No' ELSE 'Si' END AS SELECTS, " & _
          " CASE WHEN MU.[INSERT] = 0 THEN 'No' ELSE 'Si'  END AS INSERTS, " & _
          " CASE WHEN  MU.[UPDATE] = 0 THEN 'No' ELSE 'Si' END AS UPDATES, " & _
          " CASE WHEN MU.[DELETE] = 0 THEN 'No' ELSE 'Si' END  AS DELETES, " & _
          " CASE WHEN MU.[PRINT] = 0 THEN 'No' ELSE 'Si'  END AS PRINTS, " & _
          " CASE WHEN MU.[LIMITECREDITO] = 0 THEN 'No' ELSE 'Si'END AS LIMITECREDITO," & _
          " CASE WHEN MU.[DESC] = 0 THEN 'No'ELSE 'Si' END AS DESCUENTOS, " & _
          " CASE WHEN MU.VENCIDAS = 0 THEN 'No' ELSE 'Si' END AS VENCIDAS, " & _
          " CASE WHEN  MU.ANULAR = 0 THEN 'No' ELSE 'Si' END AS ANULAR, " & _
          " M.DESMODULO AS DESMODULO " & _
          " FROM MODULOS M, MODULOUSUARIO MU " & _
          " WHERE M.CODSISTEMAS =       " & _
          " " & CodSistema & " " & _
          " AND  MU.CODMODULO = M.CODMODULO AND " & _
          " MU.CODUSUARIO =  " & _
          " " & CodUsuario & " AND " & _
          " MU.CODEMPRESA =  " & _
          " " & codEmpresa & " " & _
          " ORDER BY DESMODULO "

        ' On failure, the exception is swallowed and the cleared dtModuloUsuario comes back empty
        ' or partly filled.
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dtModuloUsuario)
        Catch ex As Exception
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtModuloUsuario
    End Function
#End Region
   
End Class
