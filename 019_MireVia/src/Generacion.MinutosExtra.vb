' Computes two payroll figures for one employee over a date range, each returned as one string of
' three values joined by '?'. Totalminutos adds up the minutes by which entry marks fall after the
' scheduled morning or afternoon entry, and prices them at an hourly rate. Totalextra measures
' marked time inside authorized overtime windows and prices it with a percentage surcharge. Both
' build a T-SQL batch that derives the hourly rate from the employee's liquidation kind and
' FNCALCULOHORAS, then walk the rows in date and time order. They share the class-level sql and
' cmd fields; Totalminutos reads through the shared reader dr on whatever connection cmd already
' has, while Totalextra opens and closes sqlc itself.
Imports System.Data.SqlClient
Partial Public Class Generacion

    ''' <summary>
    ''' FUNCION PERMITE CALCULAR EL IMPORTE DE EXTRA
    ''' </summary>
    ''' <param name="empleado">EMPLEADO A CALCULAR EXTRAS</param>
    ''' <param name="fechadesde">FECHA DESDE A PROCESAR</param>
    ''' <param name="fechahasta">FECHA HASTA A PROCESAR</param>
    ''' <param name="diaslaborales">DIAS LABORABLES MENSUALES</param>
    ''' <param name="horaslaborales">HORAS LABORABLES DIARIAS</param>
    ''' <param name="candecimales">CANTIDAD DE DECIMALES</param>
    ''' <remarks>DEVUELVE EL VALOR EN EXTRAS AL GRILLA</remarks>
    Public Function Totalminutos(ByVal empleado As Long, ByVal codliquidacion As Long, ByVal fechadesde As String,
                                ByVal fechahasta As String, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal diaslaborales As Long,
                                ByVal horaslaborales As Long, ByVal candecimales As Integer, ByVal codEmpresa As Long) As String

        Dim FECHA As Date
        Dim fechainicio As String
        Dim fechafin As String
        ' The string is converted to a Date with the current culture; only its month and year are
        ' used, to bound the whole calendar month for the mensual rate.
        FECHA = fechahasta

        Dim ultimodiames As Integer
        'OBTENER ULTIMO DIA DEL MES Y COMPARAR CON LA FECHA ACTUAL
        ultimodiames = DateTime.DaysInMonth(FECHA.Year, FECHA.Month)

        '==================================================================
        'ESTA CONDICION VERIFICA SI EL MES NO TIENE CERO ADELANTE PONER UN CERO
        fechainicio = "01" & "/" & FECHA.Month & "/" & FECHA.Year
        ' The day part is always two digits ("01" or 28 to 31), so the length drops below 10 only
        ' for a one-digit month: March 2024 gives "01/3/2024" (9 characters), which is rebuilt as
        ' "01/03/2024".
        If Len(fechainicio) < 10 Then
            fechainicio = "01" & "/0" & FECHA.Month & "/" & FECHA.Year
        End If

        'ESTA CONDICION VERIFICA SI EL MES NO TIENE CERO ADELANTE PONER UN CERO
        fechafin = ultimodiames & "/" & FECHA.Month & "/" & FECHA.Year
        ' Same padding for the month's last day: day 31 of March 2024 gives "31/3/2024", which
        ' becomes "31/03/2024".
        If Len(fechafin) < 10 Then
            fechafin = ultimodiames & "/0" & FECHA.Month & "/" & FECHA.Year
        End If


        sql = ""

        ' Returns one row per mark of the employee inside the range, sorted by date then time,
        ' with times as HH:mm:ss text (style 108), dates as dd/mm/yyyy (style 103) and nulls as
        ' ''. SALARIO is an hourly rate. For the mensual kind it is the function result over the
        ' whole month divided by horaslaborales times diaslaborales, so 4000 / (8 × 25) gives 20.
        ' For jornal it is the summed SALARIO amounts valid in the range divided by
        ' FNCALCULOHORAS. Any other kind gives 0.
        sql = " DECLARE " & _
              " @FECHADESDE AS DATETIME, " & _
              " @FECHAHASTA AS DATETIME, " & _
              " @FECHAULTIMO AS DATETIME, " & _
              " @FECHAINICIO AS DATETIME, " & _
              " @FECHAFIN AS DATETIME, " & _
              " @DIASLABORALES AS NUMERIC(18, 5), " & _
              " @HORASLABORALES AS NUMERIC(18, 5), " & _
              " @CANDECIMALES AS INTEGER, " & _
              " @MENSUAL AS NUMERIC(18), " & _
              " @JORNAL AS NUMERIC(18) " & _
              " SET @FECHADESDE = CAST('" & Replace(fechadesde, "'", "''") & "' AS DATETIME) " & _
              " SET @FECHAHASTA = CAST('" & Replace(fechahasta, "'", "''") & "' AS DATETIME) " & _
              " SET @FECHAULTIMO = CAST('" & Replace(fechahasta, "'", "''") & "' AS DATETIME) " & _
              " SET @FECHAINICIO = CAST('" & fechainicio & "' AS DATETIME) " & _
              " SET @FECHAFIN = CAST('" & fechafin & "' AS DATETIME) " & _
              " SET @DIASLABORALES = " & diaslaborales & " " & _
              " SET @HORASLABORALES = " & horaslaborales & " " & _
              " SET @CANDECIMALES = " & candecimales & " " & _
              " SET @MENSUAL = " & mensual & " " & _
              " SET @JORNAL = " & jornal & " " & _
              " SELECT E.CODEMPLEADO, " & _
              " ISNULL(CONVERT(VARCHAR,M.FECHAMARCACION,103),'') AS FECHAMARCACION, " & _
              " ISNULL(CONVERT(VARCHAR,M.HORAMARCACION,108),'') AS HORAMARCACION, " & _
              " ISNULL(CONVERT(VARCHAR,H.ENTRADAAM,108),'') AS ENTRADAAM, " & _
              " ISNULL(CONVERT(VARCHAR,H.SALIDAAM,108),'') AS SALIDAAM, " & _
              " ISNULL(CONVERT(VARCHAR,H.ENTRADAPM,108),'')AS ENTRADAPM, " & _
              " ISNULL(CONVERT(VARCHAR,H.SALIDAPM,108),'') AS SALIDAPM, " & _
              " CASE ISNULL(E.CODLIQUIDACION, 0) " & _
              " WHEN @MENSUAL THEN " & _
              " CASE WHEN ISNULL(DBO.FNIMPORTESALARIO(E.CODEMPLEADO, @FECHAINICIO, @FECHAFIN, " & _
              " @HORASLABORALES, @DIASLABORALES, @CANDECIMALES, @FECHAFIN),0) = 0 THEN 0 " & _
              " ELSE " & _
              " ISNULL(DBO.FNIMPORTESALARIO(E.CODEMPLEADO, @FECHAINICIO, @FECHAFIN, " & _
              " @HORASLABORALES, @DIASLABORALES, @CANDECIMALES, @FECHAFIN),0) / (@HORASLABORALES * @DIASLABORALES) " & _
              " END " & _
              " WHEN @JORNAL THEN " & _
              " CASE WHEN ISNULL((SELECT SUM(S.IMPORTE) FROM SALARIO S " & _
              " WHERE(S.CODEMPLEADO = e.CODEMPLEADO) " & _
              " AND @FECHADESDE BETWEEN S.FECHAVIGENCIADESDE AND ISNULL(S.FECHAVIGENCIAHASTA,@FECHAULTIMO) " & _
              " AND ISNULL(S.FECHAVIGENCIAHASTA,@FECHAHASTA) <= @FECHAHASTA),0) = 0 THEN 0  " & _
              " ELSE " & _
              " ISNULL((SELECT SUM(S.IMPORTE) FROM SALARIO S " & _
              " WHERE S.CODEMPLEADO = E.CODEMPLEADO " & _
              " AND @FECHADESDE BETWEEN S.FECHAVIGENCIADESDE AND ISNULL(S.FECHAVIGENCIAHASTA,@FECHAULTIMO) " & _
              " AND ISNULL(S.FECHAVIGENCIAHASTA,@FECHAULTIMO) <= @FECHAHASTA),0)  " & _
              " / DBO.FNCALCULOHORAS(E.CODEMPLEADO, @FECHADESDE, @FECHAHASTA, @FECHAULTIMO) " & _
              " END " & _
              " ELSE 0 END AS SALARIO,  " & _
              " DBO.FNCALCULOHORAS(E.CODEMPLEADO, @FECHADESDE, @FECHAHASTA, @FECHAULTIMO) AS HORAS " & _
              " FROM EMPLEADO E INNER JOIN HORARIO H ON E.CODEMPLEADO = H.CODEMPLEADO " & _
              " INNER JOIN MARCACIONES M ON E.CODEMPLEADO = M.CODEMPLEADO " & _
              " WHERE E.CODEMPRESA = " & codEmpresa & " " & _
              " AND E.CODEMPLEADO = " & empleado & " " & _
              " AND E.CODLIQUIDACION = " & codliquidacion & " " & _
              " AND M.FECHAMARCACION BETWEEN @FECHADESDE AND @FECHAHASTA " & _
              " ORDER BY M.FECHAMARCACION, M.HORAMARCACION "

        ' entradaam holds the hour difference, later turned into minutes, and salidaam the minute
        ' difference between a mark and the scheduled entry. Both are reset to 0 after use, so a
        ' row that matches no window adds nothing.
        Dim entradaam As Decimal
        Dim salidaam As Decimal
        Dim siguiente As Integer
        ' bandera is set to 1 and never changed, so the new-day branch below always runs.
        Dim bandera As Integer
        Dim salario As Decimal
        Dim fechamarca As String
        Dim horasempleado As Decimal
        Dim s As Date
        Dim t As Date

        Dim horasextras1 As Decimal = 0
        Dim horasextras2 As Decimal = 0
        ' Running total of late minutes across every day in the range; both the returned minutes
        ' and the amount come from it.
        Dim thora As Decimal = 0

        Try

            '' CAPTURA DE HORAS EXTRAS DIURNAS
            cmd.CommandText = sql
            ' cmd must already carry an open connection, because this method opens none. The
            ' reader stays in the class field dr and is closed in Finally.
            dr = cmd.ExecuteReader
            ' siguiente is the 1-based position of the current mark within its day. Starting at 1
            ' sends the first row into the capture branch.
            siguiente = 1
            bandera = 1
            horasextras1 = 0
            horasextras2 = 0

            Do While dr.Read = True

                ' Only the very first row reaches this branch. Later days reset siguiente to 1 but
                ' raise it to 2 before the next row.
                If siguiente = 1 Then

                    '' CAPTURA EL SALARIO, FECHA Y HORAS
                    salario = dr("SALARIO")
                    fechamarca = dr("FECHAMARCACION")
                    horasempleado = dr("HORAS")

                    '' SI LA MARCACION SE HIZO EN SALIDA AM
                    If (dr("HORAMARCACION") > dr("ENTRADAAM") And dr("HORAMARCACION") < dr("SALIDAAM")) Then

                        ' Times are compared as HH:mm:ss text, which orders like clock time; ''
                        ' sorts before any time. For a mark strictly inside the morning window,
                        ' the difference is taken from ENTRADAAM: 08:25 against 08:00 gives 0
                        ' hours and 25 minutes.
                        s = dr("HORAMARCACION")
                        t = dr("ENTRADAAM")
                        entradaam = s.Hour - t.Hour
                        salidaam = s.Minute - t.Minute

                        '' SI LA MARCACION SE HIZO EN SALIDA PM
                    ElseIf (dr("HORAMARCACION") > dr("ENTRADAPM") And dr("HORAMARCACION") < dr("SALIDAPM")) Then

                        ' A mark in the afternoon window is measured the same way, against
                        ' ENTRADAPM.
                        s = dr("HORAMARCACION")
                        t = dr("ENTRADAPM")
                        entradaam = s.Hour - t.Hour
                        salidaam = s.Minute - t.Minute

                    End If

                    ' Hours become minutes before the minute difference is added, and that
                    ' difference may be negative. For example, 08:50 against 07:55 gives 1 hour,
                    ' so 60, plus -5, which is 55 minutes. The mark is after the entry, so the
                    ' hour difference is never negative.
                    If entradaam >= 1 Then
                        entradaam = entradaam * 60
                    End If

                    If (entradaam <> 0 Or salidaam <> 0) Then
                        thora = thora + entradaam + salidaam
                    End If

                    ' Reset so the next row starts from zero even if it matches no window.
                    entradaam = 0
                    salidaam = 0

                    siguiente = siguiente + 1

                ElseIf dr("FECHAMARCACION") = fechamarca Then

                    ' Within a day only odd positions (3rd, 5th, ...) are tested, and only against
                    ' the afternoon window, so the 2nd and 4th marks never add minutes. A schedule
                    ' whose ENTRADAPM is 00:00:00 skips the test.
                    If siguiente Mod 2 <> 0 Then
                        If dr("HORAMARCACION") > dr("ENTRADAPM") And dr("ENTRADAPM") <> "00:00:00" And dr("HORAMARCACION") < dr("SALIDAPM") Then

                            s = dr("HORAMARCACION")
                            t = dr("ENTRADAPM")
                            entradaam = s.Hour - t.Hour
                            salidaam = s.Minute - t.Minute

                            If entradaam >= 1 Then
                                entradaam = entradaam * 60
                            End If


                            If (entradaam <> 0 Or salidaam <> 0) Then
                                thora = thora + entradaam + salidaam
                            End If

                        End If

                        entradaam = 0
                        salidaam = 0

                    End If

                    ' The counter advances for every same-day row, tested or not, which keeps the
                    ' odd/even pattern aligned.
                    siguiente = siguiente + 1

                Else

                    ' A row with a new date restarts the day: it becomes position 1, is tested
                    ' like the first row, and leaves siguiente at 2.
                    If bandera = 1 Then
                        fechamarca = dr("FECHAMARCACION")
                        siguiente = 1

                        '' SI LA MARCACION SE HIZO EN SALIDA AM
                        If (dr("HORAMARCACION") > dr("ENTRADAAM") And dr("HORAMARCACION") < dr("ENTRADAPM")) Then

                            ' On later days the morning window runs up to ENTRADAPM instead of
                            ' SALIDAAM. A mark between SALIDAAM and ENTRADAPM therefore counts
                            ' from ENTRADAAM here, but not on the first day.
                            s = dr("HORAMARCACION")
                            t = dr("ENTRADAAM")
                            entradaam = s.Hour - t.Hour
                            salidaam = s.Minute - t.Minute

                            '' SI LA MARCACION SE HIZO EN SALIDA PM
                        ElseIf (dr("HORAMARCACION") > dr("ENTRADAPM") And dr("HORAMARCACION") < dr("SALIDAPM")) Then

                            s = dr("HORAMARCACION")
                            t = dr("ENTRADAPM")
                            entradaam = s.Hour - t.Hour
                            salidaam = s.Minute - t.Minute

                        End If

                        If entradaam >= 1 Then
                            entradaam = entradaam * 60
                        End If

                        If (entradaam <> 0 Or salidaam <> 0) Then
                            thora = thora + entradaam + salidaam
                        End If

                        siguiente = siguiente + 1

                        entradaam = 0
                        salidaam = 0

                    End If

                End If

            Loop

            Dim separador As Char
            separador = "?"
            ' importe is a class-level field; zeroing it makes a call with no late minutes return
            ' 0 as the amount.
            importe = 0
            dr.Read()

            If thora > 0 Then
                ' salario is per hour, so dividing by 60 prices each minute. For example, 70
                ' minutes at 120 per hour gives 70 × 2 = 140, rounded to candecimales places.
                importe = Math.Round(thora * (salario / 60), candecimales)
            End If

            ' Minutes, amount and employee hours are joined by '?' in current-culture formatting,
            ' for example "70?140?176". With no rows the result is "0?0?0".
            Return thora & separador & importe & separador & horasempleado

        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            dr.Close()
        End Try

        ' Reached only after an exception has been shown, so the result is "0" instead of three
        ' '?'-separated values.
        Return 0
    End Function

    ''' <summary>
    ''' FUNCION PERMITE CALCULAR EL IMPORTE DE EXTRA
    ''' </summary>
    ''' <param name="empleado">EMPLEADO A CALCULAR EXTRAS</param>
    ''' <param name="fechadesde">FECHA DESDE A PROCESAR</param>
    ''' <param name="fechahasta">FECHA HASTA A PROCESAR</param>
    ''' <param name="diaslaborales">DIAS LABORABLES MENSUALES</param>
    ''' <param name="horaslaborales">HORAS LABORABLES DIARIAS</param>
    ''' <param name="tipo">TIPO 1 DIURNA 2 NOCTURNA</param>
    ''' <param name="porcentaje">PORCENTAJE DE INCREMENTO 50% O 100%</param>
    ''' <param name="candecimales">CANTIDAD DE DECIMALES</param>
    ''' <remarks>DEVUELVE EL VALOR EN EXTRAS AL GRILLA</remarks>
    Public Function Totalextra(ByVal empleado As Long, ByVal codliquidacion As Long, ByVal fechadesde As String,
                               ByVal fechahasta As String, ByVal mensual As Long, ByVal destajo As Long,
                               ByVal jornal As Long, ByVal diaslaborales As Long, ByVal horaslaborales As Long,
                               ByVal tipo As Integer, ByVal porcentaje As Decimal, ByVal candecimales As Integer, ByVal codEmpresa As Long) As String

        ' The whole result is loaded into a table so the loop can index rows and tell which one is
        ' last.
        Dim TABLA As New DataTable

        sql = ""
        ' Two kinds of rows are sorted together. ORDEN 1 rows are the employee's authorized
        ' windows of type tipo, starting in the range on a date found in MARCACIONES for any
        ' employee. ORDEN 2 rows are the employee's marks before ENTRADAAM or after SALIDAPM, with
        ' the mark time in DESDEHORA. The mensual rate here uses the range itself, not the whole
        ' month. FECHADESDE sorts as dd/mm/yyyy text, so by day before month. On equal date and
        ' time, a window row precedes a mark.
        sql = "DECLARE " & _
              " @FECHADESDE AS DATETIME, " & _
              " @FECHAHASTA AS DATETIME, " & _
              "  @FECHAULTIMO AS DATETIME, " & _
              "  @DIASLABORALES AS NUMERIC(18, 5), " & _
              "  @HORASLABORALES AS NUMERIC(18, 5), " & _
              "  @TIPO AS INTEGER," & _
              " @CANDECIMALES AS INTEGER, " & _
              "  @MENSUAL AS NUMERIC(18), " & _
              " @DESTAJO AS NUMERIC(18), " & _
              " @JORNAL AS NUMERIC(18) " & _
              "  SET @FECHADESDE = CAST('" & Replace(fechadesde, "'", "''") & "' AS DATETIME) " & _
              " SET @FECHAHASTA = CAST('" & Replace(fechahasta, "'", "''") & "' AS DATETIME) " & _
              " SET @FECHAULTIMO = CAST('" & Replace(fechahasta, "'", "''") & "' AS DATETIME) " & _
              " SET @DIASLABORALES = " & diaslaborales & " " & _
              " SET @DIASLABORALES = " & diaslaborales & " " & _
              " SET @HORASLABORALES = " & horaslaborales & " " & _
              " SET @CANDECIMALES = " & candecimales & " " & _
              " SET @MENSUAL = " & mensual & " " & _
              " SET @DESTAJO = " & destajo & " " & _
              " SET @JORNAL =" & jornal & " " & _
              " SET @TIPO = " & tipo & " " & _
              " SELECT AD.CODEMPLEADO AS CODEMPLEADO, A.TIPO, " & _
              " CONVERT(VARCHAR, A.FECHADESDE,103) AS FECHADESDE, " & _
              " CONVERT(VARCHAR, A.FECHAHASTA,103) AS FECHAHASTA, " & _
              " CONVERT(VARCHAR, AD.DESDEHORA,108) AS DESDEHORA, " & _
              " CONVERT(VARCHAR, AD.HASTAHORA,108) AS HASTAHORA, " & _
              " Case ISNULL(e.CODLIQUIDACION, 0) " & _
              " WHEN @MENSUAL THEN " & _
              " CASE WHEN ISNULL(DBO.FNIMPORTESALARIO(E.CODEMPLEADO, @FECHADESDE, @FECHAHASTA, " & _
              " @HORASLABORALES, @DIASLABORALES, @CANDECIMALES, @FECHAULTIMO),0) = 0 THEN 0 " & _
              " ELSE " & _
              " ISNULL(DBO.FNIMPORTESALARIO(E.CODEMPLEADO, @FECHADESDE, @FECHAHASTA, " & _
              " @HORASLABORALES, @DIASLABORALES, @CANDECIMALES, @FECHAULTIMO),0) / (@HORASLABORALES * @DIASLABORALES) " & _
              " END " & _
              " WHEN @JORNAL THEN  " & _
              " CASE WHEN ISNULL((SELECT SUM(S.IMPORTE) FROM SALARIO S " & _
              " WHERE S.CODEMPLEADO = e.CODEMPLEADO " & _
              " AND @FECHADESDE BETWEEN S.FECHAVIGENCIADESDE AND ISNULL(S.FECHAVIGENCIAHASTA,@FECHAULTIMO)  " & _
              " AND ISNULL(S.FECHAVIGENCIAHASTA,@FECHAHASTA) <= @FECHAHASTA),0) = 0 THEN 0  " & _
              " ELSE  " & _
              " ISNULL((SELECT SUM(S.IMPORTE) FROM SALARIO S " & _
              " WHERE S.CODEMPLEADO = E.CODEMPLEADO " & _
              " AND @FECHADESDE BETWEEN S.FECHAVIGENCIADESDE AND ISNULL(S.FECHAVIGENCIAHASTA,@FECHAULTIMO) " & _
              " AND ISNULL(S.FECHAVIGENCIAHASTA,@FECHAULTIMO) <= @FECHAHASTA),0)  " & _
              " / DBO.FNCALCULOHORAS(E.CODEMPLEADO, @FECHADESDE, @FECHAHASTA, @FECHAULTIMO) " & _
              " END " & _
              " ELSE 0 END AS SALARIO,  " & _
              " DBO.FNCALCULOHORAS(E.CODEMPLEADO, @FECHADESDE, @FECHAHASTA, @FECHAULTIMO) AS HORAS, " & _
              " 1  AS ORDEN  " & _
              " FROM AUTORIZACIONHSEXTRASDETALLE AD " & _
              " INNER JOIN AUTORIZACIONHSEXTRAS A ON AD.CODAUTORIZACION = A.CODAUTORIZACION " & _
              " INNER JOIN EMPLEADO E ON AD.CODEMPLEADO = E.CODEMPLEADO " & _
              " WHERE AD.CODEMPLEADO  = " & empleado & " " & _
              " AND A.FECHADESDE IN (SELECT M.FECHAMARCACION FROM MARCACIONES M) " & _
              " AND A.FECHADESDE BETWEEN  @FECHADESDE AND @FECHAHASTA " & _
              " AND A.TIPO = @TIPO " & _
              " UNION ALL " & _
              " SELECT M.CODEMPLEADO AS CODEMPLEADO, 5 AS TIPO, " & _
              " CONVERT(VARCHAR, M.FECHAMARCACION,103) AS FECHADESDE, " & _
              " '' AS FECHAHASTA, " & _
              " CONVERT(VARCHAR, M.HORAMARCACION,108) AS DESDEHORA, " & _
              " '' AS HASTAHORA, " & _
              " Case ISNULL(E.CODLIQUIDACION, 0) " & _
              " WHEN @MENSUAL THEN " & _
              " CASE WHEN ISNULL(DBO.FNIMPORTESALARIO(E.CODEMPLEADO, @FECHADESDE, @FECHAHASTA, " & _
              " @HORASLABORALES, @DIASLABORALES, @CANDECIMALES, @FECHAULTIMO),0) = 0 THEN 0 " & _
              " ELSE " & _
              " ISNULL(DBO.FNIMPORTESALARIO(E.CODEMPLEADO, @FECHADESDE, @FECHAHASTA, " & _
              " @HORASLABORALES, @DIASLABORALES, @CANDECIMALES, @FECHAULTIMO),0) / (@HORASLABORALES * @DIASLABORALES) " & _
              " END " & _
              " WHEN @JORNAL THEN " & _
              " CASE WHEN ISNULL((SELECT SUM(S.IMPORTE) FROM SALARIO S " & _
              " WHERE S.CODEMPLEADO = E.CODEMPLEADO " & _
              " AND @FECHADESDE BETWEEN S.FECHAVIGENCIADESDE AND ISNULL(S.FECHAVIGENCIAHASTA,@FECHAULTIMO)  " & _
              " AND ISNULL(S.FECHAVIGENCIAHASTA,@FECHAHASTA) <= @FECHAHASTA),0) = 0 THEN 0  " & _
              " ELSE  " & _
              " ISNULL((SELECT SUM(S.IMPORTE) FROM SALARIO S " & _
              " WHERE S.CODEMPLEADO = E.CODEMPLEADO " & _
              " AND @FECHADESDE BETWEEN S.FECHAVIGENCIADESDE AND ISNULL(S.FECHAVIGENCIAHASTA,@FECHAULTIMO) " & _
              " AND ISNULL(S.FECHAVIGENCIAHASTA,@FECHAULTIMO) <= @FECHAHASTA),0)  " & _
              " / DBO.FNCALCULOHORAS(E.CODEMPLEADO, @FECHADESDE, @FECHAHASTA, @FECHAULTIMO) " & _
              " END " & _
              " ELSE 0 END AS SALARIO, " & _
              " DBO.FNCALCULOHORAS(E.CODEMPLEADO, @FECHADESDE, @FECHAHASTA, @FECHAULTIMO) AS HORAS, " & _
              " 2 AS ORDEN " & _
              " FROM MARCACIONES M " & _
              " INNER JOIN EMPLEADO E ON M.CODEMPLEADO = E.CODEMPLEADO " & _
              " INNER JOIN HORARIO H ON E.CODEMPLEADO = H.CODEMPLEADO " & _
              " WHERE EXISTS (SELECT A.FECHADESDE, A.FECHAHASTA FROM AUTORIZACIONHSEXTRAS A) " & _
              " AND M.CODEMPLEADO = " & empleado & " " & _
              " AND (CONVERT(VARCHAR,M.HORAMARCACION,108) > " & _
              " CONVERT(VARCHAR,H.SALIDAPM,108) " & _
              " OR CONVERT(VARCHAR,M.HORAMARCACION,108) < " & _
              " CONVERT(VARCHAR,H.ENTRADAAM,108)) " & _
              "  AND (H.FECHADESDE BETWEEN  @FECHADESDE AND @FECHAHASTA OR ISNULL(H.FECHAHASTA,@FECHAHASTA) <= @FECHAHASTA) " & _
              " AND M.FECHAMARCACION BETWEEN  @FECHADESDE AND @FECHAHASTA " & _
              " ORDER BY CODEMPLEADO, FECHADESDE, DESDEHORA, ORDEN "

        ' horasextras totals the credited hours; nhorasext totals hours times the hourly rate,
        ' before the surcharge.
        Dim horasextras As Double = 0
        Dim nhorasext As Decimal = 0
        Dim thora As TimeSpan
        Dim salario As Decimal
        Dim fechadesdex As String
        Dim fechahastax As String
        Dim tiempodesde As DateTime
        Dim tiempohasta As DateTime
        ' horasventana holds how many hours of the current window were already credited, so later
        ' marks in that window add only the increment.
        Dim horasindividuales As Double
        Dim horasventana As Double = 0
        Dim horasempleado As Decimal = 0
        ' Both start at midnight of 01/01/0001, which the loop treats as unset. tiempodesdex is
        ' the mark that opened a window at its exact start; tiempohastax is the latest end point
        ' reached.
        Dim tiempodesdex As DateTime = "00:00:00"
        Dim tiempohastax As DateTime = "00:00:00"

        Try
            ' The connection is opened here and closed again in Finally.
            ser.Abrir(sqlc)
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(TABLA)

            '' CAPTURA DE HORAS EXTRAS DE ACUERDO A LA AUTORIZACION
            Dim i As Integer
            Dim j As Integer
            Dim l As Integer

            ' i is 1 while a window opened by a mark at its exact start has not been closed. A new
            ' window row does not reset it.
            i = 0
            For j = 0 To TABLA.Rows.Count - 1

                ' Index of the last row, used below to close a window still open when the rows run
                ' out.
                l = TABLA.Rows.Count - 1

                ' A window row loads the rate, the hours and the window bounds, and restarts
                ' horasventana so the new window is credited from zero.
                If TABLA.Rows(j)("ORDEN") = 1 Then
                    horasempleado = TABLA.Rows(j)("HORAS")
                    salario = TABLA.Rows(j)("SALARIO")
                    fechadesdex = TABLA.Rows(j)("FECHADESDE")
                    fechahastax = TABLA.Rows(j)("FECHAHASTA")
                    tiempodesde = TABLA.Rows(j)("DESDEHORA")
                    tiempohasta = TABLA.Rows(j)("HASTAHORA")
                    thora = tiempohasta.Subtract(tiempodesde)
                    horasventana = 0
                Else

                    ' Dates are compared as dd/mm/yyyy text, so the <= test against fechahastax is
                    ' textual, not chronological.
                    If TABLA.Rows(j)("FECHADESDE") = fechadesdex Or TABLA.Rows(j)("FECHADESDE") <= fechahastax Then

                        ' Marks are skipped until a window row has been seen, since tiempodesde
                        ' starts unset; a window that starts at midnight is skipped too.
                        If tiempodesde <> "00:00:00" Then

                            ' A mark exactly at the window start opens it. The other branches
                            ' close it, clamping a mark past the window end to tiempohasta. A mark
                            ' before the start changes nothing.
                            If TABLA.Rows(j)("DESDEHORA") = tiempodesde Then
                                tiempodesdex = TABLA.Rows(j)("DESDEHORA")
                                i = 1

                            ElseIf TABLA.Rows(j)("DESDEHORA") = tiempohasta Then
                                tiempohastax = TABLA.Rows(j)("DESDEHORA")
                                i = 0
                            ElseIf TABLA.Rows(j)("DESDEHORA") > tiempodesde And TABLA.Rows(j)("DESDEHORA") <= tiempohasta Then
                                tiempohastax = TABLA.Rows(j)("DESDEHORA")
                                i = 0
                            ElseIf TABLA.Rows(j)("DESDEHORA") > tiempodesde And TABLA.Rows(j)("DESDEHORA") > tiempohasta Then
                                tiempohastax = tiempohasta
                                i = 0

                            End If

                            If i = 0 Then
                                ' Credit is measured from the window start, not from the mark,
                                ' minus what this window already credited. For a window of 18:00
                                ' to 21:00, a mark at 19:30 adds 1.5 hours. A later mark at 21:40
                                ' is clamped to 21:00 and adds 3 − 1.5 = 1.5 more, so 3 hours in
                                ' all, each hour priced at salario.
                                thora = tiempohastax.Subtract(tiempodesde)
                                horasindividuales = thora.TotalHours - horasventana
                                horasventana = thora.TotalHours
                                horasextras = horasextras + horasindividuales
                                nhorasext = nhorasext + (horasindividuales * salario)
                            End If

                        End If

                    Else

                        ' A mark on a date beyond the window closes a window left open. It is
                        ' credited from the opening mark to the last end reached, or to the window
                        ' end if none was reached.
                        If i = 1 Then

                            If tiempohastax <> "00:00:00" Then
                                thora = tiempohastax.Subtract(tiempodesdex)
                                horasextras = horasextras + thora.TotalHours
                                horasindividuales = thora.TotalHours
                            Else
                                thora = tiempohasta.Subtract(tiempodesdex)
                                horasextras = horasextras + thora.TotalHours
                                horasindividuales = thora.TotalHours
                            End If

                            nhorasext = nhorasext + (horasindividuales * salario)
                            i = 0

                        End If

                    End If

                End If

                ' On the last row a still-open window is closed the same way, so its time is not
                ' lost when the loop ends.
                If j = l Then
                    If i = 1 Then

                        If tiempohastax <> "00:00:00" Then
                            thora = tiempohastax.Subtract(tiempodesdex)
                            horasextras = horasextras + thora.TotalHours
                            horasindividuales = thora.TotalHours
                        Else
                            thora = tiempohasta.Subtract(tiempodesdex)
                            horasextras = horasextras + thora.TotalHours
                            horasindividuales = thora.TotalHours
                        End If


                        nhorasext = nhorasext + (horasindividuales * salario)
                    End If

                End If

            Next

            Dim separador As Char
            separador = "?"
            ' The surcharge applies to the total amount: 3 hours at 100 gives 300, and porcentaje
            ' 50 raises it to 450, which is then rounded to candecimales places.
            nhorasext = nhorasext + (nhorasext * (porcentaje / 100))
            nhorasext = Math.Round(nhorasext, candecimales)

            ' Hours, amount and employee hours are joined by '?'. The hours are not rounded, so
            ' they may carry many decimals.
            Return horasextras & separador & nhorasext & separador & horasempleado

        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try

        ' Reached only after an exception has been shown, so the result is "0" instead of three
        ' '?'-separated values.
        Return 0

    End Function

End Class
