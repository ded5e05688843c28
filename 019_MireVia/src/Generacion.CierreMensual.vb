Imports System.Data.SqlClient
Imports BD.Seguridad

Partial Public Class Generacion

    Public Function InsertarprocesocierreMensual(ByVal fechainicio As String, ByVal fechafin As String, _
                                                  ByVal sueldos As Long, _
                                                  ByVal diasLaborales As String, ByVal horasLaborales As String, _
                                                  ByVal HORAS As Decimal, _
                                                  ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, _
                                                  ByVal horasextras30 As Long, _
                                                  ByVal aguinaldo As Long, ByVal vacaciones As Long, _
                                                  ByVal mensual As Long, ByVal destajo As Long, ByVal jornalero As Long, _
                                                  ByVal diashabiles As Long, _
                                                  ByVal IPS As Byte, _
                                                  ByVal canDecimales As Integer, _
                                                  ByVal codmoneda As Long, ByVal cotizacion1 As String, ByVal cotizacion2 As String, _
                                                  ByVal codusuario As Long, ByVal empcodigo As Long, ByVal condiciones As String, _
                                                  ByVal CodPago As Long, ByVal Tipo As Integer, _
                                                  ByVal barra As ProgressBar) As Object

        Dim total_sumaingreso As Decimal, total_sumadescuento As Decimal, total_ips As Decimal, importesalario As Decimal
        ser.Abrir(sqlc)
        Dim dt As New DataTable
        Dim ss As String
        Dim cantidadDias As Decimal
        Dim importeips As Decimal
        Dim neto As Decimal, totalHoras As Decimal, totalIps As Decimal
        Dim fechafinal As String, fechaactual As Date, CodTipomov As String
        Dim strCotizacion1 As String, strCotizacion2 As String
        Dim strHorasTrabajo As String

        diasLaborales = diasLaborales.Replace(".", "")
        diasLaborales = diasLaborales.Replace(",", ".")

        horasLaborales = horasLaborales.Replace(".", "")
        horasLaborales = horasLaborales.Replace(",", ".")

        fechaactual = fechafin
        fechafinal = Date.DaysInMonth(Year(fechaactual), Month(fechaactual))
        fechafinal = fechafinal & "/" & fechafin.Substring(3, 2) & "/" & fechafin.Substring(6, 4)

        Try
            sql = ""
            sql = " DECLARE @FECHADESDE AS DATETIME, @FECHAHASTA AS DATETIME, @FECHASALARIO AS DATETIME, @FECHAULTIMO AS DATETIME, " & _
                  " @SUELDO AS NUMERIC(18), @DIASLABORALES AS NUMERIC(18, 5), @HORASLABORALES AS NUMERIC(18, 5), " & _
                  " @AUSENCIA AS NUMERIC(18), @EXTRANORMAL AS NUMERIC(18), @EXTRANOCTURNA AS NUMERIC(18), @DIASHABILES AS NUMERIC(18,5), " & _
                  " @EMPRESA NUMERIC(18), @CANDECIMALES AS INTEGER " & _
                  " SET @FECHADESDE = CAST(@PFECHAINICIO AS DATETIME) " & _
                  " SET @FECHAHASTA = CAST(@PFECHAFIN AS DATETIME) " & _
                  " SET @FECHAULTIMO = CAST(@PFECHAFIN AS DATETIME) " & _
                  " SET @FECHASALARIO = CAST(@PFECHAFINAL AS DATETIME) " & _
                  " SET @EMPRESA = " & empcodigo & _
                  "  SET @SUELDO = " & sueldos & _
                  "  SET @DIASLABORALES = " & diasLaborales & _
                  "  SET @HORASLABORALES = " & horasLaborales & _
                  "  SET @CANDECIMALES = " & canDecimales & _
                  "  SET @DIASHABILES = " & diashabiles & _
                  "  SET @AUSENCIA = " & ausencia & _
                  "  SET @EXTRANORMAL = " & extraNormal & _
                  "  SET @EXTRANOCTURNA = " & extraNocturna & _
                   "  SELECT E.CODEMPLEADO AS CODEMPLEADO, " & _
                  " ISNULL(MAX(E.FECHAINGRESOIPS), '') AS FECHAIPS, ISNULL(MAX(E.FECHASALIDA), '') AS FECHASALIDA, " & _
                  " MAX(E.CODTIPOSALARIO) AS TIPOSALARIO, ISNULL(MAX(E.CODLIQUIDACION),0) AS CODLIQUIDACION, " & _
                  " ISNULL(MAX(E.CODCATEGORIA),0) AS CODCATEGORIA, " & _
                  " ISNULL((SELECT SUM(S.IMPORTEDIARIO) AS IMPORTE FROM SALARIO S " & _
                  " WHERE S.CODEMPLEADO = E.CODEMPLEADO " & _
                  " AND S.FECHAVIGENCIADESDE > = @FECHADESDE " & _
                  " AND S.FECHAVIGENCIAHASTA <= @FECHAHASTA " & _
                  " AND ISNULL(S.FECHAVIGENCIAHASTA, @FECHAHASTA) <= @FECHAHASTA),0) AS IMPORTE, " & _
                  " /* HORAS*/ " & _
                  " CASE WHEN ISNULL(MAX(E.FECHAINGRESOIPS), '') " & _
                      " > @FECHADESDE AND (MAX(E.FECHASALIDA) IS NULL OR MAX(E.FECHASALIDA) > @FECHAHASTA) THEN " & _
                      " DBO.FNHORASTRABAJADAS(E.CODEMPLEADO, MAX(E.FECHAINGRESOIPS), @FECHASALARIO, @HORASLABORALES, " & _
                      " @DIASLABORALES, @CANDECIMALES, @FECHASALARIO) " & _
                      " + " & _
                      " ISNULL((SELECT SUM(MDE.HORAS) FROM MOVISUELDO MS INNER JOIN MOVISUELDODETALLE MDE ON MS.CODMOVI = MDE.CODMOVI " & _
                        " WHERE MDE.CODEMPLEADO = e.CODEMPLEADO " & _
                        " AND MS.CODTIPOMOV =  @SUELDO " & _
                        " AND MS.FECHAMOVI BETWEEN @FECHADESDE AND @FECHAHASTA), 0) " & _
                  " WHEN MAX(E.FECHASALIDA) BETWEEN @FECHADESDE AND @FECHAHASTA THEN " & _
                      " DBO.FNHORASTRABAJADAS(E.CODEMPLEADO, @FECHADESDE, MAX(E.FECHASALIDA), @HORASLABORALES, " & _
                      " @DIASLABORALES, @CANDECIMALES, @FECHASALARIO) " & _
                      " + " & _
                      " ISNULL((SELECT SUM(MDE.HORAS) FROM MOVISUELDO MS INNER JOIN MOVISUELDODETALLE MDE ON MS.CODMOVI = MDE.CODMOVI " & _
                        " WHERE MDE.CODEMPLEADO = e.CODEMPLEADO " & _
                        " AND MS.CODTIPOMOV =  @SUELDO " & _
                        " AND MS.FECHAMOVI BETWEEN @FECHADESDE AND @FECHAHASTA), 0) " & _
                  " ELSE " & _
                      " DBO.FNHORASTRABAJADAS(E.CODEMPLEADO, @FECHADESDE, @FECHASALARIO, @HORASLABORALES, " & _
                      " @DIASLABORALES, @CANDECIMALES, @FECHASALARIO) " & _
                      " + " & _
                      " ISNULL((SELECT SUM(MDE.HORAS) FROM MOVISUELDO MS INNER JOIN MOVISUELDODETALLE MDE ON MS.CODMOVI = MDE.CODMOVI " & _
                        " WHERE MDE.CODEMPLEADO = E.CODEMPLEADO " & _
                        " AND MS.CODTIPOMOV =  @SUELDO " & _
                        " AND MS.FECHAMOVI BETWEEN @FECHADESDE AND @FECHAHASTA), 0) " & _
                  " END AS HORAS, " & _
                  " CASE WHEN ISNULL(MAX(E.FECHAINGRESO), '') " & _
                      " > @FECHADESDE AND (MAX(E.FECHASALIDA) IS NULL OR MAX(E.FECHASALIDA) > @FECHAHASTA) THEN " & _
                      " DBO.FNHORASTRABAJADAS(E.CODEMPLEADO, MAX(E.FECHAINGRESO), @FECHASALARIO, @HORASLABORALES, " & _
                      " @DIASLABORALES, @CANDECIMALES, @FECHASALARIO) " & _
                      " + " & _
                      " ISNULL((SELECT SUM(MDE.HORAS) FROM MOVISUELDO MS INNER JOIN MOVISUELDODETALLE MDE ON MS.CODMOVI = MDE.CODMOVI " & _
                        " WHERE MDE.CODEMPLEADO = e.CODEMPLEADO " & _
                        " AND MS.CODTIPOMOV =  @SUELDO " & _
                        " AND MS.FECHAMOVI BETWEEN @FECHADESDE AND @FECHAHASTA), 0) " & _
                  " WHEN MAX(E.FECHASALIDA) BETWEEN @FECHADESDE AND @FECHAHASTA THEN " & _
                      " DBO.FNHORASTRABAJADAS(E.CODEMPLEADO, @FECHADESDE, MAX(E.FECHASALIDA), @HORASLABORALES, " & _
                      " @DIASLABORALES, @CANDECIMALES, @FECHASALARIO) " & _
                      " + " & _
                      " ISNULL((SELECT SUM(MDE.HORAS) FROM MOVISUELDO MS INNER JOIN MOVISUELDODETALLE MDE ON MS.CODMOVI = MDE.CODMOVI " & _
                        " WHERE MDE.CODEMPLEADO = e.CODEMPLEADO " & _
                        " AND MS.CODTIPOMOV =  @SUELDO " & _
                        " AND MS.FECHAMOVI BETWEEN @FECHADESDE AND @FECHAHASTA), 0) " & _
                  " ELSE " & _
                      " DBO.FNHORASTRABAJADAS(E.CODEMPLEADO, @FECHADESDE, @FECHASALARIO, @HORASLABORALES, " & _
                      " @DIASLABORALES, @CANDECIMALES, @FECHASALARIO) " & _
                      " + " & _
                      " ISNULL((SELECT SUM(MDE.HORAS) FROM MOVISUELDO MS INNER JOIN MOVISUELDODETALLE MDE ON MS.CODMOVI = MDE.CODMOVI " & _
                        " WHERE MDE.CODEMPLEADO = e.CODEMPLEADO " & _
                        " AND MS.CODTIPOMOV =  @SUELDO " & _
                        " AND MS.FECHAMOVI BETWEEN @FECHADESDE AND @FECHAHASTA), 0) " & _
                  " END AS HORASREAL, " & _
                  " @SUELDO AS CODTIPOMOV, 0 AS COTIZACION, " & _
                  " ISNULL(MAX(E.CODSUCURSAL),0) AS CODSUCURSAL, " & _
                  " /* SALARIO TOTAL */ " & _
                      " DBO.FNIMPORTESALARIO(E.CODEMPLEADO, @FECHADESDE, @FECHASALARIO, " & _
                      " @HORASLABORALES, @DIASLABORALES, @CANDECIMALES, @FECHASALARIO) " & _
                      " + ISNULL((SELECT SUM(MDE.IMPORTE * MS.COTIZACION1) FROM MOVISUELDO MS INNER JOIN MOVISUELDODETALLE MDE ON MS.CODMOVI = MDE.CODMOVI " & _
                        " WHERE MDE.CODEMPLEADO = e.CODEMPLEADO " & _
                        " AND MS.CODTIPOMOV =  @SUELDO " & _
                        " AND MS.FECHAMOVI BETWEEN @FECHADESDE AND @FECHAHASTA), 0) AS SALARIO, " & _
                  " /* SALARIOREAL */ " & _
                  " CASE WHEN ISNULL(MAX(E.FECHAINGRESOIPS), '') " & _
                      " > @FECHADESDE AND (MAX(E.FECHASALIDA) IS NULL OR MAX(E.FECHASALIDA) > @FECHAHASTA) THEN " & _
                      " DBO.FNIMPORTESALARIO(E.CODEMPLEADO, MAX(E.FECHAINGRESOIPS), @FECHASALARIO, @HORASLABORALES, " & _
                      " @DIASLABORALES, @CANDECIMALES, @FECHASALARIO) " & _
                  " WHEN MAX(E.FECHASALIDA) BETWEEN @FECHADESDE AND @FECHAHASTA THEN " & _
                      " DBO.FNIMPORTESALARIO(E.CODEMPLEADO, @FECHADESDE, MAX(E.FECHASALIDA), @HORASLABORALES, " & _
                      " @DIASLABORALES, @CANDECIMALES, @FECHASALARIO) " & _
                  " ELSE " & _
                      " DBO.FNIMPORTESALARIO(E.CODEMPLEADO, @FECHADESDE, @FECHASALARIO, @HORASLABORALES, " & _
                      " @DIASLABORALES, @CANDECIMALES, @FECHASALARIO) END AS SALARIONETO, " & _
                  " CASE WHEN ISNULL(MAX(E.FECHAINGRESO), '') " & _
                      " > @FECHADESDE AND MAX(E.FECHASALIDA) IS NULL THEN " & _
                      " DBO.FNIMPORTESALARIO(E.CODEMPLEADO, MAX(E.FECHAINGRESO), @FECHASALARIO, @HORASLABORALES, " & _
                      " @DIASLABORALES, @CANDECIMALES, @FECHASALARIO) " & _
                  " WHEN MAX(E.FECHASALIDA) BETWEEN @FECHADESDE AND @FECHAHASTA THEN " & _
                      " DBO.FNIMPORTESALARIO(E.CODEMPLEADO, @FECHADESDE, MAX(E.FECHASALIDA), @HORASLABORALES, " & _
                      " @DIASLABORALES, @CANDECIMALES, @FECHASALARIO) " & _
                  " ELSE " & _
                      " DBO.FNIMPORTESALARIO(E.CODEMPLEADO, @FECHADESDE, @FECHASALARIO, @HORASLABORALES, " & _
                      " @DIASLABORALES, @CANDECIMALES, @FECHASALARIO) END AS SALARIOREAL, " & _
                  " /* SALARIONETO */ " & _
                  " @DIASHABILES * ISNULL((SELECT H.HORASLABORALES FROM HORARIO H WHERE E.CODEMPLEADO = H.CODEMPLEADO " & _
                      " AND CAST( @FECHAHASTA AS DATETIME) BETWEEN H.FECHADESDE AND ISNULL(H.FECHAHASTA, CAST( @FECHAHASTA AS DATETIME)) " & _
                      " AND ISNULL(H.FECHAHASTA, CAST(@FECHAHASTA AS DATETIME)) >= CAST( @FECHAHASTA AS DATETIME) AND H.CODEMPRESA = 1) ,0) AS HORAS1, " & _
                  " 0 AS HORAS2, 0 AS CODMONEDA, " & _
                  " 0 AS COTIZACION1, 0 AS COTIZACION2, 0 AS INGRESOS, 0 AS DESCUENTOS, " & _
                  " ISNULL((SELECT H.HORASLABORALES FROM HORARIO H WHERE E.CODEMPLEADO = H.CODEMPLEADO " & _
                      " AND CAST( @FECHAHASTA AS DATETIME) BETWEEN H.FECHADESDE AND ISNULL(H.FECHAHASTA, CAST( @FECHAHASTA AS DATETIME)) " & _
                      " AND ISNULL(H.FECHAHASTA, CAST(@FECHAHASTA AS DATETIME)) >= CAST( @FECHAHASTA AS DATETIME) AND H.CODEMPRESA = @EMPRESA) ,0) AS HORASTRABAJO, " & _
                  " 1 AS SUMARESTA, 0 AS ORDEN " & _
                  " FROM EMPLEADO E " & _
                  " INNER JOIN DEPARTAMENTOEMPRESA D ON D.CODDEPARTAMENTO = E.CODDEPARTAMENTO " & _
                  " INNER JOIN DIVISIONEMPRESA DI ON DI.CODDIVISION = E.CODDIVISION " & _
                  " INNER JOIN SALARIO S ON E.CODEMPLEADO = S.CODEMPLEADO " & _
                  " INNER JOIN SUCURSAL SS ON E.CODSUCURSAL = SS.CODSUCURSAL " & _
                  " WHERE E.CODEMPRESA = @EMPRESA  " & _
                         condiciones & _
                  "  AND E.FECHAINGRESO <= @FECHAHASTA AND ((E.FECHASALIDA >= @FECHAHASTA) OR (E.FECHASALIDA IS NULL)) " & _
                  " /* AND E.CODEMPLEADO NOT IN (SELECT DISTINCT P.CODEMPLEADO " & _
                  " FROM PROCESOCIERRE P WHERE MONTH(FECHADESDE) = MONTH(@FECHAHASTA)) " & _
                  " AND E.FECHAINGRESO <= @FECHAHASTA " & _
                  " AND (SELECT COUNT(S.CODSALARIO) FROM SALARIO S WHERE S.CODEMPLEADO = E.CODEMPLEADO) > 0 " & _
                  " AND ((@FECHADESDE BETWEEN S.FECHAVIGENCIADESDE AND ISNULL(S.FECHAVIGENCIAHASTA,@FECHAHASTA)) " & _
                  " OR (S.FECHAVIGENCIADESDE BETWEEN @FECHADESDE AND ISNULL(S.FECHAVIGENCIAHASTA,@FECHAHASTA))) " & _
                  " AND ((ISNULL(S.FECHAVIGENCIAHASTA,@FECHADESDE) <= @FECHAHASTA) " & _
                  " OR (@FECHAHASTA BETWEEN S.FECHAVIGENCIADESDE AND ISNULL(S.FECHAVIGENCIAHASTA,@FECHAHASTA))) " & _
                  " AND ((E.FECHASALIDA >= @FECHAHASTA) OR (E.FECHASALIDA IS NULL) OR (MONTH(E.FECHASALIDA) = MONTH(@FECHAHASTA))) */ " & _
                  " GROUP BY E.CODEMPLEADO " & _
                  " UNION ALL " & _
                  " SELECT MAX(E.CODEMPLEADO) AS CODEMPLEADO, " & _
                  " ISNULL(MAX(E.FECHAINGRESOIPS), '') AS FECHAIPS, ISNULL(MAX(E.FECHASALIDA), '') AS FECHASALIDA, MAX(E.CODTIPOSALARIO) AS TIPOSALARIO, " & _
                  " ISNULL(MAX(E.CODLIQUIDACION),0) AS CODLIQUIDACION, " & _
                  " ISNULL(MAX(E.CODCATEGORIA),0) AS CODCATEGORIA, " & _
                  " ISNULL((SELECT SUM(SE.IMPORTEDIARIO) AS IMPORTE FROM SALARIO SE " & _
                  " WHERE SE.CODEMPLEADO = E.CODEMPLEADO " & _
                  " AND SE.FECHAVIGENCIADESDE > = @FECHADESDE " & _
                  " AND SE.FECHAVIGENCIAHASTA <= @FECHAHASTA " & _
                  " AND ISNULL(SE.FECHAVIGENCIAHASTA, @FECHAHASTA) <= @FECHAHASTA),0) AS IMPORTE, " & _
                  " 0 AS HORAS, 0 AS HORASREAL , " & _
                  " ISNULL(MAX(T.CODTIPOMOV),0) AS CODTIPOMOV, " & _
                  " ISNULL(MAX(M.COTIZACION1), 0) AS COTIZACION, " & _
                  " ISNULL(MAX(E.CODSUCURSAL),0) AS CODSUCURSAL, " & _
                  " /* SALARIO TOTAL */ " & _
                  " DBO.FNIMPORTESALARIO(E.CODEMPLEADO, @FECHADESDE, @FECHASALARIO, " & _
                  " @HORASLABORALES, @DIASLABORALES, @CANDECIMALES, @FECHASALARIO) AS SALARIO, " & _
                  " /* SALARIOREAL */ " & _
                  " CASE WHEN ISNULL(MAX(E.FECHAINGRESOIPS), '') " & _
                        " > @FECHADESDE AND (MAX(E.FECHASALIDA) IS NULL OR MAX(E.FECHASALIDA) > @FECHAHASTA) THEN " & _
                  " DBO.FNIMPORTESALARIO(E.CODEMPLEADO, MAX(E.FECHAINGRESOIPS), @FECHASALARIO, @HORASLABORALES, " & _
                      " @DIASLABORALES, @CANDECIMALES, @FECHASALARIO) " & _
                  " WHEN MAX(E.FECHASALIDA) BETWEEN @FECHADESDE AND @FECHAHASTA THEN " & _
                  " DBO.FNIMPORTESALARIO(E.CODEMPLEADO, @FECHADESDE, MAX(E.FECHASALIDA), @HORASLABORALES, " & _
                      " @DIASLABORALES, @CANDECIMALES, @FECHASALARIO)  " & _
                  " ELSE " & _
                  " DBO.FNIMPORTESALARIO(E.CODEMPLEADO, @FECHADESDE, @FECHASALARIO, @HORASLABORALES, " & _
                      " @DIASLABORALES, @CANDECIMALES, @FECHASALARIO) END AS SALARIONETO, " & _
                  " /* SALARIO NETO */ " & _
                  " CASE WHEN ISNULL(MAX(E.FECHAINGRESO), '') " & _
                        " > @FECHADESDE AND MAX(E.FECHASALIDA) IS NULL THEN " & _
                  " DBO.FNIMPORTESALARIO(E.CODEMPLEADO, MAX(E.FECHAINGRESO), @FECHASALARIO, @HORASLABORALES,  " & _
                      " @DIASLABORALES, @CANDECIMALES, @FECHASALARIO)  " & _
                  " WHEN MAX(E.FECHASALIDA) BETWEEN @FECHADESDE AND @FECHAHASTA THEN " & _
                  " DBO.FNIMPORTESALARIO(E.CODEMPLEADO, @FECHADESDE, MAX(E.FECHASALIDA), @HORASLABORALES, " & _
                      " @DIASLABORALES, @CANDECIMALES, @FECHASALARIO)  " & _
                  " ELSE  " & _
                  " DBO.FNIMPORTESALARIO(E.CODEMPLEADO, @FECHADESDE, @FECHASALARIO, @HORASLABORALES, " & _
                      " @DIASLABORALES, @CANDECIMALES, @FECHASALARIO) END AS SALARIOREAL,  " & _
                  " Case ISNULL(MAX(T.SUMARESTA), 0)  " & _
                   " WHEN 1 THEN ISNULL(SUM(MD.HORAS * M.COTIZACION1), 0)  " & _
                   " ELSE 0 END AS HORAS1, " & _
                  " Case ISNULL(MAX(T.SUMARESTA), 0)  " & _
                   " WHEN 0 THEN ISNULL(SUM(MD.HORAS * M.COTIZACION1), 0)  " & _
                   " ELSE 0 END AS HORAS2,  " & _
                  " ISNULL(MAX(M.CODMONEDA), 0) AS CODMONEDA,  " & _
                  " ISNULL(MAX(M.COTIZACION1), 0) AS COTIZACION1,  " & _
                  " ISNULL(MAX(M.COTIZACION2), 0) AS COTIZACION2,  " & _
                  " Case ISNULL(MAX(T.SUMARESTA), 0)  " & _
                   " WHEN 1 THEN ISNULL(SUM(MD.IMPORTE * M.COTIZACION1), 0)  " & _
                    " ELSE 0 END AS INGRESOS, " & _
                  " Case ISNULL(MAX(T.SUMARESTA), 0)  " & _
                   " WHEN 0 THEN ISNULL(SUM(MD.IMPORTE * M.COTIZACION1), 0)  " & _
                   " ELSE 0 END AS DESCUENTOS, " & _
                  " ISNULL((SELECT H.HORASLABORALES FROM HORARIO H WHERE E.CODEMPLEADO = H.CODEMPLEADO " & _
                      " AND CAST( @FECHAHASTA AS DATETIME) BETWEEN H.FECHADESDE AND ISNULL(H.FECHAHASTA, CAST( @FECHAHASTA AS DATETIME)) " & _
                      " AND ISNULL(H.FECHAHASTA, CAST(@FECHAHASTA AS DATETIME)) >= CAST( @FECHAHASTA AS DATETIME) AND H.CODEMPRESA = @EMPRESA) ,0) AS HORASTRABAJO,  " & _
                  " ISNULL(MAX(T.SUMARESTA),0) AS SUMARESTA, " & _
                  " 1 AS ORDEN " & _
                   " FROM EMPLEADO E " & _
                   " INNER JOIN DEPARTAMENTOEMPRESA D ON D.CODDEPARTAMENTO = E.CODDEPARTAMENTO " & _
                   " INNER JOIN DIVISIONEMPRESA DI ON DI.CODDIVISION = E.CODDIVISION " & _
                  " INNER JOIN MOVISUELDODETALLE MD ON MD.CODEMPLEADO = E.CODEMPLEADO " & _
                  " INNER JOIN MOVISUELDO M ON M.CODMOVI = MD.CODMOVI " & _
                  " INNER JOIN TIPOMOVIMIENTOSUELDO T ON T.CODTIPOMOV = M.CODTIPOMOV  " & _
                  " INNER JOIN MONEDA MO ON MO.CODMONEDA = M.CODMONEDA " & _
                  " INNER JOIN SUCURSAL SS ON E.CODSUCURSAL = SS.CODSUCURSAL " & _
                  " WHERE E.CODEMPRESA = @EMPRESA  " & _
                         condiciones & _
                  "  AND M.FECHAMOVI BETWEEN @FECHADESDE AND @FECHAHASTA " & _
                  " AND T.ENRECIBO = 1 AND M.CODTIPOMOV <> @SUELDO " & _
                  " AND E.FECHAINGRESO <= @FECHAHASTA AND ((E.FECHASALIDA >= @FECHAHASTA) OR (E.FECHASALIDA IS NULL)) " & _
                  " /* AND E.CODEMPLEADO NOT IN (SELECT DISTINCT P.CODEMPLEADO " & _
                  " FROM PROCESOCIERRE P WHERE MONTH(FECHADESDE) = MONTH(@FECHAHASTA)) " & _
                  " AND M.FECHAMOVI BETWEEN @FECHADESDE AND @FECHAHASTA  " & _
                  " AND T.ENRECIBO = 1 AND M.CODTIPOMOV <> @SUELDO  " & _
                  " AND E.FECHAINGRESO <= @FECHAHASTA " & _
                  " AND (SELECT COUNT(SA.CODSALARIO) FROM SALARIO SA WHERE SA.CODEMPLEADO = E.CODEMPLEADO) > 0 " & _
                  " AND ((@FECHADESDE BETWEEN S.FECHAVIGENCIADESDE AND ISNULL(S.FECHAVIGENCIAHASTA,@FECHAHASTA)) " & _
                  " OR (S.FECHAVIGENCIADESDE BETWEEN @FECHADESDE AND ISNULL(S.FECHAVIGENCIAHASTA,@FECHAHASTA))) " & _
                  " AND ((ISNULL(S.FECHAVIGENCIAHASTA,@FECHADESDE) <= @FECHAHASTA) " & _
                  " OR (@FECHAHASTA BETWEEN S.FECHAVIGENCIADESDE AND ISNULL(S.FECHAVIGENCIAHASTA,@FECHAHASTA))) " & _
                  " AND ((E.FECHASALIDA >= @FECHAHASTA) OR (E.FECHASALIDA IS NULL) OR (MONTH(E.FECHASALIDA) = MONTH(@FECHAHASTA))) */ " & _
                  " GROUP BY E.CODEMPLEADO, M.CODTIPOMOV " & _
                  " ORDER BY E.CODEMPLEADO ASC, ORDEN DESC, SUMARESTA DESC, CODTIPOMOV DESC "
            cmd.Connection = sqlc
            cmd.CommandTimeout = 300000
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@PFECHAINICIO", fechainicio)
            cmd.Parameters.AddWithValue("@PFECHAFIN", fechafin)
            cmd.Parameters.AddWithValue("@PFECHAFINAL", fechafinal)
            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dt)

            cantidadDias = HORAS
            strHorasTrabajo = HORAS
            myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ProcesarCierre")
            cmd.Connection = sqlc
            cmd.Transaction = myTrans

            sqlInsertar = ""
            sqlInsertar = " DELETE PROCESOCIERRE WHERE CODEMPRESA = " & empcodigo & " AND TIPOCIERRE = " & Tipo & " AND FECHADESDE = CAST(@PFECHAINICIO AS DATETIME)  AND FECHAHASTA = CAST(@PFECHAFIN AS DATETIME) " & vbCrLf
            If dt.Rows.Count = 0 Then
                Return "No existen registros de Empleados para realizar la generación"
            End If

            If barra.Parent.Visible = False Then
                barra.Maximum = dt.Rows.Count
                barra.Step = 1
                barra.Value = 0
                barra.Parent.Visible = True
            End If

            For i = 0 To dt.Rows.Count - 1
                ii = dt.Rows.Count - 1

                If i = 0 Then sqlInsertar = sqlInsertar & "DECLARE @CODIGO NUMERIC(18) SET @CODIGO = (SELECT ISNULL(MAX(CODCIERRE), 0) + 1 FROM PROCESOCIERRE) "

                barra.Value = i
                strHorasTrabajo = HORAS
                strHorasTrabajo = strHorasTrabajo.Replace(".", "")
                strHorasTrabajo = strHorasTrabajo.Replace(",", ".")

                'INSERTAR SALARIO
                If dt.Rows(i)("ORDEN") = 0 Then
                    strCotizacion1 = cotizacion1
                    strCotizacion1 = strCotizacion1.Replace(".", "")
                    strCotizacion1 = strCotizacion1.Replace(",", ".")
                    strCotizacion2 = cotizacion2
                    strCotizacion2 = strCotizacion2.Replace(".", "")
                    strCotizacion2 = strCotizacion2.Replace(",", ".")

                    importesalario = 0
                    importeips = 0
                    ss = funcion.Descripcion_Tabla("MOVI7", "SUELDOCONFIG", "CODEMPRESA", empcodigo, empcodigo)

                    If dt.Rows(i)("TIPOSALARIO") = mensual Then
                        importesalario = dt.Rows(i)("SALARIONETO")
                    Else
                        importesalario = dt.Rows(i)("SALARIO")
                    End If


                    importesalario = Math.Round(importesalario)
                    total_sumaingreso = total_sumaingreso + importesalario
                    neto = Math.Round(total_sumaingreso - total_sumadescuento)
                    total_ips = Math.Round(total_ips + importesalario)

                    strHoras = dt.Rows(i)("HORAS")
                    strHoras = strHoras.Replace(".", "")
                    strHoras = strHoras.Replace(",", ".")

                    strsalario = importesalario
                    strsalario = strsalario.Replace(".", "")
                    strsalario = strsalario.Replace(",", ".")

                    strImporte = neto
                    strImporte = strImporte.Replace(".", "")
                    strImporte = strImporte.Replace(",", ".")

                    strImporteIps = total_ips
                    strImporteIps = strImporteIps.Replace(".", "")
                    strImporteIps = strImporteIps.Replace(",", ".")

                    sqlInsertar = sqlInsertar & "INSERT INTO PROCESOCIERRE(CODCIERRE, FECHADESDE, FECHAHASTA, FECHAIPS, CODLIQUIDACION, CODEMPLEADO, CODTIPOMOV, HORAMOV, IMPORTEMOV, CODMONEDA, COTIZACION1, " & _
                                                 " COTIZACION2, SALARIO, NETO, SUMARESTA, CODCATEGORIA, CODSUCURSAL, HORASLABORALES, CODEMPRESA, CODUSUARIO, FECGRA, CODTIPOSALARIO, TIPOCIERRE, CODPAGO)" & _
                                                 " VALUES(@CODIGO, @PFECHAINICIO, @PFECHAFIN, '" & dt.Rows(i)("FECHAIPS") & "', " & " " & dt.Rows(i)("CODLIQUIDACION") & ", " & dt.Rows(i)("CODEMPLEADO") & ", " & _
                                                 sueldos & ", " & strHoras & ",  " & " " & strsalario & ", " & codmoneda & ", " & strCotizacion1 & ", " & strCotizacion2 & ", " & _
                                                 strsalario & ",  " & " " & strImporte & ",  " & dt.Rows(i)("SUMARESTA") & "," & " " & dt.Rows(i)("CODCATEGORIA") & ", " & dt.Rows(i)("CODSUCURSAL") & ", " & strHorasTrabajo & ", " & empcodigo & ", " & " " & codusuario & ", GETDATE(), " & dt.Rows(i)("TIPOSALARIO") & ", " & Tipo & ", " & CodPago & ") " & vbCrLf & vbCrLf
                    sqlInsertar = sqlInsertar & "UPDATE PROCESOCIERRE " & _
                                                " SET NETO = " & strImporteIps & "   " & _
                                                " WHERE CODCIERRE = @CODIGO AND CODEMPLEADO = " & dt.Rows(i)("CODEMPLEADO") & _
                                                " AND CODTIPOMOV = " & IPS & " " & vbCrLf & vbCrLf

                    totalHoras = 0
                    total_sumaingreso = 0
                    totalIps = 0
                    total_sumadescuento = 0
                    neto = 0
                    total_ips = 0
                Else

                    strCotizacion1 = dt.Rows(i)("COTIZACION1")
                    strCotizacion1 = strCotizacion1.Replace(".", "")
                    strCotizacion1 = strCotizacion1.Replace(",", ".")
                    strCotizacion2 = dt.Rows(i)("COTIZACION2")
                    strCotizacion2 = strCotizacion2.Replace(".", "")
                    strCotizacion2 = strCotizacion2.Replace(",", ".")

                    CodTipomov = funcion.Descripcion_Tabla("CODTIPOMOV", "CONCEPTOTIPOMOVIMIENTOS", "CODTIPOMOVCABECERA = " & IPS & " AND CODTIPOMOV", dt.Rows(i)("CODTIPOMOV"), empcodigo)

                    If CodTipomov <> "0" And dt.Rows(i)("CODTIPOMOV") <> IPS Then
                        If dt.Rows(i)("SUMARESTA") = 1 Then
                            total_ips = total_ips + dt.Rows(i)("INGRESOS")
                        Else
                            total_ips = total_ips - (dt.Rows(i)("DESCUENTOS"))
                        End If
                    End If

                    ' An employee's movement rows come before his salary row: each takes its own employee's salary.
                    importesalario = Math.Round(If(dt.Rows(i)("TIPOSALARIO") = mensual, dt.Rows(i)("SALARIONETO"), dt.Rows(i)("SALARIO")))
                    strsalario = importesalario
                    strsalario = strsalario.Replace(".", "")
                    strsalario = strsalario.Replace(",", ".")

                    If dt.Rows(i)("INGRESOS") > 0 Then
                        strHoras = dt.Rows(i)("HORAS1")
                        strHoras = strHoras.Replace(".", "")
                        strHoras = strHoras.Replace(",", ".")

                        strImporte = dt.Rows(i)("INGRESOS")
                        strImporte = strImporte.Replace(".", "")
                        strImporte = strImporte.Replace(",", ".")

                        sqlInsertar = sqlInsertar & "INSERT INTO PROCESOCIERRE(CODCIERRE, FECHADESDE, FECHAHASTA, FECHAIPS, CODLIQUIDACION, CODEMPLEADO, CODTIPOMOV, HORAMOV, IMPORTEMOV, CODMONEDA, COTIZACION1, " & _
                                                      " COTIZACION2, SALARIO, " & _
                                                      " NETO, " & _
                                                      " SUMARESTA, CODCATEGORIA, CODSUCURSAL, HORASLABORALES, CODEMPRESA, CODUSUARIO, FECGRA, CODTIPOSALARIO, TIPOCIERRE, CODPAGO)" & _
                                                      " VALUES(@CODIGO, @PFECHAINICIO, @PFECHAFIN, '" & dt.Rows(i)("FECHAIPS") & "', " & " " & dt.Rows(i)("CODLIQUIDACION") & ", " & dt.Rows(i)("CODEMPLEADO") & ", " & dt.Rows(i)("CODTIPOMOV") & ", " & " " & strHoras & ",  " & strImporte & ",  " & dt.Rows(i)("CODMONEDA") & ", " & " " & strCotizacion1 & ", " & strCotizacion2 & ", " & _
                                                      strsalario & " , " & " 0 , " & dt.Rows(i)("SUMARESTA") & ", " & dt.Rows(i)("CODCATEGORIA") & ", " & dt.Rows(i)("CODSUCURSAL") & ", " & strHorasTrabajo & ", " & " " & empcodigo & ", " & codusuario & ", GETDATE(), " & dt.Rows(i)("TIPOSALARIO") & ", " & Tipo & ", " & CodPago & ") " & vbCrLf & vbCrLf

                        total_sumaingreso = total_sumaingreso + dt.Rows(i)("INGRESOS")
                    Else
                        strHoras = dt.Rows(i)("HORAS2")
                        strHoras = strHoras.Replace(".", "")
                        strHoras = strHoras.Replace(",", ".")

                        strImporte = dt.Rows(i)("DESCUENTOS")
                        strImporte = strImporte.Replace(".", "")
                        strImporte = strImporte.Replace(",", ".")

                        sqlInsertar = sqlInsertar & "INSERT INTO PROCESOCIERRE(CODCIERRE, FECHADESDE, FECHAHASTA, FECHAIPS, CODLIQUIDACION, CODEMPLEADO, CODTIPOMOV, HORAMOV, IMPORTEMOV, CODMONEDA, COTIZACION1, " & _
                                                      " COTIZACION2, SALARIO, " & _
                                                      " NETO, SUMARESTA, CODCATEGORIA, CODSUCURSAL, HORASLABORALES, CODEMPRESA, CODUSUARIO, FECGRA, CODTIPOSALARIO, TIPOCIERRE, CODPAGO)" & _
                                                      " VALUES(@CODIGO, @PFECHAINICIO, @PFECHAFIN, '" & dt.Rows(i)("FECHAIPS") & "', " & " " & dt.Rows(i)("CODLIQUIDACION") & ", " & dt.Rows(i)("CODEMPLEADO") & ", " & dt.Rows(i)("CODTIPOMOV") & ", " & " " & strHoras & ", " & strImporte & ", " & dt.Rows(i)("CODMONEDA") & ", " & " " & strCotizacion1 & ", " & strCotizacion2 & ", " & _
                                                      strsalario & " ,  " & " 0, " & dt.Rows(i)("SUMARESTA") & ", " & dt.Rows(i)("CODCATEGORIA") & ",  " & dt.Rows(i)("CODSUCURSAL") & ", " & strHorasTrabajo & ", " & " " & empcodigo & ", " & codusuario & ", GETDATE(), " & dt.Rows(i)("TIPOSALARIO") & ", " & Tipo & ", " & CodPago & ") " & vbCrLf & vbCrLf
                        total_sumadescuento = total_sumadescuento + dt.Rows(i)("DESCUENTOS")
                    End If

                End If


            Next

            cmd.CommandText = sqlInsertar
            cmd.CommandTimeout = 300000
            cmd.ExecuteNonQuery()

            myTrans.Commit()
            Return "El Proceso de Generación ha terminado"

        Catch ex As Exception
            MsgBox(ex.ToString())
            Try
                If myTrans IsNot Nothing Then myTrans.Rollback("ProcesarCierre")
            Catch ex1 As Exception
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

End Class
