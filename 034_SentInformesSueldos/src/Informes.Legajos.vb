''' <summary>
''' The data sets of the employee record screens' reports: file notes, documents, salaries,
''' schedules, division and branch history, fixed movements and concepts, salary updates.
''' </summary>
Partial Public Class Informes

    ''' <summary>Fills a new INFORME data set whose table Detalle holds what the query gives for the values.</summary>
    Private Function Detalle(ByVal consulta As String, ByVal ParamArray valores() As Object) As DataSet
        Dim ds As New DataSet("INFORME")
        Dim dtDetalle As New DataTable("Detalle")
        ds.Tables.Add(dtDetalle)
        Try
            ser.Abrir(sqlc)
            cmd.Connection = sqlc
            cmd.CommandText = consulta
            cmd.Parameters.Clear()
            For i As Integer = 0 To valores.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, If(valores(i), DBNull.Value))
            Next
            da = New SqlDataAdapter(cmd)
            da.Fill(dtDetalle)
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' Work schedules: of every employee (tipo 0) or of employee codEmpleado only (tipo 1), with
    ''' validity dates, the four clock times and the daily hours.
    ''' </summary>
    Public Function infHorario(ByVal tipo As Integer, ByVal codEmpleado As Long) As DataSet
        Return Detalle("SELECT RTRIM(E.NUMEMPLEADO) AS NUMEMPLEADO, LTRIM(RTRIM(E.APELLIDO) + ' ' + RTRIM(E.NOMBRE)) AS EMPLEADO, " & vbCrLf & _
        " ISNULL(CONVERT(VARCHAR(10), H.FECHADESDE, 103), '') AS FECHADESDE, ISNULL(CONVERT(VARCHAR(10), H.FECHAHASTA, 103), '') AS FECHAHASTA, " & vbCrLf & _
        " ISNULL(CONVERT(VARCHAR(5), H.ENTRADAAM, 108), '') AS ENTRADAAM, ISNULL(CONVERT(VARCHAR(5), H.SALIDAAM, 108), '') AS SALIDAAM, " & vbCrLf & _
        " ISNULL(CONVERT(VARCHAR(5), H.ENTRADAPM, 108), '') AS ENTRADAPM, ISNULL(CONVERT(VARCHAR(5), H.SALIDAPM, 108), '') AS SALIDAPM, " & vbCrLf & _
        " ISNULL(H.HORASLABORALES, 0) AS HORAS, ISNULL(H.TIPOAUSENCIA, 0) AS TIPOAUSENCIA" & vbCrLf & _
        " FROM HORARIO H INNER JOIN EMPLEADO E ON E.CODEMPLEADO = H.CODEMPLEADO" & vbCrLf & _
        " WHERE @p0 = 0 OR H.CODEMPLEADO = @p1" & vbCrLf & _
        " ORDER BY E.APELLIDO, E.NOMBRE, H.FECHADESDE", tipo, codEmpleado)
    End Function

    ''' <summary>
    ''' The fixed concepts of movement type codTipoMov (named desTipoMov): those in force (tipo 0)
    ''' or all of them (tipo 1), amounts rounded to canDecimales.
    ''' </summary>
    Public Function InfConceptosFijos(ByVal codTipoMov As Long, ByVal desTipoMov As String, ByVal canDecimales As Integer, ByVal tipo As Integer, ByVal codigo As Long) As DataSet
        Return Detalle("SELECT @p0 AS DESTIPOMOV, RTRIM(E.NUMEMPLEADO) AS NUMEMPLEADO, LTRIM(RTRIM(E.APELLIDO) + ' ' + RTRIM(E.NOMBRE)) AS EMPLEADO, " & vbCrLf & _
        " ROUND(ISNULL(CF.IMPORTE, 0), @p1) AS IMPORTE, CONVERT(VARCHAR(10), CF.FECHADESDE, 103) AS FECHADESDE, " & vbCrLf & _
        " ISNULL(CONVERT(VARCHAR(10), CF.FECHAHASTA, 103), '') AS FECHAHASTA, ISNULL(CF.TIPOCONCEPTO, 0) AS TIPOCONCEPTO, " & vbCrLf & _
        " ISNULL(CF.TIPO, 0) AS TIPO, ISNULL(CF.OBSERVACION, '') AS OBSERVACION" & vbCrLf & _
        " FROM CONCEPTOSFIJOS CF INNER JOIN EMPLEADO E ON CF.CODEMPLEADO = E.CODEMPLEADO" & vbCrLf & _
        " WHERE CF.CODTIPOMOV = @p2 AND (@p3 = 1 OR CF.TIPOCONCEPTO = 1)" & vbCrLf & _
        " ORDER BY E.APELLIDO, E.NOMBRE", If(desTipoMov, ""), canDecimales, codTipoMov, tipo)
    End Function

    ''' <summary>
    ''' Control of a salary-type change: the employees whose salary type is numTipoAnterior or
    ''' numTipoNuevo, with their type, the salary in force at fechaDesde (the latest one when none
    ''' is) and the amount of the new type, beside the dates of the change.
    ''' </summary>
    Public Function infCONTROLACTUALIZACIONSALARIO(ByVal fechaDesde As String, ByVal fechaHasta As String, ByVal numTipoNuevo As String, ByVal numTipoAnterior As String, ByVal codEmpresa As Long) As DataSet
        Return Detalle("DECLARE @DESDE DATETIME" & vbCrLf & _
        " IF ISNULL(@p0, '') <> '' SET @DESDE = CAST(@p0 AS DATETIME) ELSE SET @DESDE = GETDATE()" & vbCrLf & _
        " SELECT RTRIM(E.NUMEMPLEADO) AS NUMEMPLEADO, LTRIM(RTRIM(E.APELLIDO) + ' ' + RTRIM(E.NOMBRE)) AS EMPLEADO, " & vbCrLf & _
        " RTRIM(T.NUMTIPOSALARIO) AS NUMTIPOSALARIO, RTRIM(T.DESTIPOSALARIO) AS DESTIPOSALARIO, " & vbCrLf & _
        " ISNULL((SELECT TOP 1 S.IMPORTE FROM SALARIO S WHERE S.CODEMPLEADO = E.CODEMPLEADO AND S.FECHAVIGENCIADESDE <= @DESDE " & vbCrLf & _
        "   AND (S.FECHAVIGENCIAHASTA IS NULL OR S.FECHAVIGENCIAHASTA >= @DESDE) ORDER BY S.FECHAVIGENCIADESDE DESC), " & vbCrLf & _
        "  ISNULL((SELECT TOP 1 S.IMPORTE FROM SALARIO S WHERE S.CODEMPLEADO = E.CODEMPLEADO ORDER BY S.FECHAVIGENCIADESDE DESC), 0)) AS IMPORTEACTUAL, " & vbCrLf & _
        " ISNULL((SELECT MAX(N.IMPORTE) FROM TIPOSALARIO N WHERE N.NUMTIPOSALARIO = @p2 AND N.CODEMPRESA = @p4), 0) AS IMPORTENUEVO, " & vbCrLf & _
        " ISNULL(@p0, '') AS FECHADESDE, ISNULL(@p1, '') AS FECHAHASTA" & vbCrLf & _
        " FROM EMPLEADO E INNER JOIN TIPOSALARIO T ON E.CODTIPOSALARIO = T.CODTIPOSALARIO" & vbCrLf & _
        " WHERE E.CODEMPRESA = @p4 AND T.NUMTIPOSALARIO IN (@p2, @p3)" & vbCrLf & _
        " ORDER BY E.APELLIDO, E.NOMBRE", fechaDesde, fechaHasta, If(numTipoNuevo, "").Trim, If(numTipoAnterior, "").Trim, codEmpresa)
    End Function

    ''' <summary>
    ''' File notes: of every employee (tipo 0) or of employee codEmpleado only (tipo 1), by
    ''' employee and in the order they were written.
    ''' </summary>
    Public Function infLegajo(ByVal tipo As Integer, ByVal codEmpleado As Long) As DataSet
        Return Detalle("SELECT RTRIM(E.NUMEMPLEADO) AS NUMEMPLEADO, LTRIM(RTRIM(E.APELLIDO) + ' ' + RTRIM(E.NOMBRE)) AS EMPLEADO, " & vbCrLf & _
        " ISNULL(CONVERT(VARCHAR(10), L.FECHA, 103), '') AS FECHA, ISNULL(L.OBSERVACION, '') AS OBSERVACION" & vbCrLf & _
        " FROM LEGAJOEMPLEADO L INNER JOIN EMPLEADO E ON E.CODEMPLEADO = L.CODEMPLEADO" & vbCrLf & _
        " WHERE @p0 = 0 OR L.CODEMPLEADO = @p1" & vbCrLf & _
        " ORDER BY E.APELLIDO, E.NOMBRE, L.CODLEGAJO", tipo, codEmpleado)
    End Function

    ''' <summary>
    ''' Branch history: of every employee (tipo 0) or of employee codEmpleado only (tipo 1); with
    ''' vigente other than 0 only the periods in force. canDecimales is the screen's amount setting.
    ''' </summary>
    Public Function infHistoricoSucursal(ByVal vigente As Integer, ByVal canDecimales As Integer, ByVal tipo As Integer, ByVal codEmpleado As Long) As DataSet
        Return Detalle("SELECT RTRIM(E.NUMEMPLEADO) AS NUMEMPLEADO, LTRIM(RTRIM(E.APELLIDO) + ' ' + RTRIM(E.NOMBRE)) AS EMPLEADO, " & vbCrLf & _
        " ISNULL(RTRIM(S.NUMSUCURSAL), '') AS NUMSUCURSAL, ISNULL(RTRIM(S.DESSUCURSAL), '') AS DESSUCURSAL, " & vbCrLf & _
        " ISNULL(CONVERT(VARCHAR(10), H.FECHAVIGENCIADESDE, 103), '') AS FECHAVIGENCIADESDE, " & vbCrLf & _
        " ISNULL(CONVERT(VARCHAR(10), H.FECHAVIGENCIAHASTA, 103), '') AS FECHAVIGENCIAHASTA, ISNULL(H.TIPO, 0) AS TIPO" & vbCrLf & _
        " FROM HISTORICOSUCURSAL H INNER JOIN EMPLEADO E ON E.CODEMPLEADO = H.CODEMPLEADO" & vbCrLf & _
        " LEFT JOIN SUCURSAL S ON S.CODSUCURSAL = H.CODSUCURSAL" & vbCrLf & _
        " WHERE (@p0 = 0 OR H.CODEMPLEADO = @p1) AND (@p2 = 0 OR H.TIPO = 1)" & vbCrLf & _
        " ORDER BY E.APELLIDO, E.NOMBRE, H.FECHAVIGENCIADESDE", tipo, codEmpleado, vigente)
    End Function

    ''' <summary>Division history, as infHistoricoSucursal gives the branch history.</summary>
    Public Function infHistoricoDivision(ByVal vigente As Integer, ByVal canDecimales As Integer, ByVal tipo As Integer, ByVal codEmpleado As Long) As DataSet
        Return Detalle("SELECT RTRIM(E.NUMEMPLEADO) AS NUMEMPLEADO, LTRIM(RTRIM(E.APELLIDO) + ' ' + RTRIM(E.NOMBRE)) AS EMPLEADO, " & vbCrLf & _
        " ISNULL(RTRIM(D.NUMDIVISION), '') AS NUMDIVISION, ISNULL(RTRIM(D.DESDIVISION), '') AS DESDIVISION, " & vbCrLf & _
        " ISNULL(CONVERT(VARCHAR(10), H.FECHAVIGENCIADESDE, 103), '') AS FECHAVIGENCIADESDE, " & vbCrLf & _
        " ISNULL(CONVERT(VARCHAR(10), H.FECHAVIGENCIAHASTA, 103), '') AS FECHAVIGENCIAHASTA, ISNULL(H.TIPO, 0) AS TIPO" & vbCrLf & _
        " FROM HISTORICODIVISION H INNER JOIN EMPLEADO E ON E.CODEMPLEADO = H.CODEMPLEADO" & vbCrLf & _
        " LEFT JOIN DIVISIONEMPRESA D ON D.CODDIVISION = H.CODDIVISION" & vbCrLf & _
        " WHERE (@p0 = 0 OR H.CODEMPLEADO = @p1) AND (@p2 = 0 OR H.TIPO = 1)" & vbCrLf & _
        " ORDER BY E.APELLIDO, E.NOMBRE, H.FECHAVIGENCIADESDE", tipo, codEmpleado, vigente)
    End Function

    ''' <summary>
    ''' Fixed movements: of every employee (tipo 0) or of employee codEmpleado only (tipo 1), with
    ''' the movement type, VAT code, dates and the amount rounded to canDecimales.
    ''' </summary>
    Public Function infMovimientosFijos(ByVal canDecimales As Integer, ByVal tipo As Integer, ByVal codEmpleado As Long) As DataSet
        Return Detalle("SELECT RTRIM(E.NUMEMPLEADO) AS NUMEMPLEADO, LTRIM(RTRIM(E.APELLIDO) + ' ' + RTRIM(E.NOMBRE)) AS EMPLEADO, " & vbCrLf & _
        " ISNULL(RTRIM(T.NUMTIPOMOV), '') AS NUMTIPOMOV, ISNULL(RTRIM(T.DESTIPOMOV), '') AS DESTIPOMOV, ISNULL(RTRIM(I.DESIVA), '') AS DESIVA, " & vbCrLf & _
        " ISNULL(CONVERT(VARCHAR(10), M.FECHAINICIO, 103), '') AS FECHAINICIO, ISNULL(CONVERT(VARCHAR(10), M.FECHAVENCIMIENTO, 103), '') AS FECHAVENCIMIENTO, " & vbCrLf & _
        " ROUND(ISNULL(M.IMPORTE, 0), @p0) AS IMPORTE" & vbCrLf & _
        " FROM MOVIMIENTOSFIJOS M INNER JOIN EMPLEADO E ON E.CODEMPLEADO = M.CODEMPLEADO" & vbCrLf & _
        " LEFT JOIN TIPOMOVIMIENTOSUELDO T ON T.CODTIPOMOV = M.CODTIPOMOV LEFT JOIN IVA I ON I.CODIVA = M.CODIVA" & vbCrLf & _
        " WHERE @p1 = 0 OR M.CODEMPLEADO = @p2" & vbCrLf & _
        " ORDER BY E.APELLIDO, E.NOMBRE, M.FECHAINICIO", canDecimales, tipo, codEmpleado)
    End Function

    ''' <summary>
    ''' Salaries (adicional 0) or additional salaries: of every employee (tipo 0) or of employee
    ''' codEmpleado only (tipo 1), with their period, VAT code, salary type and amounts rounded to
    ''' canDecimales.
    ''' </summary>
    Public Function infSalarios(ByVal adicional As Integer, ByVal canDecimales As Integer, ByVal tipo As Integer, ByVal codEmpleado As Long) As DataSet
        Return Detalle("SELECT RTRIM(E.NUMEMPLEADO) AS NUMEMPLEADO, LTRIM(RTRIM(E.APELLIDO) + ' ' + RTRIM(E.NOMBRE)) AS EMPLEADO, " & vbCrLf & _
        " ISNULL(CONVERT(VARCHAR(10), S.FECHAVIGENCIADESDE, 103), '') AS FECHAVIGENCIADESDE, ISNULL(CONVERT(VARCHAR(10), S.FECHAVIGENCIAHASTA, 103), '') AS FECHAVIGENCIAHASTA, " & vbCrLf & _
        " ISNULL(RTRIM(I.DESIVA), '') AS DESIVA, ISNULL(RTRIM(T.DESTIPOSALARIO), '') AS DESTIPOSALARIO, " & vbCrLf & _
        " ROUND(ISNULL(S.IMPORTE, 0), @p0) AS IMPORTE, ISNULL(S.DIASTRABAJADOS, 0) AS DIASTRABAJADOS, " & vbCrLf & _
        " ROUND(ISNULL(S.IMPORTEDIARIO, 0), @p0) AS IMPORTEDIARIO, ISNULL(S.TIPOSALARIO, 0) AS TIPOSALARIO" & vbCrLf & _
        " FROM " & If(adicional <> 0, "SALARIOADICIONAL", "SALARIO") & " S INNER JOIN EMPLEADO E ON E.CODEMPLEADO = S.CODEMPLEADO" & vbCrLf & _
        " LEFT JOIN IVA I ON I.CODIVA = S.CODIVA LEFT JOIN TIPOSALARIO T ON T.CODTIPOSALARIO = S.CODTIPOSALARIO" & vbCrLf & _
        " WHERE @p1 = 0 OR S.CODEMPLEADO = @p2" & vbCrLf & _
        " ORDER BY E.APELLIDO, E.NOMBRE, S.FECHAVIGENCIADESDE", canDecimales, tipo, codEmpleado)
    End Function

End Class
