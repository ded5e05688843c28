' Reads and writes vacation notices (a NOTIFICACIONVACACIONES header with
' NOTIFICACIONVACACIONESDETALLE rows) and vacation requests (SOLICITUDVACACION), and keeps the
' employee's pending-day balance, the DIASPENDIENTES column of the detail rows, in step with them.
' The methods share one connection sqlc and one command cmd: a method opens sqlc through
' ser.Abrir, points cmd at it, runs its statements and closes it through ser.Cerrar, so calls must
' not overlap. Writes run in a named transaction and report failure by returning 0 or False. The
' balance is seeded by Insertar, reduced by InsertarSolicitud, overwritten by ModificarSolicitud
' and given back by EliminarSolicitud.
Imports Funcion
Imports BD

Public Class NotificacionVacaciones
    Dim funcion As New Funcion.Funcion
    Dim sistema As New Funcion.Sistema
    Dim ser As New BD.ABD
    ''' <summary>
    ''' sqlc is the connection opened and closed by the methods below; ObtenerDiasPendientes also
    ''' runs on it, so it must already be open when that is called.
    ''' </summary>
    Dim sqlc, sqlc1 As SqlClient.SqlConnection
    ''' <summary>
    ''' cmd is reused by the methods on sqlc, and its Connection, Transaction, CommandText and
    ''' Parameters carry over. Methods clear Parameters before their first statement and keep them
    ''' between later statements, so a follow-up statement can use parameters added earlier.
    ''' </summary>
    Dim cmd, cmd1 As SqlClient.SqlCommand
    Dim myTrans As SqlClient.SqlTransaction
    Dim cnn, cnn2 As SqlClient.SqlConnection
    Dim sql As String
    Dim dtCodigo As New DataTable("CODIGO")
    ''' <summary>
    ''' dtMovimiento is one table instance returned by both DsRecorrerMovimiento and
    ''' DsRecorrerMovimientoSolicitud; each call clears its rows, so a caller holding an earlier
    ''' result sees it emptied and refilled.
    ''' </summary>
    Dim dtMovimiento As New DataTable("MOVIMIENTO")
    ''' <summary>
    ''' direccion ends up as the path of DsInforme.xsd, which NotificacionVacacionesimps reads.
    ''' </summary>
    Dim direccion As String
    Dim ds As DataSet
    Dim dr, drDias As SqlClient.SqlDataReader
    Dim da As SqlClient.SqlDataAdapter



    Sub New()
        cmd = New SqlClient.SqlCommand
        sqlc = New SqlClient.SqlConnection
        'Obtener el path de la aplicación
        Try

            ' When the application path ends in "bin", the last four characters are dropped,
            ' removing the folder name and the separator before it: "C:\App\bin" becomes "C:\App"
            ' and then "C:\App\DsInforme.xsd". A path shorter than three characters makes
            ' Substring throw, and the empty Finally lets that escape from New.
            direccion = sistema.AppPath(False)
            Dim carpeta As String = direccion.Substring(direccion.Length - 3, 3)
            If carpeta = "bin" Then
                direccion = direccion.Substring(0, direccion.Length - 4)
            End If
            direccion = direccion & "\DsInforme.xsd"
        Finally
        End Try
    End Sub

#Region "Movimiento "
    ''' <summary>
    ''' Returns a DataSet whose single table holds the CODNOTIFICACION of the notice with that code,
    ''' so an empty table means the code does not exist. It queries through cnn from ser.Abrir;
    ''' exceptions are swallowed, and the value returned is then whatever ds holds at that point.
    ''' </summary>
    Public Function DsRecorrerCodigo(ByVal codigo As String) As DataSet
        cnn = New SqlClient.SqlConnection

        cnn = ser.Abrir
        dtCodigo.Rows.Clear()
        ser.Abrir(sqlc)
        da = New SqlClient.SqlDataAdapter
        sql = " "

        sql = " SELECT CODNOTIFICACION AS CODNOTIFICACION FROM NOTIFICACIONVACACIONES WHERE CODNOTIFICACION = @CODIGO"
        Try
            da = New SqlClient.SqlDataAdapter(sql, cnn)
            AgregarParametro(da.SelectCommand, "@CODIGO", codigo)
            ds = New DataSet

            da.Fill(ds)

            ser.Cerrar(cnn)
        Catch ex As Exception

        Finally
            ser.Cerrar(cnn)
        End Try


        Return ds
    End Function

    ''' <summary>
    ''' Same lookup against SOLICITUDVACACION; the column is aliased CODNOTIFICACION so callers read
    ''' the result of either method by one column name.
    ''' </summary>
    Public Function DsRecorrerCodigoSolicitud(ByVal codigo As String) As DataSet
        cnn = New SqlClient.SqlConnection

        cnn = ser.Abrir
        dtCodigo.Rows.Clear()
        ser.Abrir(sqlc)
        da = New SqlClient.SqlDataAdapter
        sql = " "

        sql = " SELECT CODSOLICITUD AS CODNOTIFICACION FROM SOLICITUDVACACION WHERE CODSOLICITUD = @CODIGO"
        Try
            da = New SqlClient.SqlDataAdapter(sql, cnn)
            AgregarParametro(da.SelectCommand, "@CODIGO", codigo)
            ds = New DataSet

            da.Fill(ds)

            ser.Cerrar(cnn)
        Catch ex As Exception

        Finally
            ser.Cerrar(cnn)
        End Try


        Return ds
    End Function

    ''' <summary>
    ''' Loads header, detail and employee data of one notice into the shared dtMovimiento; the date
    ''' columns other than DESDEFECHAUSO come back as dd/mm/yyyy text (style 103).
    ''' </summary>
    Public Function DsRecorrerMovimiento(ByVal codigo As Long) As DataTable
        dtMovimiento.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        ' codigo is a Long, so only digits enter the concatenated WHERE clause. A NULL date is
        ' first replaced by '', which casts to 1 January 1900, so a missing date shows as
        ' "01/01/1900" rather than empty.
        sql = "SELECT " & vbCrLf _
            & "ISNULL(NVD.DESDEFECHAUSO,'') AS DESDEFECHAUSO, " & vbCrLf _
            & "ISNULL(NV.CODEMPLEADO,'') AS CODEMPLEADO, ISNULL(E.APELLIDO + E.NOMBRE,'') AS EMPLEADO, " & vbCrLf _
            & "ISNULL(E.NUMEMPLEADO,'') AS NUMEMPLEADO, ISNULL(NV.PERIODO,'') AS PERIODO," & vbCrLf _
            & "CONVERT(VARCHAR, CAST(ISNULL(NVD.HASTAFECHAUSO, '') AS DATE), 103) AS HASTAFECHAUSO," & vbCrLf _
            & "CONVERT(VARCHAR, CAST(ISNULL(NVD.FECHARETORNO, '') AS DATE), 103) AS FECHARETORNO, CONVERT(VARCHAR, CAST(ISNULL(NVD.FECHANOTIFICACION, '') AS DATE), 103) AS FECHANOTIFICACION" & vbCrLf _
            & "From NOTIFICACIONVACACIONES NV" & vbCrLf _
            & "INNER JOIN NOTIFICACIONVACACIONESDETALLE NVD ON NVD.CODNOTIFICACION = NV.CODNOTIFICACION" & vbCrLf _
            & "INNER JOIN EMPLEADO E ON E.CODEMPLEADO = NV.CODEMPLEADO" & vbCrLf _
            & "WHERE NV.CODNOTIFICACION = " & codigo & " "
        ' Errors are shown in a message box and the table is returned with whatever rows were
        ' loaded.
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dtMovimiento)
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try

        Return dtMovimiento

    End Function

    ''' <summary>
    ''' Records a vacation request and charges its days to the employee's pending balance in one
    ''' transaction, returning the new CODSOLICITUD, or 0 on failure; the code generated from an
    ''' empty table is 1.
    ''' </summary>
    Public Function InsertarSolicitud(ByVal codusuario As String, ByVal codempleado As String, ByVal numpatronal As String, ByVal cantdia As String, ByVal periodo As String, fechadesdeuso As String, hastafechauso As String, fecharetorno As String, EmpCodigo As String, cantidadusufru As String, importepago As String) As Long
        ser.Abrir(sqlc)
        Dim codigo As Long
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarMovimiento")

        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        Try
            sql = " "
            ' The next code is MAX(CODSOLICITUD)+1, computed in the same batch as the INSERT; the
            ' trailing SELECT yields the only result set, which the reader below reads.
            sql = " " _
                  & "DECLARE @CODIGO AS NUMERIC(18) " & vbCrLf _
                  & " SET @CODIGO = (SELECT ISNULL(MAX(CODSOLICITUD),0) + 1 FROM SOLICITUDVACACION)" & vbCrLf _
                  & " INSERT INTO SOLICITUDVACACION(CODSOLICITUD,CODEMPRESA,CODUSUARIO,NUMPATRONAL,CODEMPLEADO,FECHASOLICITUD,PERIODO,CANTDIA,DESDEFECHAUSO,HASTAFECHAUSO,FECHARETORNO,IMPORTEPAGO) VALUES(@CODIGO,@EMPCODIGO, @CODUSUARIO, @NUMPATRONAL, @CODEMPLEADO,  " & vbCrLf _
                  & "GETDATE(),@PERIODO, @CANTDIA, @DESDEFECHAUSO, @HASTAFECHAUSO, @FECHARETORNO, @IMPORTEPAGO)" & vbCrLf _
                  & "SELECT @CODIGO AS CODIGO"
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            AgregarParametro(cmd, "@EMPCODIGO", EmpCodigo)
            AgregarParametro(cmd, "@CODUSUARIO", codusuario)
            AgregarParametro(cmd, "@NUMPATRONAL", numpatronal)
            AgregarParametro(cmd, "@CODEMPLEADO", codempleado)
            AgregarParametro(cmd, "@PERIODO", periodo)
            AgregarParametro(cmd, "@CANTDIA", cantdia)
            AgregarParametro(cmd, "@DESDEFECHAUSO", fechadesdeuso)
            AgregarParametro(cmd, "@HASTAFECHAUSO", hastafechauso)
            AgregarParametro(cmd, "@FECHARETORNO", fecharetorno)
            AgregarParametro(cmd, "@IMPORTEPAGO", importepago)
            dr = cmd.ExecuteReader

            If dr.HasRows Then
                dr.Read()
                codigo = dr.Item("CODIGO")
                dr.Close()
            End If
            ' The balance is read with myTrans because SqlClient refuses a command on a connection
            ' with a pending local transaction unless the command carries that transaction.
            Dim diaspendientes As String = ObtenerDiasPendientes(codempleado, myTrans)

            'convertir a DateTime
            Dim fechadesdeuso2 As DateTime = CType(fechadesdeuso, Date)
            ' CType parses the text with the current culture, so the date strings must be in a
            ' format it accepts; a text that fails to parse throws and the request is rolled back.
            Dim hastafechauso2 As DateTime = CType(hastafechauso, Date)

            'Restar fechas
            Dim diferencia As TimeSpan = hastafechauso2.Subtract(fechadesdeuso2)
            Dim dias As Integer = diferencia.Days
            'Diferencia entre dos fechas
            Dim unDia As TimeSpan = TimeSpan.FromDays(1)
            ' The span counts both ends: from 01/03 to 10/03 the difference is 9 days, and adding
            ' one gives totaldias 10.
            Dim duracion As TimeSpan = (diferencia.Add(unDia))
            Dim totaldias As Integer = duracion.Days

            ' Longer spans lose one day per band: 7 to 13 days minus 1, 14 to 20 minus 2, 21 to 28
            ' minus 3, 29 or more minus 4, and 6 or fewer unchanged. The 10 days above fall in the
            ' first band and become 9.
            If totaldias > 6 And totaldias <= 13 Then
                totaldias = totaldias - 1

            ElseIf totaldias > 13 And totaldias <= 20 Then
                totaldias = totaldias - 2

            ElseIf totaldias > 20 And totaldias <= 28 Then
                totaldias = totaldias - 3

            ElseIf totaldias >= 29 Then
                totaldias = totaldias - 4

            End If
            ' String minus Integer converts diaspendientes to a number: a balance of "15" less 9
            ' gives "6". When the employee has no balance, the empty string cannot convert, the
            ' exception takes the Catch path and the whole request is rolled back.
            Dim diasrestantes As String = diaspendientes - totaldias

            sql = ""
            ' @CODEMPLEADO is still in cmd.Parameters from the INSERT, so only @DIASPENDIENTES is
            ' added; every detail row of the employee gets the new balance.
            sql = " UPDATE NOTIFICACIONVACACIONESDETALLE SET DIASPENDIENTES = @DIASPENDIENTES WHERE CODEMPLEADO = @CODEMPLEADO "
            cmd.CommandText = sql
            AgregarParametro(cmd, "@DIASPENDIENTES", diasrestantes)
            dr = cmd.ExecuteReader
            dr.Close()
            sql = ""
            ' The adjusted count, not the raw span, is stored as CANTIDADUSUFRU of the new
            ' request.
            sql = " UPDATE SOLICITUDVACACION SET CANTIDADUSUFRU = '" & totaldias & "' WHERE CODSOLICITUD = " & codigo & " "
            cmd.CommandText = sql
            dr = cmd.ExecuteReader
            dr.Close()

            myTrans.Commit()
            Return codigo
        Catch ex As Exception
            MsgBox(ex.ToString)
            ' Rollback takes the same name given to BeginTransaction; whether it succeeds or
            ' fails, 0 is returned.
            Try
                myTrans.Rollback("InsertarMovimiento")
            Catch
                If Not myTrans.Connection Is Nothing Then Return 0
            End Try
            Return 0
        Finally
            ' Clearing here leaves cmd without parameters for the next method on every path.
            cmd.Parameters.Clear()

            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>
    ''' Loads one request with its employee into the shared dtMovimiento. Fill keeps the columns
    ''' already in the table and adds missing ones, so after DsRecorrerMovimiento has run the table
    ''' also carries that method's columns, left empty here, and the other way round.
    ''' </summary>
    Public Function DsRecorrerMovimientoSolicitud(ByVal codigo As Long) As DataTable
        dtMovimiento.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        sql = "SELECT " & vbCrLf _
            & "ISNULL(NV.DESDEFECHAUSO,'') AS DESDEFECHAUSO, ISNULL(NV.HASTAFECHAUSO,'') AS HASTAFECHAUSO, " & vbCrLf _
            & "ISNULL(NV.FECHARETORNO,'') AS FECHARETORNO," & vbCrLf _
            & "ISNULL(NV.CODEMPLEADO,'') AS CODEMPLEADO, ISNULL(E.APELLIDO + E.NOMBRE,'') AS EMPLEADO, " & vbCrLf _
            & "ISNULL(E.NUMEMPLEADO,'') AS NUMEMPLEADO, ISNULL(NV.PERIODO,'') AS PERIODO" & vbCrLf _
            & "From SOLICITUDVACACION NV" & vbCrLf _
            & "INNER JOIN EMPLEADO E ON E.CODEMPLEADO = NV.CODEMPLEADO" & vbCrLf _
            & "WHERE NV.CODSOLICITUD = " & codigo & " "

        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dtMovimiento)
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try

        Return dtMovimiento

    End Function

    ''' <summary>
    ''' Creates a notice header and one detail row in one transaction and returns the new
    ''' CODNOTIFICACION, or 0 on failure.
    ''' </summary>
    Public Function Insertar(ByVal codusuario As String, ByVal codempleado As String, ByVal numpatronal As String, ByVal cantdia As String, ByVal periodo As String, fechanotificacion As String, EmpCodigo As String, DESDEFECHAUSO As String, HASTAFECHAUSO As String, FECHARETORNO As String) As Long
        ser.Abrir(sqlc)
        Dim codigo As Long
        ' The balance is read after sqlc opens but before the transaction starts, so no
        ' transaction is passed; its value decides below whether this notice seeds the balance.
        Dim diaspendientes As String = ObtenerDiasPendientes(codempleado, Nothing)

        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarMovimiento")

        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        Try
            sql = " "
            ' The header code is MAX(CODNOTIFICACION)+1, or 1 for an empty table, returned by the
            ' final SELECT.
            sql = " " _
                  & "DECLARE @CODIGO AS NUMERIC(18) " & vbCrLf _
                  & " SET @CODIGO = (SELECT ISNULL(MAX(CODNOTIFICACION),0) + 1 FROM NOTIFICACIONVACACIONES)" & vbCrLf _
                  & " INSERT INTO NOTIFICACIONVACACIONES(CODNOTIFICACION,CODUSUARIO,NUMPATRONAL,CODEMPLEADO,FECGRA,CODEMPRESA, PERIODO, CANTDIA) VALUES(@CODIGO, @CODUSUARIO, @NUMPATRONAL, @CODEMPLEADO,  " & vbCrLf _
                  & " GETDATE(), @EMPCODIGO, @PERIODO, @CANTDIA)" & vbCrLf _
                  & " SELECT @CODIGO AS CODIGO"
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            AgregarParametro(cmd, "@CODUSUARIO", codusuario)
            AgregarParametro(cmd, "@NUMPATRONAL", numpatronal)
            AgregarParametro(cmd, "@CODEMPLEADO", codempleado)
            AgregarParametro(cmd, "@EMPCODIGO", EmpCodigo)
            AgregarParametro(cmd, "@PERIODO", periodo)
            AgregarParametro(cmd, "@CANTDIA", cantdia)
            dr = cmd.ExecuteReader

            If dr.HasRows Then
                dr.Read()
                codigo = dr.Item("CODIGO")
                dr.Close()
            End If

            sql = ""
            ' A separate batch gives the detail row its own MAX+1 code. The header code read above
            ' is written into the text, and the parameters added for the header (@CANTDIA,
            ' @EMPCODIGO, @NUMPATRONAL, @CODEMPLEADO, @PERIODO) are reused, so only the dates are
            ' added.
            sql = " " _
                  & "DECLARE @CODIGO AS NUMERIC(18) " & vbCrLf _
                   & " SET @CODIGO = (SELECT ISNULL(MAX(CODNOTIFICACIONDETALLE),0) + 1 FROM NOTIFICACIONVACACIONESDETALLE)" & vbCrLf _
                  & " INSERT INTO NOTIFICACIONVACACIONESDETALLE(CODNOTIFICACIONDETALLE, CODNOTIFICACION, FECHANOTIFICACION,DESDEFECHAUSO,HASTAFECHAUSO,FECHARETORNO,PERIODO,CANTIDADDIAS,CODEMPRESA,NUMPATRONAL, CODEMPLEADO, FECGRA) " & vbCrLf _
                  & " VALUES(@CODIGO, " & codigo & ",@FECHANOTIFICACION,@DESDEFECHAUSO,@HASTAFECHAUSO,@FECHARETORNO,@PERIODO, @CANTDIA, @EMPCODIGO, @NUMPATRONAL, @CODEMPLEADO , GETDATE())"

            cmd.CommandText = sql
            AgregarParametro(cmd, "@FECHANOTIFICACION", fechanotificacion)
            AgregarParametro(cmd, "@DESDEFECHAUSO", DESDEFECHAUSO)
            AgregarParametro(cmd, "@HASTAFECHAUSO", HASTAFECHAUSO)
            AgregarParametro(cmd, "@FECHARETORNO", FECHARETORNO)
            dr = cmd.ExecuteReader
            dr.Close()
            ' Only when the employee had no balance before this notice is DIASPENDIENTES set to
            ' the notice's day count, on every detail row of the employee including the one just
            ' inserted: a first notice of 12 days leaves a balance of 12. Later notices leave the
            ' balance as it is.
            If diaspendientes = "" Then
                sql = ""
                sql = " UPDATE NOTIFICACIONVACACIONESDETALLE SET DIASPENDIENTES = @CANTDIA WHERE CODEMPLEADO = @CODEMPLEADO  "
                cmd.CommandText = sql
                dr = cmd.ExecuteReader
                dr.Close()
            End If


            myTrans.Commit()
            Return codigo
        Catch ex As Exception
            MsgBox(ex.ToString)
            Try
                myTrans.Rollback("InsertarMovimiento")
            Catch
                If Not myTrans.Connection Is Nothing Then Return 0
            End Try
            Return 0
        Finally
            cmd.Parameters.Clear()

            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>
    ''' Rewrites the dates and CANTIDADUSUFRU of request codigo and sets the employee's balance in
    ''' one transaction; returns False on failure.
    ''' </summary>
    Public Function ModificarSolicitud(desdefechauso As String, hastafechauso As String, retorno As String, codigo As String, cantidaddiadeldi As String, codempleado As String) As Boolean
        ser.Abrir(sqlc)
        Dim dtNotificacion As New DataTable
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarMovimiento")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            sql = "UPDATE SOLICITUDVACACION SET DESDEFECHAUSO = @DESDEFECHAUSO, HASTAFECHAUSO = @HASTAFECHAUSO, FECHARETORNO = @FECHARETORNO, CANTIDADUSUFRU = @CANTIDADUSUFRU  WHERE CODSOLICITUD = @CODIGO"
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            AgregarParametro(cmd, "@DESDEFECHAUSO", desdefechauso)
            AgregarParametro(cmd, "@HASTAFECHAUSO", hastafechauso)
            AgregarParametro(cmd, "@FECHARETORNO", retorno)
            AgregarParametro(cmd, "@CANTIDADUSUFRU", cantidaddiadeldi)
            AgregarParametro(cmd, "@CODIGO", codigo)
            cmd.ExecuteNonQuery()
            sql = ""
            ' cantidaddiadeldi is written both to the request and to the balance, so it becomes
            ' the employee's DIASPENDIENTES on every detail row. The parameters of the first
            ' UPDATE stay, and the two new ones are added.
            sql = " UPDATE NOTIFICACIONVACACIONESDETALLE SET DIASPENDIENTES = @DIASPENDIENTES WHERE CODEMPLEADO = @CODEMPLEADO "
            cmd.CommandText = sql
            AgregarParametro(cmd, "@DIASPENDIENTES", cantidaddiadeldi)
            AgregarParametro(cmd, "@CODEMPLEADO", codempleado)
            dr = cmd.ExecuteReader
            dr.Close()
            myTrans.Commit()

            Return True

        Catch ex As Exception
            MsgBox(ex.ToString)
            Try
                myTrans.Rollback("ModificarMovimiento")
            Catch
                If Not myTrans.Connection Is Nothing Then Return False
            End Try
            Return False
        Finally
            cmd.Parameters.Clear()
            ser.Cerrar(sqlc)

        End Try
    End Function

    ''' <summary>
    ''' Changes the dates, notice date and period of a detail row and the period of a header in one
    ''' transaction; returns False on failure.
    ''' </summary>
    Public Function Modificar(fechanotificacion As String, codigo As String, periodo As String, DESDEFECHAUSO As String, HASTAFECHAUSO As String, FECHARETORNO As String) As Boolean
        ser.Abrir(sqlc)
        Dim dtNotificacion As New DataTable
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarMovimiento")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try

            sql = "UPDATE NOTIFICACIONVACACIONESDETALLE SET DESDEFECHAUSO = @DESDEFECHAUSO,HASTAFECHAUSO = @HASTAFECHAUSO,FECHARETORNO = @FECHARETORNO,FECHANOTIFICACION = @FECHANOTIFICACION , PERIODO = @PERIODO WHERE CODNOTIFICACIONDETALLE = @CODIGO"
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            AgregarParametro(cmd, "@DESDEFECHAUSO", DESDEFECHAUSO)
            AgregarParametro(cmd, "@HASTAFECHAUSO", HASTAFECHAUSO)
            AgregarParametro(cmd, "@FECHARETORNO", FECHARETORNO)
            AgregarParametro(cmd, "@FECHANOTIFICACION", fechanotificacion)
            AgregarParametro(cmd, "@PERIODO", periodo)
            AgregarParametro(cmd, "@CODIGO", codigo)
            cmd.ExecuteNonQuery()
            ' The same @CODIGO is matched against CODNOTIFICACIONDETALLE above and CODNOTIFICACION
            ' here, so a header changes only when it shares that number with the detail row;
            ' @PERIODO is reused from the first statement.
            sql = "UPDATE NOTIFICACIONVACACIONES SET PERIODO = @PERIODO WHERE CODNOTIFICACION = @CODIGO"
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()

            myTrans.Commit()

            Return True
        Catch ex As Exception
            MsgBox(ex.ToString)
            Try
                myTrans.Rollback("ModificarMovimiento")
            Catch
                If Not myTrans.Connection Is Nothing Then Return False
            End Try
            Return False
        Finally
            cmd.Parameters.Clear()
            ser.Cerrar(sqlc)

        End Try
    End Function

    ''' <summary>
    ''' Tells whether any detail row exists for the period.
    ''' </summary>
    Public Function ExisteNotificacion(periodo As String) As Boolean
        ser.Abrir(sqlc)
        sql = ""
        sql = " SELECT COUNT(*) AS total_registros FROM NOTIFICACIONVACACIONESDETALLE WHERE periodo = @PERIODO"
        Try

            cmd.CommandText = sql
            cmd.Connection = sqlc
            cmd.Parameters.Clear()
            AgregarParametro(cmd, "@PERIODO", periodo)
            dr = cmd.ExecuteReader
            Try
                dr.Read()
                ' The count is compared with the text "0"; a late-bound comparison of a number
                ' with a numeric string compares numerically, so any count above zero returns
                ' True. If reading fails, the empty Catch swallows it and the function falls
                ' through returning False.
                If dr.Item("total_registros") > "0" Then

                    Return True
                Else
                    Return False
                End If
            Catch
            Finally
                dr.Close()
                ser.Cerrar(sqlc)
            End Try
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Builds the print DataSet for notice codigo: the schema comes from the file at direccion, and
    ''' each row of the query becomes one row of the Detalle table, with Campo11 and Campo12 both
    ''' receiving CANTIDADDIA.
    ''' </summary>
    Public Function NotificacionVacacionesimps(fechanotificacion As String, periodo As String, codigo As String, empresa As String) As DataSet
        Dim ds As New DataSet
        ds.Clear()

        ' ReadXml must provide a Detalle table with columns Campo1 to Campo12. The usage dates are
        ' those of the notice codigo; the period comes from the argument.
        Dim sqldetalle As String = "SELECT ISNULL(E.CODEMPLEADO,'') AS CODEMPLEADO, ISNULL(E.NUMEMPLEADO, '') AS CODIGOEMPLEADO, ISNULL(E.NOMBRE + ' ' + E.APELLIDO, '') AS EMPLEADO, ISNULL(D.DESDEPARTAMENTO, '') AS DEPARTAMENTO, ISNULL(DE.DESDIVISION, '') AS SECCION, ISNULL(C.DESCARGO, '') AS CARGO, ISNULL(NV.PERIODO,'') AS PERIODO, ISNULL(E.FECHAINGRESOIPS,'') AS FECHAINGRESOIPS, ISNULL(NV.CANTDIA,0) AS CANTIDADDIA, CONVERT(VARCHAR(10), NVD.DESDEFECHAUSO, 103) AS DESDEFECHAUSO, CONVERT(VARCHAR(10), NVD.HASTAFECHAUSO, 103) AS HASTAFECHAUSO, CONVERT(VARCHAR(10), NVD.FECHARETORNO, 103) AS FECHARETORNO FROM EMPLEADO E INNER JOIN DEPARTAMENTOEMPRESA D ON D.CODDEPARTAMENTO = E.CODDEPARTAMENTO INNER JOIN DIVISIONEMPRESA DE ON DE.CODDIVISION = E.CODDIVISION INNER JOIN CARGO C ON C.CODCARGO = E.CODCARGO INNER JOIN NOTIFICACIONVACACIONES NV ON NV.CODEMPLEADO = E.CODEMPLEADO" & _
            " INNER JOIN NOTIFICACIONVACACIONESDETALLE NVD ON NVD.CODNOTIFICACION = NV.CODNOTIFICACION" & _
            " WHERE NV.CODNOTIFICACION = @CODIGO"
        ' The employee name joins NOMBRE and APELLIDO with a space; if either is NULL the sum is
        ' NULL and ISNULL turns it into ''. The dates are formatted dd/mm/yyyy but stay NULL when
        ' missing.
        Try
            ds.ReadXml(direccion)


            ser.Abrir(sqlc)
            cmd.Connection = sqlc

            cmd.CommandText = sqldetalle
            cmd.Parameters.Clear()
            AgregarParametro(cmd, "@CODIGO", codigo)
            dr = cmd.ExecuteReader
            While dr.Read
                Dim fila As DataRow = ds.Tables("Detalle").NewRow
                fila("Campo1") = dr.Item("CODIGOEMPLEADO")
                fila("Campo2") = dr.Item("EMPLEADO")
                fila("Campo3") = dr.Item("DEPARTAMENTO")
                fila("Campo4") = dr.Item("SECCION")
                fila("Campo5") = dr.Item("CARGO")
                fila("Campo6") = dr.Item("FECHAINGRESOIPS")
                fila("Campo7") = dr.Item("DESDEFECHAUSO")
                fila("Campo8") = dr.Item("HASTAFECHAUSO")
                fila("Campo9") = dr.Item("FECHARETORNO")
                fila("Campo10") = periodo
                fila("Campo11") = dr.Item("CANTIDADDIA")
                fila("Campo12") = dr.Item("CANTIDADDIA")


                ds.Tables("Detalle").Rows.Add(fila)


            End While
        Catch ex As Exception
            ' On error the message is shown and the DataSet is returned with the rows added so
            ' far.
            MsgBox(ex.ToString)

        Finally
            ser.Cerrar(sqlc)
        End Try
        Return ds
    End Function


    ''' <summary>
    ''' Deletes a notice in one transaction, first the detail row with CODNOTIFICACIONDETALLE =
    ''' codigo and then the header with CODNOTIFICACION = codigo, so both go or neither does.
    ''' </summary>
    Public Function Eliminar(ByVal codigo As Long) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarMoneda")

        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            sql = ""
            sql = "DELETE FROM NOTIFICACIONVACACIONESDETALLE WHERE CODNOTIFICACIONDETALLE = " & codigo & " "
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()

            sql = ""
            sql = "DELETE FROM NOTIFICACIONVACACIONES WHERE CODNOTIFICACION = " & codigo & ""
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()

            myTrans.Commit()
            Return True
        Catch ex As Exception
            Try
                ' Rollback uses the name given to BeginTransaction; the message box appears only
                ' after the rollback attempt.
                myTrans.Rollback("EliminarMoneda")
            Catch
                If Not myTrans.Connection Is Nothing Then Return False
            End Try
            MsgBox(ex.ToString)
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>
    ''' Deletes request codigo and gives its canti days back to the employee's balance in one
    ''' transaction; returns False on failure without showing a message.
    ''' </summary>
    Public Function EliminarSolicitud(ByVal codigo As Long, ByVal canti As Integer, ByVal codempleado As Long) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarMoneda")

        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        'Devolver los dias pendientes al eliminar la solicitud
        Dim diaspendientes As Integer = funcion.ExecuteScalar("SELECT DIASPENDIENTES FROM NOTIFICACIONVACACIONESDETALLE WHERE CODEMPLEADO = " & codempleado & "")
        Dim sumadias As Integer = canti + diaspendientes
        Try
            sql = ""
            sql = " UPDATE NOTIFICACIONVACACIONESDETALLE SET DIASPENDIENTES = '" & sumadias & "' WHERE CODEMPLEADO = " & codempleado & " "
            cmd.CommandText = sql
            dr = cmd.ExecuteReader
            dr.Close()
            sql = ""
            ' The request is deleted after its days are returned, inside the same transaction.
            sql = "DELETE FROM SOLICITUDVACACION WHERE CODSOLICITUD = " & codigo & " "
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()

            myTrans.Commit()
            Return True
        Catch ex As Exception

            Try
                myTrans.Rollback("EliminarMoneda")
            Catch
                If Not myTrans.Connection Is Nothing Then Return False
            End Try
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function


#End Region

    ''' <summary>
    ''' Every value is sent as a String, so AddWithValue gives it NVarChar and SQL Server converts
    ''' it to the column type; date texts therefore depend on the server's date settings. Nothing
    ''' becomes '' because a parameter whose value is Nothing is not sent and the statement would
    ''' fail.
    ''' </summary>
    Private Shared Sub AgregarParametro(ByVal comando As SqlClient.SqlCommand, ByVal nombre As String, ByVal valor As String)
        comando.Parameters.AddWithValue(nombre, If(valor, ""))
    End Sub

    ''' <summary>
    ''' Returns the first DIASPENDIENTES among the employee's detail rows as text, or "" when there
    ''' is no row or the value is NULL. It runs on sqlc, which must be open; transaccion must be the
    ''' transaction pending on sqlc, or Nothing when there is none.
    ''' </summary>
    Private Function ObtenerDiasPendientes(ByVal codempleado As String, ByVal transaccion As SqlClient.SqlTransaction) As String
        Using consulta As New SqlClient.SqlCommand("SELECT DIASPENDIENTES FROM NOTIFICACIONVACACIONESDETALLE WHERE CODEMPLEADO = @CODEMPLEADO", sqlc, transaccion)
            AgregarParametro(consulta, "@CODEMPLEADO", codempleado)
            Dim valor As Object = consulta.ExecuteScalar()
            If valor Is Nothing OrElse IsDBNull(valor) Then Return ""
            Return CStr(valor)
        End Using
    End Function


End Class
