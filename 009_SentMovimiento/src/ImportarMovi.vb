Imports System.Data.SqlClient

''' <summary>
''' Data access for clock markings (MARCACIONTXT), imported hour rows (HORAIMPORTACIONDIARIO and
''' HORAIMPORTACION), payroll movements imported into MOVISUELDO, and price and stock lookups. Every
''' method works through the one connection sqlc, command cmd and transaction myTrans held in
''' fields, so calls on one instance must not overlap. Each method sets the command's connection,
''' transaction and text itself before it runs anything.
''' </summary>
Public Class ImportarMovi
    ''' <summary>
    ''' Shared SQL text. Each method overwrites it before use, and several methods declare a local
    ''' sql that hides this field.
    ''' </summary>
    Dim sql As String
    ''' <summary>
    ''' The single command reused by every method. Its Parameters collection is cleared before each
    ''' parameterized statement so that values from the previous call cannot carry over to the next.
    ''' </summary>
    Dim cmd As SqlCommand
    Dim dr As SqlDataReader
    Dim da As SqlDataAdapter
    ''' <summary>
    ''' Connection helper. Its Abrir and Cerrar calls bracket each method's use of sqlc.
    ''' </summary>
    Dim ser As BD.ABD
    ''' <summary>
    ''' Used by importarTxt to read the name of the current database.
    ''' </summary>
    Dim sentFuncion As New Funcion.Funcion
    ''' <summary>
    ''' Transaction of the method now running. It is started under a name, and the error paths roll
    ''' back with that same name.
    ''' </summary>
    Dim myTrans As SqlTransaction
    Dim ds As DataSet
    Dim sqlc As SqlConnection
    ''' <summary>
    ''' Audit writer. Methods pass it cmd while cmd still carries their transaction, and they call
    ''' Commit only after the audit call returns.
    ''' </summary>
    Dim auditoria As New VelneLin.Auditoria
    Dim ser2 As BD.ABD
    Dim duplicate As Byte
    Dim sqlc2 As New SqlConnection
    Dim cmd2 As New SqlCommand

    ''' <summary>
    ''' Result table of DsRecorrerCodigo. The same instance is cleared and refilled on every call,
    ''' so a table the caller got earlier changes when the method runs again.
    ''' </summary>
    Dim dtCodigo As New DataTable("CODIGO")
    Dim dtDescripcion As New DataTable("DESCRIPCION")
    Dim dtDetalle As New DataTable("DETALLE")
    Dim dtProducto As New DataTable("PRODUCTO")

    Dim dtIva As New DataTable("IVA")


    ''' <summary>
    ''' Creates the helper, connection and command that all methods share. The connection is not
    ''' opened here; each method opens it through ser.Abrir.
    ''' </summary>
    Public Sub New()
        ser = New BD.ABD
        sqlc = New SqlConnection
        cmd = New SqlCommand
    End Sub
    ''' <summary>
    ''' Lists the employees of company codigo with code, number and full name. They are ordered
    ''' numerically by NUMEMPLEADO, so number 10 sorts after 9 rather than between 1 and 2. Any
    ''' error is swallowed, and the table comes back empty or partly filled. The connection is
    ''' closed in Finally in every case.
    ''' </summary>
    Public Function DsRecorrerCodigo(codigo As Int64) As DataTable
        dtCodigo.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        ' codigo is an Int64, so concatenating it adds only digits. LTRIM removes the leading
        ' space left when APELLIDO is an empty string.
        sql = "SELECT CODEMPLEADO AS CODIGO, NUMEMPLEADO , LTRIM(APELLIDO +' '+ NOMBRE) AS EMPLEADO" & _
              " FROM EMPLEADO WHERE CODEMPRESA = " & codigo & _
              " ORDER BY CONVERT(NUMERIC,NUMEMPLEADO) "

        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            ' Fill runs on the connection that is already open and leaves it open, so Finally is
            ' what closes it.
            da.Fill(dtCodigo)
        Catch ex As Exception

        Finally
            ser.Cerrar(sqlc)
        End Try

        Return dtCodigo
    End Function

    ''' <summary>
    ''' Sets AUTORIZADO = 1 on the HORAIMPORTACIONDIARIO row matching each input row's CODEMPLEADO,
    ''' FECHA and CODMOVIMIENTO, all inside one transaction. Either every row is marked or, after
    ''' the first failure, none are. The input table must contain those three columns. An empty
    ''' table commits nothing and returns True. Returning from inside Try still runs Finally, so the
    ''' connection is closed on both outcomes.
    ''' </summary>
    Public Function AutorizarMarcaciones(ByRef dtautorizados As System.Data.DataTable) As Boolean
        ser.Abrir(sqlc)

        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "AutorizarMarcacion")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        Try
            For Each row As DataRow In dtautorizados.Rows
                sql = "UPDATE HORAIMPORTACIONDIARIO SET AUTORIZADO = 1 WHERE CODEMPLEADO = @pCodEmpleado AND FECHA = @pFecha AND CODMOVI = @pCodMovi"
                cmd.CommandText = sql
                ' Cleared on every pass because the same command object is reused for each row.
                cmd.Parameters.Clear()
                cmd.Parameters.AddWithValue("@pCodEmpleado", row.Item("CODEMPLEADO"))
                cmd.Parameters.AddWithValue("@pFecha", row.Item("FECHA"))
                cmd.Parameters.AddWithValue("@pCodMovi", row.Item("CODMOVIMIENTO"))
                cmd.ExecuteNonQuery()
                cmd.Parameters.Clear()
            Next
            myTrans.Commit()
            Return True
        Catch ex As Exception
            ' Rollback can throw by itself, for example when the connection has already dropped.
            ' That exception is caught, so both branches end with a False result instead of an
            ' exception.
            Try
                myTrans.Rollback("AutorizarMarcacion")
            Catch excn As Exception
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
    ''' Deletes clock markings of one employee. When TipoEliminacion converts to 0, every marking on
    ''' the date goes; otherwise only the marking at the exact date and time built from Fecha and
    ''' horario. The audit call comes before the delete and Commit comes after both, so an exception
    ''' from either ends in rollback and False.
    ''' </summary>
    Public Function Eliminar(codigo As String, horario As String, TipoEliminacion As String, Fecha As String, codUsuario As Int64, codEmpresa As Int64) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarMarcacion")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        Try

            ' CDbl throws on text that is not numeric, such as an empty string. That exception
            ' lands in the Catch, and the method returns False.
            If CDbl(TipoEliminacion) = 0 Then
                sql = ""
                ' Comparing CAST(FECHA AS DATE) drops the time part, so every marking of that day
                ' matches.
                sql = "DELETE FROM MARCACIONTXT WHERE CODIGOEMPLEADO = @pCodigo AND CAST(FECHA AS DATE) = @pFecha"
                auditoria.InsertarTabla("Horario", "EMPLEADO " & codigo & " - Todos las Marcaciones de la Fecha" & Fecha, "", 0, 0, 1, codUsuario, codEmpresa, cmd)
            Else
                sql = ""
                ' Exact match on the stored datetime. With horario "08:30" the parameter is Fecha
                ' followed by " 08:30", so only a marking stored at that minute with zero seconds
                ' is removed.
                sql = "DELETE FROM MARCACIONTXT WHERE CODIGOEMPLEADO = @pCodigo AND FECHA = @pFechaHora"
                auditoria.InsertarTabla("Horario", "EMPLEADO " & codigo & " - Marcaciones", "Fecha = " & Fecha & " Hora = " & horario, 0, 0, 1, codUsuario, codEmpresa, cmd)
            End If
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            ' Both date parameters are added whichever branch ran; each statement uses only the
            ' one it needs. If(x, "") puts an empty string in place of Nothing.
            cmd.Parameters.AddWithValue("@pCodigo", If(codigo, ""))
            cmd.Parameters.AddWithValue("@pFecha", If(Fecha, ""))
            cmd.Parameters.AddWithValue("@pFechaHora", Fecha & " " & horario)
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()
            myTrans.Commit()
            Eliminar = True
        Catch ex As Exception
            Try
                myTrans.Rollback("EliminarMarcacion")
            Catch excn As Exception
                If Not myTrans.Connection Is Nothing Then
                    Eliminar = False
                End If
            End Try
            Eliminar = False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>
    ''' Adds one manual marking for an employee at Fecha plus horario. It is stored as unprocessed
    ''' (PROCESADO = 0) with TIPOGENERACION = 1 and the server time in FECGRA, and then an audit
    ''' entry is recorded. Both happen before Commit, and any exception rolls back and yields False.
    ''' </summary>
    Public Function Insertar(codigo As String, horario As String, Fecha As String, Obs As String, codUsuario As Int64, codEmpresa As Int64) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarHorario")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            sql = ""
            ' codUsuario is an Int64, so it goes in as digits; the text values are bound as
            ' parameters.
            sql = "INSERT INTO MARCACIONTXT(CODIGOEMPLEADO, FECHA, PROCESADO, OBSERVACION, TIPOGENERACION, CODUSUARIO, FECGRA)" & _
                  " VALUES(@pCodigo, @pFechaHora, 0, @pObs, 1," & codUsuario & ", GETDATE())"

            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@pCodigo", If(codigo, ""))
            cmd.Parameters.AddWithValue("@pFechaHora", Fecha & " " & horario)
            cmd.Parameters.AddWithValue("@pObs", If(Obs, ""))
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()

            ' The three numeric audit flags follow the pattern used throughout this class: 1,0,0
            ' where rows are inserted, 0,1,0 for the update in Modificar, and 0,0,1 where rows are
            ' deleted.
            auditoria.InsertarTabla("Horario", "EMPLEADO " & codigo & " - Horario", "FECHA = " & Fecha & " HORA = " & horario, 1, 0, 0, codUsuario, codEmpresa, cmd)
            myTrans.Commit()

            Insertar = True

        Catch ex As Exception
            Try
                myTrans.Rollback("InsertarHorario")
            Catch excn As Exception
                If Not myTrans.Connection Is Nothing Then
                    Insertar = False
                End If
            End Try
            Insertar = False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function
    ''' <summary>
    ''' Moves an existing marking from horarioanterior to horarionuevo on the same date. It resets
    ''' the marking to unprocessed (PROCESADO = 0, TIPOGENERACION = 1) and stamps the user and time.
    ''' The old row is found by its date and its time of day separately, so horarioanterior must
    ''' equal the stored time. Unlike Insertar and Eliminar, this method shows the exception text in
    ''' a message box before returning False.
    ''' </summary>
    Public Function Modificar(codigoEmpleado As String, fecha As String, horarioanterior As String, horarionuevo As String, Obs As String, codUsuario As Int64, codEmpresa As Int64) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarHorario")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        Try
            sql = ""
            sql = "UPDATE MARCACIONTXT SET "
            sql = sql & " FECHA = @pFechaNueva, " & _
                        "CODUSUARIO = " & codUsuario & ", " & _
                        "FECGRA = GETDATE(), " & _
                        "TIPOGENERACION = 1, " & _
                        "PROCESADO = 0, " & _
                        "OBSERVACION = @pObs" & vbCrLf & _
                    "WHERE CODIGOEMPLEADO =  @pCodigo AND CAST(FECHA AS DATE) = @pFecha AND CAST(FECHA AS TIME) = @pHorarioAnterior"

            cmd.CommandText = sql
            cmd.Parameters.Clear()
            ' For example, fecha "F" and horarionuevo "09:15" give the new value "F 09:15", which
            ' SQL Server converts to the stored datetime.
            cmd.Parameters.AddWithValue("@pFechaNueva", fecha & " " & horarionuevo)
            cmd.Parameters.AddWithValue("@pObs", If(Obs, ""))
            cmd.Parameters.AddWithValue("@pCodigo", If(codigoEmpleado, ""))
            cmd.Parameters.AddWithValue("@pFecha", If(fecha, ""))
            cmd.Parameters.AddWithValue("@pHorarioAnterior", If(horarioanterior, ""))
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()

            auditoria.InsertarTabla("Horario", "EMPLEADO " & codigoEmpleado & " - Horario", "Fecha = " & fecha & " Horario Anterior = " & horarioanterior & " Horario nuevo = " & horarionuevo, 0, 1, 0, codUsuario, codEmpresa, cmd)
            myTrans.Commit()
            Modificar = True

        Catch ex As Exception
            Try
                myTrans.Rollback("ModificarHorario")
            Catch excn As Exception
                If Not myTrans.Connection Is Nothing Then
                    Modificar = False
                End If
            End Try
            MsgBox(ex.ToString, , "Error")
            Modificar = False
        Finally
            ser.Cerrar(sqlc)
            If duplicate = 1 Then ser2.Cerrar(sqlc2)
        End Try

    End Function
    ''' <summary>
    ''' Returns the markings of one employee on one date, splitting the stored datetime into FECHA
    ''' and HORA columns. A new table is created on each call, so results the caller already holds
    ''' are left untouched. Errors are shown, and whatever was filled is returned.
    ''' </summary>
    Public Function DsRecorrerMarcaciones(codigo As String, Fecha As String) As DataTable
        Dim dtMarcaciones As New DataTable
        dtMarcaciones.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        sql = " SELECT CODIGOEMPLEADO AS CODIGO, " & _
              " ISNULL(CAST(FECHA AS DATE),'') AS FECHA, " & _
              " ISNULL(CAST(FECHA AS TIME),'') AS HORA, " & _
              " ISNULL(OBSERVACION,'') AS OBSERVACION " & _
              " FROM MARCACIONTXT  " & _
              "  WHERE CODIGOEMPLEADO = @pCodigo AND CAST(FECHA AS DATE) = @pFecha"

        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@pCodigo", If(codigo, ""))
            cmd.Parameters.AddWithValue("@pFecha", If(Fecha, ""))
            da = New SqlDataAdapter(cmd)
            da.Fill(dtMarcaciones)
            cmd.Parameters.Clear()
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try

        Return dtMarcaciones
    End Function
    ''' <summary>
    ''' Stores the clock file location for a company in SUELDOCONFIG.DIRECCIONRELOJ. If the company
    ''' has no SUELDOCONFIG row, the UPDATE changes nothing and the method still returns True.
    ''' </summary>
    Public Function ModificarDireccion(Direccion As String, codempresa As String) As Boolean
        ser.Abrir(sqlc)
        Dim tr As SqlTransaction
        tr = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarDireccion")
        Try
            cmd.Connection = sqlc
            cmd.Transaction = tr
            sql = ""
            sql = "UPDATE SUELDOCONFIG SET DIRECCIONRELOJ = @pDireccion WHERE CODEMPRESA = @pCodEmpresa"
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@pDireccion", If(Direccion, ""))
            cmd.Parameters.AddWithValue("@pCodEmpresa", If(codempresa, ""))
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()
            tr.Commit()
            Return True
        Catch ex As Exception
            MsgBox(ex.Message)
            ' The rollback runs after the message box and is not wrapped in its own Try. If it
            ' throws, that exception leaves the Catch, while Finally still closes the connection.
            tr.Rollback("InsertarDireccion")
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function
    ''' <summary>
    ''' Loads a tab-separated text file directly into MARCACIONTXT with BULK INSERT. It returns the
    ''' number of rows loaded, or 0 after showing the error. The SQL Server process reads the file,
    ''' not this application, so the path must be reachable from the database server.
    ''' </summary>
    Public Function importarTxt(ByVal archivo As String, Direccionreloj As String) As Integer
        Dim Consulta As String = ""
        Dim res As Integer = 0
        Dim Bdactual As String = ""
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarTxt")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        ' The current database name qualifies the target table, and the double dot selects the
        ' default schema.
        Bdactual = sentFuncion.ExecuteScalar("SELECT DB_NAME()")

        ' Direccionreloj is joined directly to archivo, so it must end in a path separator: folder
        ' "reloj\" plus "a.txt" gives "reloj\a.txt". Single quotes in the path are doubled so the
        ' string literal stays closed.
        Consulta = " BULK INSERT " & Bdactual.Trim & "..MARCACIONTXT " & _
                        " FROM '" & (Direccionreloj.Trim & archivo).Replace("'", "''") & "' " & _
                        " WITH " & _
                        " ( FIELDTERMINATOR = '\t', ROWTERMINATOR = '\n')"
        Try
            cmd.CommandText = Consulta
            ' ExecuteNonQuery reports the rows that BULK INSERT loaded. The load is committed only
            ' after it finishes, so a failure partway leaves none of the file's rows.
            res = cmd.ExecuteNonQuery
            myTrans.Commit()
            Return res
        Catch ex As Exception
            MsgBox(ex.Message)
            myTrans.Rollback("InsertarTxt")
            Return 0
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>
    ''' Creates one MOVISUELDO header, plus one MOVISUELDODETALLE line for each dt row whose
    ''' document number matches an employee, in a single transaction. The header code is returned
    ''' through codigo, and the return value is the number of detail lines actually inserted. On
    ''' error the transaction is rolled back, the message is shown and 0 is returned. In dt, column
    ''' 0 holds the identity document and column 2 holds the amount text.
    ''' </summary>
    Public Function ImportarTxtNuevo(ByRef dt As System.Data.DataTable, Codusuario As String, Codempresa As String, codmovi As String, fecha As String, movidesc As String, Cotizacion1 As String, Cotizacion2 As String, Codmoneda As String, ByRef codigo As Int32) As Integer

        Dim sql As String = ""
        Dim filas As Integer = 0
        Dim importe As String = ""

        ' A new connection object replaces the field before it is opened.
        sqlc = New SqlConnection
        ser.Abrir(sqlc)


        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarTxt")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try

            sql = ""
            ' The new code is MAX(CODMOVI)+1 and serves as both CODMOVI and NUMMOVI. The trailing
            ' SELECT hands it back through the reader. When MOVISUELDO is empty, ISNULL makes the
            ' first code 1.
            sql = " DECLARE @CODIGO AS NUMERIC(18) " & _
                    "SET @CODIGO = (SELECT ISNULL(MAX(CODMOVI), 0) + 1 FROM MOVISUELDO)" & _
                   " INSERT INTO MOVISUELDO(CODMOVI, CODTIPOMOV, CODUSUARIO, CODMONEDA, CODEMPRESA, NUMMOVI, FECHAMOVI, COTIZACION1, COTIZACION2, FECGRA, TIPO) " & _
                            " VALUES(@CODIGO, @pCodMovi, @pCodUsuario, @pCodMoneda, @pCodEmpresa, @CODIGO, @pFecha, @pCotizacion1, @pCotizacion2,  GETDATE(), 1) " & _
                    " SELECT @CODIGO AS CODIGO "

            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@pCodMovi", If(codmovi, ""))
            cmd.Parameters.AddWithValue("@pCodUsuario", If(Codusuario, ""))
            cmd.Parameters.AddWithValue("@pCodMoneda", If(Codmoneda, ""))
            cmd.Parameters.AddWithValue("@pCodEmpresa", If(Codempresa, ""))
            cmd.Parameters.AddWithValue("@pFecha", If(fecha, ""))
            ' Exchange rates may arrive with a decimal comma, which is turned into a point before
            ' binding.
            cmd.Parameters.AddWithValue("@pCotizacion1", Cotizacion1.Replace(",", "."))
            cmd.Parameters.AddWithValue("@pCotizacion2", Cotizacion2.Replace(",", "."))
            dr = cmd.ExecuteReader
            ' The reader is closed before the detail loop, because the connection cannot run the
            ' next command while a reader is open on it.
            If dr.HasRows Then
                dr.Read()
                ' codigo is ByRef, so the caller receives the header code. If the reader returns
                ' no row, codigo keeps its incoming value.
                codigo = dr.Item("CODIGO")
                dr.Close()
            End If

            For index = 0 To dt.Rows.Count - 1
                ' The amount text uses a dot for thousands and a comma for decimals. "1.234,56"
                ' loses its dots to become "1234,56", and then the comma becomes a point, giving
                ' "1234.56".
                importe = dt.Rows(index).Item(2)
                importe = importe.Replace(".", "")
                importe = importe.Replace(",", ".")
                sql = ""
                ' The employee is found by DOCUMENTOIDENTIDAD. MAX picks one code when several
                ' share the document, and ISNULL turns no match into 0, in which case the IF skips
                ' the insert. CODMOVIDETALLE is the row position plus one, so if rows 1 and 3
                ' match but row 2 does not, the lines are numbered 1 and 3.
                sql = " DECLARE @CODIGOEMPLEADO AS VARCHAR(15) " & vbCrLf & _
                      " SET @CODIGOEMPLEADO = ISNULL((SELECT MAX(CODEMPLEADO) FROM EMPLEADO WHERE DOCUMENTOIDENTIDAD = @pDocumento), 0)" & vbCrLf & _
                      " IF @CODIGOEMPLEADO <> 0 BEGIN " & vbCrLf & _
                      " INSERT INTO MOVISUELDODETALLE(CODMOVIDETALLE, CODMOVI, CODEMPLEADO, IMPORTE, DIAS, HORAS, FECHADESDE, FECHAHASTA, OBSERVACION, FECGRA, CODIVA, GENERADO) " & vbCrLf & _
                      " VALUES(" & index + 1 & ", " & codigo & ", @CODIGOEMPLEADO, @pImporte, 0, 0, NULL, NULL, 'IMPORTACION - GENERACION DE ' + @pMoviDesc, GETDATE(), 1, 1)" & vbCrLf & _
                      " END "
                cmd.CommandText = sql
                cmd.Parameters.Clear()
                ' Convert.ToString turns a DBNull document into an empty string instead of
                ' throwing.
                cmd.Parameters.AddWithValue("@pDocumento", Convert.ToString(dt.Rows(index).Item(0)))
                cmd.Parameters.AddWithValue("@pImporte", importe)
                cmd.Parameters.AddWithValue("@pMoviDesc", If(movidesc, ""))
                ' ExecuteNonQuery reports 1 when the INSERT runs and -1 when the IF skips it,
                ' because the batch then changes no rows; only the first case increments filas. VB
                ' converts the string "-1" for the comparison.
                If cmd.ExecuteNonQuery <> "-1" Then
                    filas = filas + 1
                End If
            Next
            cmd.Parameters.Clear()
            ' The audit entry records the number of lines inserted, not the number of rows in dt.
            auditoria.InsertarTabla("MOVIMIENTOIMPORTADO", "Importacion Movimientos", "Cantidad de registos importados =" & filas, 1, 0, 0, Codusuario, Codempresa, cmd)
            myTrans.Commit()
            ser.Cerrar(sqlc)

        Catch ex As Exception
            MsgBox(ex.Message)
            myTrans.Rollback("InsertarTxt")
            filas = 0
        End Try

        Return filas
    End Function
    ''' <summary>
    ''' Empties MARCACIONTXT for every company and employee in one statement, outside any
    ''' transaction.
    ''' </summary>
    Public Sub limpiarTablaMarcaciones()
        ser.Abrir(sqlc)
        cmd.Connection = sqlc
        Dim sql As String = "DELETE FROM MARCACIONTXT"
        cmd.CommandText = sql
        cmd.ExecuteNonQuery()
        ser.Cerrar(sqlc)
    End Sub
    ''' <summary>
    ''' Reads MARCACIONTXTRESUMEN and derives an employee, a movement type and a quantity from each
    ''' row. It returns only the rows for which the employee already has a payroll movement of that
    ''' type dated within FECHA1..FECHA2, together with the highest matching NUMMOVI. Rows whose
    ''' movement number finds no type are dropped.
    ''' </summary>
    Public Function verificarMovimientosGenerados(FECHA1 As String, FECHA2 As String, condiciones As String, CODUSUARIO As Int64, EMPCODIGO As Int64) As DataTable
        Dim movimientos As New DataTable("movimientos")
        Dim sql As String = ""
        movimientos.Rows.Clear()
        ser.Abrir(sqlc)
        ' The movement number is cut from the CANTIDADMINUTOS text at a position that depends on
        ' the employee code. Codes longer than three digits read 5 characters from position 6;
        ' shorter codes read 5 characters from position 9. The quantity is the text from position
        ' 18 to the end, trimmed and cast to NUMERIC(18,5). condiciones is raw SQL added inside
        ' both subqueries and to the outer WHERE, so it must start with AND and name columns that
        ' are valid in all three places.
        sql = _
        " SELECT (SELECT LTRIM(RTRIM(NUMEMPLEADO)) +  ' - ' +  LTRIM(RTRIM(NOMBRE)) + ' ' +  LTRIM(RTRIM(APELLIDO)) FROM EMPLEADO WHERE CODEMPLEADO= SUB.CODEMPLEADO) AS EMPLEADO  " & vbCrLf & _
        " , (SELECT LTRIM(RTRIM(DESTIPOMOV)) FROM TIPOMOVIMIENTOSUELDO WHERE CODTIPOMOV = SUB.CODMOVI) AS MOVIMIENTO " & vbCrLf & _
        " , CANTIDADMINUTOS AS HORAS " & vbCrLf & _
        ",( " & vbCrLf & _
        "						SELECT MAX(H.NUMMOVI) FROM MOVISUELDO H " & vbCrLf & _
        "						INNER JOIN MOVISUELDODETALLE D ON H.CODMOVI = D.CODMOVI " & vbCrLf & _
        "						WHERE D.CODEMPLEADO = SUB.CODEMPLEADO " & vbCrLf & _
        "						AND FECHAMOVI BETWEEN SUB.FECHADESDE AND SUB.FECHAHASTA " & vbCrLf & _
        "						AND CODTIPOMOV = SUB.CODMOVI " & condiciones & vbCrLf & _
        "						)  AS NUMERO " & vbCrLf & _
        "	FROM ( " & vbCrLf & _
        " " & vbCrLf & _
        "			SELECT " & vbCrLf & _
        "" & vbCrLf & _
        "			CAST(M.CODEMPLEADO AS NUMERIC(18,0)) AS CODEMPLEADO, " & vbCrLf & _
        "" & vbCrLf & _
        "			   CAST(' " & FECHA1 & " ' AS DATE) AS FECHADESDE, CAST(' " & FECHA2 & " ' AS DATE) AS FECHAHASTA, " & vbCrLf & _
        "" & vbCrLf & _
        "			   CASE WHEN LEN(CAST(M.CODEMPLEADO AS NUMERIC(18,0))) > 3 THEN " & vbCrLf & _
        "						 (SELECT CODTIPOMOV FROM TIPOMOVIMIENTOSUELDO WHERE NUMTIPOMOV = LTRIM(SUBSTRING(M.CANTIDADMINUTOS,6,5))) " & vbCrLf & _
        "			   ELSE (SELECT CODTIPOMOV FROM TIPOMOVIMIENTOSUELDO WHERE NUMTIPOMOV = LTRIM(SUBSTRING(M.CANTIDADMINUTOS,9,5))) " & vbCrLf & _
        "			   END AS CODMOVI,  " & vbCrLf & _
        "" & vbCrLf & _
        "			   CAST(RTRIM(LTRIM(SUBSTRING(M.CANTIDADMINUTOS,18,LEN(M.CANTIDADMINUTOS)))) AS NUMERIC(18,5)) AS CANTIDADMINUTOS, " & vbCrLf & _
        "			   ISNULL((SELECT HORASLABORALES FROM HORARIO WHERE FECHADESDE BETWEEN CAST('" & FECHA1 & "' AS DATE)	" & vbCrLf & _
        "  					   AND CAST('" & FECHA2 & "' AS DATE) AND CODEMPLEADO = M.CODEMPLEADO),0) " & vbCrLf & _
        "			   AS HORASLABORALES," & vbCrLf & _
        "			   (SELECT CODSUCURSAL FROM EMPLEADO WHERE CODEMPLEADO = M.CODEMPLEADO) AS CODSUCURSAL, " & EMPCODIGO & " AS CODEMPRESA, " & CODUSUARIO & "  AS CODUSUARIO,  " & vbCrLf & _
        "			   GETDATE() AS FECGRA  " & vbCrLf & _
        "                " & vbCrLf & _
        "			FROM MARCACIONTXTRESUMEN M   " & vbCrLf & _
        "" & vbCrLf & _
        "		) AS SUB " & vbCrLf & _
        "" & vbCrLf & _
        "		 WHERE CODMOVI IS NOT NULL AND EXISTS( " & vbCrLf & _
        "						SELECT H.CODMOVI FROM MOVISUELDO H " & vbCrLf & _
        "						INNER JOIN MOVISUELDODETALLE D ON H.CODMOVI = D.CODMOVI " & vbCrLf & _
        "						WHERE D.CODEMPLEADO = SUB.CODEMPLEADO " & vbCrLf & _
        "						AND FECHAMOVI BETWEEN SUB.FECHADESDE AND SUB.FECHAHASTA " & vbCrLf & _
        "						AND CODTIPOMOV = SUB.CODMOVI " & condiciones & vbCrLf & _
        "						) " & condiciones

        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(movimientos)
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try

        Return movimientos

    End Function
    ''' <summary>
    ''' Runs P_MARCACIONESRELOJ_HORARIO for every pairing of an unprocessed marking date with an
    ''' unprocessed employee and merges all the results into one table. Dates and employees are
    ''' collected independently, so 3 dates and 4 employees mean 12 procedure calls, including pairs
    ''' with no marking on that date. A failing pair is reported in a message box and the loop
    ''' continues.
    ''' </summary>
    Public Function ImportarMarcaciones(ip As String, EmpCodigo As String, Codusuario As String, MoviRetardo As String, MoviHoraExtra As String, MoviAusencia As String) As System.Data.DataTable
        Dim fechas As New DataTable()
        sql = ""
        ' Both lists are read in full into DataTables, and their readers are closed before the
        ' loop, which leaves the connection free for the procedure calls.
        sql = "Select distinct  CAST(FECHA AS date) AS FECHA  from MARCACIONTXT MT WHERE PROCESADO = 0 " & vbCrLf
        ser.Abrir(sqlc)
        cmd.Connection = sqlc
        cmd.CommandText = sql
        dr = cmd.ExecuteReader
        fechas.Load(dr)
        dr.Close()

        Dim empleados As New DataTable()
        sql = ""
        sql = " Select distinct  CODIGOEMPLEADO AS EMPLEADO  from MARCACIONTXT MT WHERE PROCESADO = 0 " & vbCrLf
        ser.Abrir(sqlc)
        cmd.Connection = sqlc
        cmd.CommandText = sql
        dr = cmd.ExecuteReader
        empleados.Load(dr)
        dr.Close()
        Dim marcaciones As New DataTable
        For Each filaFecha As DataRow In fechas.Rows
            For Each filaEmpleado As DataRow In empleados.Rows
                Try
                    sql = ""
                    ' The procedure arguments are positional: company code, date, the three
                    ' movement codes, 0, the employee code twice, and an empty string.
                    sql = "EXEC [dbo].[P_MARCACIONESRELOJ_HORARIO] " & EmpCodigo & ",'" & filaFecha.Item("FECHA") & "', " & MoviRetardo & "," & MoviHoraExtra & ", " & MoviAusencia & " ,0,'" & filaEmpleado.Item("EMPLEADO") & "','" & filaEmpleado.Item("EMPLEADO") & "','';"

                    cmd.CommandText = sql
                    dr = cmd.ExecuteReader
                    Dim nueva As New DataTable
                    nueva.Load(dr)
                    ' The first Merge into the empty table takes on the schema of the procedure's
                    ' result, and later merges append their rows.
                    marcaciones.Merge(nueva)

                Catch ex As Exception
                    MsgBox(ex.ToString)
                End Try
            Next
        Next
        dr.Close()
        ser.Cerrar(sqlc)

        Return marcaciones
    End Function
    ''' <summary>
    ''' Recomputes one employee's daily hour rows for one date in a single transaction. It deletes
    ''' that date's HORAIMPORTACIONDIARIO rows, runs P_MARCACIONESRELOJ_HORARIO, and inserts each
    ''' returned row whose first column is "1". Codempleado is the employee number (NUMEMPLEADO),
    ''' which is translated to CODEMPLEADO for the delete. Returns True after commit, or False after
    ''' a message and a rollback.
    ''' </summary>
    Public Function ImportarMarcacionesManuales(Fecha As String, Codempleado As String, ip As String, Sucursal As String, EmpCodigo As String, Codusuario As String, MoviRetardo As String, MoviHoraExtra As String, MoviAusencia As String) As Boolean
        Dim filas As Integer = 0

        ser.Abrir(sqlc)
        cmd.Connection = sqlc
        cmd.CommandText = sql
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarHoraIportacionDiario")
        cmd.Transaction = myTrans
        Try
            sql = ""
            ' DELETE and EXEC share one batch, so the procedure runs after the date has been
            ' cleared. The reader opens on the procedure's result set.
            sql = "DELETE FROM HORAIMPORTACIONDIARIO WHERE CODEMPLEADO = (SELECT MAX(CODEMPLEADO) FROM EMPLEADO WHERE NUMEMPLEADO = @pCodEmpleado) AND CAST(FECHA AS DATE) = @pFecha" & vbCrLf & _
                    "EXEC [dbo].[P_MARCACIONESRELOJ_HORARIO] " & EmpCodigo & ", @pFecha, " & MoviRetardo & "," & MoviHoraExtra & ", " & MoviAusencia & ",NULL, @pCodEmpleado, @pCodEmpleado,'';"

            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@pCodEmpleado", If(Codempleado, ""))
            cmd.Parameters.AddWithValue("@pFecha", If(Fecha, ""))
            dr = cmd.ExecuteReader

            Dim marcaciones As New DataTable
            marcaciones.Load(dr)
            ' The inserts are gathered into one batch text that declares @CODIGO once as
            ' MAX(CODHORADIARIO)+1. The final SELECT returns it as the audit key.
            sql = "DECLARE @CODIGO AS NUMERIC(18,0)" & vbCrLf & _
                  "SET @CODIGO = (SELECT ISNULL(MAX(CODHORADIARIO), 0) + 1 FROM HORAIMPORTACIONDIARIO)" & vbCrLf
            For Each row As DataRow In marcaciones.Rows
                ' The comparison follows VB's loose rules, so a numeric 1 in the first column also
                ' counts as selected.
                If row(0) = "1" Then
                    filas = filas + 1
                    ' NUMMOVIMIENTO is the row's position in the procedure result plus one.
                    ' FECHADESDE is written as '01/month/year' of Fecha, so Fecha must parse with
                    ' CDate under the current culture, and the server must read that literal as
                    ' day first.
                    sql += "INSERT INTO HORAIMPORTACIONDIARIO(CODHORADIARIO,CODEMPLEADO, NUMMOVIMIENTO, FECHADESDE,FECHAHASTA, FECHA,CODMOVI,CANTIDADMINUTOS,  " & vbCrLf & _
                              "HORASLABORALES,CODSUCURSAL,CODEMPRESA,CODUSUARIO,FECGRA, GENERADO) VALUES " & vbCrLf & _
                              "(@CODIGO, " & row.Item("CODEMPLEADO") & ", " & marcaciones.Rows.IndexOf(row) + 1 & ",'01/" & CDate(Fecha).Month & "/" & CDate(Fecha).Year & "',dbo.fnDiasenMes('" & Fecha & "'),"
                    ' HORASLABORALES is minutes divided by 60 with any decimal comma turned into a
                    ' point, so 90 minutes gives 1.5.
                    sql += vbCrLf & "'" & row.Item("FECHA") & "', " & row.Item("CODMOVIMIENTO") & "," & row.Item("MINUTOS") & "," & (Val(row.Item("MINUTOS")) / 60).ToString.Replace(",", ".") & "," & Sucursal & "," & EmpCodigo & "," & vbCrLf & Codusuario & ", GETDATE(), 0)" & vbCrLf


                End If
            Next

            ' If no row was selected, the batch still runs and returns @CODIGO, and the audit
            ' records a count of 0.
            sql += "SELECT @CODIGO"
            cmd.CommandText = sql
            dr = cmd.ExecuteReader
            dr.Read()
            ' The batch's last result is SELECT @CODIGO, taken as text for the audit key.
            Dim codigoStr As String = dr.Item(0)
            dr.Close()
            auditoria.InsertarTabla("HORAIMPORTACIONDIARIO", codigoStr, "Cantidad de registos importados =" & filas, 1, 0, 0, Codusuario, EmpCodigo, cmd)
            myTrans.Commit()
        Catch ex As Exception
            MsgBox(ex.ToString)
            ' A failed rollback is ignored, so the connection is still closed and False is
            ' returned.
            Try
                myTrans.Rollback("InsertarHoraIportacionDiario")
            Catch excn As Exception
            End Try
            ser.Cerrar(sqlc)
            Return False
        End Try
        ser.Cerrar(sqlc)

        Return True
    End Function
    ''' <summary>
    ''' Rebuilds HORAIMPORTACIONDIARIO from MARCACIONTXT for FECHA1..FECHA2 in two batches under one
    ''' transaction. First it removes the rows in the range that no payroll movement of the same
    ''' type covers. Then a cursor inserts one row for each MARCACIONTXT entry with a non-zero
    ''' movement code, unless an equal row already exists. Rows that survive the delete therefore
    ''' block their own duplicates. Returns the count that ExecuteNonQuery reports for the second
    ''' batch, or 0 after an error.
    ''' </summary>
    Public Function ImportarPedidosHorasDiarias(archivoDestino As String, archivo As String, ip As String, FECHA1 As String, FECHA2 As String, EMPCODIGO As Int64, CODUSUARIO As Int64, condiciones As String) As Integer
        Try

            Dim número As Integer = 0     'Número de actualizaciones realizadas
            Dim Consulta As String = ""
            ser.Abrir(sqlc)
            ' Both batches run in this one transaction, so a failure in the insert cursor also
            ' brings back the rows the delete removed.
            myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarHoraImportacionDiario")
            cmd.Connection = sqlc
            cmd.Transaction = myTrans

            Consulta = ""
            ' condiciones goes in raw between the date filter and NOT EXISTS, so it must be empty
            ' or begin with AND and use columns of HORAIMPORTACIONDIARIO under the alias SUB.
            Consulta = " DELETE HORAIMPORTACIONDIARIO  " & vbCrLf & _
                        " FROM HORAIMPORTACIONDIARIO SUB " & vbCrLf & _
                        " WHERE FECHADESDE >= '" & FECHA1 & "' and FECHAHASTA <= '" & FECHA2 & "' " & vbCrLf & _
                        condiciones & vbCrLf & _
                        " AND NOT EXISTS (SELECT H.CODMOVI FROM MOVISUELDO H " & vbCrLf & _
                        "						INNER JOIN MOVISUELDODETALLE D ON H.CODMOVI = D.CODMOVI " & vbCrLf & _
                        "						WHERE D.CODEMPLEADO = SUB.CODEMPLEADO  " & vbCrLf & _
                        "						AND FECHAMOVI BETWEEN SUB.FECHADESDE AND SUB.FECHAHASTA " & vbCrLf & _
                        "						AND CODTIPOMOV = SUB.CODMOVI ) "

            cmd.CommandText = Consulta
            ' The delete's row count is discarded; only the count from the insert batch is
            ' returned.
            cmd.ExecuteNonQuery()

            Consulta = ""
            ' Each source row maps its numeric CODMOVI to CODTIPOMOV through NUMTIPOMOV. A code
            ' with no match becomes NULL and is dropped by the outer WHERE. HORAS text with a
            ' decimal comma is cast to NUMERIC. FECHADESDE comes from FECHA1 and FECHAHASTA from
            ' the source row. Each insert takes MAX(CODHORADIARIO) and adds 1, so new keys
            ' continue from the largest existing one.
            Consulta = " DECLARE @CODHORARIO AS NUMERIC(18,0), @CODEMPLEADO AS NUMERIC(18,0), @FECHADESDE AS DATE  " & vbCrLf & _
            " ,@FECHAHASTA AS DATE, @FECHA AS DATE, @CODMOVI AS NUMERIC(18,0), @CANTIDADMINUTOS AS FLOAT, @HORASLABORALES AS NUMERIC(18,5)  " & vbCrLf & _
            " ,@CODSUCURSAL AS NUMERIC(18,0) ,@CODUSUARIO AS NUMERIC(18,0) , @CODEMPRESA AS NUMERIC(18,0)  " & vbCrLf & _
            " SET @CODUSUARIO = " & CODUSUARIO & vbCrLf & _
            " SET @CODEMPRESA = " & EMPCODIGO & vbCrLf & _
            " " & vbCrLf & _
            " DECLARE HORAS CURSOR FOR " & vbCrLf & _
            " " & vbCrLf & _
              " SELECT CODEMPLEADO,FECHADESDE,FECHAHASTA, FECHA, CODMOVI, CANTIDADMINUTOS, HORASLABORALES, CODSUCURSAL " & vbCrLf & _
              "  FROM ( " & vbCrLf & _
              "		SELECT   " & vbCrLf & _
              "		CAST(CODEMPLEADO AS NUMERIC(18,0)) AS CODEMPLEADO, " & vbCrLf & _
              "		CAST('" & FECHA1 & "' AS DATE) AS FECHADESDE,  CAST(FECHAHASTA AS DATE) AS FECHAHASTA, " & vbCrLf & _
              "		CAST(FECHA AS DATE) AS FECHA, (select codtipomov from TIPOMOVIMIENTOSUELDO  where numtipomov= CAST(CODMOVI AS NUMERIC(18,0))) as  CODMOVI, " & vbCrLf & _
              "		CAST(REPLACE(HORAS,',','.') AS NUMERIC(18,5)) AS CANTIDADMINUTOS, " & vbCrLf & _
              "" & vbCrLf & _
              "		(SELECT RTRIM(HORASLABORALES) AS DESCRIPCION FROM HORARIO " & _
              " WHERE FECHADESDE BETWEEN CAST('" & FECHA1 & "' AS DATETIME) " & vbCrLf & _
              "					AND CAST('" & FECHA2 & "' AS DATETIME)  AND CODEMPLEADO = M.CODEMPLEADO) AS HORASLABORALES, " & vbCrLf & _
              "" & vbCrLf & _
              "		(SELECT CODSUCURSAL FROM EMPLEADO WHERE CODEMPLEADO = M.CODEMPLEADO) AS CODSUCURSAL " & vbCrLf & _
              "		,(SELECT CODEMPRESA FROM EMPLEADO WHERE CODEMPLEADO = M.CODEMPLEADO) AS CODEMPRESA, " & vbCrLf & _
              "		 " & CODUSUARIO & " AS CODUSUARIO,  GETDATE() AS FECGRA " & vbCrLf & _
              "" & vbCrLf & _
              "		FROM MARCACIONTXT M  " & vbCrLf & _
              "                WHERE M.CODMOVI <> 0 " & vbCrLf & _
              "		)  AS SUB " & vbCrLf & _
              "" & vbCrLf & _
              "	WHERE CODMOVI IS NOT NULL " & condiciones & vbCrLf & _
              " /* NOT EXISTS( " & vbCrLf & _
              "						SELECT H.CODMOVI FROM MOVISUELDO H " & vbCrLf & _
              "						INNER JOIN MOVISUELDODETALLE D ON H.CODMOVI = D.CODMOVI " & vbCrLf & _
              "						WHERE D.CODEMPLEADO = SUB.CODEMPLEADO " & vbCrLf & _
              "						AND FECHAMOVI BETWEEN SUB.FECHADESDE AND SUB.FECHAHASTA " & vbCrLf & _
              "						AND CODTIPOMOV = SUB.CODMOVI " & condiciones & vbCrLf & _
              "						) " & condiciones & vbCrLf & _
              " */  ORDER BY CODEMPLEADO" & vbCrLf & _
              " BEGIN " & vbCrLf & _
              " OPEN HORAS " & vbCrLf & _
              " FETCH NEXT FROM HORAS INTO  " & vbCrLf & _
              " 						@CODEMPLEADO, " & vbCrLf & _
              " 						@FECHADESDE, " & vbCrLf & _
              " 						@FECHAHASTA, " & vbCrLf & _
              " 						@FECHA, " & vbCrLf & _
              "						@CODMOVI, " & vbCrLf & _
              "						@CANTIDADMINUTOS, " & vbCrLf & _
              "						@HORASLABORALES, " & vbCrLf & _
              "						@CODSUCURSAL " & vbCrLf & _
              " WHILE @@FETCH_STATUS = 0 " & vbCrLf & _
              "    BEGIN " & vbCrLf & _
              "       IF NOT EXISTS (SELECT CODHORADIARIO FROM HORAIMPORTACIONDIARIO H WHERE CODEMPLEADO = @CODEMPLEADO AND " & vbCrLf & _
              "		        FECHADESDE >= @FECHADESDE AND FECHAHASTA <= @FECHAHASTA AND FECHA = @FECHA AND CODMOVI = @CODMOVI " & vbCrLf & _
              "		        AND CODSUCURSAL = @CODSUCURSAL) " & vbCrLf & _
              "       BEGIN " & vbCrLf & _
              " " & vbCrLf & _
              "            SET @CODHORARIO =  (SELECT ISNULL(MAX(CODHORADIARIO),0) FROM HORAIMPORTACIONDIARIO)   " & vbCrLf & _
              " " & vbCrLf & _
              "           INSERT INTO " & vbCrLf & _
              "           HORAIMPORTACIONDIARIO(CODHORADIARIO,CODEMPLEADO,FECHADESDE,FECHAHASTA,  FECHA,CODMOVI,CANTIDADMINUTOS,  " & vbCrLf & _
              "			             HORASLABORALES,CODSUCURSAL,CODEMPRESA,CODUSUARIO,FECGRA)   " & vbCrLf & _
              " " & vbCrLf & _
              "           VALUES(@CODHORARIO +1,@CODEMPLEADO,@FECHADESDE,@FECHAHASTA, @FECHA, @CODMOVI,@CANTIDADMINUTOS,@HORASLABORALES,@CODSUCURSAL " & vbCrLf & _
              "	                ,@CODEMPRESA,@CODUSUARIO,GETDATE()) " & vbCrLf & _
              " " & vbCrLf & _
              "       END " & vbCrLf & _
              " " & vbCrLf & _
              " FETCH NEXT FROM HORAS INTO  " & vbCrLf & _
              "					        @CODEMPLEADO,  " & vbCrLf & _
              "					        @FECHADESDE,  " & vbCrLf & _
              "					        @FECHAHASTA,  " & vbCrLf & _
              "    						@FECHA, " & vbCrLf & _
              "					        @CODMOVI, " & vbCrLf & _
              "					        @CANTIDADMINUTOS, " & vbCrLf & _
              "					        @HORASLABORALES, " & vbCrLf & _
              "					        @CODSUCURSAL " & vbCrLf & _
              " END " & vbCrLf & _
              " " & vbCrLf & _
              " CLOSE HORAS " & vbCrLf & _
              " DEALLOCATE HORAS  " & vbCrLf & _
              " " & vbCrLf & _
              "END "
            cmd.CommandText = Consulta
            ' CommandTimeout is in seconds, so this allows 60000 seconds for the cursor batch.
            cmd.CommandTimeout = 60000
            número = cmd.ExecuteNonQuery()
            auditoria.InsertarTabla("Hora Importación", "Desde " & FECHA1 & " hasta " & FECHA2, "importacion de HORAS TOTALES horaimportacion", 1, 0, 0, CODUSUARIO, EMPCODIGO, cmd)

            myTrans.Commit()
            Return número

        Catch ex As Exception


            MsgBox(ex.ToString)

            myTrans.Rollback("InsertarHoraImportacionDiario")
            Return 0
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>
    ''' Writes the selected rows of DT (first column "1") into HORAIMPORTACIONDIARIO as generated
    ''' rows (GENERADO = 1) for FechaDesde..FechaHasta, and skips any row whose stored record is
    ''' already authorized. Returns two counts: element 0 is the rows written, element 1 the rows
    ''' skipped as authorized. All deletes and inserts run as one batch inside one transaction.
    ''' </summary>
    Public Function ImportarMarcacionesDiarias(ByRef DT As System.Data.DataTable, FechaDesde As String, FechaHasta As String, Sucursal As String, EMPCODIGO As Int64, CODUSUARIO As Int64) As Int64()
        Try
            Dim número As Integer = 0     'Número de actualizaciones realizadas
            Dim númeroREGS As Integer = 0
            Dim Consulta As String = ""
            ser.Abrir(sqlc)
            myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarHoraIportacionDiario")
            cmd.Connection = sqlc
            cmd.Transaction = myTrans
            ' Cleared once at the start, because each selected row adds its own @pObs parameter
            ' while the batch text is being built.
            cmd.Parameters.Clear()
            Consulta = "DECLARE @CODIGO AS NUMERIC(18,0)" & vbCrLf & _
                       "SET @CODIGO = (SELECT ISNULL(MAX(CODHORADIARIO), 0) + 1 FROM HORAIMPORTACIONDIARIO)" & vbCrLf
            Dim f As New Funcion.Funcion()
            For Each row As DataRow In DT.Rows
                ' Rows whose first column is anything other than "1" are ignored and counted in
                ' neither total.
                If row(0) = "1" Then

                    ' Descripcion_Tabla receives the row's employee, date and movement code, and
                    ' ISNULL makes a missing flag read as "0". A result of "1" means the stored
                    ' row is authorized and is left as it is.
                    Dim autorizado As String = f.Descripcion_Tabla("ISNULL(AUTORIZADO, '0')", "HORAIMPORTACIONDIARIO", "CODEMPLEADO = " & row("CODEMPLEADO") & " And CAST(FECHA AS DATE) = '" & row("FECHA") & "' AND CODMOVI ", row("CODMOVIMIENTO"), EMPCODIGO)
                    If autorizado = "1" Then
                        númeroREGS += 1
                    Else
                        ' Only a previously generated row for the same employee, date and movement
                        ' is deleted before the insert; rows with other GENERADO values stay in
                        ' place.
                        Consulta += "DELETE FROM HORAIMPORTACIONDIARIO WHERE GENERADO = 1 AND CODEMPLEADO = " & row.Item("CODEMPLEADO") & " And CAST(FECHA As Date) = '" & row("FECHA") & "' AND CODMOVI = " & row.Item("CODMOVIMIENTO") & vbCrLf
                        número += 1
                        Consulta += "INSERT INTO HORAIMPORTACIONDIARIO(CODHORADIARIO,CODEMPLEADO, NUMMOVIMIENTO, FECHADESDE,FECHAHASTA, FECHA,CODMOVI,CANTIDADMINUTOS,  " & vbCrLf & _
                                    "HORASLABORALES,CODSUCURSAL,CODEMPRESA,CODUSUARIO,FECGRA, GENERADO, OBSERVACION) VALUES " & vbCrLf & _
                                    "(@CODIGO, " & row.Item("CODEMPLEADO") & ", " & DT.Rows.IndexOf(row) + 1 & ",'" & FechaDesde & "','" & FechaHasta & "'," & vbCrLf

                        ' The observation is bound through a parameter named after the row index,
                        ' such as @pObs4 for the fifth row, so each row's text has its own name
                        ' within the one command. HORASLABORALES is MINUTOS/60 with a decimal
                        ' point, so 90 gives 1.5.
                        Consulta += "'" & row.Item("FECHA") & "', " & row.Item("CODMOVIMIENTO") & "," & row.Item("MINUTOS") & "," & (Val(row.Item("MINUTOS")) / 60).ToString.Replace(",", ".") & "," & Sucursal & "," & EMPCODIGO & "," & vbCrLf & CODUSUARIO & ", GETDATE(), 1, @pObs" & DT.Rows.IndexOf(row) & ")" & vbCrLf
                        ' Convert.ToString turns a DBNull OBS into an empty string.
                        cmd.Parameters.AddWithValue("@pObs" & DT.Rows.IndexOf(row), Convert.ToString(row.Item("OBS")))
                    End If
                End If
            Next

            ' The batch ends with SELECT @CODIGO, so ExecuteReader runs every appended DELETE and
            ' INSERT and then returns the code used as the audit key.
            Consulta += "SELECT @CODIGO"
            cmd.CommandText = Consulta
            dr = cmd.ExecuteReader()
            dr.Read()
            Dim Codigo As String = dr(0)
            dr.Close()
            auditoria.InsertarTabla("HORAIMPORTACIONDIARIO", Codigo, "Cantidad de registos procesados =" & número, 1, 0, 0, CODUSUARIO, EMPCODIGO, cmd)
            myTrans.Commit()
            ' New Int64(1) allocates two elements, index 0 and index 1.
            Dim cantidades() As Int64 = New Int64(1) {}
            cantidades(0) = número
            cantidades(1) = númeroREGS

            Return cantidades
        Catch ex As Exception
            MsgBox(ex.ToString)
            myTrans.Rollback("InsertarHoraIportacionDiario")
            ' After a rollback, an array of zeros is returned, so the caller sees no rows written
            ' or skipped.
            Return New Int64(2) {}
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function
    ''' <summary>
    ''' Rebuilds the period summary table HORAIMPORTACION for FECHA1..FECHA2 from
    ''' MARCACIONTXTRESUMEN, using the same delete-then-cursor steps as ImportarPedidosHorasDiarias.
    ''' A row is protected from deletion, and a source row is kept out of the insert, when the
    ''' employee has a matching payroll movement or a PROCESOCIERRE entry whose range is exactly
    ''' FECHA1..FECHA2. Returns the count reported for the insert batch, or 0 after an error.
    ''' </summary>
    Public Function ImportarPedidos(archivoDestino As String, archivo As String, ip As String, FECHA1 As String, FECHA2 As String, EMPCODIGO As Int64, CODUSUARIO As Int64, condiciones As String) As Integer
        Try

            Dim número As Integer = 0     'Número de actualizaciones realizadas
            Dim Consulta As String = ""
            ser.Abrir(sqlc)
            myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarHoraIportacionResumen")
            cmd.Connection = sqlc
            cmd.Transaction = myTrans

            Consulta = ""
            ' condiciones is added raw after the date filter here and again in the insert batch,
            ' so the one fragment must suit both statements.
            Consulta = " DELETE HORAIMPORTACION  " & vbCrLf & _
                        " FROM HORAIMPORTACION SUB " & vbCrLf & _
                        " WHERE FECHADESDE >= '" & FECHA1 & "' and FECHAHASTA <= '" & FECHA2 & "' " & vbCrLf & condiciones & vbCrLf & _
                        " AND  " & vbCrLf & _
                        "    NOT EXISTS (SELECT H.CODMOVI FROM MOVISUELDO H " & vbCrLf & _
                        "						INNER JOIN MOVISUELDODETALLE D ON H.CODMOVI = D.CODMOVI " & vbCrLf & _
                        "						WHERE D.CODEMPLEADO = SUB.CODEMPLEADO  " & vbCrLf & _
                        "						AND FECHAMOVI BETWEEN SUB.FECHADESDE AND SUB.FECHAHASTA " & vbCrLf & _
                        "						AND CODTIPOMOV = SUB.CODMOVI ) " & vbCrLf & _
                        "   and " & vbCrLf & _
                        "    NOT EXISTS (SELECT codcierre FROM procesocierre H " & vbCrLf & _
                        "						WHERE H.CODEMPLEADO = SUB.CODEMPLEADO  " & vbCrLf & _
                        "						AND h.fechadesde = '" & FECHA1 & "' and h.FECHAhasta = '" & FECHA2 & "'  " & vbCrLf & _
                        "						/*AND CODTIPOMOV = SUB.CODMOVI*/ ) " & vbCrLf & _
                        " "

            cmd.CommandText = Consulta
            cmd.ExecuteNonQuery()

            Consulta = ""
            ' For employee codes longer than three digits, the movement number is read as 6
            ' characters from position 6; for other codes it is 5 characters from position 9. The
            ' quantity is the text from position 18 onward, cast to NUMERIC(18,5). Each insert
            ' takes MAX(CODHORAIMPORTACION) and adds 1.
            Consulta = " DECLARE @CODHORARIO AS NUMERIC(18,0), @CODEMPLEADO AS NUMERIC(18,0), @FECHADESDE AS DATE  " & vbCrLf & _
                        " ,@FECHAHASTA AS DATE, @CODMOVI AS NUMERIC(18,0), @CANTIDADMINUTOS AS FLOAT, @HORASLABORALES AS NUMERIC(18,5)  " & vbCrLf & _
                        " ,@CODSUCURSAL AS NUMERIC(18,0) ,@CODUSUARIO AS NUMERIC(18,0) , @CODEMPRESA AS NUMERIC(18,0)  " & vbCrLf & _
                        " SET @CODUSUARIO = " & CODUSUARIO & vbCrLf & _
                        " SET @CODEMPRESA = " & EMPCODIGO & vbCrLf & _
                        " " & vbCrLf & _
                        "DECLARE HORAS CURSOR FOR " & vbCrLf & _
                        "	SELECT CODEMPLEADO,FECHADESDE,FECHAHASTA,CODMOVI,CANTIDADMINUTOS,HORASLABORALES,codSucursal " & vbCrLf & _
                        " 	FROM ( " & vbCrLf & _
                        " " & vbCrLf & _
                        "			SELECT " & vbCrLf & _
                        "" & vbCrLf & _
                        "			CAST(M.CODEMPLEADO AS NUMERIC(18,0)) AS CODEMPLEADO, " & vbCrLf & _
                        " " & vbCrLf & _
                        "			   CAST(' " & FECHA1 & " ' AS DATE) AS FECHADESDE, CAST(' " & FECHA2 & " ' AS DATE) AS FECHAHASTA, " & vbCrLf & _
                        " " & vbCrLf & _
                        "			   CASE WHEN LEN(CAST(M.CODEMPLEADO AS NUMERIC(18,0))) > 3 THEN " & vbCrLf & _
                        "						 (SELECT CODTIPOMOV FROM TIPOMOVIMIENTOSUELDO WHERE NUMTIPOMOV = LTRIM(SUBSTRING(M.CANTIDADMINUTOS,6,6))) " & vbCrLf & _
                        "			   ELSE (SELECT CODTIPOMOV FROM TIPOMOVIMIENTOSUELDO WHERE NUMTIPOMOV = LTRIM(SUBSTRING(M.CANTIDADMINUTOS,9,5))) " & vbCrLf & _
                        "			   END AS CODMOVI,  " & vbCrLf & _
                        " " & vbCrLf & _
                        "			   CAST(RTRIM(LTRIM(SUBSTRING(M.CANTIDADMINUTOS,18,LEN(M.CANTIDADMINUTOS)))) AS NUMERIC(18,5)) AS CANTIDADMINUTOS, " & vbCrLf & _
                        "			   ISNULL((SELECT HORASLABORALES FROM HORARIO WHERE FECHADESDE BETWEEN CAST('" & FECHA1 & "' AS DATE)	" & vbCrLf & _
                        "  					   AND CAST('" & FECHA2 & "' AS DATE) AND CODEMPLEADO = M.CODEMPLEADO),0) " & vbCrLf & _
                        "			   AS HORASLABORALES," & vbCrLf & _
                        "			   (SELECT CODSUCURSAL FROM EMPLEADO WHERE CODEMPLEADO = M.CODEMPLEADO) AS CODSUCURSAL, " & EMPCODIGO & " AS CODEMPRESA, " & CODUSUARIO & "  AS CODUSUARIO,  " & vbCrLf & _
                        "			   GETDATE() AS FECGRA  " & vbCrLf & _
                        "                " & vbCrLf & _
                        "  			FROM MARCACIONTXTRESUMEN M   " & vbCrLf & _
                        "" & vbCrLf & _
                        "	    	) AS SUB " & vbCrLf & _
                        "" & vbCrLf & _
                        "	WHERE CODMOVI IS NOT NULL AND NOT EXISTS( " & vbCrLf & _
                        "						SELECT H.CODMOVI FROM MOVISUELDO H " & vbCrLf & _
                        "						INNER JOIN MOVISUELDODETALLE D ON H.CODMOVI = D.CODMOVI " & vbCrLf & _
                        "						WHERE D.CODEMPLEADO = SUB.CODEMPLEADO " & vbCrLf & _
                        "						AND FECHAMOVI BETWEEN SUB.FECHADESDE AND SUB.FECHAHASTA " & vbCrLf & _
                        "						AND CODTIPOMOV = SUB.CODMOVI " & condiciones & vbCrLf & _
                        "						) " & condiciones & vbCrLf & _
                        "  and " & vbCrLf & _
                        "    NOT EXISTS (SELECT codcierre FROM procesocierre H " & vbCrLf & _
                        "						WHERE H.CODEMPLEADO = SUB.CODEMPLEADO  " & vbCrLf & _
                        "						AND h.fechadesde = '" & FECHA1 & "' and h.FECHAhasta = '" & FECHA2 & "'  " & vbCrLf & _
                        "						/*AND CODTIPOMOV = SUB.CODMOVI*/ ) " & vbCrLf & _
                        " " & vbCrLf & _
                        " ORDER BY CODEMPLEADO" & vbCrLf & _
                        " BEGIN " & vbCrLf & _
                        " OPEN HORAS " & vbCrLf & _
                        " FETCH NEXT FROM HORAS INTO  " & vbCrLf & _
                        " 						@CODEMPLEADO, " & vbCrLf & _
                        " 						@FECHADESDE, " & vbCrLf & _
                        " 						@FECHAHASTA, " & vbCrLf & _
                        "						@CODMOVI, " & vbCrLf & _
                        "						@CANTIDADMINUTOS, " & vbCrLf & _
                        "						@HORASLABORALES, " & vbCrLf & _
                        "						@CODSUCURSAL " & vbCrLf & _
                        " WHILE @@FETCH_STATUS = 0 " & vbCrLf & _
                        "    BEGIN " & vbCrLf & _
                        "       IF NOT EXISTS (SELECT CODHORAIMPORTACION FROM HORAIMPORTACION H WHERE CODEMPLEADO = @CODEMPLEADO AND " & vbCrLf & _
                        "		        FECHADESDE >= @FECHADESDE AND FECHAHASTA <= @FECHAHASTA AND CODMOVI = @CODMOVI " & vbCrLf & _
                        "		        AND CODSUCURSAL = @CODSUCURSAL) " & vbCrLf & _
                        "       BEGIN " & vbCrLf & _
                        " " & vbCrLf & _
                        "           SET @CODHORARIO =  (SELECT ISNULL(MAX(CODHORAIMPORTACION),0) FROM HORAIMPORTACION)   " & vbCrLf & _
                        " " & vbCrLf & _
                        "           INSERT INTO " & vbCrLf & _
                        "           HORAIMPORTACION(CODHORAIMPORTACION,CODEMPLEADO,FECHADESDE  " & vbCrLf & _
                        "			               ,FECHAHASTA,CODMOVI,CANTIDADMINUTOS,HORASLABORALES,  " & vbCrLf & _
                        "			                 CODSUCURSAL,CODEMPRESA,CODUSUARIO,FECGRA) " & vbCrLf & _
                        " " & vbCrLf & _
                        "           VALUES(@CODHORARIO +1,@CODEMPLEADO,@FECHADESDE,@FECHAHASTA,@CODMOVI,@CANTIDADMINUTOS,@HORASLABORALES,@CODSUCURSAL " & vbCrLf & _
                        "	                ,@CODEMPRESA,@CODUSUARIO,GETDATE()) " & vbCrLf & _
                        " " & vbCrLf & _
                        "       END " & vbCrLf & _
                        " " & vbCrLf & _
                        " FETCH NEXT FROM HORAS INTO  " & vbCrLf & _
                        "					        @CODEMPLEADO,  " & vbCrLf & _
                        "					        @FECHADESDE,  " & vbCrLf & _
                        "					        @FECHAHASTA,  " & vbCrLf & _
                        "					        @CODMOVI, " & vbCrLf & _
                        "					        @CANTIDADMINUTOS, " & vbCrLf & _
                        "					        @HORASLABORALES, " & vbCrLf & _
                        "					        @CODSUCURSAL " & vbCrLf & _
                        " END " & vbCrLf & _
                        " " & vbCrLf & _
                        " CLOSE HORAS " & vbCrLf & _
                        " DEALLOCATE HORAS  " & vbCrLf & _
                        " " & vbCrLf & _
                        "END "
            cmd.CommandText = Consulta
            ' The timeout in seconds is set very high, so the client effectively never cuts off
            ' the cursor batch.
            cmd.CommandTimeout = 999999999
            número = cmd.ExecuteNonQuery()
            auditoria.InsertarTabla("Hora Importación", "Desde " & FECHA1 & " hasta " & FECHA2, "importacion de HORAS TOTALES horaimportacion", 1, 0, 0, CODUSUARIO, EMPCODIGO, cmd)

            myTrans.Commit()
            Return número

        Catch ex As Exception


            MsgBox(ex.ToString)

            myTrans.Rollback("InsertarHoraIportacionResumen")
            Return 0
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function
    ''' <summary>
    ''' Turns a Decimal into text with a decimal point by removing dots and then replacing the
    ''' comma. Under a culture that writes 1234,5 the result is "1234.5".
    ''' </summary>
    Private Function decimalToSql(valor As Decimal) As String
        Dim t = valor.ToString()
        t = t.Replace(".", "").Replace(",", ".")
        Return t
    End Function
    ''' <summary>
    ''' Returns the prices of one product for one company. With opcion 0 it gives the full detail,
    ''' including list, branch, currency, priority and product, with display columns that join
    ''' number and description. Any other opcion gives a short view of list, currency and price. In
    ''' both, PRECIOBRUTO is the sale price times the IVA coefficient of the product, so 100 with a
    ''' coefficient of 1.10 gives 110.
    ''' </summary>
    Public Function CargarPrecio(codigo_de_busqueda As Int64, canDecimales As Integer, empcodigo As Int64, Optional opcion As Integer = 0) As DataTable
        Dim dtDetalles_Precios As New DataTable("LISTAPRECIO")
        dtDetalles_Precios.Rows.Clear()
        ser.Abrir(sqlc)
        ' opcion defaults to 0, so callers that omit it get the detailed view.
        If opcion = 0 Then
            sql = ""
            ' The inner joins drop prices that lack a matching branch, currency, priority, product
            ' or IVA row. A missing list only leaves the list columns empty, because TIPOLISTA is
            ' a left join.
            sql = "SELECT PR.CODLISTA AS CODTIPOCLIENTE,  " & _
                  "RTRIM(TC.NUMLISTA), " & _
                  "RTRIM(TC.DESLISTA) AS LISTAPRECIO,  " & _
                  "PR.CODSUCURSAL,RTRIM(S.NUMSUCURSAL) + '-' + RTRIM(S.DESSUCURSAL) AS NUMSUCURSAL,  " & _
                  "PR.CODMONEDA, RTRIM(M.NUMMONEDA), RTRIM(M.DESMONEDA) AS MONEDA,  " & _
                  "RTRIM(TC.NUMLISTA) + ' - ' + RTRIM(TC.DESLISTA) AS NUMTIPOCLIENTE,  " & _
                  "RTRIM(M.NUMMONEDA) + ' - ' + RTRIM(M.DESMONEDA) AS NUMMONEDA,  " & _
                  "PR.CODPRIORIDAD,RTRIM(PP.NUMPRIORIDAD), RTRIM(PP.DESPRIORIDAD) AS PRIORIDAD,  " & _
                  "PR.CODPRODUCTO,RTRIM(PO.CODIGOBARRA) AS CODIGOBARRA,RTRIM(PO.DESPRODUCTO) AS DESPRODUCTO,  " & _
                  "PR.CODUSUARIO, PR.CODEMPRESA, PR.PRECIOVENTA AS PRECIOVENTA,  " & _
                  "RTRIM(PP.NUMPRIORIDAD) + ' - ' + RTRIM(PP.DESPRIORIDAD) AS NUMPRIORIDAD,  " & _
                  "PR.PRECIOVENTA AS PRECIONETO, PR.PRECIOVENTA * I.COHEFICIENTE  AS PRECIOBRUTO, PR.FECGRA, PR.CODLISTA  " & _
                  "FROM PRECIO PR  " & _
                  "INNER JOIN SUCURSAL S ON PR.CODSUCURSAL = S.CODSUCURSAL  " & _
                  "INNER JOIN MONEDA M ON PR.CODMONEDA = M.CODMONEDA  " & _
                  "INNER JOIN PRECIOPRIORIDAD PP ON PR.CODPRIORIDAD = PP.CODPRIORIDAD  " & _
                  "INNER JOIN PRODUCTOS PO ON PR.CODPRODUCTO  = PO.CODPRODUCTO  " & _
                  "INNER JOIN IVA I  ON PO.CODIVA = I.CODIVA   " & _
                  "LEFT OUTER JOIN TIPOLISTA TC ON PR.CODLISTA = TC.CODLISTA  " & _
                  "WHERE PR.CODPRODUCTO = " & codigo_de_busqueda & " AND PR.CODEMPRESA = " & empcodigo & " "

        Else
            sql = ""
            ' ISNULL makes LISTA read " - " instead of NULL when the price has no list.
            sql = " SELECT ISNULL(RTRIM(TC.NUMLISTA),'') + ' - ' + ISNULL(RTRIM(TC.DESLISTA),'') AS LISTA, " & _
    " PR.CODMONEDA AS CODMONEDA, RTRIM(M.NUMMONEDA) AS NUMMONEDA, RTRIM(M.DESMONEDA) AS MONEDA, " & _
    " PR.PRECIOVENTA AS PRECIOVENTA, PR.PRECIOVENTA * I.COHEFICIENTE  AS PRECIOBRUTO " & _
    " FROM PRECIO PR  " & _
    "INNER JOIN MONEDA M ON PR.CODMONEDA = M.CODMONEDA  " & _
    "INNER JOIN PRODUCTOS PO ON PR.CODPRODUCTO  = PO.CODPRODUCTO  " & _
    "INNER JOIN IVA I  ON PO.CODIVA = I.CODIVA   " & _
    "LEFT OUTER JOIN TIPOLISTA TC ON PR.CODLISTA = TC.CODLISTA  WHERE PR.CODPRODUCTO = " & codigo_de_busqueda & " AND PR.CODEMPRESA = " & empcodigo & " "
        End If



        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(dtDetalles_Precios)
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try

        Return dtDetalles_Precios
    End Function
    ''' <summary>
    ''' Lists the stock of one product per branch, leaving out branches whose quantity is zero or
    ''' NULL, ordered by branch number.
    ''' </summary>
    Public Function CargarExistencia(codigo_de_busqueda As Int64, canDecimales As Integer, empcodigo As Int64, Optional opcion As Integer = 0) As DataTable
        Dim dtExistencia As New DataTable("EXISTENCIA")
        dtExistencia.Rows.Clear()
        ser.Abrir(sqlc)

        sql = ""
        sql = " SELECT RTRIM(S.NUMSUCURSAL) + '-' +  RTRIM(S.DESSUCURSAL) AS SUCURSAL, ISNULL(PS.CANTIDAD,0) AS CANTIDAD " & _
              " FROM PRODUCTOSUCURSAL PS " & _
              " INNER JOIN SUCURSAL S ON PS.CODSUCURSAL = S.CODSUCURSAL " & _
              " WHERE PS.CODPRODUCTO = " & codigo_de_busqueda & " AND PS.CANTIDAD <> 0 " & _
              " ORDER BY S.NUMSUCURSAL "

        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(dtExistencia)
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try

        Return dtExistencia
    End Function
    ''' <summary>
    ''' Deletes the HORAIMPORTACION rows of a company whose FECHADESDE lies between fecha1 and
    ''' fecha2, further narrowed by condiciones. It audits the deletion and returns the row count
    ''' that the delete reported. On error it shows the message, rolls back and returns 0.
    ''' </summary>
    Public Function revertir(fecha1 As String, fecha2 As String, codempresa As Int64, codusuario As Int64, condiciones As String) As Int64
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarImportacion")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        Try
            sql = ""
            ' condiciones is added after the date range, so it must be empty or begin with AND.
            ' Casting a date-only string to DATETIME gives midnight, so the range ends at the
            ' start of fecha2.
            sql = " DELETE FROM HORAIMPORTACION " & vbCrLf & _
                  " WHERE CODEMPRESA = " & codempresa & " " & vbCrLf & _
                  " AND FECHADESDE BETWEEN CAST('" & fecha1 & "' AS DATETIME) AND CAST('" & fecha2 & "' AS DATETIME) " & condiciones
            cmd.CommandText = sql
            Dim filas As Integer = cmd.ExecuteNonQuery()
            cmd.ExecuteNonQuery()
            auditoria.InsertarTabla("Hora Importación", "Desde " & fecha1 & " hasta " & fecha2, "eliminación del registro HORAS TOTALES horaimportacion", 0, 0, 1, codusuario, codempresa, cmd)

            myTrans.Commit()
            Return filas

        Catch ex As Exception
            MsgBox(ex.ToString(), , "Error")
            Try
                myTrans.Rollback("EliminarImportacion")
            Catch excn As Exception
                If Not myTrans.Connection Is Nothing Then
                    Return 0
                End If
            End Try
            Return 0
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>
    ''' Deletes every HORAIMPORTACIONDIARIO row of one employee in a company whose FECHADESDE is in
    ''' the same month and year as fecha1. Any fecha1 within a month therefore removes that whole
    ''' month's rows. HORAIMPOR is used only in the audit entry. Returns 1 after commit and 0 after
    ''' an error.
    ''' </summary>
    Public Function EliminarHoraImportacionDiaria(fecha1 As String, fecha2 As String, codempleado As String, codempresa As Int64, HORAIMPOR As Int64, codusuario As Int64) As Integer
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarImportacion")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        Try
            sql = ""
            ' Because only the month and year are compared, the day part of fecha1 makes no
            ' difference.
            sql = "DELETE FROM HORAIMPORTACIONDIARIO " & vbCrLf & _
                  " WHERE CODEMPRESA = " & codempresa & " " & vbCrLf & _
                  " AND CODEMPLEADO = @pCodEmpleado " & vbCrLf & _
                  " AND MONTH(CAST(@pFecha AS DATETIME)) = MONTH(FECHADESDE) AND " & _
                  " YEAR(CAST(@pFecha AS DATETIME)) = YEAR(FECHADESDE) " & vbCrLf
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@pCodEmpleado", If(codempleado, ""))
            cmd.Parameters.AddWithValue("@pFecha", If(fecha1, ""))
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()
            auditoria.InsertarTabla("Hora Importación Diario", HORAIMPOR, "eliminación del registro horaimportacion", 0, 0, 1, codusuario, codempresa, cmd)

            myTrans.Commit()
            Return 1

        Catch ex As Exception
            MsgBox(ex.ToString(), , "Error")
            Try
                myTrans.Rollback("EliminarImportacion")
            Catch excn As Exception
                If Not myTrans.Connection Is Nothing Then
                    Return 0
                End If
            End Try
            Return 0
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>
    ''' For one company, removes the raw markings in MARCACIONTXT for the single day fecha1, and the
    ''' HORAIMPORTACIONDIARIO rows whose FECHADESDE equals fecha1 at midnight. It then writes one
    ''' audit entry per table. BETWEEN with the same value at both ends selects just that day or
    ''' instant.
    ''' </summary>
    Public Function revertirMovimientosImportados(fecha1 As String, codigomovi As String, codempresa As Int64, codusuario As Int64, condiciones As String) As Int64
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarImportacion")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        Try
            sql = ""
            sql = "DELETE FROM MARCACIONTXT " & _
                  " WHERE CODEMPRESA = " & codempresa & " " & vbCrLf & _
                      " AND CAST(FECHA AS DATE) BETWEEN CAST('" & fecha1 & "' AS DATE) AND CAST('" & fecha1 & "' AS DATE)"
            ' The second DELETE is added to the same batch. condiciones narrows only this
            ' statement, so it must be empty or begin with AND and use HORAIMPORTACIONDIARIO
            ' columns.
            sql &= " DELETE FROM HORAIMPORTACIONDIARIO " & vbCrLf & "" & vbCrLf & _
                      " WHERE CODEMPRESA = " & codempresa & " " & vbCrLf & _
                      " AND FECHADESDE BETWEEN CAST('" & fecha1 & "' AS DATETIME) AND CAST('" & fecha1 & "' AS DATETIME) " & condiciones

            cmd.CommandText = sql
            ' ExecuteNonQuery adds up the rows affected by both deletes, so 5 markings and 3 daily
            ' rows return 8.
            Dim filas As Integer = cmd.ExecuteNonQuery()
            auditoria.InsertarTabla("Hora Importación", "Desde " & fecha1 & " hasta " & fecha1, "eliminación del registro HORAS DIARIAS horaimportacion", 0, 0, 1, codusuario, codempresa, cmd)
            ' One audit entry for each table cleared, both written before Commit.
            auditoria.InsertarTabla("MarcacionTXT", "Desde " & fecha1 & " hasta " & fecha1, "eliminación del registro de importacion de marcacionestxt", 0, 0, 1, codusuario, codempresa, cmd)

            myTrans.Commit()
            Return filas

        Catch ex As Exception
            MsgBox(ex.ToString(), , "Error")
            Try
                myTrans.Rollback("EliminarImportacion")
            Catch excn As Exception
                If Not myTrans.Connection Is Nothing Then
                    Return 0
                End If
            End Try
            Return 0
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function
    ''' <summary>
    ''' Lists the PROCESOCIERRE closures of one employee in the month and year of FECHA1, with name
    ''' and with dates formatted by style 103. The inner join with SUCURSAL drops closures whose
    ''' branch has no SUCURSAL row.
    ''' </summary>
    Public Function verificarMovimientosGenerados(FECHA1 As String, FECHA2 As String, CODEMPLEADO As String) As DataTable
        Dim cierre As New DataTable("VERIFICARCIERRE")
        Dim sql As String = ""
        cierre.Rows.Clear()
        ser.Abrir(sqlc)
        sql = _
        " SELECT NUMEMPLEADO, LTRIM(RTRIM(APELLIDO) +''+ RTRIM(NOMBRE)) AS EMPLEADO," & vbCrLf & _
        " CONVERT(VARCHAR(10),P.FECHADESDE,103) AS FEHACHADESDE," & vbCrLf & _
        " CONVERT(VARCHAR(10),P.FECHAHASTA,103) AS FECHAHASTA" & vbCrLf & _
        " FROM PROCESOCIERRE P " & vbCrLf & _
        " INNER JOIN EMPLEADO E ON P.CODEMPLEADO=E.CODEMPLEADO" & vbCrLf & _
        " INNER JOIN SUCURSAL S ON P.CODSUCURSAL=S.CODSUCURSAL" & vbCrLf & _
        " WHERE MONTH(FECHADESDE)=MONTH(@pFecha)" & vbCrLf & _
        " AND YEAR(FECHADESDE)=YEAR(@pFecha) AND P.CODEMPLEADO= @pCodEmpleado "


        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            ' FECHA1 is sent as text and converted by SQL Server inside MONTH() and YEAR(), so it
            ' must be in a format the server's date settings accept.
            cmd.Parameters.AddWithValue("@pFecha", FECHA1 & " ")
            cmd.Parameters.AddWithValue("@pCodEmpleado", If(CODEMPLEADO, ""))
            da = New SqlDataAdapter(cmd)
            da.Fill(cierre)
            cmd.Parameters.Clear()
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try

        Return cierre
    End Function
End Class
