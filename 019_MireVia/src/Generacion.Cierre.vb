Imports BD.Conexion
Imports Funcion.Funciones
Imports VelneLin.Auditoria
Imports System.Data.SqlClient
Imports System.Windows.Forms


Partial Public Class Generacion

    Function Insertarprocesocierre(ByVal fechainicio As String, ByVal fechafin As String, ByVal sueldos As Long, _
    ByVal diasLaborales As String, ByVal horasLaborales As String, ByVal HORAS As Decimal, ByVal ausencia As Long, _
    ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal horasextras30 As Long, ByVal aguinaldo As Long, _
    ByVal vacaciones As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornalero As Long, _
    ByVal faena As Long, ByVal diashabiles As Long, ByVal IPS As Byte, ByVal canDecimales As Integer, _
    ByVal codmoneda As Long, ByVal cotizacion1 As String, ByVal cotizacion2 As String, _
    ByVal codusuario As Long, ByVal empcodigo As Long, ByVal condiciones As String, _
    ByVal barra As ProgressBar)
        Dim codcierre As Long

        PROCESARAPLICACION(fechafin, empcodigo, codusuario, barra)

        ser.Abrir(sqlc)


        Dim dta As New System.Data.DataTable


        Dim importe, importe2 As Decimal
        Dim nuevo_importe_ips As Decimal
        Dim resultado As String
        Dim mensaje As String
        Dim total_salario, total_sumaingreso, total_sumadescuento, total_ips, total_ipsreal As Decimal
        Dim total_ausencia As Decimal
        Dim total_horas As Decimal
        Dim total_salario1, total_salarioreal As Decimal


        diasLaborales = diasLaborales.Replace(".", "")
        diasLaborales = diasLaborales.Replace(",", ".")
        horasLaborales = horasLaborales.Replace(".", "")
        horasLaborales = horasLaborales.Replace(",", ".")

        'obtener el ultimo dia del mes
        Dim ultimo_dia_mes As String
        Dim fecha_sueldo As Date
        fecha_sueldo = fechafin
        ultimo_dia_mes = Date.DaysInMonth(Year(fecha_sueldo), Month(fecha_sueldo))
        ultimo_dia_mes = ultimo_dia_mes & "/" & fechafin.Substring(3, 2) & "/" & fechafin.Substring(6, 4)

        Dim cot1, cot2, total_descuentoips, strHorasLab As String

        Try

            'Recuperar los empleados y sus movimientos del periodo
            sql = ""
            sql = " DECLARE @FECHADESDE AS DATETIME, " & vbCrLf & _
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
               " SET @FECHADESDE = CAST('" & fechainicio & "' AS DATETIME) " & vbCrLf & _
               " SET @FECHAHASTA = CAST('" & fechafin & "' AS DATETIME) " & vbCrLf & _
               " SET @FECHAULTIMO = CAST('" & fechafin & "' AS DATETIME) " & vbCrLf & _
               " SET @FECHASALARIO = CAST('" & ultimo_dia_mes & "' AS DATETIME) " & vbCrLf & _
               " SET @SUELDO = " & sueldos & " " & vbCrLf & _
               " SET @DIASLABORALES = " & diasLaborales & " " & vbCrLf & _
               " SET @HORASLABORALES = " & horasLaborales & " " & vbCrLf & _
               " SET @CANDECIMALES = " & canDecimales & " " & vbCrLf & _
               " SET @DIASHABILES = " & diashabiles & " " & vbCrLf & _
               " SET @AUSENCIA = " & ausencia & " " & vbCrLf & _
               " SET @EXTRANORMAL = " & extraNormal & " " & vbCrLf & _
               " SET @EXTRANOCTURNA = " & extraNocturna & " " & vbCrLf & _
        " SELECT ISNULL(E.CODDIVISION,0) AS CODDIVISION,E.CODEMPLEADO AS CODEMPLEADO, E.DOCUMENTOIDENTIDAD AS CI, E.NUMEMPLEADO AS NUMEMPLEADO, LTRIM(E.APELLIDO +', '+ E.NOMBRE) AS EMPLEADO, " & vbCrLf & _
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
        " --AUSENCIA " & vbCrLf & vbCrLf & _
                                              " ISNULL((SELECT SUM(MDE.DIAS) FROM MOVISUELDO MS INNER JOIN MOVISUELDODETALLE MDE ON MS.CODMOVI = MDE.CODMOVI " & vbCrLf & _
                  " WHERE MDE.CODEMPLEADO = E.CODEMPLEADO " & vbCrLf & _
                  " AND MS.CODTIPOMOV = @AUSENCIA " & vbCrLf & _
                  " AND MS.FECHAMOVI BETWEEN @FECHADESDE AND @FECHAHASTA), 0) AS AUSENCIA, " & vbCrLf & _
                 " --AUSENCIA " & vbCrLf & vbCrLf & _
                                              " 0 AS CODTIPOMOV, " & vbCrLf & _
                                              " '' AS NUMTIPOMOV, '' AS DESTIPOMOV, " & vbCrLf & _
                                              " '' AS NUMMONEDA, '' AS DESMONEDA, " & vbCrLf & _
                                              " 0 AS COTIZACION, " & vbCrLf & _
                                              " DI.NUMDIVISION AS NUMDIVISION, DI.DESDIVISION AS DESDIVISION, " & vbCrLf & _
                                              " D.NUMDEPARTAMENTO AS NUMDEPARTAMENTO, D.DESDEPARTAMENTO AS DESDEPARTAMENTO, " & vbCrLf & _
                                              " ISNULL(E.CODSUCURSAL,0) AS CODSUCURSAL, " & vbCrLf & _
                                              " ISNULL(SS.NUMSUCURSAL,'') AS NUMSUCURSAL, ISNULL(SS.DESSUCURSAL,'') AS DESSUCURSAL, " & vbCrLf & _
                                              " ISNULL(RTRIM(SS.DIRECCION),'') AS DIRECCION,ISNULL(SS.NUMPATRONAL,0) AS NUMPATRONAL, " & vbCrLf & _
                " --SALARIO TOTAL " & vbCrLf & vbCrLf & _
                                              " DBO.FNIMPORTESALARIO(E.CODEMPLEADO, @FECHADESDE, @FECHASALARIO, " & vbCrLf & _
                 " @HORASLABORALES, @DIASLABORALES, @CANDECIMALES, @FECHASALARIO) AS SALARIO, " & vbCrLf & _
                 " --SALARIO TOTAL " & vbCrLf & vbCrLf & _
                " /*DIAS DE VACACIONES*/ " & vbCrLf & _
              " ISNULL((SELECT SUM(MDE.DIAS) FROM MOVISUELDO MS INNER JOIN MOVISUELDODETALLE MDE ON MS.CODMOVI = MDE.CODMOVI " & vbCrLf & _
                  " WHERE MDE.CODEMPLEADO = E.CODEMPLEADO " & vbCrLf & _
                  " AND MS.CODTIPOMOV = " & vacaciones & " " & vbCrLf & _
                  " AND MS.FECHAMOVI BETWEEN @FECHADESDE AND @FECHAHASTA), 0) AS DIASVACACIONES, " & vbCrLf & _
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
                  " AND ISNULL(H.FECHAHASTA, CAST(@FECHAHASTA AS DATETIME)) >= CAST( @FECHAHASTA AS DATETIME) AND H.CODEMPRESA = 1) ,0) AS HORAS1, " & vbCrLf & _
                 " /* HORAS DEL MES*/ " & vbCrLf & _
                  " 0 AS HORAS2, " & vbCrLf & _
                  " 0 AS CODMONEDA, " & vbCrLf & _
                  " 0 AS COTIZACION1,  " & vbCrLf & _
                  " 0 AS COTIZACION2, " & vbCrLf & _
                  " 0 AS INGRESOS, " & vbCrLf & _
                  " 0 AS DESCUENTOS, " & vbCrLf & _
                  " ISNULL((SELECT H.HORASLABORALES FROM HORARIO H WHERE E.CODEMPLEADO = H.CODEMPLEADO " & vbCrLf & _
                  " AND CAST( @FECHAHASTA AS DATETIME) BETWEEN H.FECHADESDE AND ISNULL(H.FECHAHASTA, CAST( @FECHAHASTA AS DATETIME)) " & vbCrLf & _
                  " AND ISNULL(H.FECHAHASTA, CAST(@FECHAHASTA AS DATETIME)) >= CAST( @FECHAHASTA AS DATETIME) AND H.CODEMPRESA = " & empcodigo & ") ,0) AS HORASTRABAJO, " & vbCrLf & _
                 " /*0 AS TOTALDESCUENTO, " & vbCrLf & _
                 " 0 AS TOTALINGRESO, */ " & vbCrLf & _
              " 1 AS SUMARESTA, " & vbCrLf & _
                  " 0 AS ORDEN " & vbCrLf & _
                  " FROM EMPLEADO E " & vbCrLf & _
                  " INNER JOIN DEPARTAMENTOEMPRESA D ON D.CODDEPARTAMENTO = E.CODDEPARTAMENTO " & vbCrLf & _
                  " INNER JOIN DIVISIONEMPRESA DI ON DI.CODDIVISION = E.CODDIVISION " & vbCrLf & _
                  " /* INNER JOIN SALARIO S ON E.CODEMPLEADO = S.CODEMPLEADO */ " & vbCrLf & _
                  " INNER JOIN TIPOSALARIO TS ON E.CODTIPOSALARIO = TS.CODTIPOSALARIO " & vbCrLf & _
                  " INNER JOIN SUCURSAL SS ON E.CODSUCURSAL = SS.CODSUCURSAL " & vbCrLf & _
                  " WHERE E.CODEMPRESA = " & empcodigo & "  " & condiciones & " " & vbCrLf & _
                  " /* AND E.CODEMPLEADO NOT IN (SELECT DISTINCT P.CODEMPLEADO " & vbCrLf & _
                  " FROM PROCESOCIERRE P WHERE MONTH(FECHADESDE) = MONTH(@FECHAHASTA)) */ " & vbCrLf & _
                  " AND E.FECHAINGRESO <= @FECHAHASTA " & vbCrLf & _
                  " /* AND (SELECT COUNT(S.CODSALARIO) FROM SALARIO S WHERE S.CODEMPLEADO = E.CODEMPLEADO) > 0 " & vbCrLf & _
                  " AND ((@FECHADESDE BETWEEN S.FECHAVIGENCIADESDE AND ISNULL(S.FECHAVIGENCIAHASTA,@FECHAHASTA)) " & vbCrLf & _
                  " OR (S.FECHAVIGENCIADESDE BETWEEN @FECHADESDE AND ISNULL(S.FECHAVIGENCIAHASTA,@FECHAHASTA))) " & vbCrLf & _
                  " AND ((ISNULL(S.FECHAVIGENCIAHASTA,@FECHADESDE) <= @FECHAHASTA) " & vbCrLf & _
                  " OR (@FECHAHASTA BETWEEN S.FECHAVIGENCIADESDE AND ISNULL(S.FECHAVIGENCIAHASTA,@FECHAHASTA))) */ " & vbCrLf & _
                  " AND ((E.FECHASALIDA >= @FECHAHASTA) OR (E.FECHASALIDA IS NULL) OR (MONTH(E.FECHASALIDA) = MONTH(@FECHAHASTA) AND YEAR(E.FECHASALIDA) = YEAR(@FECHAHASTA)))  " & vbCrLf & _
                  " UNION ALL " & vbCrLf & _
                  " SELECT ISNULL(MAX(E.CODDIVISION),0) AS CODDIVISION,MAX(E.CODEMPLEADO) AS CODEMPLEADO, MAX(E.DOCUMENTOIDENTIDAD) AS CI, MAX(E.NUMEMPLEADO) AS NUMEMPLEADO, MAX(LTRIM(E.APELLIDO +', '+ E.NOMBRE)) AS EMPLEADO, " & vbCrLf & _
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
            " --AUSENCIA " & vbCrLf & vbCrLf & _
                                              " ISNULL((SELECT SUM(MDE.DIAS) FROM MOVISUELDO MS INNER JOIN MOVISUELDODETALLE MDE ON MS.CODMOVI = MDE.CODMOVI " & vbCrLf & _
                  " WHERE MDE.CODEMPLEADO = E.CODEMPLEADO " & vbCrLf & _
                  " AND MS.CODTIPOMOV = @AUSENCIA " & vbCrLf & _
                  " AND MS.FECHAMOVI BETWEEN @FECHADESDE AND @FECHAHASTA), 0) AS AUSENCIA, " & vbCrLf & _
            " --AUSENCIA " & vbCrLf & vbCrLf & _
                  " ISNULL(MAX(T.CODTIPOMOV),0) AS CODTIPOMOV, " & vbCrLf & _
                  " ISNULL(MAX(T.NUMTIPOMOV), '') AS NUMTIPOMOV, ISNULL(MAX(T.DESTIPOMOV), '') AS DESTIPOMOV, " & vbCrLf & _
                  " ISNULL(MAX(RTRIM(MO.NUMMONEDA)), '') AS NUMMONEDA, ISNULL(MAX(RTRIM(MO.DESMONEDA)), '') AS DESMONEDA, " & vbCrLf & _
                  " ISNULL(MAX(M.COTIZACION1), 0) AS COTIZACION, " & vbCrLf & _
                  " MAX(DI.NUMDIVISION) AS NUMDIVISION, MAX(DI.DESDIVISION) AS DESDIVISION, " & vbCrLf & _
                  " MAX(D.NUMDEPARTAMENTO) AS NUMDEPARTAMENTO, MAX(D.DESDEPARTAMENTO) AS DESDEPARTAMENTO, " & vbCrLf & _
                  " ISNULL(MAX(E.CODSUCURSAL),0) AS CODSUCURSAL, " & vbCrLf & _
                  " MAX(SS.NUMSUCURSAL) AS NUMSUCURSAL, MAX(SS.DESSUCURSAL) AS DESSUCURSAL, " & vbCrLf & _
                  " ISNULL(MAX(RTRIM(SS.DIRECCION)),'') AS DIRECCION, ISNULL(MAX(SS.NUMPATRONAL),0) AS NUMPATRONAL, " & vbCrLf & _
               " --SALARIO TOTAL " & vbCrLf & vbCrLf & _
                                              " DBO.FNIMPORTESALARIO(E.CODEMPLEADO, @FECHADESDE, '" & ultimo_dia_mes & "', " & vbCrLf & _
                " @HORASLABORALES, @DIASLABORALES, @CANDECIMALES, '" & ultimo_dia_mes & "') AS SALARIO, " & vbCrLf & _
                 " --SALARIO TOTAL " & vbCrLf & vbCrLf & _
                " /*DIAS DE VACACIONES*/ " & vbCrLf & _
              " ISNULL((SELECT SUM(MDE.DIAS) FROM MOVISUELDO MS INNER JOIN MOVISUELDODETALLE MDE ON MS.CODMOVI = MDE.CODMOVI " & vbCrLf & _
                  " WHERE MDE.CODEMPLEADO = E.CODEMPLEADO " & vbCrLf & _
                  " AND MS.CODTIPOMOV = " & vacaciones & " " & vbCrLf & _
                  " AND MS.FECHAMOVI BETWEEN @FECHADESDE AND @FECHAHASTA), 0) AS DIASVACACIONES, " & vbCrLf & _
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
                  " AND ISNULL(H.FECHAHASTA, CAST(@FECHAHASTA AS DATETIME)) >= CAST( @FECHAHASTA AS DATETIME) AND H.CODEMPRESA = " & empcodigo & ") ,0) AS HORASTRABAJO, " & vbCrLf & _
                  " ISNULL(MAX(T.SUMARESTA),0) AS SUMARESTA, " & vbCrLf & _
                  " 1 AS ORDEN " & vbCrLf & _
                  " FROM EMPLEADO E " & vbCrLf & _
                  " INNER JOIN DEPARTAMENTOEMPRESA D ON D.CODDEPARTAMENTO = E.CODDEPARTAMENTO " & vbCrLf & _
                  " INNER JOIN DIVISIONEMPRESA DI ON DI.CODDIVISION = E.CODDIVISION " & vbCrLf & _
                  " INNER JOIN MOVISUELDODETALLE MD ON MD.CODEMPLEADO = E.CODEMPLEADO " & vbCrLf & _
                  " INNER JOIN MOVISUELDO M ON M.CODMOVI = MD.CODMOVI " & vbCrLf & _
                  " INNER JOIN TIPOMOVIMIENTOSUELDO T ON T.CODTIPOMOV = M.CODTIPOMOV " & vbCrLf & _
                  " INNER JOIN MONEDA MO ON MO.CODMONEDA = M.CODMONEDA " & vbCrLf & _
                 " /* INNER JOIN SALARIO S ON E.CODEMPLEADO = S.CODEMPLEADO */ " & vbCrLf & _
                  " INNER JOIN TIPOSALARIO TS ON E.CODTIPOSALARIO = TS.CODTIPOSALARIO " & vbCrLf & _
                  " INNER JOIN SUCURSAL SS ON E.CODSUCURSAL = SS.CODSUCURSAL " & vbCrLf & _
                  " WHERE E.CODEMPRESA = " & empcodigo & "  " & condiciones & " " & vbCrLf & _
                 " /* AND E.CODEMPLEADO NOT IN (SELECT DISTINCT P.CODEMPLEADO " & vbCrLf & _
                  " FROM PROCESOCIERRE P WHERE MONTH(FECHADESDE) = MONTH(@FECHAHASTA)) */ " & vbCrLf & _
                  " AND M.FECHAMOVI BETWEEN @FECHADESDE AND @FECHAHASTA  " & vbCrLf & _
                  " AND T.ENRECIBO = 1 AND M.CODTIPOMOV <> @SUELDO  " & vbCrLf & _
                  " AND E.FECHAINGRESO <= @FECHAHASTA " & vbCrLf & _
                  " /* AND (SELECT COUNT(SA.CODSALARIO) FROM SALARIO SA WHERE SA.CODEMPLEADO = E.CODEMPLEADO) > 0 " & vbCrLf & _
                  " AND ((@FECHADESDE BETWEEN S.FECHAVIGENCIADESDE AND ISNULL(S.FECHAVIGENCIAHASTA,@FECHAHASTA)) " & vbCrLf & _
                  " OR (S.FECHAVIGENCIADESDE BETWEEN @FECHADESDE AND ISNULL(S.FECHAVIGENCIAHASTA,@FECHAHASTA))) " & vbCrLf & _
                  " AND ((ISNULL(S.FECHAVIGENCIAHASTA,@FECHADESDE) <= @FECHAHASTA) " & vbCrLf & _
                  " OR (@FECHAHASTA BETWEEN S.FECHAVIGENCIADESDE AND ISNULL(S.FECHAVIGENCIAHASTA,@FECHAHASTA))) */ " & vbCrLf & _
                  " AND ((E.FECHASALIDA >= @FECHAHASTA) OR (E.FECHASALIDA IS NULL) OR (MONTH(E.FECHASALIDA) = MONTH(@FECHAHASTA) AND YEAR(E.FECHASALIDA) = YEAR(@FECHAHASTA))) " & vbCrLf & _
                  " GROUP BY E.CODEMPLEADO, M.CODTIPOMOV " & vbCrLf & _
                  " ORDER BY EMPLEADO ASC, NUMEMPLEADO ASC, ORDEN DESC, SUMARESTA DESC, DESTIPOMOV DESC "

            cmd.Connection = sqlc
            cmd.CommandTimeout = 999999999
            cmd.CommandText = sql

            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dta)

            Dim horasl As Decimal = HORAS

            strHorasLab = HORAS

            'Inicio de transacción
            myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ProcesarCierre")
            ' Assign transaction object for a pending local transaction

            cmd.Connection = sqlc
            cmd.Transaction = myTrans

            sqlInsertar = ""

            If dta.Rows.Count = 0 Then
                mensaje = "No existen registros de Empleados para realizar la generación"
                Exit Try
            Else
                If barra.Parent.Visible = True Then
                Else
                    barra.Maximum = dta.Rows.Count
                    barra.Step = 1
                    barra.Value = 0
                    barra.Parent.Visible = True
                End If
                For i = 0 To dta.Rows.Count - 1
                    ii = (dta.Rows.Count - 1)

                    If i = 0 Then
                        'Recuperar el siguiente numero de codcierre

                        sqlInsertar = sqlInsertar & "DECLARE @CODIGO NUMERIC(18) " & vbCrLf & _
                        "SET @CODIGO = (SELECT ISNULL(MAX(CODCIERRE), 0) + 1 FROM PROCESOCIERRE) " & vbCrLf & _
                        "SELECT @CODIGO AS CODIGO "

                        cmd.CommandText = sqlInsertar
                        dr = cmd.ExecuteReader
                        If dr.HasRows Then
                            dr.Read()
                            codcierre = dr.Item("CODIGO")
                            dr.Close()
                        Else
                            mensaje = "Ha Ocurrido un error, reinicie su maquina"
                            Exit Try
                        End If
                    End If


                    barra.Value = i

                    strHorasLab = HORAS
                    strHorasLab = strHorasLab.Replace(".", "")
                    strHorasLab = strHorasLab.Replace(",", ".")
                    If dta.Rows(i).Item("ORDEN") = 0 Then

                        cot1 = cotizacion1
                        cot1 = cot1.Replace(".", "")
                        cot1 = cot1.Replace(",", ".")
                        cot2 = cotizacion2
                        cot2 = cot2.Replace(".", "")
                        cot2 = cot2.Replace(",", ".")

                        importe2 = 0
                        nuevo_importe_ips = 0
                        total_ipsreal = 0

                        resultado = funcion.Descripcion_Tabla("MOVI7", "SUELDOCONFIG", "CODEMPRESA", empcodigo, empcodigo)

                        If dta.Rows(i).Item("TIPOSALARIO") = mensual Then
                            importe2 = dta.Rows(i).Item("SALARIONETO")
                            total_ipsreal = dta.Rows(i).Item("SALARIOREAL")
                        Else
                            importe2 = ((importe * HORAS) - dta.Rows(i).Item("HORASNOCTURNAS")) * dta.Rows(i).Item("SALARIO")
                        End If
                        importe2 = Math.Round(importe2)
                        total_ipsreal = Math.Round(total_ipsreal)
                        total_salario = total_salario + importe2
                        total_salarioreal = Math.Round(total_salario - total_sumadescuento)
                        total_ips = Math.Round(total_ips + importe2)
                        total_sumaingreso = total_sumaingreso + total_ipsreal
                        total_salario1 = Math.Round(total_sumaingreso - total_sumadescuento)

                        strHoras = dta.Rows(i).Item("HORAS")
                        strHoras = strHoras.Replace(".", "")
                        strHoras = strHoras.Replace(",", ".")

                        strHorasReal = dta.Rows(i).Item("HORASREAL")
                        strHorasReal = strHorasReal.Replace(".", "")
                        strHorasReal = strHorasReal.Replace(",", ".")

                        strsalario = importe2
                        strsalario = strsalario.Replace(".", "")
                        strsalario = strsalario.Replace(",", ".")

                        strSalarioReal = total_ipsreal
                        strSalarioReal = strSalarioReal.Replace(".", "")
                        strSalarioReal = strSalarioReal.Replace(",", ".")

                        strImporte = total_salarioreal
                        strImporte = strImporte.Replace(".", "")
                        strImporte = strImporte.Replace(",", ".")

                        strImporteReal = total_salario1
                        strImporteReal = strImporteReal.Replace(".", "")
                        strImporteReal = strImporteReal.Replace(",", ".")

                        strImporteIps = total_ips
                        strImporteIps = strImporteIps.Replace(".", "")
                        strImporteIps = strImporteIps.Replace(",", ".")

                        sqlInsertar = "INSERT INTO PROCESOCIERRE(CODCIERRE, FECHADESDE, FECHAHASTA, " & vbCrLf & _
                        "FECHAIPS, CODLIQUIDACION, CODEMPLEADO, CODTIPOMOV, HORAMOV, IMPORTEMOV, CODMONEDA, COTIZACION1,  " & vbCrLf & _
                        "COTIZACION2, SALARIO, NETO, SUMARESTA, CODCATEGORIA, CODSUCURSAL, HORASLABORALES, CODEMPRESA, CODUSUARIO, FECGRA, CODTIPOSALARIO,CODDIVISION) " & vbCrLf & _
                        "VALUES(" & codcierre & ", " & _
                        "'" & fechainicio & "', " & _
                        "'" & fechafin & "', '" & _
                        dta.Rows(i).Item("FECHAIPS") & "', " & vbCrLf & _
                        " " & dta.Rows(i).Item("CODLIQUIDACION") & ", " & _
                        dta.Rows(i).Item("CODEMPLEADO") & ", " & _
                        sueldos & ", " & _
                        strHoras & ",  " & vbCrLf & _
                        " " & strsalario & ", " & _
                        codmoneda & ", " & _
                        cot1 & ", " & _
                        cot2 & ", " & _
                        strsalario & ",  " & vbCrLf & _
                        " " & strImporte & ",  " & _
                         dta.Rows(i).Item("SUMARESTA") & "," & vbCrLf & _
                        " " & dta.Rows(i).Item("CODCATEGORIA") & ", " & _
                         dta.Rows(i).Item("CODSUCURSAL") & ", " & _
                        strHorasLab & ", " & _
                        empcodigo & ", " & vbCrLf & _
                         " " & codusuario & ", GETDATE(), " & _
                         dta.Rows(i).Item("CODTIPOSALARIO") & "," & _
                     dta.Rows(i).Item("CODDIVISION") & ") " & vbCrLf & vbCrLf
                        sqlInsertar = sqlInsertar & _
                        " UPDATE PROCESOCIERRE  SET NETO = " & strImporteIps & "   " & vbCrLf & _
                        " WHERE CODCIERRE = " & codcierre & " AND CODEMPLEADO = " & dta.Rows(i).Item("CODEMPLEADO") & " AND CODTIPOMOV = " & IPS & " " & vbCrLf & vbCrLf

                        'TOTALES DE PROCESOCIERRE
                        total_ausencia = 0
                        total_salario = 0
                        total_sumaingreso = 0
                        total_horas = 0
                        total_sumadescuento = 0
                        total_salarioreal = 0
                        total_salario1 = 0
                        total_ips = 0

                        cmd.CommandText = sqlInsertar
                        cmd.CommandTimeout = 999999999
                        cmd.ExecuteNonQuery()
                    Else
                        cot1 = dta.Rows(i).Item("COTIZACION1")
                        cot1 = cot1.Replace(".", "")
                        cot1 = cot1.Replace(",", ".")
                        cot2 = dta.Rows(i).Item("COTIZACION2")
                        cot2 = cot2.Replace(".", "")
                        cot2 = cot2.Replace(",", ".")
                        total_descuentoips = funcion.Descripcion_Tabla("CODTIPOMOV", "CONCEPTOTIPOMOVIMIENTOS", "CODTIPOMOVCABECERA = " & IPS & " AND CODTIPOMOV", dta.Rows(i).Item("CODTIPOMOV"), empcodigo)

                        If total_descuentoips <> "0" And dta.Rows(i).Item("CODTIPOMOV") <> IPS Then
                            If dta.Rows(i).Item("SUMARESTA") = 1 Then
                                total_ips = total_ips + dta.Rows(i).Item("INGRESOS")
                            Else

                                total_ips = total_ips - dta.Rows(i).Item("DESCUENTOS")
                            End If
                        End If

                        ' The query gives an employee's movement rows before his salary row: each takes
                        ' the salary of its own employee, worked out as the salary row does.
                        If dta.Rows(i).Item("TIPOSALARIO") = mensual Then
                            importe2 = Math.Round(dta.Rows(i).Item("SALARIONETO"))
                        Else
                            importe2 = Math.Round(((importe * HORAS) - dta.Rows(i).Item("HORASNOCTURNAS")) * dta.Rows(i).Item("SALARIO"))
                        End If
                        strsalario = importe2
                        strsalario = strsalario.Replace(".", "")
                        strsalario = strsalario.Replace(",", ".")

                        strSalarioReal = total_ipsreal
                        strSalarioReal = strSalarioReal.Replace(".", "")
                        strSalarioReal = strSalarioReal.Replace(",", ".")

                        If dta.Rows(i).Item("INGRESOS") > 0 Then
                            strHoras = dta.Rows(i).Item("HORAS1")
                            strHoras = strHoras.Replace(".", "")
                            strHoras = strHoras.Replace(",", ".")
                            strImporte = dta.Rows(i).Item("INGRESOS")
                            strImporte = strImporte.Replace(".", "")
                            strImporte = strImporte.Replace(",", ".")

                            sqlInsertar = " INSERT INTO PROCESOCIERRE(CODCIERRE, FECHADESDE, FECHAHASTA, " & vbCrLf & _
                               "FECHAIPS, CODLIQUIDACION, CODEMPLEADO, CODTIPOMOV, HORAMOV, IMPORTEMOV, CODMONEDA, COTIZACION1,  " & vbCrLf & _
                               "COTIZACION2, SALARIO,  NETO,  SUMARESTA, CODCATEGORIA, CODSUCURSAL, HORASLABORALES, CODEMPRESA, CODUSUARIO, FECGRA, CODTIPOSALARIO,CODDIVISION) " & vbCrLf & _
                             "VALUES(" & codcierre & ", " & _
                             "'" & fechainicio & "', " & _
                             "'" & fechafin & "', '" & _
                             dta.Rows(i).Item("FECHAIPS") & "', " & vbCrLf & _
                             " " & dta.Rows(i).Item("CODLIQUIDACION") & ", " & _
                             dta.Rows(i).Item("CODEMPLEADO") & ", " & _
                             dta.Rows(i).Item("CODTIPOMOV") & ", " & vbCrLf & _
                             " " & strHoras & ",  " & _
                             strImporte & ",  " & _
                             dta.Rows(i).Item("CODMONEDA") & ", " & vbCrLf & _
                             " " & cot1 & ", " & _
                             cot2 & ", " & _
                             strsalario & " , " & vbCrLf & _
                             " 0 , " & _
                             dta.Rows(i).Item("SUMARESTA") & ", " & _
                             dta.Rows(i).Item("CODCATEGORIA") & ", " & _
                             dta.Rows(i).Item("CODSUCURSAL") & ", " & _
                             strHorasLab & ", " & vbCrLf & _
                             " " & empcodigo & ", " & _
                             codusuario & ", GETDATE(), " & _
                             dta.Rows(i).Item("CODTIPOSALARIO") & "," & _
                     dta.Rows(i).Item("CODDIVISION") & ") " & vbCrLf & vbCrLf

                            cmd.CommandText = sqlInsertar
                            cmd.CommandTimeout = 999999999
                            cmd.ExecuteNonQuery()

                            If dta.Rows(i).Item("CODTIPOMOV") <> aguinaldo Then
                                total_salario = total_salario + dta.Rows(i).Item("INGRESOS")
                            End If
                        Else
                            strHoras = dta.Rows(i).Item("HORAS2")
                            strHoras = strHoras.Replace(".", "")
                            strHoras = strHoras.Replace(",", ".")
                            strImporte = dta.Rows(i).Item("DESCUENTOS")
                            strImporte = strImporte.Replace(".", "")
                            strImporte = strImporte.Replace(",", ".")

                            sqlInsertar = " INSERT INTO PROCESOCIERRE(CODCIERRE, FECHADESDE, FECHAHASTA, " & vbCrLf & _
                               "FECHAIPS, CODLIQUIDACION, CODEMPLEADO, CODTIPOMOV, HORAMOV, IMPORTEMOV, CODMONEDA, COTIZACION1,  " & vbCrLf & _
                               "COTIZACION2, SALARIO,  NETO, SUMARESTA, CODCATEGORIA, CODSUCURSAL, HORASLABORALES, CODEMPRESA, CODUSUARIO, FECGRA, CODTIPOSALARIO,CODDIVISION) " & vbCrLf & _
                             "VALUES(" & codcierre & ", " & _
                             "'" & fechainicio & "', " & _
                             "'" & fechafin & "', '" & _
                             dta.Rows(i).Item("FECHAIPS") & "', " & vbCrLf & _
                             " " & dta.Rows(i).Item("CODLIQUIDACION") & ", " & _
                             dta.Rows(i).Item("CODEMPLEADO") & ", " & _
                             dta.Rows(i).Item("CODTIPOMOV") & ", " & vbCrLf & _
                             " " & strHoras & ", " & _
                             strImporte & ", " & _
                             dta.Rows(i).Item("CODMONEDA") & ", " & vbCrLf & _
                             " " & cot1 & ", " & _
                             cot2 & ", " & _
                             strsalario & " ,  " & vbCrLf & _
                             " 0, " & _
                             dta.Rows(i).Item("SUMARESTA") & ", " & _
                             dta.Rows(i).Item("CODCATEGORIA") & ",  " & _
                             dta.Rows(i).Item("CODSUCURSAL") & ", " & _
                             strHorasLab & ", " & vbCrLf & _
                             " " & empcodigo & ", " & _
                             codusuario & ", GETDATE(), " & _
                             dta.Rows(i).Item("CODTIPOSALARIO") & "," & _
                     dta.Rows(i).Item("CODDIVISION") & ") " & vbCrLf & vbCrLf

                            cmd.CommandText = sqlInsertar
                            cmd.CommandTimeout = 999999999
                            cmd.ExecuteNonQuery()

                            total_sumadescuento = total_sumadescuento + dta.Rows(i).Item("DESCUENTOS")
                        End If
                    End If

                Next
            End If


            myTrans.Commit()
            ActualizarSucursal(fechainicio, fechafin, codcierre)
            ActualizarDivision(fechainicio, fechafin, codcierre)
            mensaje = "El Proceso de Generación ha terminado"

        Catch ex As Exception
            'problemas, abortamos
            MsgBox(ex.ToString)
            Try
                myTrans.Rollback("ProcesarCierre")
            Catch ex2 As Exception
                ' This catch block will handle any errors that may have occurred
                ' on the server that would cause the rollback to fail, such as
                ' a closed connection.
                If myTrans.Connection IsNot Nothing Then
                    mensaje = "Ha ocurrido un error! El proceso de Generación ha sido cancelado."
                    Exit Try
                End If
            End Try

            mensaje = "Ha ocurrido un error! El proceso de Generación ha sido cancelado."

        Finally
            barra.Parent.Visible = False
            ser.Cerrar(sqlc)
        End Try

        Return mensaje

    End Function


End Class
