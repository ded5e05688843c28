' Reads the imported minutes per pay-movement type for one employee, either as per-type totals or
' as daily rows, and updates those minutes with an audit entry. Every method reuses the same
' connection, command and result table held in fields. Reads open the connection, fill the table
' and close it. Updates open a transaction on the shared command, run the UPDATE, write the audit
' row through that same command, then commit or roll back. Instances are not meant for overlapping
' calls, since all calls share one command.
Imports VelneLin
Public Class TraerReiwin

    Dim ser As New BD.ABD
    Dim sentFuncion As New Funcion.Funcion
    Dim auditoria As New VelneLin.Auditoria
    Private ds As DataSet
    Private dr As SqlClient.SqlDataReader
    Private da As SqlClient.SqlDataAdapter
    Dim sqlc As SqlClient.SqlConnection
    Dim sqlc1 As SqlClient.SqlConnection
    Dim cmd As SqlClient.SqlCommand
    Dim cmd1 As SqlClient.SqlCommand
    Dim myTrans As SqlClient.SqlTransaction
    Dim sql As String
    ''' <summary>
    ''' The same DataTable instance is cleared and refilled on every read. A caller holding an
    ''' earlier result sees it replaced by the next read.
    ''' </summary>
    Dim dtdetalle As DataTable
    Dim strFecha As String
    Dim formato As New System.Globalization.CultureInfo("es-PY", True)
    Dim fecha As DateTime
    Dim b As DateTime

    ''' <summary>
    ''' Builds the shared objects reused by all methods.
    ''' </summary>
    Sub New()
        ser = New BD.ABD
        dtdetalle = New DataTable("DETALLE")
        cmd = New SqlClient.SqlCommand
        sqlc = New SqlClient.SqlConnection
        sqlc1 = New SqlClient.SqlConnection
    End Sub


    ''' <summary>
    ''' Returns the summary rows for the employee whose NUMEMPLEADO matches codigo_de_busqueda,
    ''' limited to periods between fecha1 and fecha2.
    ''' </summary>
    Public Function TraerMovimientosEmpeladoReiwin(ByVal codigo_de_busqueda As String, ByVal fecha1 As String, ByVal fecha2 As String) As DataTable
        ser.Abrir(sqlc)
        dtdetalle.Rows.Clear()
        sql = ""
        ' The server rounds minutes to two decimals, so 90.456 comes back as 90.46.
        sql = " select T.CODTIPOMOV  ,T.NUMTIPOMOV  , " & vbCrLf &
            " T.DESTIPOMOV ,round(CANTIDADMINUTOS,2) as CANTIDADMINUTOS  from TIPOMOVIMIENTOSUELDO T " & vbCrLf &
            " INNER JOIN  HORAIMPORTACION H ON H.CODMOVI=T.CODTIPOMOV  " & vbCrLf &
            " INNER JOIN EMPLEADO E ON H.CODEMPLEADO=E.CODEMPLEADO  " & vbCrLf &
            " WHERE E.NUMEMPLEADO = @codigo " & vbCrLf &
            " AND H.FECHADESDE>=@fecha1  AND H.FECHAHASTA<=@fecha2 " & vbCrLf &
             " order by T.CODTIPOMOV "
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            ' A Nothing argument is sent as an empty string instead of leaving the parameter
            ' without a value.
            cmd.Parameters.AddWithValue("@codigo", If(codigo_de_busqueda, ""))
            cmd.Parameters.AddWithValue("@fecha1", If(fecha1, ""))
            cmd.Parameters.AddWithValue("@fecha2", If(fecha2, ""))
            da = New SqlClient.SqlDataAdapter(cmd)
            ' Fill adds any columns the table lacks and keeps existing ones. After a detailed read
            ' on this instance, the table still carries the HORASLABORALES and FECHA columns.
            da.Fill(dtdetalle)
        Catch e As Exception
            ' On failure the error is shown and the cleared, possibly empty table is still
            ' returned.
            MsgBox(e.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtdetalle
    End Function
    ''' <summary>
    ''' Sets CANTIDADMINUTOS for one employee and movement type on every HORAIMPORTACION row whose
    ''' FECHADESDE falls in the range. Returns True only after commit.
    ''' </summary>
    Public Function Modificar(ByVal fechaDesde As String, ByVal fechaHasta As String, ByVal codempleado As Long, ByVal codtipomov As Long, ByVal horas As String, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean


        ser.Abrir(sqlc)
        ' Naming the transaction lets the rollback below refer to it by that name.
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarHoraImportacion")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            sql = ""
            ' BETWEEN includes both ends, and the casts drop any time part. A range from 2 to 5
            ' therefore matches rows starting on days 2 through 5.
            sql = " UPDATE HORAIMPORTACION SET CANTIDADMINUTOS = @horas" &
                  " WHERE FECHADESDE BETWEEN CAST(@fechaDesde AS DATE) AND CAST(@fechaHasta AS DATE) " &
                  " AND CODEMPLEADO = @codempleado AND CODMOVI = @codtipomov"
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@horas", If(horas, ""))
            cmd.Parameters.AddWithValue("@fechaDesde", If(fechaDesde, ""))
            cmd.Parameters.AddWithValue("@fechaHasta", If(fechaHasta, ""))
            cmd.Parameters.AddWithValue("@codempleado", codempleado)
            cmd.Parameters.AddWithValue("@codtipomov", codtipomov)
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()
            ' The audit row is written inside the same transaction, so a failure there rolls back
            ' the update in the catch block and the method returns False.
            auditoria.InsertarTabla("HORAIMPORTACION", "EMPLEADO " & sentFuncion.Descripcion_Tabla("DOCUMENTOIDENTIDAD", "EMPLEADO", "CODEMPLEADO", codempleado, codEmpresa), " MODIFICACION HORAIMPORTACION ", 0, 1, 0, codUsuario, codEmpresa, cmd, "Desde = " & fechaDesde & " - Hasta = " & fechaHasta & " - HORA = " & horas, 0)
            ' Commit happens only when both the update and the audit insert succeeded.
            myTrans.Commit()


            Return True
        Catch ex As Exception

            ' The rollback is wrapped because it can itself throw, for example when the
            ' transaction has already ended.
            Try
                myTrans.Rollback("ModificarHoraImportacion")
            Catch exRollback As Exception
                ' When the rollback fails while the connection is still attached, the method
                ' returns without showing the original error. The Finally block still closes the
                ' connection.
                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If
            End Try
            MsgBox(ex.ToString)
            Return False
        Finally
            ' Runs on every path, including the early returns, so the connection is always closed.
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>
    ''' Same filter as the summary read, but over HORAIMPORTACIONDIARIO, returning one row per day
    ''' ordered by FECHA.
    ''' </summary>
    Public Function TraerMovimientosEmpeladoReiwinDetallado(ByVal codigo_de_busqueda As String, ByVal fecha1 As String, ByVal fecha2 As String) As DataTable
        ser.Abrir(sqlc)
        dtdetalle.Rows.Clear()
        sql = ""
        ' Minutes are not rounded here, and a null HORASLABORALES is returned as 0. NOLOCK reads
        ' without taking shared locks.
        sql = " select T.CODTIPOMOV  ,T.NUMTIPOMOV  , " & vbCrLf &
            " T.DESTIPOMOV , CANTIDADMINUTOS as CANTIDADMINUTOS, ISNULL(H.HORASLABORALES,0) as HORASLABORALES,FECHA  AS FECHA from TIPOMOVIMIENTOSUELDO T " & vbCrLf &
            " INNER JOIN  HORAIMPORTACIONDIARIO H  with (nolock ) ON H.CODMOVI=T.CODTIPOMOV  " & vbCrLf &
            " INNER JOIN EMPLEADO E  with (nolock ) ON H.CODEMPLEADO=E.CODEMPLEADO  " & vbCrLf &
            " WHERE E.NUMEMPLEADO = @codigo " & vbCrLf &
            " AND H.FECHADESDE>=@fecha1  AND H.FECHAHASTA<=@fecha2 " & vbCrLf &
             " order by FECHA"
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@codigo", If(codigo_de_busqueda, ""))
            cmd.Parameters.AddWithValue("@fecha1", If(fecha1, ""))
            cmd.Parameters.AddWithValue("@fecha2", If(fecha2, ""))
            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dtdetalle)
        Catch e As Exception
            MsgBox(e.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtdetalle
    End Function
    ''' <summary>
    ''' Daily counterpart of Modificar. The extra fechamovi filter narrows the update to rows whose
    ''' fecha equals that value.
    ''' </summary>
    Public Function ModificarImportacionReiwinDiario(ByVal fechaDesde As String, ByVal fechaHasta As String, ByVal codempleado As Long, ByVal codtipomov As Long, ByVal horas As String, ByVal codUsuario As Long, ByVal codEmpresa As Long, ByVal fechamovi As DateTime) As Boolean


        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarHoraImportacion")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            sql = ""
            sql = " UPDATE HORAIMPORTACIONDIARIO SET CANTIDADMINUTOS = @horas" &
                  " WHERE FECHADESDE BETWEEN CAST(@fechaDesde AS DATE) AND CAST(@fechaHasta AS DATE) " &
                  " AND CODEMPLEADO = @codempleado AND CODMOVI = @codtipomov  and fecha=@fechamovi"
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@horas", If(horas, ""))
            cmd.Parameters.AddWithValue("@fechaDesde", If(fechaDesde, ""))
            cmd.Parameters.AddWithValue("@fechaHasta", If(fechaHasta, ""))
            cmd.Parameters.AddWithValue("@codempleado", codempleado)
            cmd.Parameters.AddWithValue("@codtipomov", codtipomov)
            ' The date is passed as a typed value, so comparing it with fecha does not depend on
            ' any culture's text format.
            cmd.Parameters.AddWithValue("@fechamovi", fechamovi)
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()
            ' The audit text records the range and new value but not fechamovi.
            auditoria.InsertarTabla("HORAIMPORTACIONDIARIO", "EMPLEADO " & sentFuncion.Descripcion_Tabla("DOCUMENTOIDENTIDAD", "EMPLEADO", "CODEMPLEADO", codempleado, codEmpresa), " MODIFICACION HORAIMPORTACIONDIARIO ", 0, 1, 0, codUsuario, codEmpresa, cmd, "Desde = " & fechaDesde & " - Hasta = " & fechaHasta & " - HORA = " & horas, 0)
            myTrans.Commit()


            Return True
        Catch ex As Exception

            Try
                myTrans.Rollback("ModificarHoraImportacion")
            Catch exRollback As Exception
                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If
            End Try
            MsgBox(ex.ToString)
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

End Class
