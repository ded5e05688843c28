Imports System
Imports Microsoft
Imports System.Data
Imports System.Data.SqlClient
Imports BD.ABD

Partial Public Class Funcion

    ''' <summary>
    ''' Supplies the connection objects: Abrir returns the connection each query runs on and Cerrar
    ''' receives it back; most methods below replace this field with a new instance before use.
    ''' </summary>
    Private ser As New BD.ABD
    Private sql As String
    Private cmd As System.Data.SqlClient.SqlCommand
    Private ds As System.Data.DataSet
    Private dr As System.Data.SqlClient.SqlDataReader
    Private da As System.Data.SqlClient.SqlDataAdapter
    Private cnn As New System.Data.SqlClient.SqlConnection
    ''' <summary>
    ''' Overwritten by fechahora and Insertar, so each holds only what the latest call produced.
    ''' </summary>
    Private textoFecha As String, textoHora As String, textoFechaHora As String
    Private strFecha As String
    ''' <summary>
    ''' The es-PY culture with user overrides enabled, used by Insertar to format the current time
    ''' and parse it back.
    ''' </summary>
    Private formato As New System.Globalization.CultureInfo("es-PY", True)
    Private fecha As Date
    Private bb As Date
    Private temp As Integer
    Private cual As Integer
    ''' <summary>
    ''' Scratch state shared by ColorRed, ColorGreen and ColorBlue: each call resets these, parses
    ''' the whole text into them and returns one of them, so after any call they hold all three
    ''' parts of the last string parsed.
    ''' </summary>
    Private A1 As Integer, A2 As Integer, A3 As Integer
    Private cargando As String
    Private TextoCuenta1 As String, TextoCuenta2 As String
    Private dt As New DataTable("dtResultado")


    ''' <summary>
    ''' Runs the given SQL text as one non-query command inside a ReadCommitted transaction named
    ''' InsertarGlobal. It returns True after a commit; on any error it shows the exception text,
    ''' tries to roll back and returns False. The Finally block hands the connection to ser.Cerrar
    ''' in every case, including after Return True.
    ''' </summary>
    Public Function Insertar(ByVal String_Global As String) As Boolean
        cnn = New SqlConnection
        cnn = ser.Abrir
        Dim cmd As SqlCommand = cnn.CreateCommand()
        ' Formats Now with the es-PY culture and parses it back into a Date; storing that Date in
        ' the String field converts it to text again, and the text is copied to strFecha.
        textoHora = Date.Parse(Now.ToString(formato), formato)
        strFecha = textoHora
        ' The transaction is begun before the command runs, and the command must have it assigned
        ' because SqlClient refuses to run a command on a connection that has a pending local
        ' transaction unless the command carries it.
        Dim tx As SqlClient.SqlTransaction = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarGlobal")
        cmd.Connection() = cnn
        cmd.Transaction = tx
        Try
            sql = ""
            sql = String_Global
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            tx.Commit()
            Return True
        Catch ex As Exception
            MsgBox(ex.ToString)
            Try
                ' Rolls back by the same name passed to BeginTransaction.
                tx.Rollback("InsertarGlobal")
            Catch iex As SqlException
                ' A rollback that throws SqlException lands here; both branches end in Return
                ' False, the empty one by reaching the line after this Try.
                If tx.Connection Is Nothing Then

                Else
                    Return False
                End If
            End Try
            Return False
        Finally
            ser.Cerrar(cnn)
        End Try

    End Function
    ''' <summary>
    ''' Parses the text three times with CDate under the current culture and joins the zero-padded
    ''' month, day and year with literal slashes. Text CDate cannot read throws InvalidCastException
    ''' to the caller.
    ''' </summary>
    Public Function MMddyyyy(ByVal fecha_como_string As String) As String
        Dim temp As String
        temp = Format(CDate(fecha_como_string), "MM")
        temp += "/" & Format(CDate(fecha_como_string), "dd")
        temp += "/" & Format(CDate(fecha_como_string), "yyyy")
        Return temp
    End Function

    ''' <summary>
    ''' Same steps as MMddyyyy with day and month swapped.
    ''' </summary>
    Public Function ddMMyyyy(ByVal fecha_como_string As String) As String
        Dim temp As String
        temp = Format(CDate(fecha_como_string), "dd")
        temp += "/" & Format(CDate(fecha_como_string), "MM")
        temp += "/" & Format(CDate(fecha_como_string), "yyyy")
        Return temp
    End Function
    ''' <summary>
    ''' Builds the date and time from separate Now reads without zero padding, so hour 9, minute 5,
    ''' second 7 gives 9:5:7. Because Now is read six times, the parts can come from different
    ''' seconds if the clock ticks during the call.
    ''' </summary>
    Public Function fechahora() As String

        textoHora = Now.Hour & ":" & Now.Minute & ":" & Now.Second
        textoFecha = Now.Day & "/" & Now.Month & "/" & Now.Year
        textoFechaHora = textoFecha & " " & textoHora
        Return textoFechaHora

    End Function
    ''' <summary>
    ''' Returns the largest value of nombre_campo in nombre_tabla among rows matching condicion,
    ''' which is pasted into the WHERE clause as given. MAX always yields one row, so the loop
    ''' returns on its first pass; when no row matches, MAX is NULL, converting it to Long throws,
    ''' and the inner Catch returns 0.
    ''' </summary>
    Public Function Maximo500(ByVal nombre_campo As String, ByVal nombre_tabla As String, ByVal condicion As String) As Long

        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""
        sql = "SELECT MAX(" & nombre_campo & ") AS MAXIMO FROM " & nombre_tabla & " WHERE " & condicion & " "
        Try
            cmd = New SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader
            Try
                Do While dr.Read
                    Return (dr.Item("MAXIMO"))
                Loop
            Catch ex As Exception
                Return 0
            Finally
                dr.Close()
                ser.Cerrar(cnn)
            End Try
        Catch ex As Exception
            ' Errors building or executing the command show the exception text, close the
            ' connection and fall through to Return 0.
            MsgBox(ex.ToString)
            ser.Cerrar(cnn)
        Finally
        End Try
        Return 0
    End Function
    ''' <summary>
    ''' Same flow as Maximo500 over the whole table with no WHERE clause: MAX on an empty table is
    ''' NULL and gives 0.
    ''' </summary>
    Public Function Maximo(ByVal nombre_campo As String, ByVal nombre_tabla As String) As Long
        ser = New BD.ABD
        cnn = ser.Abrir

        sql = ""
        sql = "SELECT MAX(" & nombre_campo & ") AS MAXIMO FROM " & nombre_tabla & ""
        Try
            cmd = New SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader
            Try
                Do While dr.Read

                    Return (dr.Item("MAXIMO"))
                Loop
            Catch ex As Exception
                Return 0
            Finally
                dr.Close()
                ser.Cerrar(cnn)
            End Try
        Catch ex As Exception
            MsgBox(ex.ToString)
            ser.Cerrar(cnn)
        Finally
        End Try
        Return 0
    End Function
    ''' <summary>
    ''' Identical in SQL and flow to Maximo.
    ''' </summary>
    Public Function Maximo1(ByVal nombre_campo As String, ByVal nombre_tabla As String) As Long

        ser = New BD.ABD
        cnn = ser.Abrir

        sql = ""
        sql = "SELECT MAX(" & nombre_campo & ") AS MAXIMO FROM " & nombre_tabla & ""
        Try
            cmd = New SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader
            Try
                Do While dr.Read

                    Return (dr.Item("MAXIMO"))
                Loop
            Catch ex As Exception
                Return 0
            Finally
                dr.Close()
                ser.Cerrar(cnn)
            End Try
        Catch ex As Exception
            MsgBox(ex.ToString)
            ser.Cerrar(cnn)
        Finally
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Identical in SQL and flow to Maximo.
    ''' </summary>
    Public Function MaximoIdentificado(ByVal nombre_campo As String, ByVal nombre_tabla As String) As Long
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""
        sql = "SELECT MAX(" & nombre_campo & ") AS MAXIMO FROM " & nombre_tabla & ""
        Try
            cmd = New SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader
            Try
                Do While dr.Read

                    Return (dr.Item("MAXIMO"))
                Loop
            Catch ex As Exception
                Return 0
            Finally
                dr.Close()
                ser.Cerrar(cnn)
            End Try
        Catch ex As Exception
            MsgBox(ex.ToString)
            ser.Cerrar(cnn)
        Finally
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Returns the largest value of the given column for one company, as text. The company code is
    ''' appended without quotes, so the comparison is numeric unless the caller puts quotes in the
    ''' argument. A NULL maximum or a missing row throws inside the inner Try and returns 0, which
    ''' becomes the text 0. Errors outside the inner Try reach the caller after the outer Finally
    ''' closes the connection.
    ''' </summary>
    Public Function UltimoAsiento(ByVal nombre_campo_a_buscar_maximo As String, ByVal nombre_tabla As String, ByVal codigo_empresa As String, Optional ByVal nombre_campo_empresa As String = "CODEMPRESA") As String

        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""
        sql = "SELECT MAX(" & nombre_campo_a_buscar_maximo & ") AS maximo FROM " & nombre_tabla & " WHERE  " & nombre_campo_empresa & " = " & codigo_empresa & ""
        Try
            cmd = New SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader()
            Try
                dr.Read()
                Return (dr.Item("maximo"))
            Catch ex As Exception
                Return 0
            Finally
                dr.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function

    ''' <summary>
    ''' True when the date falls within the company's period, both ends included. Each bound comes
    ''' from its own query and connection, and the Date conversions of the returned text and of
    ''' Fecha_A_Analizar follow the current culture.
    ''' </summary>
    Public Function FechaEnPeriodo(ByVal Fecha_A_Analizar As String, ByVal Codgio_Empresa As Long) As Boolean
        Dim PeriodoInicio, PeriodoFin As Date
        PeriodoInicio = Me.Periodo_Fecha_Inicio(Codgio_Empresa)
        PeriodoFin = Me.Periodo_Fecha_Fin(Codgio_Empresa)
        'Comparar la fecha del comprobante con el periodo activo
        If CDate(Fecha_A_Analizar) >= PeriodoInicio And CDate(Fecha_A_Analizar) <= PeriodoFin Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Returns the column's maximum plus one, running on the caller's connection, which this method
    ''' neither opens nor closes; only the reader is closed. With a maximum of 41 it returns 42.
    ''' When the read or conversion fails, the starting value 1 is returned. An error from
    ''' ExecuteReader has no Catch and reaches the caller.
    ''' </summary>
    Public Function MaximoMas1(ByVal nombre_campo As String, ByVal nombre_tabla As String, ByVal numcnn As SqlClient.SqlConnection) As Long
        Dim valor_a_buscar As Long = 1
        ser = New BD.ABD

        sql = ""
        sql = "SELECT MAX(" & nombre_campo & ") AS maximo FROM " & nombre_tabla & ""
        Try
            cmd = New SqlCommand(sql, numcnn)
            dr = cmd.ExecuteReader()
            Try
                dr.Read()
                valor_a_buscar = CLng(dr.Item("maximo") + 1)
                Return valor_a_buscar
            Catch ex As Exception
                Return valor_a_buscar
            Finally
                dr.Close()
            End Try
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Checks the purchases table and then the sales table for a row with this company and entry
    ''' code and returns " Compras", " Ventas" or " ". Every result starts with a space, so callers
    ''' comparing it must include that space.
    ''' </summary>
    Public Function AsientoDeDonde(ByVal Codigo_De_Empresa As Long, ByVal Codigo_De_Asiento As Long) As String
        Dim campo As String
        ser = New BD.ABD
        cnn = ser.Abrir
        Try
            sql = ""
            sql = "select isnull(COM.CODconCOMPRA, 0) AS Resultado from concompras com where  com.codempresa = " & Codigo_De_Empresa & " AND com.CODASIENTO = " & Codigo_De_Asiento & ""
            cmd = New SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader()
            Try
                ' When no row exists, Read returns False and reading the column throws; the Catch
                ' closes the reader and control moves on to the sales query.
                dr.Read()
                campo = dr.Item("Resultado")
                ' Or evaluates both tests; campo = 0 compares the text as a number because the
                ' code relies on late conversion.
                If campo <> "" Or Not campo = 0 Then
                    Return " Compras"
                End If
            Catch
                dr.Close()
            Finally
            End Try
            sql = ""
            sql = "select isnull(CON.CODCONVENTA, 0) AS Resultado from CONVENTAS CON where  CON.CODEMPRESA = " & Codigo_De_Empresa & " AND CON.CODASIENTO = " & Codigo_De_Asiento & ""
            cmd = New SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader()
            Try
                dr.Read()
                campo = dr.Item("Resultado")
                If campo <> "" Or Not campo = 0 Then
                    Return " Ventas"
                End If
            Catch
                dr.Close()
            Finally
            End Try
        Catch
            ' Any error outside the two inner blocks, or a second reader opened on a connection
            ' still holding the first, ends here with a single space.
            Return " "
        Finally
            ser.Cerrar(cnn)
        End Try
        Return " "
    End Function
    ''' <summary>
    ''' Looks up the user by name, password and company and returns the open reader to the caller.
    ''' Name and password go in as parameters, with Nothing replaced by an empty string, while the
    ''' company code is embedded in quotes. CloseConnection ties the connection to the reader, so
    ''' the caller must close the reader to release it.
    ''' </summary>
    Public Function usuario(ByVal nombre_usuario As String, ByVal password As String, ByVal codigo_empresa As Long) As SqlDataReader
        ser = New BD.ABD

        cnn = ser.Abrir

        sql = ""
        sql = "SELECT CODUSUARIO AS codigo, CODEMPRESA AS empresa, rtrim(DESUSUARIO) AS usuario, rtrim(PASSUSUARIO) as password, NIVELCUENTA as nivel FROM USUARIO WHERE DESUSUARIO = @nombre_usuario AND PASSUSUARIO = @password AND CODEMPRESA = '" & codigo_empresa & "'"
        Try
            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@nombre_usuario", If(nombre_usuario, ""))
            cmd.Parameters.AddWithValue("@password", If(password, ""))
            dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Return dr
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Returns the largest nombre_campo among rows whose campo_buscado equals the parameter value.
    ''' No match gives NULL, CLng throws and 0 is returned.
    ''' </summary>
    Public Function Validar_Tabla_Sin_Empresa(ByVal nombre_campo As String, ByVal nombre_tabla As String, ByVal campo_buscado As String, ByVal variable_ingresada As String) As Long
        ser = New BD.ABD
        cnn = ser.Abrir

        sql = ""
        sql = "SELECT MAX(" & nombre_campo & ") AS maximo FROM " & nombre_tabla & " where " & campo_buscado & " = @variable_ingresada"
        Try
            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@variable_ingresada", If(variable_ingresada, ""))
            dr = cmd.ExecuteReader()
            Try
                dr.Read()
                Return CLng(dr.Item("maximo"))

            Catch ex As Exception
                Return 0
            Finally
                dr.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function

    ''' <summary>
    ''' Same query as Validar_Tabla_Sin_Empresa, returning the maximum as text; on NULL or any read
    ''' error the 0 returned becomes the text 0.
    ''' </summary>
    Public Function Validar_Tabla_Sin_Empresa_TEX(ByVal nombre_campo As String, ByVal nombre_tabla As String, ByVal campo_buscado As String, ByVal variable_ingresada As String) As String
        ser = New BD.ABD
        cnn = ser.Abrir

        sql = ""
        sql = "SELECT MAX(" & nombre_campo & ") AS maximo FROM " & nombre_tabla & " where " & campo_buscado & " = @variable_ingresada"
        Try
            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@variable_ingresada", If(variable_ingresada, ""))
            dr = cmd.ExecuteReader()
            Try
                dr.Read()
                Return CStr(dr.Item("maximo"))

            Catch ex As Exception
                Return 0
            Finally
                dr.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function

    ''' <summary>
    ''' Returns the company's INICIO value converted to text under the current culture, or the text
    ''' 0 when there is no row or the value cannot be read. Only the first row is used.
    ''' </summary>
    Public Function Periodo_Fecha_Inicio(ByVal Codigo_de_Empresa As Long) As String
        ser = New BD.ABD
        cnn = ser.Abrir

        sql = ""
        sql = "SELECT INICIO AS valor FROM CONPARAMETRO WHERE CODEMPRESA = " & Codigo_de_Empresa & ""
        Try
            cmd = New SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader()
            Try
                dr.Read()
                Return (dr.Item("valor"))
            Catch ex As Exception
                Return CStr(0)
            Finally
                dr.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
            ser.Cerrar(cnn)
        End Try

    End Function

    ''' <summary>
    ''' Same as Periodo_Fecha_Inicio but reads the Fin column.
    ''' </summary>
    Public Function Periodo_Fecha_Fin(ByVal Codigo_de_Empresa As Long) As String
        ser = New BD.ABD
        cnn = ser.Abrir

        sql = ""
        sql = "SELECT Fin AS valor FROM CONPARAMETRO WHERE CODEMPRESA = " & Codigo_de_Empresa & ""
        Try
            cmd = New SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader()
            Try
                dr.Read()
                Return (dr.Item("valor"))
            Catch ex As Exception
                Return CStr(0)
            Finally
                dr.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
            ser.Cerrar(cnn)
        End Try

    End Function


    ''' <summary>
    ''' Counts the non-NULL values of the given column over all of SISTEMAS; COUNT always yields one
    ''' row, so this returns the count as text, for an empty table 0.
    ''' </summary>
    Public Function Cantidad_De_Registros_Sin_Empresa(ByVal Campo_a_Buscar_Cantidad As String) As String
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""
        sql = "SELECT COUNT(" & Campo_a_Buscar_Cantidad & ") as CANTIDAD FROM SISTEMAS"
        Try
            cmd = New SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader()
            Try
                dr.Read()
                Return (CStr(dr.Item("CANTIDAD")))
            Catch ex As Exception
                Return CStr(0)
            Finally
                dr.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function
    ''' <summary>
    ''' Splits text of the form r,g,b and returns the first part. Tracing 12,34,56: at the first
    ''' comma A1 becomes 12, temp skips the comma and the digit after it starts the next part; the
    ''' second comma sets A2 to 34; the last character completes A3 as 56. Empty text skips the loop
    ''' and returns 0. A trailing comma makes Substring run past the end, and a part that is not a
    ''' number fails to convert; both exceptions are swallowed, and whatever was stored before them
    ''' is returned.
    ''' </summary>
    Public Function ColorRed(ByVal objeto As String) As Integer
        Try
            A1 = 0
            A2 = 0
            A3 = 0
            cual = 1
            cargando = ""
            For temp = 0 To Len(objeto) - 1
                Select Case objeto.Substring(temp, 1)
                    Case ","
                        Select Case cual
                            Case 2
                                A2 = cargando
                                cargando = ""
                                cual = 3
                                temp = temp + 1
                            Case 1
                                A1 = cargando
                                cargando = ""
                                cual = 2
                                temp = temp + 1
                        End Select
                End Select
                ' Runs in the same pass as a comma, so after a separator temp already points past
                ' it and the first digit of the next part is taken here.
                cargando = cargando + objeto.Substring(temp, 1)
                ' The last character closes the third part; temp is pushed past the end so the
                ' loop stops.
                If temp = Len(objeto) - 1 Then
                    A3 = cargando
                    cargando = ""
                    cual = 0
                    temp = temp + 1
                End If
            Next
        Catch ex As Exception
        Finally
        End Try
        Return A1
    End Function
    ''' <summary>
    ''' Same parser as ColorRed, returning the second part; with 12,34,56 it returns 34.
    ''' </summary>
    Public Function ColorGreen(ByVal objeto As String) As Integer
        Try
            A1 = 0
            A2 = 0
            A3 = 0
            cual = 1
            cargando = ""
            For temp = 0 To Len(objeto) - 1
                Select Case objeto.Substring(temp, 1)
                    Case ","
                        Select Case cual
                            Case 2
                                A2 = cargando
                                cargando = ""
                                cual = 3
                                temp = temp + 1
                            Case 1
                                A1 = cargando
                                cargando = ""
                                cual = 2
                                temp = temp + 1
                        End Select
                End Select
                cargando = cargando + objeto.Substring(temp, 1)
                If temp = Len(objeto) - 1 Then
                    A3 = cargando
                    cargando = ""
                    cual = 0
                    temp = temp + 1
                End If
            Next
        Catch ex As Exception
        Finally
        End Try
        Return A2
    End Function
    ''' <summary>
    ''' Same parser as ColorRed, returning the third part; with 12,34,56 it returns 56.
    ''' </summary>
    Public Function ColorBlue(ByVal objeto As String) As Integer
        Try
            A1 = 0
            A2 = 0
            A3 = 0
            cual = 1
            cargando = ""
            For temp = 0 To Len(objeto) - 1
                Select Case objeto.Substring(temp, 1)
                    Case ","
                        Select Case cual
                            Case 2
                                A2 = cargando
                                cargando = ""
                                cual = 3
                                temp = temp + 1
                            Case 1
                                A1 = cargando
                                cargando = ""
                                cual = 2
                                temp = temp + 1
                        End Select
                End Select
                cargando = cargando + objeto.Substring(temp, 1)
                If temp = Len(objeto) - 1 Then
                    A3 = cargando
                    cargando = ""
                    cual = 0
                    temp = temp + 1
                End If
            Next
        Catch ex As Exception
        Finally
        End Try
        Return A3
    End Function
    ''' <summary>
    ''' Picks a query by orden: 1 lists suppliers that have purchases for the company, ordered by
    ''' surname and name; 2 builds a code, number, description and order list from the given column
    ''' and table names, sorted by the number column; 3 lists the distinct voucher dates of the
    ''' company's purchases. Any other orden leaves the SQL empty, and ExecuteReader throws to the
    ''' caller. The returned reader closes the connection when the caller closes it.
    ''' </summary>
    Public Function BuscarMovimiento(ByVal codigo_empresa As Long, ByVal orden As Integer, _
                                     Optional ByVal nombre_campo_Codigo As String = "", _
                                     Optional ByVal nombre_campo_NumCodigo As String = "", _
                                     Optional ByVal nombre_campo_Descripcion As String = "", _
                                     Optional ByVal nombre_campo_Order As String = "", _
                                     Optional ByVal nombre_tabla As String = "", _
                                     Optional ByVal nombre_campo_empresa As String = "") As SqlDataReader
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""
        Select Case orden
            Case 1
                sql = "SELECT CODPROVEEDOR AS Codigo, RTRIM(APELLIDO)+', '+ RTRIM(NOMBRE) AS Descripcion FROM PROVEEDOR WHERE EXISTS(SELECT * FROM CONCOMPRAS WHERE CONCOMPRAS.CODPROVEEDOR = PROVEEDOR.CODPROVEEDOR AND CONCOMPRAS.CODEMPRESA = '" & codigo_empresa & "') AND CODEMPRESA = '" & codigo_empresa & "' GROUP BY CODPROVEEDOR, APELLIDO, NOMBRE ORDER BY APELLIDO, NOMBRE"
            Case 2
                sql = "SELECT " & nombre_campo_Codigo & " AS Codigo, " & nombre_campo_NumCodigo & " AS NumCodigo," & nombre_campo_Descripcion & " as Descripcion, " & nombre_campo_Order & " AS Orden  FROM " & nombre_tabla & " WHERE " & nombre_campo_empresa & "= '" & codigo_empresa & "' ORDER BY " & nombre_campo_NumCodigo & ""
            Case 3
                sql = "SELECT FECCOMPROBANTE  FROM CONCOMPRAS WHERE codempresa = '" & codigo_empresa & "' GROUP BY FECCOMPROBANTE ORDER BY FECCOMPROBANTE"
        End Select
        Try
            cmd = New SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Return dr
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Returns code and description pairs from any table, sorted by code when Orden is 0 and by
    ''' description when it is 1; other values leave the SQL empty and ExecuteReader throws. The
    ''' caller closes the reader, which also closes the connection.
    ''' </summary>
    Public Function ConBuscar(ByVal nombre_campo_codigo As String, ByVal nombre_campo_descripcion As String, ByVal nombre_tabla As String, Optional ByVal Orden As Integer = 0) As SqlDataReader
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""
        Select Case Orden
            Case 0
                sql = "SELECT " & nombre_campo_codigo & " as Codigo, " & nombre_campo_descripcion & " AS Descripcion FROM " & nombre_tabla & "   ORDER BY  " & nombre_campo_codigo & ""
            Case 1
                sql = "SELECT " & nombre_campo_codigo & " as Codigo, " & nombre_campo_descripcion & " AS Descripcion FROM " & nombre_tabla & " ORDER BY " & nombre_campo_descripcion & ""
        End Select
        Try
            cmd = New SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Return dr
        Finally

        End Try
    End Function

End Class
