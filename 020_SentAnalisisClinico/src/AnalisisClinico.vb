''' <summary>
''' Reads and writes clinical analysis records in SQL Server, each linking an analysis type, an
''' employee and a company, and turns user-facing numbers into internal codes. Insert, update and
''' delete open the shared connection through the BD.ABD helper, start a transaction on it, run one
''' statement on the shared command, then commit or roll back and close the connection in Finally.
''' Insert and delete also pass that same command to the audit helper before committing. The lookup
''' methods open their own connection, read one value and return 0 when no row comes back. The fill
''' methods clear and refill DataTables held as fields, and because the command, connection,
''' transaction, reader and tables are all fields, calls on one instance must not overlap.
''' </summary>
Public Class AnalisisClinico
    Dim funcion As New Funcion.Funcion
    Dim auditoria As New VelneLin.Auditoria
    Dim cnn As New SqlClient.SqlConnection
    Dim ser As New BD.ABD
    ''' <summary>
    ''' Returned by reference from DsRecorrerCodigo, so each call empties and refills the same
    ''' object a caller may still hold.
    ''' </summary>
    Dim dtCodigo As New DataTable("CODIGO")
    ''' <summary>
    ''' Shared by the three description and search fills; Rows.Clear keeps the columns, and Fill
    ''' adds any new column names, so after several different queries the table carries the union of
    ''' their columns.
    ''' </summary>
    Dim dtDescripcion As New DataTable("DESCRIPCION")

    ''' <summary>
    ''' Write and fill methods point this command at sqlc, while the lookup methods replace it with
    ''' a new command on cnn.
    ''' </summary>
    Dim cmd As New SqlClient.SqlCommand
    Dim sqlc As New SqlClient.SqlConnection

    ''' <summary>
    ''' Set by each write method on the same connection as cmd; it is only valid until that method
    ''' commits or rolls back.
    ''' </summary>
    Dim myTrans As SqlClient.SqlTransaction
    Dim sql As String
    Dim dr As SqlClient.SqlDataReader
    Dim da As SqlClient.SqlDataAdapter


    Public Function Insertar_Analisis(ByVal codigo As String, _
                                   ByVal descripcion As String, _
                                   ByVal fecha As String, _
                                   ByVal codUsuario As Long, _
                                   ByVal codEmpresa As Long, _
                                   ByVal codempleado As Integer) As Boolean

        ' Opening and BeginTransaction sit outside the Try, so a failure here propagates to the
        ' caller and the Finally below does not run.
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarANALISICLINICO")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try

            sql = ""

            ' The new key is the highest existing code plus one across the whole table, e.g. 41
            ' becomes 42 and an empty table gives 1. UPDLOCK with HOLDLOCK keeps the read range
            ' locked until commit, so a second insert waits rather than reading the same maximum.
            sql = "DECLARE @CODIGO AS NUMERIC(18) " & _
                  "SET @CODIGO = (SELECT ISNULL(MAX(CODANALISISCLINICO), 0) + 1 " & _
                                 "FROM ANALISISCLINICO WITH (UPDLOCK, HOLDLOCK)) " & _
                  "INSERT INTO ANALISISCLINICO" & _
                        "(CODANALISISCLINICO, CODUSUARIO, CODEMPRESA,CODTIPOANALISIS, FECHAANALISIS,FECGRA,CODEMPLEADO) " & _
                  "VALUES(@CODIGO, " & _
                         codUsuario & "," & codEmpresa & ",@CODTIPOANALISIS,CAST(@FECHA AS DATE), GETDATE()," & codempleado & ")"

            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@CODTIPOANALISIS", codigo)
            ' The date arrives as text and is converted by CAST(@FECHA AS DATE) on the server, so
            ' its format must be one SQL Server can parse.
            cmd.Parameters.AddWithValue("@FECHA", fecha)
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()



            ' The audit row goes through cmd, which still carries myTrans, so a failure there
            ' lands in the Catch and rolls back the insert as well.
            auditoria.InsertarTabla("TipoAnalisis", codigo, descripcion, _
                                    1, 0, 0, codUsuario, codEmpresa, cmd, "", 0)


            myTrans.Commit()
            Return True

        Catch ex As Exception
            MsgBox(ex.ToString)
            ' If Rollback itself fails, both branches end by returning False; the inner check
            ' changes nothing in the result.
            Try
                myTrans.Rollback()
            Catch ex2 As Exception
                If Not myTrans.Connection Is Nothing Then
                    Return (False)
                End If
            End Try
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try

    End Function
'------------------------------------------------------------------------- para empleado

Public Function CodigoEmpleado(ByVal empCodigo As Long, ByVal numempleado As String) As Long

        ser = New BD.ABD
        ' This overload of Abrir returns a new open connection that replaces the field, unlike the
        ' write methods, which open sqlc.
        cnn = ser.Abrir

        sql = ""

        sql = "SELECT CODEMPLEADO AS CODIGO FROM EMPLEADO WHERE NUMEMPLEADO = @NUMEMPLEADO AND CODEMPRESA = " & empCodigo & " "

        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@NUMEMPLEADO", If(numempleado, ""))
            dr = cmd.ExecuteReader
            Try
                ' With no matching employee Read returns False, reading the column throws, and the
                ' Catch turns that into 0, so 0 means not found or failed.
                dr.Read()

                ' The column value is converted implicitly to Long on return.
                Return dr("CODIGO")

            Catch ex As Exception
                Return 0

            Finally
                dr.Close()
                ser.Cerrar(cnn)
            End Try

        Finally
            ' The inner Finally already closes cnn; this check only closes it again when an
            ' earlier failure left it open.
            If cnn IsNot Nothing AndAlso cnn.State <> ConnectionState.Closed Then ser.Cerrar(cnn)
        End Try

    End Function
'----------------------------------------------------------------------------------- para tipo de analisis
Public Function CodigoTipoAnalisis(ByVal empCodigo As Long, ByVal numTipoAnalisis As String) As Long

        ser = New BD.ABD
        cnn = ser.Abrir

        sql = ""

        sql = "SELECT CODTIPOANALISIS AS CODIGO FROM TIPOANALISIS WHERE NUMTIPOANALISIS = @NUMTIPOANALISIS AND CODEMPRESA = " & empCodigo & " "

        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@NUMTIPOANALISIS", If(numTipoAnalisis, ""))
            dr = cmd.ExecuteReader
            Try
                ' Same not-found rule as CodigoEmpleado: no matching type number yields 0.
                dr.Read()

                Return dr("CODIGO")

            Catch ex As Exception
                Return 0

            Finally
                dr.Close()
                ser.Cerrar(cnn)
            End Try

        Finally
            If cnn IsNot Nothing AndAlso cnn.State <> ConnectionState.Closed Then ser.Cerrar(cnn)
        End Try

    End Function
'---------------------------------------------------codigo

    Public Function CodigoAnalisisClinico(ByVal empCodigo As Long) As Long

        ser = New BD.ABD
        cnn = ser.Abrir

        sql = ""

        ' Computes the maximum per company only, e.g. codes 5 and 9 for one company give 10, which
        ' can differ from the key Insertar_Analisis assigns from the whole table.
        sql = "SELECT ISNULL(MAX(CODANALISISCLINICO),0) + 1 AS CODIGO FROM ANALISISCLINICO WHERE CODEMPRESA = " & empCodigo & " "

        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader
            Try
                dr.Read()

                Return dr("CODIGO")

            Catch ex As Exception
                Return 0

            Finally
                dr.Close()
                ser.Cerrar(cnn)
            End Try

        Finally
            If cnn IsNot Nothing AndAlso cnn.State <> ConnectionState.Closed Then ser.Cerrar(cnn)
        End Try

    End Function
    '-----------modificar----------------
    Public Function Modificar_TipoAnalisis(ByVal codigo As String, _
                                          ByVal descripcion As String, _
                                          ByVal fecha As String, _
                                          ByVal codUsuario As Long, _
                                          ByVal codEmpresa As Long,
                                          ByVal codempleado As Integer, _
                                          ByVal codigo_analisis As String) As Boolean

        Try

            ser.Abrir(sqlc)
            ' If opening or starting the transaction fails, a message is shown and the function
            ' returns False.
            myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarANALISISCLINICO")
            cmd.Connection = sqlc
            cmd.Transaction = myTrans

        Catch ex As Exception
            MsgBox(ex.ToString)
            ser.Cerrar(sqlc)
            Return False
        End Try

        Try
            sql = ""
            ' No CAST is applied to @FECHA here, so the text is converted implicitly to the column
            ' type.
            sql = "UPDATE ANALISISCLINICO" & _
                  " SET CODTIPOANALISIS = @CODTIPOANALISIS," & _
                      " CODUSUARIO = " & codUsuario & "," & " FECGRA = GETDATE(),FECHAANALISIS= @FECHA,CODEMPLEADO= " & codempleado & _
                  " WHERE CODANALISISCLINICO = @CODANALISISCLINICO"

            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@CODTIPOANALISIS", codigo)
            cmd.Parameters.AddWithValue("@FECHA", fecha)
            ' Parameters are sent as strings, and the server converts them to the column types
            ' when comparing and assigning.
            cmd.Parameters.AddWithValue("@CODANALISISCLINICO", codigo_analisis)
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()


            ' No audit row is written for updates, unlike insert and delete.
            myTrans.Commit()

            Return True

        Catch ex As Exception

            Try
                myTrans.Rollback()
            Catch ex2 As Exception
                If Not myTrans.Connection Is Nothing Then
                    Return False
                End If
            End Try
            MsgBox(ex.ToString)
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try


    End Function


    Public Function Eliminar(ByVal codigo As Long, _
                             ByVal numCodigo As String, _
                             ByVal descripcion As String, _
                             ByVal codUsuario As Long, _
                             ByVal codEmpresa As Long) As Boolean


        ser.Abrir(sqlc)
        ' The transaction gets a name so that the Rollback in the Catch can refer to it.
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarTIPOANALISIS")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        Try
            sql = ""

            ' The Long code is concatenated straight into the statement rather than sent as a
            ' parameter.
            sql = "DELETE FROM ANALISISCLINICO " & _
                  "WHERE CODANALISISCLINICO = " & codigo & " "
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            ' The audit call takes the numeric display code and description, not the internal key
            ' that was deleted, and passes flag values that differ from the ones used by the
            ' insert.
            auditoria.InsertarTabla("TIPOANALISIS", numCodigo, descripcion, _
                                    0, 0, 1, codUsuario, codEmpresa, cmd, "", 0)
            myTrans.Commit()
            Return True

        Catch ex As Exception

            Try
                myTrans.Rollback("EliminarTIPOANALISIS")
            Catch ex2 As Exception
                If Not myTrans.Connection Is Nothing Then
                    Return False
                End If
            End Try
            ' Errors are not shown to the user here; the caller only sees False.
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try

    End Function

    
    Public Function DsRecorrerCodigo(ByVal codigo As Long) As DataTable

        ' Rows are cleared before filling so that results from a previous call do not pile up.
        dtCodigo.Rows.Clear()
        ser.Abrir(sqlc)
        sql=""
        sql = "SELECT CODANALISISCLINICO " & _
              "FROM ANALISISCLINICO" & _
              " WHERE CODEMPRESA = " & codigo & ""
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql

            
            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dtCodigo)

        Catch ex As Exception
            MsgBox(ex.ToString)

        Finally
            ser.Cerrar(sqlc)
        End Try

        ' On failure the message is shown and an empty or partly filled table is still returned.
        Return dtCodigo

    End Function

    Public Function DsRecorrerDescripcion(ByVal codigo As Long) As DataTable

        dtDescripcion.Rows.Clear()

        ser.Abrir(sqlc)

        sql = ""

        ' Here codigo is an analysis type key, yielding at most the rows of that type.
        sql = "SELECT NUMTIPOANALISIS, DESCRIPCION" & _
              " FROM TIPOANALISIS" & _
              " WHERE CODTIPOANALISIS = " & codigo & ""

        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql


            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dtDescripcion)

        Catch ex As Exception
            MsgBox(ex.ToString)
            

        Finally
            ser.Cerrar(sqlc)
        End Try

        Return dtDescripcion

    End Function
    Public Function DsRecorrerDescripcion1(ByVal codigo As Long) As DataTable
        dtDescripcion.Rows.Clear()

        ser.Abrir(sqlc)

        sql = ""

        ' The comma joins act as inner joins, so an analysis whose type or employee row is missing
        ' is left out. Style 103 formats the date as dd/mm/yyyy, and a null date becomes an empty
        ' string.
        sql = " SELECT A.CODANALISISCLINICO,A.CODUSUARIO, A.CODTIPOANALISIS," & _
              "ISNULL(CONVERT(VARCHAR(10), A.FECHAANALISIS, 103), '') AS FECHAANALISIS, " & _
              " T.DESCRIPCION,T.NUMTIPOANALISIS,(E.APELLIDO +' '+ E.NOMBRE)AS NOMBRE,E.NUMEMPLEADO,E.CODEMPLEADO" & _
              " FROM ANALISISCLINICO A, TIPOANALISIS T,EMPLEADO E " & _
              " WHERE A.CODTIPOANALISIS = T.CODTIPOANALISIS AND E.CODEMPLEADO = A.CODEMPLEADO AND A.CODANALISISCLINICO = " & codigo & ""


        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql


            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dtDescripcion)

        Catch ex As Exception
            MsgBox(ex.ToString)


        Finally
            ser.Cerrar(sqlc)
        End Try

        Return dtDescripcion

    End Function
    '-------------------------EJECUTA PARA BUSCAR---------------------------------------------------
    Public Function DsRecorrerBuscar(ByVal codigo As Long) As DataTable
        dtDescripcion.Rows.Clear()

        ser.Abrir(sqlc)

        sql = ""

        ' Same columns and joins as DsRecorrerDescripcion1, but filtered by employee key, so it
        ' returns all analyses of one employee.
        sql = " SELECT A.CODANALISISCLINICO,A.CODUSUARIO, A.CODTIPOANALISIS," & _
              "ISNULL(CONVERT(VARCHAR(10), A.FECHAANALISIS, 103), '') AS FECHAANALISIS, " & _
              " T.DESCRIPCION,T.NUMTIPOANALISIS,(E.APELLIDO +' '+ E.NOMBRE)AS NOMBRE,E.NUMEMPLEADO,E.CODEMPLEADO" & _
              " FROM ANALISISCLINICO A, TIPOANALISIS T,EMPLEADO E " & _
              " WHERE A.CODTIPOANALISIS = T.CODTIPOANALISIS AND E.CODEMPLEADO = A.CODEMPLEADO AND E.CODEMPLEADO = " & codigo & ""


        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql


            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dtDescripcion)

        Catch ex As Exception
            MsgBox(ex.ToString)


        Finally
            ser.Cerrar(sqlc)
        End Try

        ' Returns the same dtDescripcion object used by the other description fills, so an earlier
        ' result held by a caller now shows these rows.
        Return dtDescripcion

    End Function

End Class
