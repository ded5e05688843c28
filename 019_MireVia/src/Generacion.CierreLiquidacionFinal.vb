Imports System.Data.SqlClient
Imports System.Data.SqlDbType
Imports System.Windows.Forms
Partial Public Class Generacion

#Region "Procesos Cierre"

    Public Function InsertarprocesocierreLiquidacionFinal(ByVal fechainicio As String, ByVal fechafin As String, ByVal sueldos As Long, ByVal diasLaborales As String, ByVal horasLaborales As String, ByVal HORAS As Decimal, ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal horasextras30 As Long, ByVal aguinaldo As Long, ByVal vacaciones As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornalero As Long, ByVal faena As Long, ByVal diashabiles As Long, ByVal IPS As Byte, ByVal canDecimales As Integer, ByVal codmoneda As Long, ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal codusuario As Long, ByVal empcodigo As Long, ByVal condiciones As String, ByVal CodPago As Long, ByVal Tipo As Integer, ByVal barra As ProgressBar, ByVal CodEMPLEADO As Long)
        Dim SALARIOTEMPORAL As Decimal
        Dim TOTALINGRESO, TOTALDESCUENTO As Decimal
        Dim TOTALINGRESOIPS, REALTOTALINGRESOIPS, REALTOTALNETOIPS As Decimal
        Dim SALARIODIARIO, SALARIOREAL As Decimal
        Dim codigo As Long
        ' The loan instalments discounted in the settlement (PRESTAMOAFECTADO) lower the loans'
        ' balances, as the monthly closing does.
        PROCESARAPLICACION(fechafin, empcodigo, codusuario, barra)
        ser.Abrir(sqlc)
        Dim dt As New DataTable
        diasLaborales = diasLaborales.Replace(".", "")
        diasLaborales = diasLaborales.Replace(",", ".")
        horasLaborales = horasLaborales.Replace(".", "")
        horasLaborales = horasLaborales.Replace(",", ".")

        Dim fechahasta As String
        Dim S As DateTime = fechafin
        fechahasta = Date.DaysInMonth(Year(S), Month(S))
        fechahasta = fechahasta & "/" & fechafin.Substring(3, 2) & "/" & fechafin.Substring(6, 4)
        Try

            sql = ""
            sql = " DECLARE @FECHADESDE AS DATETIME, " & vbCrLf & _
                  vbCrLf & _
                  " @FECHAHASTA AS DATETIME, @FECHASALARIO AS DATETIME, " & vbCrLf & _
                  " @FECHAULTIMO AS DATETIME, " & vbCrLf & _
                  " @SUELDO AS NUMERIC(18,5), " & vbCrLf & _
                  " @DIASLABORALES AS NUMERIC(18, 5), " & vbCrLf & _
                  " @HORASLABORALES AS NUMERIC(18, 5), " & vbCrLf & _
                  " @AUSENCIA AS NUMERIC(18), " & vbCrLf & _
                  " @EXTRANORMAL AS NUMERIC(18), " & vbCrLf & _
                  " @EXTRANOCTURNA AS NUMERIC(18), " & vbCrLf & _
                  " @DIASHABILES AS NUMERIC(18,5), " & vbCrLf & _
                  " @CANDECIMALES AS INTEGER " & vbCrLf & _
                  vbCrLf & _
                  " SET @FECHADESDE = CAST('" & fechainicio & "' AS DATETIME) " & vbCrLf & _
                  " SET @FECHAHASTA = CAST('" & fechafin & "' AS DATETIME) " & vbCrLf & _
                  " SET @FECHAULTIMO = CAST('" & fechafin & "' AS DATETIME) " & vbCrLf & _
                  " SET @FECHASALARIO = CAST('" & fechahasta & "' AS DATETIME) " & vbCrLf & _
                  " SET @SUELDO = " & sueldos & " " & vbCrLf & _
                  " SET @DIASLABORALES = " & diasLaborales & " " & vbCrLf & _
                  " SET @HORASLABORALES = " & horasLaborales & " " & vbCrLf & _
                  " SET @CANDECIMALES = " & canDecimales & " " & vbCrLf & _
                  " SET @DIASHABILES = " & diashabiles & " " & vbCrLf & _
                  " SET @AUSENCIA = " & ausencia & " " & vbCrLf & _
                  " SET @EXTRANORMAL = " & extraNormal & " " & vbCrLf & _
                  " SET @EXTRANOCTURNA = " & extraNocturna & " " & vbCrLf & _
                  vbCrLf & _
                  " SELECT E.CODEMPLEADO AS CODEMPLEADO, E.DOCUMENTOIDENTIDAD AS CI, E.NUMEMPLEADO AS NUMEMPLEADO, LTRIM(E.APELLIDO +', '+ E.NOMBRE) AS EMPLEADO, " & vbCrLf & _
                  " ISNULL(E.FECHAINGRESOIPS, '') AS FECHAIPS, ISNULL(E.FECHASALIDA, '') AS FECHASALIDA, E.CODTIPOSALARIO AS TIPOSALARIO, RTRIM(TS.DESTIPOSALARIO) AS DESTIPOSALARIO, " & vbCrLf & _
                  " ISNULL(E.CODLIQUIDACION,0) AS CODLIQUIDACION, " & vbCrLf & _
                  " ISNULL(E.CODTIPOSALARIO,0) AS CODTIPOSALARIO, " & vbCrLf & _
                  " ISNULL(E.CODCATEGORIA,0) AS CODCATEGORIA, " & vbCrLf & _
                  " ISNULL((SELECT SUM(S.IMPORTEDIARIO) AS IMPORTE FROM SALARIO S " & vbCrLf & _
                  " WHERE S.CODEMPLEADO = E.CODEMPLEADO " & vbCrLf & _
                  " AND S.FECHAVIGENCIADESDE > = @FECHADESDE " & vbCrLf & _
                  " AND S.FECHAVIGENCIAHASTA <= @FECHAHASTA " & vbCrLf & _
                  " AND ISNULL(S.FECHAVIGENCIAHASTA, @FECHAHASTA) <= @FECHAHASTA),0) AS IMPORTE, " & vbCrLf & _
                  " ISNULL(E.LEGAJO,'') AS LEGAJO, " & vbCrLf & _
                  " /* HORAS*/ " & vbCrLf & _
                  " CASE WHEN ISNULL(E.FECHAINGRESOIPS, '')  > @FECHADESDE AND E.FECHASALIDA IS NULL THEN " & vbCrLf & _
                  " DBO.FNHORASTRABAJADAS(E.CODEMPLEADO, E.FECHAINGRESOIPS, @FECHASALARIO, @HORASLABORALES, " & vbCrLf & _
                  " @DIASLABORALES, @CANDECIMALES, @FECHASALARIO) " & vbCrLf & _
                  " +  ISNULL((SELECT SUM(MDE.HORAS) FROM MOVISUELDO MS INNER JOIN MOVISUELDODETALLE MDE ON MS.CODMOVI = MDE.CODMOVI " & vbCrLf & _
                  " WHERE MDE.CODEMPLEADO = e.CODEMPLEADO " & vbCrLf & _
                  " AND MS.CODTIPOMOV =  @SUELDO " & vbCrLf & _
                  " AND MS.FECHAMOVI BETWEEN @FECHADESDE AND @FECHAHASTA), 0) " & vbCrLf & _
                  " WHEN E.FECHASALIDA BETWEEN @FECHADESDE AND @FECHAHASTA THEN " & vbCrLf & _
                  " DBO.FNHORASTRABAJADAS(E.CODEMPLEADO, @FECHADESDE, E.FECHASALIDA, @HORASLABORALES, " & vbCrLf & _
                  " @DIASLABORALES, @CANDECIMALES, @FECHASALARIO) " & vbCrLf & _
                  " +  ISNULL((SELECT SUM(MDE.HORAS) FROM MOVISUELDO MS INNER JOIN MOVISUELDODETALLE MDE ON MS.CODMOVI = MDE.CODMOVI " & vbCrLf & _
                  " WHERE MDE.CODEMPLEADO = e.CODEMPLEADO " & vbCrLf & _
                  " AND MS.CODTIPOMOV =  @SUELDO " & vbCrLf & _
                  " AND MS.FECHAMOVI BETWEEN @FECHADESDE AND @FECHAHASTA), 0) " & vbCrLf & _
                  " ELSE " & vbCrLf & _
                  " DBO.FNHORASTRABAJADAS(E.CODEMPLEADO, @FECHADESDE, @FECHASALARIO, @HORASLABORALES, " & vbCrLf & _
                  " @DIASLABORALES, @CANDECIMALES, @FECHASALARIO) " & vbCrLf & _
                  " +  ISNULL((SELECT SUM(MDE.HORAS) FROM MOVISUELDO MS INNER JOIN MOVISUELDODETALLE MDE ON MS.CODMOVI = MDE.CODMOVI " & vbCrLf & _
                  " WHERE MDE.CODEMPLEADO = E.CODEMPLEADO " & vbCrLf & _
                  " AND MS.CODTIPOMOV =  @SUELDO " & vbCrLf & _
                  " AND MS.FECHAMOVI BETWEEN @FECHADESDE AND @FECHAHASTA), 0) " & vbCrLf & _
                  " END AS HORAS, " & vbCrLf & _
                  " CASE WHEN ISNULL(E.FECHAINGRESO, '')  > @FECHADESDE AND E.FECHASALIDA IS NULL THEN " & vbCrLf & _
                  " DBO.FNHORASTRABAJADAS(E.CODEMPLEADO, E.FECHAINGRESO, @FECHASALARIO, @HORASLABORALES, " & vbCrLf & _
                  " @DIASLABORALES, @CANDECIMALES, @FECHASALARIO) " & vbCrLf & _
                  " +  ISNULL((SELECT SUM(MDE.HORAS) FROM MOVISUELDO MS INNER JOIN MOVISUELDODETALLE MDE ON MS.CODMOVI = MDE.CODMOVI " & vbCrLf & _
                  " WHERE MDE.CODEMPLEADO = e.CODEMPLEADO " & vbCrLf & _
                  " AND MS.CODTIPOMOV =  @SUELDO " & vbCrLf & _
                  " AND MS.FECHAMOVI BETWEEN @FECHADESDE AND @FECHAHASTA), 0) " & vbCrLf & _
                  " WHEN E.FECHASALIDA BETWEEN @FECHADESDE AND @FECHAHASTA THEN " & vbCrLf & _
                  " DBO.FNHORASTRABAJADAS(E.CODEMPLEADO, @FECHADESDE, E.FECHASALIDA, @HORASLABORALES, " & vbCrLf & _
                  " @DIASLABORALES, @CANDECIMALES, @FECHASALARIO) " & vbCrLf & _
                  " +  ISNULL((SELECT SUM(MDE.HORAS) FROM MOVISUELDO MS INNER JOIN MOVISUELDODETALLE MDE ON MS.CODMOVI = MDE.CODMOVI " & vbCrLf & _
                  " WHERE MDE.CODEMPLEADO = e.CODEMPLEADO " & vbCrLf & _
                  " AND MS.CODTIPOMOV =  @SUELDO " & vbCrLf & _
                  " AND MS.FECHAMOVI BETWEEN @FECHADESDE AND @FECHAHASTA), 0) " & vbCrLf & _
                  " ELSE " & vbCrLf & _
                  " DBO.FNHORASTRABAJADAS(E.CODEMPLEADO, @FECHADESDE, @FECHASALARIO, @HORASLABORALES, " & vbCrLf & _
                  " @DIASLABORALES, @CANDECIMALES, @FECHASALARIO) " & vbCrLf & _
                  " +  ISNULL((SELECT SUM(MDE.HORAS) FROM MOVISUELDO MS INNER JOIN MOVISUELDODETALLE MDE ON MS.CODMOVI = MDE.CODMOVI " & vbCrLf & _
                  " WHERE MDE.CODEMPLEADO = e.CODEMPLEADO " & vbCrLf & _
                  " AND MS.CODTIPOMOV =  @SUELDO " & vbCrLf & _
                  " AND MS.FECHAMOVI BETWEEN @FECHADESDE AND @FECHAHASTA), 0) " & vbCrLf & _
                  " END AS HORASREAL, " & vbCrLf & _
                  " /* HORAS */ " & vbCrLf & _
                  " /* SALARIO 1*/ " & vbCrLf & _
                  " ISNULL((SELECT SUM(MDE.IMPORTE * MS.COTIZACION1) FROM MOVISUELDO MS INNER JOIN MOVISUELDODETALLE MDE ON MS.CODMOVI = MDE.CODMOVI   " & vbCrLf & _
                  " WHERE MDE.CODEMPLEADO = e.CODEMPLEADO " & vbCrLf & _
                  " AND MS.CODTIPOMOV =  @SUELDO " & vbCrLf & _
                  " AND MS.FECHAMOVI BETWEEN @FECHADESDE AND @FECHAHASTA), 0) AS SALARIO1, " & vbCrLf & _
                  " /* SALARIO 1*/  " & vbCrLf & _
                  " --AUSENCIA " & vbCrLf & _
                  vbCrLf & _
                  " ISNULL((SELECT SUM(MDE.DIAS) FROM MOVISUELDO MS INNER JOIN MOVISUELDODETALLE MDE ON MS.CODMOVI = MDE.CODMOVI " & vbCrLf & _
                  " WHERE MDE.CODEMPLEADO = E.CODEMPLEADO " & vbCrLf & _
                  " AND MS.CODTIPOMOV = @AUSENCIA " & vbCrLf & _
                  " AND MS.FECHAMOVI BETWEEN @FECHADESDE AND @FECHAHASTA), 0) AS AUSENCIA, " & vbCrLf & _
                  " --AUSENCIA " & vbCrLf & _
                  vbCrLf & _
                  " 0 AS CODTIPOMOV, " & vbCrLf & _
                  " '' AS NUMTIPOMOV, '' AS DESTIPOMOV, " & vbCrLf & _
                  " '' AS NUMMONEDA, '' AS DESMONEDA, " & vbCrLf & _
                  " 0 AS COTIZACION, " & vbCrLf & _
                  " DI.NUMDIVISION AS NUMDIVISION, DI.DESDIVISION AS DESDIVISION, " & vbCrLf & _
                  " D.NUMDEPARTAMENTO AS NUMDEPARTAMENTO, D.DESDEPARTAMENTO AS DESDEPARTAMENTO, " & vbCrLf & _
                  " ISNULL(E.CODSUCURSAL,0) AS CODSUCURSAL, " & vbCrLf & _
                  " ISNULL(SS.NUMSUCURSAL,'') AS NUMSUCURSAL, ISNULL(SS.DESSUCURSAL,'') AS DESSUCURSAL, " & vbCrLf & _
                  " ISNULL(RTRIM(SS.DIRECCION),'') AS DIRECCION,ISNULL(SS.NUMPATRONAL,0) AS NUMPATRONAL, " & vbCrLf & _
                  " --SALARIO TOTAL " & vbCrLf & _
                  vbCrLf & _
                  " DBO.FNIMPORTESALARIO(E.CODEMPLEADO, @FECHADESDE, @FECHASALARIO, " & vbCrLf & _
                  " @HORASLABORALES, @DIASLABORALES, @CANDECIMALES, @FECHASALARIO) AS SALARIO, " & vbCrLf & _
                  " --SALARIO TOTAL " & vbCrLf & _
                  vbCrLf & _
                  " /*DIAS DE VACACIONES*/ " & vbCrLf & _
                  " ISNULL((SELECT SUM(MDE.DIAS) FROM MOVISUELDO MS INNER JOIN MOVISUELDODETALLE MDE ON MS.CODMOVI = MDE.CODMOVI " & vbCrLf & _
                  " WHERE MDE.CODEMPLEADO = E.CODEMPLEADO " & vbCrLf & _
                  " AND MS.CODTIPOMOV = " & vacaciones & " " & vbCrLf & _
                  " AND MS.FECHAMOVI BETWEEN @FECHADESDE AND @FECHAHASTA), 0) AS DIASVACACIONES, " & vbCrLf & _
                  " /*IMPORTE DE VACACIONES*/ " & vbCrLf & _
                  " ISNULL((SELECT SUM(MDE.IMPORTE) FROM MOVISUELDO MS INNER JOIN MOVISUELDODETALLE MDE ON MS.CODMOVI = MDE.CODMOVI " & vbCrLf & _
                  " WHERE MDE.CODEMPLEADO = E.CODEMPLEADO " & vbCrLf & _
                  " AND MS.CODTIPOMOV = " & vacaciones & " " & vbCrLf & _
                  " AND MS.FECHAMOVI BETWEEN @FECHADESDE AND @FECHAHASTA), 0) AS IMPORTEVACACIONES, " & vbCrLf & _
                  " /* HORAS NORMALES NOCTURNAS*/ " & vbCrLf & _
                  " ISNULL((SELECT SUM(MDE.HORAS) FROM MOVISUELDO MS INNER JOIN MOVISUELDODETALLE MDE ON MS.CODMOVI = MDE.CODMOVI " & vbCrLf & _
                  " WHERE MDE.CODEMPLEADO = E.CODEMPLEADO " & vbCrLf & _
                  " AND MS.CODTIPOMOV =  " & horasextras30 & " " & vbCrLf & _
                  " AND MS.FECHAMOVI BETWEEN @FECHADESDE AND @FECHAHASTA), 0) AS HORASNOCTURNAS, " & vbCrLf & _
                  " /* HORAS NORMALES NOCTURNAS*/ " & vbCrLf & _
                  " ISNULL((SELECT SUM(MDE.IMPORTE * MS.COTIZACION1) FROM MOVISUELDO MS INNER JOIN MOVISUELDODETALLE MDE ON MS.CODMOVI = MDE.CODMOVI  " & vbCrLf & _
                  " WHERE MDE.CODEMPLEADO = E.CODEMPLEADO " & vbCrLf & _
                  " AND MS.CODTIPOMOV =  " & horasextras30 & " " & vbCrLf & _
                  " AND MS.FECHAMOVI BETWEEN @FECHADESDE AND @FECHAHASTA), 0) AS IMPORTENOCTURNAS, " & vbCrLf & _
                  " /* SALARIONETO */ " & vbCrLf & _
                  " CASE WHEN (ISNULL(E.FECHAINGRESOIPS, '')  > @FECHADESDE AND ISNULL(E.FECHAINGRESOIPS, '') <= @FECHAHASTA) AND E.FECHASALIDA IS NULL THEN  " & vbCrLf & _
                  " DBO.FNIMPORTESALARIO(E.CODEMPLEADO, E.FECHAINGRESOIPS, @FECHASALARIO, @HORASLABORALES,  @DIASLABORALES, @CANDECIMALES, @FECHASALARIO) " & vbCrLf & _
                  " WHEN ISNULL(E.FECHAINGRESOIPS, '')  > @FECHADESDE AND E.FECHASALIDA IS NULL THEN " & vbCrLf & _
                  " DBO.FNIMPORTESALARIO(E.CODEMPLEADO, E.FECHAINGRESO, @FECHASALARIO, @HORASLABORALES, " & vbCrLf & _
                  " @DIASLABORALES, @CANDECIMALES, @FECHASALARIO) " & vbCrLf & _
                  " WHEN E.FECHASALIDA BETWEEN @FECHADESDE AND @FECHAHASTA THEN " & vbCrLf & _
                  " DBO.FNIMPORTESALARIO(E.CODEMPLEADO, @FECHADESDE, E.FECHASALIDA, @HORASLABORALES, " & vbCrLf & _
                  " @DIASLABORALES, @CANDECIMALES, @FECHASALARIO)  " & vbCrLf & _
                  " ELSE " & vbCrLf & _
                  " DBO.FNIMPORTESALARIO(E.CODEMPLEADO, @FECHADESDE, @FECHASALARIO, @HORASLABORALES, " & vbCrLf & _
                  " @DIASLABORALES, @CANDECIMALES, @FECHASALARIO) END AS SALARIONETO, " & vbCrLf & _
                  " CASE WHEN ISNULL(E.FECHAINGRESO, '')  > @FECHADESDE AND E.FECHASALIDA IS NULL THEN " & vbCrLf & _
                  " DBO.FNIMPORTESALARIO(E.CODEMPLEADO, E.FECHAINGRESO, @FECHASALARIO, @HORASLABORALES, " & vbCrLf & _
                  " @DIASLABORALES, @CANDECIMALES, @FECHASALARIO)  " & vbCrLf & _
                  " WHEN E.FECHASALIDA BETWEEN @FECHADESDE AND @FECHAHASTA THEN " & vbCrLf & _
                  " DBO.FNIMPORTESALARIO(E.CODEMPLEADO, @FECHADESDE, E.FECHASALIDA, @HORASLABORALES, " & vbCrLf & _
                  " @DIASLABORALES, @CANDECIMALES, @FECHASALARIO)  " & vbCrLf & _
                  " ELSE " & vbCrLf & _
                  " DBO.FNIMPORTESALARIO(E.CODEMPLEADO, @FECHADESDE, @FECHASALARIO, @HORASLABORALES, " & vbCrLf & _
                  " @DIASLABORALES, @CANDECIMALES, @FECHASALARIO) END AS SALARIOREAL, " & vbCrLf & _
                  " /* SALARIONETO */ " & vbCrLf & _
                  " /* HORAS DEL MES*/ " & vbCrLf & _
                  " @DIASHABILES * ISNULL((SELECT H.HORASLABORALES FROM HORARIO H WHERE E.CODEMPLEADO = H.CODEMPLEADO " & vbCrLf & _
                  " AND CAST( @FECHAHASTA AS DATETIME) BETWEEN H.FECHADESDE AND ISNULL(H.FECHAHASTA, CAST( @FECHAHASTA AS DATETIME)) " & vbCrLf & _
                  " AND ISNULL(H.FECHAHASTA, CAST(@FECHAHASTA AS DATETIME)) <= CAST( @FECHAHASTA AS DATETIME) AND H.CODEMPRESA = 1) ,0) AS HORAS1, " & vbCrLf & _
                  " /* HORAS DEL MES*/ " & vbCrLf & _
                  " 0 AS HORAS2, " & vbCrLf & _
                  " 0 AS CODMONEDA, " & vbCrLf & _
                  " 0 AS COTIZACION1,  " & vbCrLf & _
                  " 0 AS COTIZACION2, " & vbCrLf & _
                  " 0 AS INGRESOS, " & vbCrLf & _
                  " 0 AS DESCUENTOS, " & vbCrLf & _
                  " ISNULL((SELECT H.HORASLABORALES FROM HORARIO H WHERE E.CODEMPLEADO = H.CODEMPLEADO " & vbCrLf & _
                  " AND CAST( @FECHAHASTA AS DATETIME) BETWEEN H.FECHADESDE AND ISNULL(H.FECHAHASTA, CAST( @FECHAHASTA AS DATETIME)) " & vbCrLf & _
                  " AND ISNULL(H.FECHAHASTA, CAST(@FECHAHASTA AS DATETIME)) <= CAST( @FECHAHASTA AS DATETIME) AND H.CODEMPRESA = " & empcodigo & ") ,0) AS HORASTRABAJO, " & vbCrLf & _
                  " /*0 AS TOTALDESCUENTO, " & vbCrLf & _
                  " 0 AS TOTALINGRESO, */ " & vbCrLf & _
                  " 1 AS SUMARESTA, " & vbCrLf & _
                  " 0 AS ORDEN " & vbCrLf & _
                  " FROM EMPLEADO E " & vbCrLf & _
                  " INNER JOIN DEPARTAMENTOEMPRESA D ON D.CODDEPARTAMENTO = E.CODDEPARTAMENTO " & vbCrLf & _
                  " INNER JOIN DIVISIONEMPRESA DI ON DI.CODDIVISION = E.CODDIVISION " & vbCrLf & _
                  " INNER JOIN TIPOSALARIO TS ON E.CODTIPOSALARIO = TS.CODTIPOSALARIO " & vbCrLf & _
                  " INNER JOIN SUCURSAL SS ON E.CODSUCURSAL = SS.CODSUCURSAL " & vbCrLf & _
                  " WHERE E.CODEMPRESA = " & empcodigo & "  " & condiciones & " " & vbCrLf & _
                  " AND E.FECHAINGRESO <= @FECHAHASTA " & vbCrLf & _
                  " AND ((E.FECHASALIDA >= @FECHAHASTA) OR (E.FECHASALIDA IS NULL) OR (MONTH(E.FECHASALIDA) = MONTH(@FECHAHASTA) AND YEAR(E.FECHASALIDA) = YEAR(@FECHAHASTA)))  " & vbCrLf & _
                  " UNION ALL " & vbCrLf & _
                  " SELECT MAX(E.CODEMPLEADO) AS CODEMPLEADO, MAX(E.DOCUMENTOIDENTIDAD) AS CI, MAX(E.NUMEMPLEADO) AS NUMEMPLEADO, MAX(LTRIM(E.APELLIDO +', '+ E.NOMBRE)) AS EMPLEADO, " & vbCrLf & _
                  " ISNULL(MAX(E.FECHAINGRESOIPS), '') AS FECHAIPS, ISNULL(MAX(E.FECHASALIDA), '') AS FECHASALIDA, MAX(E.CODTIPOSALARIO) AS TIPOSALARIO, MAX(RTRIM(TS.DESTIPOSALARIO)) AS DESTIPOSALARIO, " & vbCrLf & _
                  " ISNULL(MAX(E.CODLIQUIDACION),0) AS CODLIQUIDACION, " & vbCrLf & _
                  " ISNULL(MAX(E.CODTIPOSALARIO),0) AS CODTIPOSALARIO, " & vbCrLf & _
                  " ISNULL(MAX(E.CODCATEGORIA),0) AS CODCATEGORIA, " & vbCrLf & _
                  " ISNULL((SELECT SUM(SE.IMPORTEDIARIO) AS IMPORTE FROM SALARIO SE " & vbCrLf & _
                  " WHERE SE.CODEMPLEADO = E.CODEMPLEADO " & vbCrLf & _
                  " AND SE.FECHAVIGENCIADESDE > = @FECHADESDE " & vbCrLf & _
                  " AND SE.FECHAVIGENCIAHASTA <= @FECHAHASTA " & vbCrLf & _
                  " AND ISNULL(SE.FECHAVIGENCIAHASTA, @FECHAHASTA) <= @FECHAHASTA),0) AS IMPORTE, " & vbCrLf & _
                  " '' AS LEGAJO, " & vbCrLf & _
                  " 0 AS HORAS, 0 AS HORASREAL , " & vbCrLf & _
                  " 0 AS SALARIO1, " & vbCrLf & _
                  " --AUSENCIA " & vbCrLf & _
                  vbCrLf & _
                  " ISNULL((SELECT SUM(MDE.DIAS) FROM MOVISUELDO MS INNER JOIN MOVISUELDODETALLE MDE ON MS.CODMOVI = MDE.CODMOVI " & vbCrLf & _
                  " WHERE MDE.CODEMPLEADO = E.CODEMPLEADO " & vbCrLf & _
                  " AND MS.CODTIPOMOV = @AUSENCIA " & vbCrLf & _
                  " AND MS.FECHAMOVI BETWEEN @FECHADESDE AND @FECHAHASTA), 0) AS AUSENCIA, " & vbCrLf & _
                  " --AUSENCIA " & vbCrLf & _
                  vbCrLf & _
                  " ISNULL(MAX(T.CODTIPOMOV),0) AS CODTIPOMOV, " & vbCrLf & _
                  " ISNULL(MAX(T.NUMTIPOMOV), '') AS NUMTIPOMOV, ISNULL(MAX(T.DESTIPOMOV), '') AS DESTIPOMOV, " & vbCrLf & _
                  " ISNULL(MAX(RTRIM(MO.NUMMONEDA)), '') AS NUMMONEDA, ISNULL(MAX(RTRIM(MO.DESMONEDA)), '') AS DESMONEDA, " & vbCrLf & _
                  " ISNULL(MAX(M.COTIZACION1), 0) AS COTIZACION, " & vbCrLf & _
                  " MAX(DI.NUMDIVISION) AS NUMDIVISION, MAX(DI.DESDIVISION) AS DESDIVISION, " & vbCrLf & _
                  " MAX(D.NUMDEPARTAMENTO) AS NUMDEPARTAMENTO, MAX(D.DESDEPARTAMENTO) AS DESDEPARTAMENTO, " & vbCrLf & _
                  " ISNULL(MAX(E.CODSUCURSAL),0) AS CODSUCURSAL, " & vbCrLf & _
                  " MAX(SS.NUMSUCURSAL) AS NUMSUCURSAL, MAX(SS.DESSUCURSAL) AS DESSUCURSAL, " & vbCrLf & _
                  " ISNULL(MAX(RTRIM(SS.DIRECCION)),'') AS DIRECCION, ISNULL(MAX(SS.NUMPATRONAL),0) AS NUMPATRONAL, " & vbCrLf & _
                  " --SALARIO TOTAL " & vbCrLf & _
                  vbCrLf & _
                  " DBO.FNIMPORTESALARIO(E.CODEMPLEADO, @FECHADESDE, '" & fechahasta & "', " & vbCrLf & _
                  " @HORASLABORALES, @DIASLABORALES, @CANDECIMALES, '" & fechahasta & "') AS SALARIO, " & vbCrLf & _
                  " --SALARIO TOTAL " & vbCrLf & _
                  vbCrLf & _
                  " /*DIAS DE VACACIONES*/ " & vbCrLf & _
                  " ISNULL((SELECT SUM(MDE.DIAS) FROM MOVISUELDO MS INNER JOIN MOVISUELDODETALLE MDE ON MS.CODMOVI = MDE.CODMOVI " & vbCrLf & _
                  " WHERE MDE.CODEMPLEADO = E.CODEMPLEADO " & vbCrLf & _
                  " AND MS.CODTIPOMOV = " & vacaciones & " " & vbCrLf & _
                  " AND MS.FECHAMOVI BETWEEN @FECHADESDE AND @FECHAHASTA), 0) AS DIASVACACIONES, " & vbCrLf & _
                  " /*IMPORTE DE VACACIONES*/ " & vbCrLf & _
                  " ISNULL((SELECT SUM(MDE.IMPORTE) FROM MOVISUELDO MS INNER JOIN MOVISUELDODETALLE MDE ON MS.CODMOVI = MDE.CODMOVI " & vbCrLf & _
                  " WHERE MDE.CODEMPLEADO = E.CODEMPLEADO " & vbCrLf & _
                  " AND MS.CODTIPOMOV = " & vacaciones & " " & vbCrLf & _
                  " AND MS.FECHAMOVI BETWEEN @FECHADESDE AND @FECHAHASTA), 0) AS IMPORTEVACACIONES, " & vbCrLf & _
                  " /* HORAS NORMALES NOCTURNAS*/ " & vbCrLf & _
                  " ISNULL((SELECT SUM(MDE.HORAS) FROM MOVISUELDO MS INNER JOIN MOVISUELDODETALLE MDE ON MS.CODMOVI = MDE.CODMOVI " & vbCrLf & _
                  " WHERE MDE.CODEMPLEADO = E.CODEMPLEADO " & vbCrLf & _
                  " AND MS.CODTIPOMOV =  " & horasextras30 & " " & vbCrLf & _
                  " AND MS.FECHAMOVI BETWEEN @FECHADESDE AND @FECHAHASTA), 0) AS HORASNOCTURNAS, " & vbCrLf & _
                  " /* HORAS NORMALES NOCTURNAS*/ " & vbCrLf & _
                  " ISNULL((SELECT SUM(MDE.IMPORTE * MS.COTIZACION1) FROM MOVISUELDO MS INNER JOIN MOVISUELDODETALLE MDE ON MS.CODMOVI = MDE.CODMOVI  " & vbCrLf & _
                  " WHERE MDE.CODEMPLEADO = E.CODEMPLEADO " & vbCrLf & _
                  " AND MS.CODTIPOMOV =  " & horasextras30 & " " & vbCrLf & _
                  " AND MS.FECHAMOVI BETWEEN @FECHADESDE AND @FECHAHASTA), 0) AS IMPORTENOCTURNAS, " & vbCrLf & _
                  " /* SALARIONETO */ " & vbCrLf & _
                  " CASE WHEN (ISNULL(MAX(E.FECHAINGRESOIPS), '')  > @FECHADESDE AND ISNULL(MAX(E.FECHAINGRESOIPS), '') <= @FECHAHASTA) AND MAX(E.FECHASALIDA) IS NULL THEN  " & vbCrLf & _
                  " DBO.FNIMPORTESALARIO(E.CODEMPLEADO, MAX(E.FECHAINGRESOIPS), @FECHASALARIO, @HORASLABORALES,  @DIASLABORALES, @CANDECIMALES, @FECHASALARIO) " & vbCrLf & _
                  " WHEN ISNULL(MAX(E.FECHAINGRESOIPS), '')  > @FECHADESDE AND MAX(E.FECHASALIDA) IS NULL THEN " & vbCrLf & _
                  " DBO.FNIMPORTESALARIO(E.CODEMPLEADO, MAX(E.FECHAINGRESO), @FECHASALARIO, @HORASLABORALES, " & vbCrLf & _
                  " @DIASLABORALES, @CANDECIMALES, @FECHASALARIO) " & vbCrLf & _
                  " WHEN MAX(E.FECHASALIDA) BETWEEN @FECHADESDE AND @FECHAHASTA THEN " & vbCrLf & _
                  " DBO.FNIMPORTESALARIO(E.CODEMPLEADO, @FECHADESDE, MAX(E.FECHASALIDA), @HORASLABORALES, " & vbCrLf & _
                  " @DIASLABORALES, @CANDECIMALES, @FECHASALARIO)  " & vbCrLf & _
                  " ELSE " & vbCrLf & _
                  " DBO.FNIMPORTESALARIO(E.CODEMPLEADO, @FECHADESDE, @FECHASALARIO, @HORASLABORALES, " & vbCrLf & _
                  " @DIASLABORALES, @CANDECIMALES, @FECHASALARIO) END AS SALARIONETO, " & vbCrLf & _
                  " CASE WHEN ISNULL(MAX(E.FECHAINGRESO), '')  > @FECHADESDE AND MAX(E.FECHASALIDA) IS NULL THEN " & vbCrLf & _
                  " DBO.FNIMPORTESALARIO(E.CODEMPLEADO, MAX(E.FECHAINGRESO), @FECHASALARIO, @HORASLABORALES,  " & vbCrLf & _
                  " @DIASLABORALES, @CANDECIMALES, @FECHASALARIO)  " & vbCrLf & _
                  " WHEN MAX(E.FECHASALIDA) BETWEEN @FECHADESDE AND @FECHAHASTA THEN " & vbCrLf & _
                  " DBO.FNIMPORTESALARIO(E.CODEMPLEADO, @FECHADESDE, MAX(E.FECHASALIDA), @HORASLABORALES, " & vbCrLf & _
                  " @DIASLABORALES, @CANDECIMALES, @FECHASALARIO)  " & vbCrLf & _
                  " ELSE  " & vbCrLf & _
                  " DBO.FNIMPORTESALARIO(E.CODEMPLEADO, @FECHADESDE, @FECHASALARIO, @HORASLABORALES, " & vbCrLf & _
                  " @DIASLABORALES, @CANDECIMALES, @FECHASALARIO) END AS SALARIOREAL,  " & vbCrLf & _
                  " Case ISNULL(MAX(T.SUMARESTA), 0) " & vbCrLf & _
                  " WHEN 1 THEN ISNULL(SUM(MD.HORAS * M.COTIZACION1), 0) " & vbCrLf & _
                  " ELSE 0 END AS HORAS1, " & vbCrLf & _
                  " Case ISNULL(MAX(T.SUMARESTA), 0) " & vbCrLf & _
                  " WHEN 0 THEN ISNULL(SUM(MD.HORAS * M.COTIZACION1), 0) " & vbCrLf & _
                  " ELSE 0 END AS HORAS2, " & vbCrLf & _
                  " ISNULL(MAX(M.CODMONEDA), 0) AS CODMONEDA,  " & vbCrLf & _
                  " ISNULL(MAX(M.COTIZACION1), 0) AS COTIZACION1,  " & vbCrLf & _
                  " ISNULL(MAX(M.COTIZACION2), 0) AS COTIZACION2,  " & vbCrLf & _
                  " Case ISNULL(MAX(T.SUMARESTA), 0) " & vbCrLf & _
                  " WHEN 1 THEN ISNULL(SUM(MD.IMPORTE * M.COTIZACION1), 0) " & vbCrLf & _
                  " ELSE 0 END AS INGRESOS, " & vbCrLf & _
                  " Case ISNULL(MAX(T.SUMARESTA), 0) " & vbCrLf & _
                  " WHEN 0 THEN ISNULL(SUM(MD.IMPORTE * M.COTIZACION1), 0) " & vbCrLf & _
                  " ELSE 0 END AS DESCUENTOS, " & vbCrLf & _
                  " ISNULL((SELECT H.HORASLABORALES FROM HORARIO H WHERE E.CODEMPLEADO = H.CODEMPLEADO " & vbCrLf & _
                  " AND CAST( @FECHAHASTA AS DATETIME) BETWEEN H.FECHADESDE AND ISNULL(H.FECHAHASTA, CAST( @FECHAHASTA AS DATETIME)) " & vbCrLf & _
                  " AND ISNULL(H.FECHAHASTA, CAST(@FECHAHASTA AS DATETIME)) <= CAST( @FECHAHASTA AS DATETIME) AND H.CODEMPRESA = " & empcodigo & ") ,0) AS HORASTRABAJO, " & vbCrLf & _
                  " ISNULL(MAX(T.SUMARESTA),0) AS SUMARESTA, " & vbCrLf & _
                  " 1 AS ORDEN " & vbCrLf & _
                  " FROM EMPLEADO E " & vbCrLf & _
                  " INNER JOIN DEPARTAMENTOEMPRESA D ON D.CODDEPARTAMENTO = E.CODDEPARTAMENTO " & vbCrLf & _
                  " INNER JOIN DIVISIONEMPRESA DI ON DI.CODDIVISION = E.CODDIVISION " & vbCrLf & _
                  " INNER JOIN MOVISUELDODETALLE MD ON MD.CODEMPLEADO = E.CODEMPLEADO " & vbCrLf & _
                  " INNER JOIN MOVISUELDO M ON M.CODMOVI = MD.CODMOVI " & vbCrLf & _
                  " INNER JOIN TIPOMOVIMIENTOSUELDO T ON T.CODTIPOMOV = M.CODTIPOMOV " & vbCrLf & _
                  " INNER JOIN MONEDA MO ON MO.CODMONEDA = M.CODMONEDA " & vbCrLf & _
                  " INNER JOIN TIPOSALARIO TS ON E.CODTIPOSALARIO = TS.CODTIPOSALARIO " & vbCrLf & _
                  " INNER JOIN SUCURSAL SS ON E.CODSUCURSAL = SS.CODSUCURSAL " & vbCrLf & _
                  " WHERE E.CODEMPRESA = " & empcodigo & "  " & condiciones & " " & vbCrLf & _
                  " AND M.FECHAMOVI BETWEEN @FECHADESDE AND @FECHAHASTA  " & vbCrLf & _
                  " AND T.ENRECIBO = 1 AND M.CODTIPOMOV <> @SUELDO  " & vbCrLf & _
                  " AND E.FECHAINGRESO <= @FECHAHASTA " & vbCrLf & _
                  " AND ((E.FECHASALIDA >= @FECHAHASTA) OR (E.FECHASALIDA IS NULL) OR (MONTH(E.FECHASALIDA) = MONTH(@FECHAHASTA) AND YEAR(E.FECHASALIDA) = YEAR(@FECHAHASTA))) " & vbCrLf & _
                  " GROUP BY E.CODEMPLEADO, M.CODTIPOMOV " & vbCrLf & _
                  " ORDER BY EMPLEADO ASC, NUMEMPLEADO ASC, ORDEN DESC, SUMARESTA DESC, DESTIPOMOV DESC "
            cmd.Connection = sqlc
            cmd.CommandTimeout = 300000
            cmd.CommandText = sql
            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dt)

            Dim hora2 As Decimal = HORAS


            Dim codigoips As String
            Dim descuentoips As Decimal
            Dim TOTAl As Decimal
            Dim formula As String
            Dim importeVacaciones As Decimal
            Dim importeTrabajado As Decimal
            Dim strCotizacion1, strCotizacion2 As String
            Dim strHorasLaborales As String
            strHorasLaborales = CStr(HORAS)
            myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ProcesarCierreFinal")
            cmd.Connection = sqlc
            cmd.Transaction = myTrans


            sqlInsertar = ""
            sqlInsertar = " DELETE PROCESOCIERRE WHERE TIPOCIERRE = " & Tipo & "  AND FECHAHASTA = CAST('" & fechafin & "' AS DATETIME)" & _
            "" & " AND CODEMPLEADO= " & CodEMPLEADO & vbNewLine

            If dt.Rows.Count = 0 Then
                Return "No existen registros de Empleados para realizar la generación"
            Else
                If barra.Parent.Visible = False Then
                    barra.Maximum = CLng(dt.Rows.Count)
                    barra.Step = 1
                    barra.Value = 0
                    barra.Parent.Visible = True
                End If
                For i = 0 To dt.Rows.Count - 1
                    ii = dt.Rows.Count - 1
                    If i = 0 Then
                        sqlInsertar = sqlInsertar & "DECLARE @CODIGO NUMERIC(18) " & vbNewLine & _
                        "SET @CODIGO = (SELECT ISNULL(MAX(CODCIERRE), 0) + 1 FROM PROCESOCIERRE) " & _
                        vbNewLine & "SELECT @CODIGO AS CODIGO "

                        cmd.CommandText = sqlInsertar
                        dr = cmd.ExecuteReader()
                        If dr.HasRows Then
                            dr.Read()
                            codigo = CLng(dr("CODIGO"))
                            dr.Close()
                        Else
                            Return "Ha Ocurrido un error, reinicie su maquina"
                        End If
                    End If
                    barra.Value = i
                    strHorasLaborales = CStr(HORAS)
                    strHorasLaborales = strHorasLaborales.Replace(".", "")
                    strHorasLaborales = strHorasLaborales.Replace(",", ".")
                    If dt.Rows(i)("ORDEN") = 0 Then
                        strCotizacion1 = cotizacion1
                        strCotizacion1 = strCotizacion1.Replace(".", "")
                        strCotizacion1 = strCotizacion1.Replace(",", ".")
                        strCotizacion2 = cotizacion2
                        strCotizacion2 = strCotizacion2.Replace(".", "")
                        strCotizacion2 = strCotizacion2.Replace(",", ".")
                        SALARIOTEMPORAL = 0
                        SALARIOREAL = 0
                        importeVacaciones = 0
                        codigoips = funcion.Descripcion_Tabla("MOVI7", "SUELDOCONFIG", _
                                                                    "CODEMPRESA", empcodigo, _
                                                                    empcodigo)


                        If dt.Rows(i)("TIPOSALARIO") = mensual Then
                            SALARIOTEMPORAL = dt.Rows(i)("SALARIONETO")
                            SALARIOREAL = dt.Rows(i)("SALARIOREAL")
                        Else

                            SALARIOTEMPORAL = (((SALARIODIARIO * HORAS) - dt.Rows(i)("HORASNOCTURNAS")) * dt.Rows(i)("SALARIO"))

                        End If
                        SALARIOTEMPORAL = Math.Round(SALARIOTEMPORAL)
                        SALARIOREAL = Math.Round(SALARIOREAL)
                        TOTALINGRESO = TOTALINGRESO + SALARIOTEMPORAL
                        importeTrabajado = Math.Round((TOTALINGRESO - TOTALDESCUENTO))
                        importeVacaciones = dt.Rows(i)("IMPORTEVACACIONES")
                        TOTALINGRESOIPS = Math.Round((TOTALINGRESOIPS + SALARIOTEMPORAL + importeVacaciones))
                        REALTOTALINGRESOIPS = REALTOTALINGRESOIPS + SALARIOREAL
                        REALTOTALNETOIPS = Math.Round((REALTOTALINGRESOIPS - TOTALDESCUENTO))
                        strHoras = CStr(dt.Rows(i)("HORAS"))
                        strHoras = strHoras.Replace(".", "")
                        strHoras = strHoras.Replace(",", ".")
                        strHorasReal = CStr(dt.Rows(i)("HORASREAL"))
                        strHorasReal = strHorasReal.Replace(".", "")
                        strHorasReal = strHorasReal.Replace(",", ".")
                        strsalario = CStr(SALARIOTEMPORAL)
                        strsalario = strsalario.Replace(".", "")
                        strsalario = strsalario.Replace(",", ".")
                        strSalarioReal = CStr(SALARIOREAL)
                        strSalarioReal = strSalarioReal.Replace(".", "")
                        strSalarioReal = strSalarioReal.Replace(",", ".")
                        strImporte = CStr(importeTrabajado)
                        strImporte = strImporte.Replace(".", "")
                        strImporte = strImporte.Replace(",", ".")
                        strImporteReal = CStr(REALTOTALNETOIPS)
                        strImporteReal = strImporteReal.Replace(".", "")
                        strImporteReal = strImporteReal.Replace(",", ".")

                        strImporteIps = CStr(TOTALINGRESOIPS)
                        strImporteIps = strImporteIps.Replace(".", "")
                        strImporteIps = strImporteIps.Replace(",", ".")

                        If CDbl(strCotizacion1) = 0 Then
                            strCotizacion1 = 1
                        Else
                            strCotizacion1 = strCotizacion1
                        End If
                        sqlInsertar = "INSERT INTO PROCESOCIERRE(CODCIERRE, FECHADESDE, FECHAHASTA, " & vbNewLine & _
                        "FECHAIPS, CODLIQUIDACION, CODEMPLEADO, CODTIPOMOV, HORAMOV, IMPORTEMOV, " & _
                        "CODMONEDA, COTIZACION1,  " & vbNewLine & _
                        "COTIZACION2, SALARIO, NETO, SUMARESTA, CODCATEGORIA, CODSUCURSAL, " & _
                        "HORASLABORALES, CODEMPRESA, CODUSUARIO, FECGRA, CODTIPOSALARIO, TIPOCIERRE, CODPAGO) " & vbNewLine & _
                        "VALUES(" & codigo & ", '" & fechainicio & "', '" & fechafin & "', '" & dt.Rows(i)("FECHAIPS") & "', " & vbNewLine & _
                        " " & dt.Rows(i)("CODLIQUIDACION") & ", " & dt.Rows(i)("CODEMPLEADO") & ", " & sueldos & ", " & strHoras & ",  " & vbNewLine & _
                        " " & strsalario & ", " & codmoneda & ", " & strCotizacion1 & ", " & strCotizacion2 & ", " & strsalario & ",  " & vbNewLine & _
                        " " & strImporte & ",  " & dt.Rows(i)("SUMARESTA") & "," & vbNewLine & _
                        " " & dt.Rows(i)("CODCATEGORIA") & ", " & dt.Rows(i)("CODSUCURSAL") & ", " & strHorasLaborales & ", " & empcodigo & ", " & vbNewLine & _
                        " " & codusuario & ", GETDATE(), " & dt.Rows(i)("CODTIPOSALARIO") & ", " & Tipo & ", " & CodPago & ") " & vbNewLine & vbNewLine

                        sqlInsertar = sqlInsertar & " UPDATE PROCESOCIERRE  SET NETO = " & strImporteIps & "   " & vbNewLine & _
                        " WHERE CODCIERRE = " & codigo & " AND CODEMPLEADO = " & dt.Rows(i)("CODEMPLEADO") & " AND CODTIPOMOV = " & IPS & " " & vbNewLine & vbNewLine

                        TOTAL = 0
                        TOTALINGRESO = 0
                        REALTOTALINGRESOIPS = 0
                        descuentoips = 0
                        TOTALDESCUENTO = 0
                        importeTrabajado = 0
                        REALTOTALNETOIPS = 0
                        TOTALINGRESOIPS = 0
                        cmd.CommandText = sqlInsertar
                        cmd.CommandTimeout = 300000
                        cmd.ExecuteNonQuery()
                    Else
                        strCotizacion1 = dt.Rows(i)("COTIZACION1")
                        strCotizacion1 = strCotizacion1.Replace(".", "")
                        strCotizacion1 = strCotizacion1.Replace(",", ".")
                        strCotizacion2 = dt.Rows(i)("COTIZACION2")
                        strCotizacion2 = strCotizacion2.Replace(".", "")
                        strCotizacion2 = strCotizacion2.Replace(",", ".")
                        formula = funcion.Descripcion_Tabla("CODTIPOMOV", _
                        "CONCEPTOTIPOMOVIMIENTOS", "CODTIPOMOVCABECERA = " & IPS & _
                        " AND CODTIPOMOV", dt.Rows(i)("CODTIPOMOV"), empcodigo)

                        If formula <> "0" And dt.Rows(i)("CODTIPOMOV") <> IPS Then
                            If dt.Rows(i)("SUMARESTA") = 1 Then
                                TOTALINGRESOIPS = TOTALINGRESOIPS + dt.Rows(i)("INGRESOS")
                            Else
                                TOTALINGRESOIPS = TOTALINGRESOIPS - dt.Rows(i)("DESCUENTOS")
                            End If
                        End If
                        ' An employee's movement rows come before his salary row: each takes its own employee's salary.
                        If dt.Rows(i)("TIPOSALARIO") = mensual Then
                            SALARIOTEMPORAL = Math.Round(dt.Rows(i)("SALARIONETO"))
                        Else
                            SALARIOTEMPORAL = Math.Round(((SALARIODIARIO * HORAS) - dt.Rows(i)("HORASNOCTURNAS")) * dt.Rows(i)("SALARIO"))
                        End If
                        strsalario = CStr(SALARIOTEMPORAL)
                        strsalario = strsalario.Replace(".", "")
                        strsalario = strsalario.Replace(",", ".")
                        strSalarioReal = CStr(SALARIOREAL)
                        strSalarioReal = strSalarioReal.Replace(".", "")
                        strSalarioReal = strSalarioReal.Replace(",", ".")

                        If dt.Rows(i)("INGRESOS") > 0 Then
                            strHoras = CStr(dt.Rows(i)("HORAS1"))
                            strHoras = strHoras.Replace(".", "")
                            strHoras = strHoras.Replace(",", ".")
                            strImporte = CStr(dt.Rows(i)("INGRESOS"))
                            strImporte = strImporte.Replace(".", "")
                            strImporte = strImporte.Replace(",", ".")
                            If CDbl(strCotizacion1) = 0 Then
                                strCotizacion1 = 1
                            Else
                                strCotizacion1 = strCotizacion1
                            End If
                            sqlInsertar = " INSERT INTO PROCESOCIERRE(CODCIERRE, FECHADESDE, FECHAHASTA, " & vbNewLine & _
                            "FECHAIPS, CODLIQUIDACION, CODEMPLEADO, CODTIPOMOV, HORAMOV, IMPORTEMOV, " & _
                            "CODMONEDA, COTIZACION1,  " & vbNewLine & _
                            "COTIZACION2, SALARIO,  NETO,  SUMARESTA, CODCATEGORIA, CODSUCURSAL, " & _
                            "HORASLABORALES, CODEMPRESA, CODUSUARIO, FECGRA, CODTIPOSALARIO, TIPOCIERRE, CODPAGO) " & vbNewLine & _
                            "VALUES(" & codigo & ", '" & fechainicio & "', '" & fechafin & "', '" & dt.Rows(i)("FECHAIPS") & "', " & vbNewLine & _
                            " " & dt.Rows(i)("CODLIQUIDACION") & ", " & dt.Rows(i)("CODEMPLEADO") & ", " & dt.Rows(i)("CODTIPOMOV") & ", " & vbNewLine & _
                            " " & strHoras & ",  " & strImporte & ",  " & dt.Rows(i)("CODMONEDA") & ", " & vbNewLine & _
                            " " & strCotizacion1 & ", " & strCotizacion2 & ", " & strsalario & " , " & vbNewLine & _
                            " 0 , " & dt.Rows(i)("SUMARESTA") & ", " & dt.Rows(i)("CODCATEGORIA") & ", " & dt.Rows(i)("CODSUCURSAL") & ", " & strHorasLaborales & ", " & vbNewLine & _
                            " " & empcodigo & ", " & codusuario & ", GETDATE(), " & dt.Rows(i)("CODTIPOSALARIO") & ", " & Tipo & ", " & CodPago & ") " & vbNewLine & vbNewLine

                            cmd.CommandText = sqlInsertar
                            cmd.CommandTimeout = 300000
                            cmd.ExecuteNonQuery()
                            If dt.Rows(i)("CODTIPOMOV") <> aguinaldo And dt.Rows(i)("CODTIPOMOV") <> 42 Then
                                TOTALINGRESO = TOTALINGRESO + dt.Rows(i)("INGRESOS")
                            End If
                        Else 'descuentos
                            strHoras = CStr(dt.Rows(i)("HORAS2"))
                            strHoras = strHoras.Replace(".", "")
                            strHoras = strHoras.Replace(",", ".")
                            strImporte = CStr(dt.Rows(i)("DESCUENTOS"))
                            strImporte = strImporte.Replace(".", "")
                            strImporte = strImporte.Replace(",", ".")

                            If CDbl(strCotizacion1) = 0 Then
                                strCotizacion1 = 1
                            Else
                                strCotizacion1 = strCotizacion1
                            End If
                            sqlInsertar = " INSERT INTO PROCESOCIERRE(CODCIERRE, FECHADESDE, FECHAHASTA, " & vbNewLine & _
                            "FECHAIPS, CODLIQUIDACION, CODEMPLEADO, CODTIPOMOV, HORAMOV, IMPORTEMOV, " & _
                            "CODMONEDA, COTIZACION1,  " & vbNewLine & _
                            "COTIZACION2, SALARIO,  NETO, SUMARESTA, CODCATEGORIA, CODSUCURSAL, " & _
                            "HORASLABORALES, CODEMPRESA, CODUSUARIO, FECGRA, CODTIPOSALARIO, TIPOCIERRE, CODPAGO) " & vbNewLine & _
                            "VALUES(" & codigo & ", '" & fechainicio & "', '" & fechafin & "', '" & dt.Rows(i)("FECHAIPS") & "', " & vbNewLine & _
                            " " & dt.Rows(i)("CODLIQUIDACION") & ", " & dt.Rows(i)("CODEMPLEADO") & ", " & dt.Rows(i)("CODTIPOMOV") & ", " & vbNewLine & _
                            " " & strHoras & ", " & strImporte & ", " & dt.Rows(i)("CODMONEDA") & ", " & vbNewLine & _
                            " " & strCotizacion1 & ", " & strCotizacion2 & ", " & strsalario & " ,  " & vbNewLine & _
                            " 0, " & dt.Rows(i)("SUMARESTA") & ", " & dt.Rows(i)("CODCATEGORIA") & ",  " & dt.Rows(i)("CODSUCURSAL") & ", " & strHorasLaborales & ", " & vbNewLine & _
                            " " & empcodigo & ", " & codusuario & ", GETDATE(), " & dt.Rows(i)("CODTIPOSALARIO") & ", " & Tipo & " , " & CodPago & ") " & vbNewLine & vbNewLine

                            cmd.CommandText = sqlInsertar
                            cmd.CommandTimeout = 300000
                            cmd.ExecuteNonQuery()
                            TOTALDESCUENTO = TOTALDESCUENTO + dt.Rows(i)("DESCUENTOS")

                        End If
                    End If
                Next
                myTrans.Commit()
                Return "El Proceso de Generación ha terminado"
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
            Try
                myTrans.Rollback("ProcesarCierreFinal")
            Catch
                If Not myTrans.Connection Is Nothing Then
                    Return "Ha ocurrido un error! El proceso de Generación ha sido cancelado."
                End If
            End Try
            Return "Ha ocurrido un error! El proceso de Generación ha sido cancelado."
        Finally
            barra.Parent.Visible = False

            ser.Cerrar(sqlc)

        End Try
    End Function


#End Region

End Class
