''' <summary>
''' The data sets of the employees' documents report and of the salary detail (the extract of an
''' employee's movements).
''' </summary>
Partial Public Class Informes

    ''' <summary>
    ''' Documents: of every employee (tipo 0) or of employee codEmpleado only (tipo 1), by employee
    ''' and in the order they were written, with the picture's bytes and "RTF" where a file is stored.
    ''' </summary>
    Public Function infDocumentos(ByVal tipo As Integer, ByVal codEmpleado As Long) As DataSet
        Return Detalle("SELECT RTRIM(E.NUMEMPLEADO) AS NUMEMPLEADO, LTRIM(RTRIM(E.APELLIDO) + ' ' + RTRIM(E.NOMBRE)) AS EMPLEADO, " & vbCrLf & _
        " ISNULL(CONVERT(VARCHAR(10), D.FECHA, 103), '') AS FECHA, ISNULL(D.DESCRIPCION, '') AS DESCRIPCION, D.IMAGEN, " & vbCrLf & _
        " CASE WHEN D.ARCHIVO IS NULL THEN '' ELSE 'RTF' END AS CARCHIVO" & vbCrLf & _
        " FROM DOCUMENTOEMPLEADO D INNER JOIN EMPLEADO E ON E.CODEMPLEADO = D.CODEMPLEADO" & vbCrLf & _
        " WHERE @p0 = 0 OR D.CODEMPLEADO = @p1" & vbCrLf & _
        " ORDER BY E.APELLIDO, E.NOMBRE, D.CODDOCUMENTO", tipo, codEmpleado)
    End Function

    ''' <summary>
    ''' The extract of the employees' movements between the dates (dd/MM/yyyy), one row per
    ''' movement in the order of the date: the concept, hours and days, the amount as an income
    ''' (SUMARESTA 1) or a discount, and SALDO, the employee's balance after it. Each row carries the
    ''' salary in force at fechaHasta. condicion is the screen's filter over the aliases SS
    ''' (SUCURSAL) and E (EMPLEADO); the texts of the range ends and titulo (1: show them) are the
    ''' report's heading.
    ''' </summary>
    Public Function InfExtracto(ByVal fechaDesde As String, ByVal fechaHasta As String, ByVal sucursalDesde As String, ByVal sucursalHasta As String, _
    ByVal empleadoDesde As String, ByVal empleadoHasta As String, ByVal condicion As String, ByVal titulo As Byte) As DataSet
        Dim ds As DataSet = LlenarDetalle("SELECT E.CODEMPLEADO, RTRIM(E.NUMEMPLEADO) AS NUMEMPLEADO, LTRIM(RTRIM(E.APELLIDO) + ' ' + RTRIM(E.NOMBRE)) AS EMPLEADO," & vbCrLf & _
        " ISNULL(RTRIM(SS.NUMSUCURSAL), '') AS NUMSUCURSAL, ISNULL(RTRIM(SS.DESSUCURSAL), '') AS DESSUCURSAL," & vbCrLf & _
        " ISNULL((SELECT TOP 1 S.IMPORTE FROM SALARIO S WHERE S.CODEMPLEADO = E.CODEMPLEADO AND S.FECHAVIGENCIADESDE <= @HASTA" & vbCrLf & _
        "  ORDER BY S.FECHAVIGENCIADESDE DESC), 0) AS SALARIO," & vbCrLf & _
        " CONVERT(VARCHAR(10), M.FECHAMOVI, 103) AS FECHA, RTRIM(T.NUMTIPOMOV) AS NUMTIPOMOV, RTRIM(T.DESTIPOMOV) AS DESTIPOMOV," & vbCrLf & _
        " ISNULL(MD.HORAS, 0) AS HORAS, ISNULL(MD.DIAS, 0) AS DIAS," & vbCrLf & _
        " CASE WHEN T.SUMARESTA = 1 THEN ISNULL(MD.IMPORTE, 0) * ISNULL(M.COTIZACION1, 1) ELSE 0 END AS INGRESO," & vbCrLf & _
        " CASE WHEN T.SUMARESTA = 1 THEN 0 ELSE ISNULL(MD.IMPORTE, 0) * ISNULL(M.COTIZACION1, 1) END AS DESCUENTO," & vbCrLf & _
        " ISNULL(MD.OBSERVACION, '') AS OBSERVACION," & vbCrLf & _
        " @FECHADESDE AS FECHADESDE, @FECHAHASTA AS FECHAHASTA, @SUCURSALDESDE AS SUCURSALDESDE, @SUCURSALHASTA AS SUCURSALHASTA," & vbCrLf & _
        " @EMPLEADODESDE AS EMPLEADODESDE, @EMPLEADOHASTA AS EMPLEADOHASTA, @TITULO AS TITULO" & vbCrLf & _
        " FROM MOVISUELDO M WITH(NOLOCK) INNER JOIN MOVISUELDODETALLE MD WITH(NOLOCK) ON MD.CODMOVI = M.CODMOVI" & vbCrLf & _
        " INNER JOIN EMPLEADO E WITH(NOLOCK) ON E.CODEMPLEADO = MD.CODEMPLEADO" & vbCrLf & _
        " INNER JOIN TIPOMOVIMIENTOSUELDO T WITH(NOLOCK) ON T.CODTIPOMOV = M.CODTIPOMOV" & vbCrLf & _
        " LEFT JOIN SUCURSAL SS WITH(NOLOCK) ON SS.CODSUCURSAL = E.CODSUCURSAL" & vbCrLf & _
        " WHERE M.FECHAMOVI >= @DESDE AND M.FECHAMOVI <= @HASTA " & condicion & vbCrLf & _
        " ORDER BY SS.NUMSUCURSAL, E.NUMEMPLEADO, M.FECHAMOVI, M.CODMOVI", _
        New SqlParameter("@DESDE", AFecha(fechaDesde)), New SqlParameter("@HASTA", AFecha(fechaHasta)), _
        New SqlParameter("@FECHADESDE", If(fechaDesde, "")), New SqlParameter("@FECHAHASTA", If(fechaHasta, "")), _
        New SqlParameter("@SUCURSALDESDE", If(sucursalDesde, "")), New SqlParameter("@SUCURSALHASTA", If(sucursalHasta, "")), _
        New SqlParameter("@EMPLEADODESDE", If(empleadoDesde, "")), New SqlParameter("@EMPLEADOHASTA", If(empleadoHasta, "")), _
        New SqlParameter("@TITULO", CInt(titulo)))
        Dim detalle As DataTable = ds.Tables("Detalle")
        detalle.Columns.Add("SALDO", GetType(Decimal))
        Dim saldo As Decimal = 0
        Dim anterior As Object = Nothing
        For Each fila As DataRow In detalle.Rows
            If Not fila("CODEMPLEADO").Equals(anterior) Then saldo = 0
            anterior = fila("CODEMPLEADO")
            saldo += CDec(fila("INGRESO")) - CDec(fila("DESCUENTO"))
            fila("SALDO") = saldo
        Next
        Return ds
    End Function

End Class
