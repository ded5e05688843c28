' Works out, for one employee of one company, the time worked from clock marks, and returns a
' delimited string of overtime totals plus a salary figure. One query returns one row per distinct
' mark date and time in chronological order; each row carries the employee's daily hours and a
' salary amount. The loop then counts marks within each date and pairs them: first with second,
' third with fourth, fifth with sixth. Each pair becomes worked minutes, clamped to the schedule
' read for that date. When the date changes, and again on the last row, the finished day is booked
' as Sunday time or as excess over the daily hours, and at the end the period totals are split
' into hours and minutes. Day-level and period-level totals live in shared local accumulators, so
' row order matters.
Imports System.Data.SqlClient
Imports System.Drawing.Color

Partial Public Class Generacion
    ''' <summary>
    ''' Returns four fields joined by "?": excess over the daily hours, Sunday minutes, and minutes
    ''' before 06:00 or after 20:00, each as "hours,minutes", followed by the salary of the last row
    ''' read. With no marks the loop never runs and the result is "0,0?0,0?0,0?0"; after an
    ''' exception it is "0".
    ''' </summary>
    Function PROCESOMARCACIONES(ByVal empleado As Long, ByVal codliquidacion As Long, ByVal fechadesde As String, ByVal fechahasta As String, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal diaslaborales As Long, ByVal horaslaborales As Long, ByVal condiciones As String, ByVal porcentaje As Decimal, ByVal candecimales As Integer, ByVal diashabiles As Decimal, ByVal codEmpresa As Long) As String

        Dim Tabla As New DataTable
        ' sql is declared outside this method and reused by other queries, so it is overwritten
        ' here.
        sql = ""

        ' Employee, company and the hour and day counts are concatenated into the text; only the
        ' two dates are parameters, and they appear only in the salary expression. Grouping by
        ' NUMEMPLEADO, mark date and mark time gives one row per distinct timestamp, so repeated
        ' marks at the same instant collapse into one. FECHAMARCACION returns as dd/mm/yyyy text
        ' (style 103) and HORAMARCACION as hh:mi:ss (style 108). For salary type 1 the amount is
        ' FNIMPORTESALARIO divided by horaslaborales * diaslaborales, or 0 when the function gives
        ' 0 or NULL; other types sum SALARIO.IMPORTE rows in force at @fechadesde whose end, or
        ' open end, is not after @fechahasta.
        sql = " SELECT MAX(E.CODEMPLEADO) AS CODEMPLEADO, RTRIM(MAX(E.APELLIDO)) + ' ' + RTRIM(MAX(E.NOMBRE)) AS EMPLEADO, " _
          & " ISNULL(RTRIM(MAX(E.NUMEMPLEADO)), '') AS NUMEMPLEADO, ISNULL(RTRIM(MAX(E.LEGAJO)),'') AS LEGAJO, " _
          & " ISNULL(MAX(H.HORASLABORALES),0) AS HORASDIARIAS, " _
          & " CONVERT(VARCHAR(10),MAX(M.FECHAMARCACION),103) AS FECHAMARCACION,  " _
          & " CONVERT(VARCHAR(10),MAX(M.HORAMARCACION),108) AS HORAMARCACION,  " _
          & " Case ISNULL(MAX(E.CODTIPOSALARIO), 0) " _
          & " WHEN 1 THEN " _
          & " CASE WHEN ISNULL(DBO.FNIMPORTESALARIO(" & empleado & ", @fechadesde, @fechahasta, " _
          & " " & horaslaborales & ", " & diaslaborales & ", 0,@fechahasta),0) = 0 THEN 0 " _
          & " ELSE " _
          & " ISNULL(DBO.FNIMPORTESALARIO(" & empleado & ", @fechadesde, @fechahasta, " _
          & " " & horaslaborales & ", " & diaslaborales & ", 0, @fechahasta),0) / (" & horaslaborales & " * " & diaslaborales & ") " _
          & " END " _
          & " WHEN 2 THEN  " _
          & " CASE WHEN ISNULL((SELECT SUM(S.IMPORTE) FROM SALARIO S " _
          & " WHERE S.CODEMPLEADO = " & empleado & " " _
          & " AND @fechadesde BETWEEN S.FECHAVIGENCIADESDE AND ISNULL(S.FECHAVIGENCIAHASTA,@fechahasta) " _
          & "  AND ISNULL(S.FECHAVIGENCIAHASTA,@fechahasta) <= @fechahasta),0) = 0 THEN 0  " _
          & " ELSE " _
          & " ISNULL((SELECT SUM(S.IMPORTE) FROM SALARIO S " _
          & " WHERE S.CODEMPLEADO = " & empleado & " " _
          & " AND @fechadesde BETWEEN S.FECHAVIGENCIADESDE AND ISNULL(S.FECHAVIGENCIAHASTA,@fechahasta) " _
          & " AND ISNULL(S.FECHAVIGENCIAHASTA,@fechahasta) <= @fechahasta),0) " _
          & " END " _
          & " ELSE" _
          & " ISNULL((SELECT SUM(S.IMPORTE) FROM SALARIO S " _
          & " WHERE S.CODEMPLEADO = " & empleado & " " _
          & " AND @fechadesde BETWEEN S.FECHAVIGENCIADESDE AND ISNULL(S.FECHAVIGENCIAHASTA,@fechahasta) " _
          & " AND ISNULL(S.FECHAVIGENCIAHASTA,@fechahasta) <= @fechahasta),0) " _
          & " END AS SALARIO  " _
          & " FROM MARCACIONES M " _
          & " INNER JOIN EMPLEADO E ON " _
          & " M.CODEMPLEADO = E.CODEMPLEADO " _
          & " INNER JOIN HORARIO H ON E.CODEMPLEADO = H.CODEMPLEADO " _
          & " WHERE M.CODEMPRESA = " & codEmpresa & " AND E.CODEMPLEADO = " & empleado & " " _
          & " GROUP BY NUMEMPLEADO, CAST(FECHAMARCACION AS DATETIME), CAST(HORAMARCACION AS DATETIME) " _
          & " ORDER BY CAST(FECHAMARCACION AS DATETIME), CAST(HORAMARCACION AS DATETIME) "

        ' ser, sqlc, cmd and da are declared outside this method; the connection opened here is
        ' closed in Finally whether the calculation succeeds or throws.
        Try
            ser.Abrir(sqlc)
            cmd.Connection = sqlc
            cmd.CommandText = sql
            ' cmd is shared, so parameters left by an earlier query are removed before these two
            ' are added.
            cmd.Parameters.Clear()
            ' A Nothing date becomes an empty string; SQL Server converts the text implicitly to
            ' datetime for the BETWEEN and <= comparisons, so the accepted format follows the
            ' session's date settings.
            cmd.Parameters.AddWithValue("@fechadesde", If(fechadesde, ""))
            cmd.Parameters.AddWithValue("@fechahasta", If(fechahasta, ""))
            da = New SqlDataAdapter(cmd)
            da.Fill(Tabla)
            ' Cleared again so the next user of cmd starts with no parameters.
            cmd.Parameters.Clear()

            ' State carried across iterations: cont is the position of the mark within the current
            ' date, fecha is that date, primeramarcacion and segundamarcacion are the ends of the
            ' pair being measured, and salidalmuerzo and sextamarcacion are the ends of the
            ' stretch counted before 06:00 or after 20:00.
            Dim indice As Integer = 0
            Dim primeramarcacion, segundamarcacion, limitesalida, salidalmuerzo, sextamarcacion As DateTime
            Dim horastotales, minutostotales As Decimal
            ' totalhorasy holds the current day's worked minutes and is reset at each date change;
            ' totalminutosy receives the same amounts but keeps growing over the whole result set.
            Dim totalhorasy, totalminutosy As Decimal
            Dim horasdescontar As Decimal
            Dim horastotales1, minutostotales1 As Decimal
            Dim fecha As String
            Dim codempl, nombre As String
            Dim entradaam, salidaam, entradapm, salidapm As String
            ' Same split for the early/late stretch: totalhorasexplusy is per day,
            ' totalminutosexplusy is for the period.
            Dim totalhorasexplusy, totalminutosexplusy As Decimal
            Dim totalhorasmultiplos, totalminutosresto, totalhorasresultadoy, totalminutosrresultadoy As Decimal
            Dim diacompleto As Decimal
            Dim horaslaboralestotal As Decimal
            ' totalhorasexplusyacumulando sums, over days that are not Sunday, the minutes worked
            ' beyond diacompleto.
            Dim totalhorasexplusymultiplo, totalhorasexplusyresto, totalhorasexplusyacumulando, totalminutosexplusymultiplo As Decimal
            ' totalhorasextras sums the minutes worked on Sundays.
            Dim totalhorasextrasymultiplo, totalhorasextrasyresto, totalhorasextras As Decimal
            ' These receive the final hours/minutes split of totalminutosexplusy, the early/late
            ' period total.
            Dim totalhorasextrasfindesemana, totalminutosextrasfindesemana As Decimal
            Dim salario As Decimal

            Dim horasexcedentes, minutosexcedentes As Decimal
            Dim minutosdescontar As Decimal
            ' The text converts to 20:00 and 06:00 on DateTime's default date; marks compared with
            ' these are converted the same way, so only the time of day matters.
            Dim limitedia2130 As DateTime = "20:00:00"
            Dim limitedia0630 As DateTime = "06:00:00"
            Dim horarioultimamarcacion As Integer
            Dim cont As Integer = 0
            ' Rows arrive in date-then-time order, so each date's marks are contiguous; the end of
            ' a day is detected only by a change in FECHAMARCACION.
            For indice = 0 To Tabla.Rows.Count - 1
                ' Index of the last row; reaching it closes the final day and splits the period
                ' totals.
                horarioultimamarcacion = Tabla.Rows.Count - 1
                codempl = Tabla.Rows(indice)("CODEMPLEADO")
                nombre = Tabla.Rows(indice)("EMPLEADO")
                ' Overwritten on every row, so the returned salary comes from the last row; the
                ' query's salary expression depends only on the employee and the date parameters.
                salario = Tabla.Rows(indice)("SALARIO")

                ' Seeding fecha from the first row sends the first mark into the same-date branch
                ' with cont becoming 1.
                If indice = 0 Then fecha = Tabla.Rows(indice)("FECHAMARCACION")
                horaslaboralestotal = Tabla.Rows(indice)("HORASDIARIAS")
                ' HORASDIARIAS is read as hours.minutes: 8.30 gives 8 hours and 30 minutes, so
                ' diacompleto is 8 * 60 + 30 = 510 minutes; 8.5 would likewise give 8 * 60 + 50 =
                ' 530.
                horasexcedentes = Math.Truncate(horaslaboralestotal)
                minutosexcedentes = (horaslaboralestotal - horasexcedentes) * 100
                diacompleto = (horasexcedentes * 60) + minutosexcedentes

                ' Text comparison of dd/mm/yyyy dates; equal means this mark belongs to the day
                ' being built.
                If fecha = Tabla.Rows(indice)("FECHAMARCACION") Then
                    ' The four schedule times are fetched again for every mark of the day. The
                    ' condition selects HORARIO rows for this employee and company whose
                    ' FECHADESDE..FECHAHASTA range, open when FECHAHASTA is NULL, contains fecha;
                    ' the trailing dashes start a T-SQL line comment.
                    entradaam = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,ENTRADAAM,108),''", "HORARIO", " CAST('" & fecha & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & fecha & "' AS DATETIME))  AND CODEMPLEADO = " & codempl & " AND CODEMPRESA = " & codEmpresa & " --------", "USUARIO", 1))
                    salidaam = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,SALIDAAM,108),''", "HORARIO", " CAST('" & fecha & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & fecha & "' AS DATETIME))  AND CODEMPLEADO = " & codempl & " AND CODEMPRESA = " & codEmpresa & " --------", "USUARIO", 1))
                    entradapm = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,ENTRADAPM,108),''", "HORARIO", " CAST('" & fecha & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & fecha & "' AS DATETIME))  AND CODEMPLEADO = " & codempl & " AND CODEMPRESA = " & codEmpresa & " --------", "USUARIO", 1))
                    salidapm = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,SALIDAPM,108),''", "HORARIO", " CAST('" & fecha & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & fecha & "' AS DATETIME))  AND CODEMPLEADO = " & codempl & " AND CODEMPRESA = " & codEmpresa & " --------", "USUARIO", 1))
                    ' Each position of a mark within its date has its own rule below; positions
                    ' past 6 reach the empty Case 7 and Case 8 or match nothing, so they add no
                    ' time.
                    cont = cont + 1


                    Select Case cont
                        Case 1
                            ' Arriving at or before entradaam counts from entradaam; a later mark
                            ' before salidaam, or any later mark when salidaam is 00:00:00, counts
                            ' from the mark itself; otherwise primeramarcacion keeps its previous
                            ' value. These compare hh:mm:ss strings as text, which orders
                            ' correctly only while both sides are zero-padded 24-hour times.
                            If Tabla.Rows(indice)("HORAMARCACION") <= entradaam Then
                                primeramarcacion = entradaam
                            ElseIf Tabla.Rows(indice)("HORAMARCACION") > entradaam And (Tabla.Rows(indice)("HORAMARCACION") < salidaam Or salidaam = "00:00:00") Then
                                primeramarcacion = Tabla.Rows(indice)("HORAMARCACION")
                            End If

                            ' A mark before 05:30 opens the early stretch at the mark, or at
                            ' entradaam when the mark is earlier than entradaam; Case 2 then
                            ' counts from there up to 06:00.
                            If Tabla.Rows(indice)("HORAMARCACION") < limitedia0630.AddMinutes(-30) Then
                                If Tabla.Rows(indice)("HORAMARCACION") >= entradaam Then
                                    salidalmuerzo = Tabla.Rows(indice)("HORAMARCACION")
                                Else
                                    salidalmuerzo = entradaam
                                End If
                            End If
                        ' The second mark ends the first pair and is used as is, without clamping
                        ' to salidaam.
                        Case 2
                            segundamarcacion = Tabla.Rows(indice)("HORAMARCACION")
                            ' Minutes come from separate hour and minute differences: 08:50 to
                            ' 12:10 gives 4 hours and -40 minutes, and 4 * 60 - 40 = 200. The hour
                            ' part is multiplied by 60 only when it is at least 1, so a gap inside
                            ' one hour counts only its minutes.
                            horastotales = segundamarcacion.Hour - primeramarcacion.Hour
                            minutostotales = segundamarcacion.Minute - primeramarcacion.Minute
                            If horastotales < 1 Then
                            Else
                                horastotales = horastotales * 60
                            End If

                            If horastotales <> 0 Or minutostotales <> 0 Then
                                ' The same minutes go to both the daily and the period total.
                                totalhorasy = totalhorasy + horastotales + minutostotales
                                totalminutosy = totalminutosy + horastotales + minutostotales
                            End If


                            horastotales = 0
                            minutostotales = 0

                            ' salidalmuerzo equals the default 00:00:00 unless an early mark or an
                            ' earlier pair has set it.
                            If salidalmuerzo <> "00:00:00" Then
                                ' With an exit between 06:00 and 20:00 the early stretch runs from
                                ' salidalmuerzo to 06:00: a start at 05:00 adds 60 minutes. If
                                ' salidalmuerzo is already after 06:00, both ends match and
                                ' nothing is added.
                                If Tabla.Rows(indice)("HORAMARCACION") > limitedia0630 And Tabla.Rows(indice)("HORAMARCACION") < limitedia2130 Then
                                    If salidalmuerzo > limitedia0630 Then
                                        sextamarcacion = salidalmuerzo
                                    Else
                                        sextamarcacion = limitedia0630
                                    End If
                                    horastotales1 = sextamarcacion.Hour - salidalmuerzo.Hour
                                    minutostotales1 = sextamarcacion.Minute - salidalmuerzo.Minute
                                ElseIf Tabla.Rows(indice)("HORAMARCACION") > limitedia2130 Then
                                    If primeramarcacion > limitedia2130 Then
                                        salidalmuerzo = primeramarcacion
                                    Else
                                        salidalmuerzo = limitedia2130
                                    End If
                                    sextamarcacion = Tabla.Rows(indice)("HORAMARCACION")
                                    horastotales1 = sextamarcacion.Hour - salidalmuerzo.Hour
                                    minutostotales1 = sextamarcacion.Minute - salidalmuerzo.Minute
                                Else
                                    sextamarcacion = Tabla.Rows(indice)("HORAMARCACION")
                                    horastotales1 = sextamarcacion.Hour - salidalmuerzo.Hour
                                    minutostotales1 = sextamarcacion.Minute - salidalmuerzo.Minute
                                End If
                                If horastotales1 < 1 Then
                                Else
                                    horastotales1 = horastotales1 * 60
                                End If
                                If horastotales1 <> 0 Or minutostotales1 <> 0 Then
                                    totalhorasexplusy = totalhorasexplusy + horastotales1 + minutostotales1
                                    totalminutosexplusy = totalminutosexplusy + horastotales1 + minutostotales1
                                End If
                                horastotales1 = 0
                                minutostotales1 = 0
                                ' Moving both ends to 06:00 means a later pair that reaches the
                                ' 06:00 branch without a new early mark yields zero minutes.
                                salidalmuerzo = limitedia0630
                                sextamarcacion = limitedia0630
                            Else
                                ' Without an early mark, only an exit after 20:00 adds time,
                                ' counted from 20:00: 22:15 adds 2 * 60 + 15 = 135 minutes.
                                If segundamarcacion > limitedia2130 Then
                                    salidalmuerzo = limitedia2130
                                    sextamarcacion = segundamarcacion
                                    horastotales1 = sextamarcacion.Hour - salidalmuerzo.Hour
                                    minutostotales1 = sextamarcacion.Minute - salidalmuerzo.Minute
                                    If horastotales1 < 1 Then
                                    Else
                                        horastotales1 = horastotales1 * 60
                                    End If
                                    If horastotales1 <> 0 Or minutostotales1 <> 0 Then
                                        totalhorasexplusy = totalhorasexplusy + horastotales1 + minutostotales1
                                        totalminutosexplusy = totalminutosexplusy + horastotales1 + minutostotales1
                                    End If
                                    horastotales1 = 0
                                    minutostotales1 = 0
                                    salidalmuerzo = limitedia0630
                                    sextamarcacion = limitedia0630
                                End If
                            End If

                        ' The third mark is the return from the break and the start of the second
                        ' pair.
                        Case 3
                            primeramarcacion = Tabla.Rows(indice)("HORAMARCACION")

                            minutostotales = primeramarcacion.Minute - segundamarcacion.Minute
                            horastotales = primeramarcacion.Hour - segundamarcacion.Hour


                            ' The gap between the second and third marks is compared in minutes
                            ' with the scheduled break from salidaam to entradapm, and the excess
                            ' is taken off the day and the period. With a 12:00 to 13:00 break,
                            ' marks at 12:00 and 14:20 take off 80 minutes.
                            horasdescontar = CDate(entradapm).Hour - CDate(salidaam).Hour
                            ' CDate throws when a schedule time is not a valid time, which ends
                            ' the whole calculation in the Catch.
                            minutosdescontar = CDate(entradapm).Minute - CDate(salidaam).Minute


                            If (horastotales * 60 + minutostotales) > (horasdescontar * 60 + minutosdescontar) Then
                                totalhorasy = totalhorasy - ((horastotales * 60 + minutostotales) - (horasdescontar * 60 + minutosdescontar))
                                totalminutosy = totalminutosy - ((horastotales * 60 + minutostotales) - (horasdescontar * 60 + minutosdescontar))
                            End If

                            minutostotales = 0
                            minutosdescontar = 0
                            horastotales = 0
                            horasdescontar = 0

                            ' Same early-stretch rule as for the first mark.
                            If Tabla.Rows(indice)("HORAMARCACION") < limitedia0630.AddMinutes(-30) Then

                                If Tabla.Rows(indice)("HORAMARCACION") >= entradaam Then
                                    salidalmuerzo = Tabla.Rows(indice)("HORAMARCACION")
                                Else
                                    salidalmuerzo = entradaam
                                End If

                            End If
                        ' The fourth mark closes the second pair. An exit before salidapm is used
                        ' as is. A later exit counts as salidapm unless it is more than 30 minutes
                        ' late: with salidapm 17:00, 17:20 counts as 17:00 but 17:45 counts as
                        ' 17:45. A mark equal to salidapm matches neither branch, so
                        ' segundamarcacion keeps the second mark's time.
                        Case 4
                            If Tabla.Rows(indice)("HORAMARCACION") < salidapm Then
                                segundamarcacion = Tabla.Rows(indice)("HORAMARCACION")
                            ElseIf Tabla.Rows(indice)("HORAMARCACION") > salidapm Then
                                limitesalida = CDate(salidapm).AddMinutes(30)
                                If Tabla.Rows(indice)("HORAMARCACION") > limitesalida Then
                                    segundamarcacion = Tabla.Rows(indice)("HORAMARCACION")
                                Else
                                    segundamarcacion = salidapm
                                End If
                            End If

                            ' Minutes from the third mark to the clamped exit go to both totals,
                            ' using the same hour/minute rule as the first pair.
                            horastotales = segundamarcacion.Hour - primeramarcacion.Hour
                            minutostotales = segundamarcacion.Minute - primeramarcacion.Minute
                            If horastotales < 1 Then
                            Else
                                horastotales = horastotales * 60
                            End If
                            If horastotales <> 0 Or minutostotales <> 0 Then
                                totalhorasy = totalhorasy + horastotales + minutostotales
                                totalminutosy = totalminutosy + horastotales + minutostotales
                            End If
                            horastotales = 0
                            minutostotales = 0

                            ' An exit between 06:00 and 20:00 sets both ends to 06:00, which adds
                            ' zero and clears any early stretch. After 20:00 the count runs from
                            ' the later of primeramarcacion and 20:00 to the exit; otherwise it
                            ' runs from salidalmuerzo to the exit.
                            If Tabla.Rows(indice)("HORAMARCACION") > limitedia0630 And Tabla.Rows(indice)("HORAMARCACION") < limitedia2130 Then
                                sextamarcacion = limitedia0630
                                salidalmuerzo = limitedia0630
                                horastotales1 = sextamarcacion.Hour - salidalmuerzo.Hour
                                minutostotales1 = sextamarcacion.Minute - salidalmuerzo.Minute
                            ElseIf Tabla.Rows(indice)("HORAMARCACION") > limitedia2130 Then
                                If primeramarcacion > limitedia2130 Then
                                    salidalmuerzo = primeramarcacion
                                Else
                                    salidalmuerzo = limitedia2130
                                End If
                                sextamarcacion = Tabla.Rows(indice)("HORAMARCACION")
                                horastotales1 = sextamarcacion.Hour - salidalmuerzo.Hour
                                minutostotales1 = sextamarcacion.Minute - salidalmuerzo.Minute

                            Else
                                sextamarcacion = Tabla.Rows(indice)("HORAMARCACION")
                                horastotales1 = sextamarcacion.Hour - salidalmuerzo.Hour
                                minutostotales1 = sextamarcacion.Minute - salidalmuerzo.Minute
                            End If
                            If horastotales1 < 1 Then
                            Else
                                horastotales1 = horastotales1 * 60
                            End If
                            If horastotales1 <> 0 Or minutostotales1 <> 0 Then
                                totalhorasexplusy = totalhorasexplusy + horastotales1 + minutostotales1
                                totalminutosexplusy = totalminutosexplusy + horastotales1 + minutostotales1
                            End If
                            horastotales1 = 0
                            minutostotales1 = 0
                        ' The fifth mark starts a third pair only when it falls after salidaam up
                        ' to entradapm, or strictly between entradapm and salidapm; otherwise
                        ' primeramarcacion keeps the third mark's time.
                        Case 5
                            If (Tabla.Rows(indice)("HORAMARCACION") > salidaam And Tabla.Rows(indice)("HORAMARCACION") <= entradapm) _
                                Or (Tabla.Rows(indice)("HORAMARCACION") > entradapm And Tabla.Rows(indice)("HORAMARCACION") < salidapm) Then
                                primeramarcacion = Tabla.Rows(indice)("HORAMARCACION")
                            End If
                            If Tabla.Rows(indice)("HORAMARCACION") < limitedia0630.AddMinutes(-30) Then

                                If Tabla.Rows(indice)("HORAMARCACION") >= entradaam Then
                                    salidalmuerzo = Tabla.Rows(indice)("HORAMARCACION")
                                Else
                                    salidalmuerzo = entradaam
                                End If

                            End If
                        ' The sixth mark ends the third pair, with the same 30-minute rule after
                        ' salidapm; a mark at or before entradapm leaves segundamarcacion at the
                        ' fourth mark's value.
                        Case 6
                            If Tabla.Rows(indice)("HORAMARCACION") > entradapm And Tabla.Rows(indice)("HORAMARCACION") <= salidapm Then
                                segundamarcacion = Tabla.Rows(indice)("HORAMARCACION")
                            ElseIf Tabla.Rows(indice)("HORAMARCACION") > salidapm Then
                                limitesalida = CDate(salidapm).AddMinutes(30)
                                If Tabla.Rows(indice)("HORAMARCACION") > limitesalida Then
                                    segundamarcacion = Tabla.Rows(indice)("HORAMARCACION")
                                Else
                                    segundamarcacion = salidapm
                                End If
                            End If

                            horastotales = segundamarcacion.Hour - primeramarcacion.Hour
                            minutostotales = segundamarcacion.Minute - primeramarcacion.Minute
                            If horastotales < 1 Then
                            Else
                                horastotales = horastotales * 60
                            End If
                            If horastotales <> 0 Or minutostotales <> 0 Then
                                totalhorasy = totalhorasy + horastotales + minutostotales
                                totalminutosy = totalminutosy + horastotales + minutostotales
                            End If
                            horastotales = 0
                            minutostotales = 0

                            ' In the 06:00 to 20:00 branch only sextamarcacion moves to 06:00, so
                            ' the amount added is 06:00 minus whatever salidalmuerzo holds.
                            If Tabla.Rows(indice)("HORAMARCACION") > limitedia0630 And Tabla.Rows(indice)("HORAMARCACION") < limitedia2130 Then
                                sextamarcacion = limitedia0630
                            ElseIf Tabla.Rows(indice)("HORAMARCACION") > limitedia2130 Then
                                If primeramarcacion > limitedia2130 Then
                                    salidalmuerzo = primeramarcacion
                                Else
                                    salidalmuerzo = limitedia2130
                                End If
                                sextamarcacion = Tabla.Rows(indice)("HORAMARCACION")
                            Else
                                sextamarcacion = Tabla.Rows(indice)("HORAMARCACION")
                            End If
                            horastotales1 = sextamarcacion.Hour - salidalmuerzo.Hour
                            minutostotales1 = sextamarcacion.Minute - salidalmuerzo.Minute
                            If horastotales1 >= 1 Then
                                horastotales1 = horastotales1 * 60
                            End If

                            If horastotales1 <> 0 Or minutostotales1 <> 0 Then
                                totalhorasexplusy = totalhorasexplusy + horastotales1 + minutostotales1
                                totalminutosexplusy = totalminutosexplusy + horastotales1 + minutostotales1
                            End If
                            horastotales1 = 0
                            minutostotales1 = 0
                        ' The seventh and eighth marks of a day are read but count for nothing.
                        Case 7
                        Case 8


                    End Select
                Else

                    ' The date has changed, so the previous day is closed. Its minutes split into
                    ' whole hours and a remainder: 545 minutes give (545 - 5) / 60 = 9 hours and 5
                    ' minutes.
                    totalhorasmultiplos = (totalhorasy - (totalhorasy Mod 60)) / 60
                    totalminutosresto = (totalhorasy Mod 60)

                    ' fecha still holds the finished day as dd/mm/yyyy text, and CDate reads it in
                    ' the current culture's date order. horaslaboralestotal and diacompleto
                    ' already come from the current row.
                    If CDate(fecha).DayOfWeek = DayOfWeek.Sunday Then

                        ' On a Sunday with fewer than 12 daily hours, the whole day's minutes go
                        ' to totalhorasextras; 9 hours and 5 minutes add 545.
                        If horaslaboralestotal < 12 Then
                            totalhorasextrasymultiplo = totalhorasmultiplos * 60
                            totalhorasextrasyresto = totalminutosresto
                            totalhorasextras = totalhorasextras + totalhorasextrasymultiplo + totalhorasextrasyresto
                        End If

                        ' The Sunday's early/late minutes are taken back out of the period total,
                        ' and the daily figure is zeroed.
                        totalminutosexplusy = totalminutosexplusy - totalhorasexplusy
                        totalhorasexplusy = totalhorasexplusy - totalhorasexplusy

                    Else
                        ' On other days, only a day that reaches diacompleto adds its excess: with
                        ' diacompleto 510 and 545 minutes worked, (9 - 8) * 60 + (5 - 30) = 35.
                        If totalhorasy >= diacompleto Then
                            totalhorasexplusymultiplo = (totalhorasmultiplos - horasexcedentes) * 60
                            totalhorasexplusyresto = totalminutosresto - minutosexcedentes
                            totalhorasexplusyacumulando = totalhorasexplusyacumulando + totalhorasexplusymultiplo + totalhorasexplusyresto
                        End If
                    End If

                    ' Only day state resets; totalminutosy, totalminutosexplusy and the
                    ' accumulators carry on over the period.
                    cont = 0
                    totalhorasy = 0
                    totalhorasexplusy = 0

                    ' Daily hours, date and schedule are reloaded for the day that starts with
                    ' this row.
                    horaslaboralestotal = Tabla.Rows(indice)("HORASDIARIAS")
                    fecha = Tabla.Rows(indice)("FECHAMARCACION")
                    horasexcedentes = Math.Truncate(horaslaboralestotal)
                    minutosexcedentes = (horaslaboralestotal - horasexcedentes) * 100
                    diacompleto = (horasexcedentes * 60) + minutosexcedentes
                    entradaam = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,ENTRADAAM,108),''", "HORARIO", " CAST('" & fecha & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & fecha & "' AS DATETIME))  AND CODEMPLEADO = " & codempl & " AND CODEMPRESA = " & codEmpresa & " --------", "USUARIO", 1))
                    salidaam = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,SALIDAAM,108),''", "HORARIO", " CAST('" & fecha & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & fecha & "' AS DATETIME))  AND CODEMPLEADO = " & codempl & " AND CODEMPRESA = " & codEmpresa & " --------", "USUARIO", 1))
                    entradapm = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,ENTRADAPM,108),''", "HORARIO", " CAST('" & fecha & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & fecha & "' AS DATETIME))  AND CODEMPLEADO = " & codempl & " AND CODEMPRESA = " & codEmpresa & " --------", "USUARIO", 1))
                    salidapm = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,SALIDAPM,108),''", "HORARIO", " CAST('" & fecha & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & fecha & "' AS DATETIME))  AND CODEMPLEADO = " & codempl & " AND CODEMPRESA = " & codEmpresa & " --------", "USUARIO", 1))
                    ' The new date's first mark follows the same Case 1 rule as above; cont is
                    ' always 1 here, so no other case can match.
                    cont = cont + 1

                    Select Case cont
                        Case 1
                            If Tabla.Rows(indice)("HORAMARCACION") <= entradaam Then
                                primeramarcacion = entradaam
                            ElseIf Tabla.Rows(indice)("HORAMARCACION") > entradaam And (Tabla.Rows(indice)("HORAMARCACION") < salidaam Or salidaam = "00:00:00") Then
                                primeramarcacion = Tabla.Rows(indice)("HORAMARCACION")
                            End If

                            If Tabla.Rows(indice)("HORAMARCACION") < limitedia0630.AddMinutes(-30) Then
                                If Tabla.Rows(indice)("HORAMARCACION") >= entradaam Then
                                    salidalmuerzo = Tabla.Rows(indice)("HORAMARCACION")
                                Else
                                    salidalmuerzo = entradaam
                                End If
                            End If


                    End Select


                End If
                ' After the last row, including one that has just started a new day, the final day
                ' is closed the same way and the period totals are turned into hours and minutes.
                If indice = horarioultimamarcacion Then

                    totalhorasmultiplos = (totalhorasy - (totalhorasy Mod 60)) / 60
                    totalminutosresto = (totalhorasy Mod 60)

                    If CDate(fecha).DayOfWeek = DayOfWeek.Sunday Then

                        If horaslaboralestotal < 12 Then
                            totalhorasextrasymultiplo = totalhorasmultiplos * 60
                            totalhorasextrasyresto = totalminutosresto
                            totalhorasextras = totalhorasextras + totalhorasextrasymultiplo + totalhorasextrasyresto
                        End If
                        ' For a final Sunday, its early/late minutes likewise come off the period
                        ' total.
                        totalminutosexplusy = totalminutosexplusy - totalhorasexplusy
                    Else
                        If totalhorasy >= diacompleto Then
                            totalhorasexplusymultiplo = (totalhorasmultiplos - horasexcedentes) * 60
                            totalhorasexplusyresto = totalminutosresto - minutosexcedentes
                            totalhorasexplusyacumulando = totalhorasexplusyacumulando + totalhorasexplusymultiplo + totalhorasexplusyresto
                        End If
                    End If
                    ' If the period's worked minutes do not exceed diashabiles * horaslaborales *
                    ' 60, the daily excess and early/late totals are dropped; 22 days of 8 hours
                    ' allow 10560 minutes. Sunday minutes in totalhorasextras are kept in either
                    ' case.
                    If totalminutosy <= (diashabiles * horaslaborales * 60) Then
                        totalminutosexplusy = 0
                        totalhorasexplusyacumulando = 0
                    End If


                    ' Each total is split into hours and remainder minutes with Mod 60: 10615
                    ' minutes give 176 hours and 55 minutes.
                    totalhorasresultadoy = (totalminutosy - (totalminutosy Mod 60)) / 60
                    totalminutosrresultadoy = (totalminutosy Mod 60)

                    ' The excess over daily hours becomes the first field of the result.
                    totalhorasexplusymultiplo = (totalhorasexplusyacumulando - (totalhorasexplusyacumulando Mod 60)) / 60
                    totalminutosexplusymultiplo = (totalhorasexplusyacumulando Mod 60)

                    ' Sunday minutes become the second field.
                    totalhorasextrasymultiplo = (totalhorasextras - (totalhorasextras Mod 60)) / 60
                    totalhorasextrasyresto = (totalhorasextras Mod 60)

                    ' The early/late period total becomes the third field.
                    totalhorasextrasfindesemana = (totalminutosexplusy - (totalminutosexplusy Mod 60)) / 60
                    totalminutosextrasfindesemana = (totalminutosexplusy Mod 60)

                End If

            Next
            ' Fields are "h,m" pairs separated by "?". salario is appended in the current
            ' culture's number format, so it may contain its own decimal comma.
            Dim simbolo As Char
            simbolo = "?"
            Return totalhorasexplusymultiplo & "," & totalminutosexplusymultiplo & simbolo & totalhorasextrasymultiplo & "," & totalhorasextrasyresto & simbolo & totalhorasextrasfindesemana & "," & totalminutosextrasfindesemana & simbolo & salario
        Catch ex As Exception
            ' The exception text is shown in a message box that blocks until dismissed; execution
            ' then continues to Return 0.
            MsgBox(ex.ToString)
        Finally
            ' Closes the shared connection after both success and failure.
            ser.Cerrar(sqlc)
        End Try
        ' Reached only after an exception; the 0 is returned as the string "0".
        Return 0
    End Function

End Class
