''' <summary>
''' The time clock's markings as the clock interface leaves them in MARCACIONES (one row per punch:
''' its date, its time, the employee and TIPO "I" for an entry or "O" for an exit), for the
''' company that is logged in. InterfazMarcacionReloj shows them.
''' </summary>
Public Module Migracion

    ''' <summary>
    ''' The punches of the given kind ("I" entries, "O" exits, "" both) in time order, as
    ''' CODEMPLEADO, FECHAHORA (the day of FECHAMARCACION at the time of HORAMARCACION) and TIPO.
    ''' </summary>
    Public Function Marcacion(ByVal tipo As String) As DataTable
        Dim dt As New DataTable("MARCACION")
        Dim ser As New BD.ABD
        Dim cn As SqlClient.SqlConnection = ser.Abrir()
        Try
            Dim sql As String = "SELECT CODEMPLEADO, FECHAMARCACION, HORAMARCACION, RTRIM(TIPO) AS TIPO FROM MARCACIONES " &
                                " WHERE CODEMPRESA = @empresa AND (@tipo = '' OR RTRIM(TIPO) = @tipo) " &
                                " ORDER BY FECHAMARCACION, HORAMARCACION, CODEMPLEADO"
            Dim leidas As New DataTable
            Using cmd As New SqlClient.SqlCommand(sql, cn)
                cmd.Parameters.AddWithValue("@empresa", EmpCodigo)
                cmd.Parameters.AddWithValue("@tipo", If(tipo, ""))
                Using da As New SqlClient.SqlDataAdapter(cmd)
                    da.Fill(leidas)
                End Using
            End Using
            dt.Columns.Add("CODEMPLEADO", GetType(Long))
            dt.Columns.Add("FECHAHORA", GetType(Date))
            dt.Columns.Add("TIPO", GetType(String))
            For Each fila As DataRow In leidas.Rows
                Dim fechaHora As Date = CDate(fila("FECHAMARCACION")).Date
                If Not IsDBNull(fila("HORAMARCACION")) Then fechaHora = fechaHora.Add(CDate(fila("HORAMARCACION")).TimeOfDay)
                dt.Rows.Add(CLng(fila("CODEMPLEADO")), fechaHora, If(IsDBNull(fila("TIPO")), "", CStr(fila("TIPO"))))
            Next
        Finally
            ser.Cerrar(cn)
        End Try
        Return dt
    End Function

End Module
