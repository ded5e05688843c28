''' <summary>
''' The data sets of the master-data reports and simple listings: one table Detalle in a data set
''' INFORME, with the columns that the screens and their reports read.
''' </summary>
Partial Public Class Informes

    ''' <summary>Fills the table Detalle of a new INFORME data set with the rows of the query.</summary>
    Private Function LlenarDetalle(ByVal consulta As String, ByVal ParamArray parametros() As SqlParameter) As DataSet
        Dim ds As New DataSet("INFORME")
        Dim dtDetalle As New DataTable("Detalle")
        ds.Tables.Add(dtDetalle)
        Try
            ser.Abrir(sqlc)
            cmd.Connection = sqlc
            cmd.CommandText = consulta
            cmd.Parameters.Clear()
            cmd.Parameters.AddRange(parametros)
            da = New SqlDataAdapter(cmd)
            da.Fill(dtDetalle)
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            cmd.Parameters.Clear()
            ser.Cerrar(sqlc)
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' The branches with their zone, address, telephone and employer numbers: tipo 0 in the order
    ''' of their name, 1 in the order of their number.
    ''' </summary>
    Public Function infSucursal(ByVal tipo As Integer) As DataSet
        Return LlenarDetalle("SELECT RTRIM(S.NUMSUCURSAL) AS NUMSUCURSAL, RTRIM(S.DESSUCURSAL) AS DESSUCURSAL, " & vbCrLf & _
        " ISNULL(RTRIM(Z.DESZONA),'') AS DESZONA, ISNULL(RTRIM(S.DIRECCION),'') AS DIRECCION, ISNULL(RTRIM(S.TELEFONO),'') AS TELEFONO, " & vbCrLf & _
        " ISNULL(RTRIM(S.NUMPATRONAL),'') AS PATRONAL, ISNULL(RTRIM(S.NUMPATRONALIPS),'') AS PATRONALIPS, ISNULL(S.TIPO,0) AS TIPO" & vbCrLf & _
        " FROM SUCURSAL S WITH(NOLOCK) LEFT JOIN ZONA Z WITH(NOLOCK) ON S.CODZONA = Z.CODZONA" & vbCrLf & _
        " ORDER BY " & If(tipo = 1, "S.NUMSUCURSAL", "S.DESSUCURSAL"))
    End Function

    ''' <summary>The salary categories with their minimum salary: tipo 0 by name, 1 by number.</summary>
    Public Function infCategoriaSalarial(ByVal tipo As Integer) As DataSet
        Return LlenarDetalle("SELECT RTRIM(NUMCATEGORIA) AS NUMCATEGORIA, RTRIM(ISNULL(DESCATEGORIA,'')) AS DESCATEGORIA, ISNULL(SALARIOMINIMO,0) AS SALARIOMINIMO" & vbCrLf & _
        " FROM CATEGORIASALARIAL WITH(NOLOCK)" & vbCrLf & _
        " ORDER BY " & If(tipo = 1, "NUMCATEGORIA", "DESCATEGORIA"))
    End Function

    ''' <summary>The pay categories with their amount: tipo 0 by name, 1 by number.</summary>
    Public Function infCategoriaSalario(ByVal tipo As Integer) As DataSet
        Return LlenarDetalle("SELECT RTRIM(NUMCATEGORIA) AS NUMCATEGORIA, RTRIM(ISNULL(DESCATEGORIA,'')) AS DESCATEGORIA, ISNULL(IMPORTE,0) AS IMPORTE" & vbCrLf & _
        " FROM CATEGORIASALARIO WITH(NOLOCK)" & vbCrLf & _
        " ORDER BY " & If(tipo = 1, "NUMCATEGORIA", "DESCATEGORIA"))
    End Function

    ''' <summary>The blood groups: tipo 0 by name, 1 by number.</summary>
    Public Function infGrupoSanguineo(ByVal tipo As Integer) As DataSet
        Return LlenarDetalle("SELECT RTRIM(NUMGRUPOSAN) AS NUMGRUPOSAN, RTRIM(ISNULL(DESGRUPOSAN,'')) AS DESGRUPOSAN" & vbCrLf & _
        " FROM GRUPOSANGUINEO WITH(NOLOCK)" & vbCrLf & _
        " ORDER BY " & If(tipo = 1, "NUMGRUPOSAN", "DESGRUPOSAN"))
    End Function

    ''' <summary>The holidays in the order of their date (dd/MM/yyyy), with their reason.</summary>
    Public Function infFeriados() As DataSet
        Return LlenarDetalle("SELECT CONVERT(VARCHAR(10), FECHA, 103) AS FECHA, RTRIM(ISNULL(DESFERIADO,'')) AS DESFERIADO" & vbCrLf & _
        " FROM FERIADOS WITH(NOLOCK) ORDER BY FECHA")
    End Function

    ''' <summary>The vacation scale: from and to years of service and the days of leave, by the years.</summary>
    Public Function infEscalaVacaciones() As DataSet
        Return LlenarDetalle("SELECT ISNULL(DESDE,0) AS DESDE, ISNULL(HASTA,0) AS HASTA, ISNULL(CANTIDADDIAS,0) AS CANTIDADDIAS" & vbCrLf & _
        " FROM ESCALAVACACIONES WITH(NOLOCK) ORDER BY DESDE, HASTA")
    End Function

    ''' <summary>The minimum wages in the order of their start, with their dates, currency and amount.</summary>
    Public Function infSalarioMinimo() As DataSet
        Return LlenarDetalle("SELECT CONVERT(VARCHAR(10), S.FECHADESDE, 103) AS FECHADESDE, CONVERT(VARCHAR(10), S.FECHAHASTA, 103) AS FECHAHASTA," & vbCrLf & _
        " ISNULL(RTRIM(M.DESMONEDA),'') AS DESMONEDA, ISNULL(S.IMPORTE,0) AS IMPORTE" & vbCrLf & _
        " FROM SALARIOSMINIMOS S WITH(NOLOCK) LEFT JOIN MONEDA M WITH(NOLOCK) ON S.CODMONEDA = M.CODMONEDA" & vbCrLf & _
        " ORDER BY S.FECHADESDE")
    End Function

    ''' <summary>The forms of payment by number, with their account and whether each is the default (SI/NO).</summary>
    Public Function infTipoPago() As DataSet
        Return LlenarDetalle("SELECT RTRIM(T.NUMTIPOPAGO) AS NUMTIPOPAGO, RTRIM(ISNULL(T.DESTIPOPAGO,'')) AS DESTIPOPAGO," & vbCrLf & _
        " ISNULL(RTRIM(P.NUMPLANCUENTA),'') AS NUMPLANCUENTA, ISNULL(RTRIM(P.DESPLANCUENTA),'') AS DESPLANCUENTA," & vbCrLf & _
        " CASE WHEN ISNULL(T.PRIORIDAD,0) = 1 THEN 'SI' ELSE 'NO' END AS PREDETERMINADO" & vbCrLf & _
        " FROM TIPOPAGO T WITH(NOLOCK) LEFT JOIN PLANCUENTAS P WITH(NOLOCK) ON T.CODPLANCUENTA = P.CODPLANCUENTA" & vbCrLf & _
        " ORDER BY T.NUMTIPOPAGO")
    End Function

    ''' <summary>The working days of each year and month, in order.</summary>
    Public Function infDiasHabiles() As DataSet
        Return LlenarDetalle("SELECT ANUAL, MES, ISNULL(CODDIAS,0) AS CODDIAS FROM DIASHABILESPORMES WITH(NOLOCK) ORDER BY ANUAL, MES")
    End Function

    ''' <summary>
    ''' The exchange rates of each currency by date. condicion is the screen's filter, each term
    ''' beginning with AND, over the aliases M (MONEDA) and C (COTIZACION); the other values are the
    ''' report's heading: the currencies and the dates of the range.
    ''' </summary>
    Public Function InfRangoMonedaCotizacion(ByVal monedaDesde As String, ByVal monedaHasta As String, ByVal fechaDesde As String, _
    ByVal fechaHasta As String, ByVal condicion As String) As DataSet
        Return LlenarDetalle("SELECT RTRIM(M.NUMMONEDA) AS NUMMONEDA, RTRIM(M.DESMONEDA) AS DESMONEDA," & vbCrLf & _
        " CONVERT(VARCHAR(10), C.FECHAMOVIMIENTO, 103) AS FECHA, ISNULL(C.FACTORCOBRO,0) AS FACTORCOBRO, ISNULL(C.FACTORVENTA,0) AS FACTORVENTA," & vbCrLf & _
        " @MONEDADESDE AS MONEDADESDE, @MONEDAHASTA AS MONEDAHASTA, @FECHADESDE AS FECHADESDE, @FECHAHASTA AS FECHAHASTA" & vbCrLf & _
        " FROM COTIZACION C WITH(NOLOCK) INNER JOIN MONEDA M WITH(NOLOCK) ON C.CODMONEDA = M.CODMONEDA" & vbCrLf & _
        " WHERE 1 = 1 " & condicion & vbCrLf & _
        " ORDER BY M.NUMMONEDA, C.FECHAMOVIMIENTO", _
        New SqlParameter("@MONEDADESDE", If(monedaDesde, "")), New SqlParameter("@MONEDAHASTA", If(monedaHasta, "")), _
        New SqlParameter("@FECHADESDE", If(fechaDesde, "")), New SqlParameter("@FECHAHASTA", If(fechaHasta, "")))
    End Function

    ''' <summary>
    ''' The company's employees who came in between the dates (either may be empty), with their
    ''' bank account, branch, department, division, form of payment and salary in force, rounded to
    ''' canDecimales. condicion is the screen's filter over the aliases SS (SUCURSAL), D
    ''' (DEPARTAMENTOEMPRESA), DI (DIVISIONEMPRESA), T (TIPOPAGO) and E (EMPLEADO); the texts of the
    ''' range ends are the report's heading.
    ''' </summary>
    Public Function InfListadoCuenta(ByVal fechaDesde As String, ByVal fechaHasta As String, ByVal sucursalDesde As String, ByVal sucursalHasta As String, _
    ByVal departamentoDesde As String, ByVal departamentoHasta As String, ByVal divisionDesde As String, ByVal divisionHasta As String, _
    ByVal empleadoDesde As String, ByVal empleadoHasta As String, ByVal tipoPagoDesde As String, ByVal tipoPagoHasta As String, _
    ByVal canDecimales As Integer, ByVal condicion As String, ByVal codEmpresa As Long) As DataSet
        Dim fechas As String = ""
        If fechaDesde <> "" Then fechas &= " AND E.FECHAINGRESO >= CAST(@FECHADESDE AS DATETIME)"
        If fechaHasta <> "" Then fechas &= " AND E.FECHAINGRESO <= CAST(@FECHAHASTA AS DATETIME)"
        Return LlenarDetalle("SELECT RTRIM(E.NUMEMPLEADO) AS NUMEMPLEADO, RTRIM(E.APELLIDO) + ' ' + RTRIM(E.NOMBRE) AS NOMBRE," & vbCrLf & _
        " ISNULL(RTRIM(E.DOCUMENTOIDENTIDAD),'') AS DOCUMENTO, ISNULL(RTRIM(E.NROCUENTA),'') AS NROCUENTA," & vbCrLf & _
        " CONVERT(VARCHAR(10), E.FECHAINGRESO, 103) AS FECHAINGRESO, ISNULL(RTRIM(SS.DESSUCURSAL),'') AS DESSUCURSAL," & vbCrLf & _
        " ISNULL(RTRIM(D.DESDEPARTAMENTO),'') AS DESDEPARTAMENTO, ISNULL(RTRIM(DI.DESDIVISION),'') AS DESDIVISION," & vbCrLf & _
        " ISNULL(RTRIM(T.DESTIPOPAGO),'') AS DESTIPOPAGO," & vbCrLf & _
        " ROUND(ISNULL((SELECT TOP 1 S.IMPORTE FROM SALARIO S WHERE S.CODEMPLEADO = E.CODEMPLEADO AND S.FECHAVIGENCIADESDE <= GETDATE()" & vbCrLf & _
        "  ORDER BY S.FECHAVIGENCIADESDE DESC), 0), @DECIMALES) AS SALARIO," & vbCrLf & _
        " @SUCURSALDESDE AS SUCURSALDESDE, @SUCURSALHASTA AS SUCURSALHASTA, @DEPARTAMENTODESDE AS DEPARTAMENTODESDE, @DEPARTAMENTOHASTA AS DEPARTAMENTOHASTA," & vbCrLf & _
        " @DIVISIONDESDE AS DIVISIONDESDE, @DIVISIONHASTA AS DIVISIONHASTA, @EMPLEADODESDE AS EMPLEADODESDE, @EMPLEADOHASTA AS EMPLEADOHASTA," & vbCrLf & _
        " @TIPOPAGODESDE AS TIPOPAGODESDE, @TIPOPAGOHASTA AS TIPOPAGOHASTA, @FECHADESDE AS FECHADESDE, @FECHAHASTA AS FECHAHASTA" & vbCrLf & _
        " FROM EMPLEADO E WITH(NOLOCK) LEFT JOIN SUCURSAL SS WITH(NOLOCK) ON E.CODSUCURSAL = SS.CODSUCURSAL" & vbCrLf & _
        " LEFT JOIN DEPARTAMENTOEMPRESA D WITH(NOLOCK) ON E.CODDEPARTAMENTO = D.CODDEPARTAMENTO" & vbCrLf & _
        " LEFT JOIN DIVISIONEMPRESA DI WITH(NOLOCK) ON E.CODDIVISION = DI.CODDIVISION" & vbCrLf & _
        " LEFT JOIN TIPOPAGO T WITH(NOLOCK) ON E.CODTIPOPAGO = T.CODTIPOPAGO" & vbCrLf & _
        " WHERE E.CODEMPRESA = @CODEMPRESA" & fechas & " " & condicion & vbCrLf & _
        " ORDER BY SS.NUMSUCURSAL, E.NUMEMPLEADO", _
        New SqlParameter("@CODEMPRESA", codEmpresa), New SqlParameter("@DECIMALES", canDecimales), _
        New SqlParameter("@FECHADESDE", If(fechaDesde, "")), New SqlParameter("@FECHAHASTA", If(fechaHasta, "")), _
        New SqlParameter("@SUCURSALDESDE", If(sucursalDesde, "")), New SqlParameter("@SUCURSALHASTA", If(sucursalHasta, "")), _
        New SqlParameter("@DEPARTAMENTODESDE", If(departamentoDesde, "")), New SqlParameter("@DEPARTAMENTOHASTA", If(departamentoHasta, "")), _
        New SqlParameter("@DIVISIONDESDE", If(divisionDesde, "")), New SqlParameter("@DIVISIONHASTA", If(divisionHasta, "")), _
        New SqlParameter("@EMPLEADODESDE", If(empleadoDesde, "")), New SqlParameter("@EMPLEADOHASTA", If(empleadoHasta, "")), _
        New SqlParameter("@TIPOPAGODESDE", If(tipoPagoDesde, "")), New SqlParameter("@TIPOPAGOHASTA", If(tipoPagoHasta, "")))
    End Function

    ''' <summary>
    ''' The employees whose birthday (day and month) falls between the two dates, in the order of
    ''' the birthday through the year (a range that passes the new year takes both ends). condicion
    ''' is the screen's filter over the aliases SS, D, DI and E; the descriptions of the range ends
    ''' are the report's heading.
    ''' </summary>
    Public Function InfListadoCumple(ByVal sucursalDesde As String, ByVal sucursalHasta As String, ByVal departamentoDesde As String, _
    ByVal departamentoHasta As String, ByVal divisionDesde As String, ByVal divisionHasta As String, ByVal empleadoDesde As String, _
    ByVal empleadoHasta As String, ByVal fechaDesde As String, ByVal fechaHasta As String, ByVal condicion As String, ByVal tipo As Byte) As DataSet
        Dim cumple As String = "(DATEPART(MONTH, E.FECHANACIMIENTO) * 100 + DATEPART(DAY, E.FECHANACIMIENTO))"
        Dim desde As Integer = 101, hasta As Integer = 1231
        If IsDate(fechaDesde) Then desde = Month(CDate(fechaDesde)) * 100 + Microsoft.VisualBasic.Day(CDate(fechaDesde))
        If IsDate(fechaHasta) Then hasta = Month(CDate(fechaHasta)) * 100 + Microsoft.VisualBasic.Day(CDate(fechaHasta))
        Dim rango As String = cumple & " >= @DESDE " & If(desde <= hasta, "AND ", "OR ") & cumple & " <= @HASTA"
        Return LlenarDetalle("SELECT RTRIM(E.NUMEMPLEADO) AS NUMEMPLEADO, RTRIM(E.APELLIDO) + ' ' + RTRIM(E.NOMBRE) AS NOMBRE," & vbCrLf & _
        " CONVERT(VARCHAR(10), E.FECHANACIMIENTO, 103) AS FECHANACIMIENTO, DATEPART(DAY, E.FECHANACIMIENTO) AS DIA, DATEPART(MONTH, E.FECHANACIMIENTO) AS MES," & vbCrLf & _
        " ISNULL(RTRIM(SS.DESSUCURSAL),'') AS DESSUCURSAL, ISNULL(RTRIM(D.DESDEPARTAMENTO),'') AS DESDEPARTAMENTO, ISNULL(RTRIM(DI.DESDIVISION),'') AS DESDIVISION," & vbCrLf & _
        " @SUCURSALDESDE AS SUCURSALDESDE, @SUCURSALHASTA AS SUCURSALHASTA, @DEPARTAMENTODESDE AS DEPARTAMENTODESDE, @DEPARTAMENTOHASTA AS DEPARTAMENTOHASTA," & vbCrLf & _
        " @DIVISIONDESDE AS DIVISIONDESDE, @DIVISIONHASTA AS DIVISIONHASTA, @EMPLEADODESDE AS EMPLEADODESDE, @EMPLEADOHASTA AS EMPLEADOHASTA," & vbCrLf & _
        " @FECHADESDE AS FECHADESDE, @FECHAHASTA AS FECHAHASTA" & vbCrLf & _
        " FROM EMPLEADO E WITH(NOLOCK) LEFT JOIN SUCURSAL SS WITH(NOLOCK) ON E.CODSUCURSAL = SS.CODSUCURSAL" & vbCrLf & _
        " LEFT JOIN DEPARTAMENTOEMPRESA D WITH(NOLOCK) ON E.CODDEPARTAMENTO = D.CODDEPARTAMENTO" & vbCrLf & _
        " LEFT JOIN DIVISIONEMPRESA DI WITH(NOLOCK) ON E.CODDIVISION = DI.CODDIVISION" & vbCrLf & _
        " WHERE E.FECHANACIMIENTO IS NOT NULL AND (" & rango & ") " & condicion & vbCrLf & _
        " ORDER BY " & If(tipo = 0, "DATEPART(MONTH, E.FECHANACIMIENTO), DATEPART(DAY, E.FECHANACIMIENTO), E.APELLIDO, E.NOMBRE", "E.NUMEMPLEADO"), _
        New SqlParameter("@DESDE", desde), New SqlParameter("@HASTA", hasta), _
        New SqlParameter("@FECHADESDE", If(fechaDesde, "")), New SqlParameter("@FECHAHASTA", If(fechaHasta, "")), _
        New SqlParameter("@SUCURSALDESDE", If(sucursalDesde, "")), New SqlParameter("@SUCURSALHASTA", If(sucursalHasta, "")), _
        New SqlParameter("@DEPARTAMENTODESDE", If(departamentoDesde, "")), New SqlParameter("@DEPARTAMENTOHASTA", If(departamentoHasta, "")), _
        New SqlParameter("@DIVISIONDESDE", If(divisionDesde, "")), New SqlParameter("@DIVISIONHASTA", If(divisionHasta, "")), _
        New SqlParameter("@EMPLEADODESDE", If(empleadoDesde, "")), New SqlParameter("@EMPLEADOHASTA", If(empleadoHasta, "")))
    End Function

    ''' <summary>
    ''' The employees' clinical analyses by employee and date: tipo 0 of every employee, 1 only
    ''' those of the employee codEmpleado.
    ''' </summary>
    Public Function infAnalisis(ByVal tipo As Integer, ByVal codEmpleado As Long) As DataSet
        Return LlenarDetalle("SELECT RTRIM(E.NUMEMPLEADO) AS NUMEMPLEADO, RTRIM(E.APELLIDO) + ' ' + RTRIM(E.NOMBRE) AS NOMBRE," & vbCrLf & _
        " RTRIM(T.NUMTIPOANALISIS) AS NUMTIPOANALISIS, RTRIM(ISNULL(T.DESCRIPCION,'')) AS DESCRIPCION," & vbCrLf & _
        " ISNULL(CONVERT(VARCHAR(10), A.FECHAANALISIS, 103), '') AS FECHAANALISIS" & vbCrLf & _
        " FROM ANALISISCLINICO A WITH(NOLOCK) INNER JOIN TIPOANALISIS T WITH(NOLOCK) ON A.CODTIPOANALISIS = T.CODTIPOANALISIS" & vbCrLf & _
        " INNER JOIN EMPLEADO E WITH(NOLOCK) ON A.CODEMPLEADO = E.CODEMPLEADO" & vbCrLf & _
        If(tipo = 1, " WHERE A.CODEMPLEADO = @CODEMPLEADO" & vbCrLf, "") & _
        " ORDER BY E.NUMEMPLEADO, A.FECHAANALISIS", _
        New SqlParameter("@CODEMPLEADO", codEmpleado))
    End Function

End Class
