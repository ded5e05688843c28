' Computes how much scheduled time an employee was absent in a pay period, using clock punches,
' and returns it together with a salary figure. A single query loads every punch in the period
' with the employee data and a salary column. The loop walks the punches in date and time order.
' Within each day a punch counter decides each punch's role, and the worked minutes are measured
' against that day's HORARIO times. An out punch dated on a following day closes the previous
' day's shift. After the last punch, the accumulated minutes are compared with the expected
' minutes for the period's working days less vacation days, and the shortfall becomes the hours
' and minutes of the result. The method uses the connection, command, adapter and lookup helpers
' named sqlc, cmd, da, ser and funcion, none of which is declared in it.
Imports System.Data.SqlClient

Partial Public Class Generacion

    ''' <summary>
    ''' Returns the text "hours,minutes?salary" for one employee and company. fechadesde and
    ''' fechahasta bound the period and ingreso is the hire date. VACACIONES is the movement type
    ''' whose days count as leave. diashabiles replaces the day count when IPS coverage starts
    ''' inside the period. horaslaborales and diaslaborales divide the type 1 salary and give the
    ''' expected daily hours for schedules outside the fixed set.
    ''' </summary>
    Function TotalAusencia(ByVal empleado As Long, ByVal codliquidacion As Long, ByVal tipoausencia As Long, ByVal ingreso As String, ByVal VACACIONES As Long, ByVal fechadesde As String, ByVal fechahasta As String, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal diaslaborales As Long, ByVal horaslaborales As Long, ByVal porcentaje As Decimal, ByVal candecimales As Integer, ByVal diashabiles As Decimal, ByVal codEmpresa As Long) As String

        Dim dt As New DataTable
        ' A hire date before the period is moved to the period start, so the punch filter and the
        ' salary validity checks both begin at the period and never earlier.
        If CDate(ingreso) < CDate(fechadesde) Then

            ingreso = fechadesde
        End If

        sql = ""
        ' The query groups by punch date and time, giving one row per distinct punch. MAX
        ' collapses the copies produced by joining every HORARIO row of the employee. For salary
        ' type 1, SALARIO is FNIMPORTESALARIO divided by horaslaborales times diaslaborales, and a
        ' zero amount short-circuits to 0. For type 2 and any other type, it is the sum of SALARIO
        ' amounts valid at @ingreso whose end, or @fechahasta when open, is not after @fechahasta.
        ' Dates come back as dd/mm/yyyy text (style 103) and times as HH:mm:ss (style 108). The
        ' ORDER BY matters because the loop relies on punches arriving in sequence.
        sql = " SELECT MAX(E.CODEMPLEADO) AS CODEMPLEADO, RTRIM(MAX(E.APELLIDO)) + ' ' + RTRIM(MAX(E.NOMBRE)) AS EMPLEADO, " _
        & " ISNULL(RTRIM(MAX(E.NUMEMPLEADO)), '') AS NUMEMPLEADO, ISNULL(RTRIM(MAX(E.LEGAJO)),'') AS LEGAJO, " _
        & " ISNULL(RTRIM(MAX(M.TIPO)),'') AS TIPO, " _
        & " ISNULL(MAX(H.TIPOAUSENCIA),0) AS TIPOAUSENCIA, " _
        & " CONVERT(VARCHAR(10),MAX(M.FECHAMARCACION),103) AS FECHAMARCACION,  " _
        & " CONVERT(VARCHAR(10),MAX(M.HORAMARCACION),108) AS HORAMARCACION,  " _
        & " Case ISNULL(MAX(E.CODTIPOSALARIO), 0) " _
        & " WHEN 1 THEN " _
        & " CASE WHEN ISNULL(DBO.FNIMPORTESALARIO(" & empleado & ", @ingreso, @fechahasta, " _
        & " " & horaslaborales & ", " & diaslaborales & ", 0,@fechahasta),0) = 0 THEN 0 " _
        & " ELSE  ISNULL(DBO.FNIMPORTESALARIO(" & empleado & ", @ingreso, @fechahasta, " _
        & " " & horaslaborales & ", " & diaslaborales & ", 0, @fechahasta),0) / (" & horaslaborales & " * " & diaslaborales & ") " _
        & " END " _
        & " WHEN 2 THEN  " _
        & " CASE WHEN ISNULL((SELECT SUM(S.IMPORTE) FROM SALARIO S " _
        & " WHERE S.CODEMPLEADO = " & empleado & " " _
        & " AND @ingreso BETWEEN S.FECHAVIGENCIADESDE AND ISNULL(S.FECHAVIGENCIAHASTA,@fechahasta)  " _
        & " AND ISNULL(S.FECHAVIGENCIAHASTA,@fechahasta) <= @fechahasta),0) = 0 THEN 0  " _
        & " ELSE  ISNULL((SELECT SUM(S.IMPORTE) FROM SALARIO S " _
        & " WHERE S.CODEMPLEADO = " & empleado & " " _
        & " AND @ingreso BETWEEN S.FECHAVIGENCIADESDE AND ISNULL(S.FECHAVIGENCIAHASTA,@fechahasta) " _
        & " AND ISNULL(S.FECHAVIGENCIAHASTA,@fechahasta) <= @fechahasta),0) " _
        & " END " _
        & " ELSE ISNULL((SELECT SUM(S.IMPORTE) FROM SALARIO S " _
        & " WHERE S.CODEMPLEADO = " & empleado & " " _
        & " AND @ingreso BETWEEN S.FECHAVIGENCIADESDE AND ISNULL(S.FECHAVIGENCIAHASTA,@fechahasta) " _
        & " AND ISNULL(S.FECHAVIGENCIAHASTA,@fechahasta) <= @fechahasta),0) " _
        & " END AS SALARIO  " _
        & " FROM MARCACIONES M " _
        & " INNER JOIN EMPLEADO E ON  M.CODEMPLEADO = E.CODEMPLEADO " _
        & " INNER JOIN HORARIO H ON E.CODEMPLEADO = H.CODEMPLEADO " _
        & " WHERE M.CODEMPRESA = " & codEmpresa & " AND E.CODEMPLEADO = " & empleado & " " _
        & " AND M.FECHAMARCACION BETWEEN @ingreso AND @fechahasta " _
        & " GROUP BY NUMEMPLEADO, CAST(FECHAMARCACION AS DATETIME), CAST(HORAMARCACION AS DATETIME) " _
        & " ORDER BY CAST(FECHAMARCACION AS DATETIME), CAST(HORAMARCACION AS DATETIME) "


        ' dT1Hora and dT2Hora hold the start and end of the stretch being measured. contador is
        ' the punch number within the current day. candias counts the distinct days seen.
        ' TotalLibre sums worked minutes over the whole period and is never reset, while
        ' TotalResiduos restarts each day.
        Dim i As Integer
        Dim dT1Hora, dT2Hora As DateTime
        Dim TotalHoras, TotalMinutos, TotalHoras1, TotalMinutos1, TotalHoras2, TotalMinutos2 As Decimal
        Dim dAuxiliar As Decimal
        Dim cFecha, cLegajo As String
        Dim tipo As String
        Dim e1 As String
        Dim contador As Integer
        Dim dHoraAnterior As Date
        Dim dHoraLibre1, dHoraPosterior, dHoraMenor As Date
        Dim entradaAM, salidaAM, entradaPM, salidapm As String
        Dim HorasTotales, HorasTotales1 As Decimal
        Dim TotalTerminoLaboral, TotalResiduos, TotalLibre As Decimal
        Dim CantAusentismos As Decimal
        Dim diasLicencia As Decimal
        Dim NumEmpleado As String
        Dim endineros As Decimal
        Dim candias As Integer
        Dim n As Integer
        Try
            ser.Abrir(sqlc)
            cmd.Connection = sqlc
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            ' Both dates go to the server as varchar parameters. The employee and company codes
            ' are concatenated into the SQL text instead.
            cmd.Parameters.Add("@ingreso", SqlDbType.VarChar).Value = ingreso
            cmd.Parameters.Add("@fechahasta", SqlDbType.VarChar).Value = fechahasta
            da = New SqlDataAdapter(cmd)
            Try
                da.Fill(dt)
            Finally
                ' The parameters are cleared and the connection closed even when Fill throws, so
                ' the command, which lives outside this method, is left without parameters for its
                ' next use.
                cmd.Parameters.Clear()
                ser.Cerrar(sqlc)
            End Try

            i = 0
            Dim horaentradat As Date = "20:00:00"
            ' horasalidat marks a 06:00 limit. Only punches earlier than 05:30 reach the
            ' dHoraPosterior assignments below.
            Dim horasalidat As Date = "06:00:00"

            For i = 0 To dt.Rows.Count - 1
                ' n is the index of the last row. The period summary further down runs only when i
                ' reaches it, so an empty result skips both the loop and the summary.
                n = dt.Rows.Count - 1
                ' The first row opens the first day. endineros is read only here because the
                ' SALARIO expression does not depend on the punch, so every row carries the same
                ' value.
                If i = 0 Then
                    candias = 1
                    cLegajo = dt.Rows(i).Item("CODEMPLEADO")
                    NumEmpleado = dt.Rows(i).Item("NUMEMPLEADO")
                    endineros = dt.Rows(i).Item("SALARIO")
                    e1 = dt.Rows(i).Item("EMPLEADO")
                    cFecha = dt.Rows(i).Item("FECHAMARCACION")
                    ' Reads HORASLABORALES, or 0 when null, from the schedule row whose
                    ' FECHADESDE..FECHAHASTA range contains cFecha for this employee and company.
                    ' An open FECHAHASTA matches any later date.
                    HorasTotales = funcion.Descripcion_Tabla("'') AS NADA, ISNULL(HORASLABORALES,0", "HORARIO", " CAST('" & cFecha & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & cFecha & "' AS DATETIME)) " & _
                                                             " AND CODEMPLEADO = " & cLegajo & " AND CODEMPRESA = " & codEmpresa & " --------", "FULANO", 1)
                    ' HORASLABORALES is kept as hours.minutes. For example, 8.45 gives TotalHoras
                    ' 8, TotalMinutos (8.45 - 8) * 100 = 45 and TotalTerminoLaboral 8 * 60 + 45 =
                    ' 525 minutes.
                    TotalHoras = CInt(HorasTotales)
                    TotalMinutos = (HorasTotales - TotalHoras) * 100
                    TotalTerminoLaboral = (TotalHoras * 60) + TotalMinutos
                    contador = 0
                End If

                If cFecha = dt.Rows(i).Item("FECHAMARCACION") Then
                    tipo = dt.Rows(i).Item("TIPO")
                    ' The four schedule times are looked up again for every punch of the day,
                    ' always for cFecha, the date that opened the day.
                    entradaAM = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,ENTRADAAM,108),''", "HORARIO", " CAST('" & cFecha & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & cFecha & "' AS DATETIME)) " & _
                                                         " AND CODEMPLEADO = " & cLegajo & " AND CODEMPRESA = " & codEmpresa & " --------", "FULANO", 1))
                    salidaAM = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,SALIDAAM,108),''", "HORARIO", " CAST('" & cFecha & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & cFecha & "' AS DATETIME)) " & _
                                                        " AND CODEMPLEADO = " & cLegajo & " AND CODEMPRESA = " & codEmpresa & " --------", "FULANO", 1))
                    entradaPM = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,ENTRADAPM,108),''", "HORARIO", " CAST('" & cFecha & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & cFecha & "' AS DATETIME)) " & _
                                                        " AND CODEMPLEADO = " & cLegajo & " AND CODEMPRESA = " & codEmpresa & " --------", "FULANO", 1))
                    salidapm = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,SALIDAPM,108),''", "HORARIO", " CAST('" & cFecha & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & cFecha & "' AS DATETIME)) " & _
                                                        " AND CODEMPLEADO = " & cLegajo & " AND CODEMPRESA = " & codEmpresa & " --------", "FULANO", 1))


                    ' The counter gives each punch its role. Punch 1 is the entry, 2 the break
                    ' start, 3 the break return and 4 the afternoon exit; 5 and 6 are an extra
                    ' in/out pair. Punches 7 and 8 do nothing, and later ones match no Case.
                    contador = contador + 1
                    Select Case contador
                        Case 1
                            ' A first punch at or before the scheduled entry keeps its real time
                            ' only when it is at least 30 minutes early; otherwise it snaps to the
                            ' entry. With entry 08:00, 07:20 stays 07:20 and 07:40 becomes 08:00.
                            ' A late punch before salidaAM, or with salidaAM at 00:00:00, keeps
                            ' its real time. Type "I" or empty starts the stretch, and any other
                            ' type sets its end.
                            If dt.Rows(i).Item("HORAMARCACION") <= entradaAM Then
                                If dt.Rows(i).Item("HORAMARCACION") <= CDate(entradaAM).AddMinutes(-30) Then
                                    If tipo = "I" Or tipo = "" Then
                                        dT1Hora = dt.Rows(i).Item("HORAMARCACION")
                                    Else
                                        dT2Hora = dt.Rows(i).Item("HORAMARCACION")
                                    End If
                                Else
                                    If tipo = "I" Or tipo = "" Then
                                        dT1Hora = CDate(entradaAM)
                                    Else
                                        dT2Hora = CDate(entradaAM)
                                    End If
                                End If
                            ElseIf dt.Rows(i).Item("HORAMARCACION") > entradaAM And (dt.Rows(i).Item("HORAMARCACION") < salidaAM Or salidaAM = "00:00:00") Then
                                If tipo = "I" Or tipo = "" Then
                                    dT1Hora = dt.Rows(i).Item("HORAMARCACION")
                                Else
                                    dT2Hora = dt.Rows(i).Item("HORAMARCACION")
                                End If
                            End If

                            ' A punch before 05:30 records dHoraPosterior, raised to the scheduled
                            ' entry when it is earlier than that.
                            If dt.Rows(i).Item("HORAMARCACION") < horasalidat.AddMinutes(-30) Then
                                If dt.Rows(i).Item("HORAMARCACION") >= entradaAM Then
                                    dHoraPosterior = dt.Rows(i).Item("HORAMARCACION")
                                Else
                                    dHoraPosterior = CDate(entradaAM)
                                End If
                            End If


                        Case 2
                            dT2Hora = dt.Rows(i).Item("HORAMARCACION")
                            ' Worked minutes are hour difference times 60 plus minute difference.
                            ' From 08:00 to 12:00 that gives 4 * 60 + 0 = 240, and 08:50 to 10:10
                            ' gives 2 * 60 + (10 - 50) = 80.
                            TotalHoras1 = dT2Hora.Hour - dT1Hora.Hour
                            TotalMinutos1 = dT2Hora.Minute - dT1Hora.Minute
                            ' The hour part is scaled only when it is at least 1. A zero hour
                            ' difference contributes just the minute part, so 08:10 to 08:50 adds
                            ' 40.
                            If TotalHoras1 >= 1 Then
                                TotalHoras1 = TotalHoras1 * 60
                            End If
                            If TotalHoras1 <> 0 Or TotalMinutos1 <> 0 Then
                                TotalResiduos = TotalResiduos + TotalHoras1 + TotalMinutos1
                                TotalLibre = TotalLibre + TotalHoras1 + TotalMinutos1
                            End If
                            ' The differences are zeroed after use because the same variables
                            ' serve the later cases.
                            TotalHoras1 = 0
                            TotalMinutos1 = 0
                        ' Compares the break actually taken (dT2Hora to dT1Hora) with the
                        ' scheduled break (salidaAM to entradaPM), in minutes, and takes back the
                        ' excess. Example: scheduled 12:00-13:00 and taken 12:00-14:20 gives 140 >
                        ' 60, so 80 minutes are subtracted.
                        Case 3
                            dT1Hora = dt.Rows(i).Item("HORAMARCACION")
                            TotalMinutos1 = dT1Hora.Minute - dT2Hora.Minute
                            TotalHoras1 = dT1Hora.Hour - dT2Hora.Hour
                            TotalHoras2 = CDate(entradaPM).Hour - CDate(salidaAM).Hour
                            TotalMinutos2 = CDate(entradaPM).Minute - CDate(salidaAM).Minute

                            If (TotalHoras1 * 60 + TotalMinutos1) > (TotalHoras2 * 60 + TotalMinutos2) Then
                                TotalResiduos = TotalResiduos - ((TotalHoras1 * 60 + TotalMinutos1) - (TotalHoras2 * 60 + TotalMinutos2))
                                TotalLibre = TotalLibre - ((TotalHoras1 * 60 + TotalMinutos1) - (TotalHoras2 * 60 + TotalMinutos2))
                            End If

                            TotalMinutos1 = 0
                            TotalMinutos2 = 0
                            TotalHoras1 = 0
                            TotalHoras2 = 0
                        Case 4
                            ' The afternoon exit counts as punched when it is at or before
                            ' salidapm. A later punch snaps back to salidapm unless it is more
                            ' than 30 minutes late, in which case the real time counts and its
                            ' hour is added to dAuxiliar. With exit 18:00, 18:20 becomes 18:00 and
                            ' 18:45 stays 18:45.
                            If dt.Rows(i).Item("HORAMARCACION") <= salidapm Then
                                dT2Hora = dt.Rows(i).Item("HORAMARCACION")
                            ElseIf dt.Rows(i).Item("HORAMARCACION") > salidapm Then
                                dHoraMenor = CDate(salidapm).AddMinutes(30)
                                If dt.Rows(i).Item("HORAMARCACION") > dHoraMenor Then
                                    dHoraLibre1 = dt.Rows(i).Item("HORAMARCACION")
                                    dAuxiliar = dAuxiliar + dHoraLibre1.Hour
                                    dT2Hora = dt.Rows(i).Item("HORAMARCACION")
                                Else
                                    dT2Hora = CDate(salidapm)
                                End If
                            End If
                            ' Measures the afternoon stretch from dT1Hora, which Case 3 set to the
                            ' break return, up to dT2Hora, using the same minute arithmetic as
                            ' Case 2.
                            TotalHoras1 = dT2Hora.Hour - dT1Hora.Hour
                            TotalMinutos1 = dT2Hora.Minute - dT1Hora.Minute
                            If TotalHoras1 >= 1 Then
                                TotalHoras1 = TotalHoras1 * 60
                            End If
                            If TotalHoras1 <> 0 Or TotalMinutos1 <> 0 Then
                                TotalResiduos = TotalResiduos + TotalHoras1 + TotalMinutos1
                                TotalLibre = TotalLibre + TotalHoras1 + TotalMinutos1
                            End If
                            TotalHoras1 = 0
                            TotalMinutos1 = 0
                        Case 5
                            ' The fifth punch starts a new stretch only when it lies in the break
                            ' window or inside the afternoon shift. Otherwise dT1Hora keeps its
                            ' earlier value.
                            If (dt.Rows(i).Item("HORAMARCACION") > salidaAM And dt.Rows(i).Item("HORAMARCACION") <= entradaPM) Or (dt.Rows(i).Item("HORAMARCACION") > entradaPM And dt.Rows(i).Item("HORAMARCACION") < salidapm) Then
                                dT1Hora = dt.Rows(i).Item("HORAMARCACION")
                            End If
                            If dt.Rows(i).Item("HORAMARCACION") < horasalidat.AddMinutes(-30) Then
                                If dt.Rows(i).Item("HORAMARCACION") >= entradaAM Then
                                    dHoraPosterior = dt.Rows(i).Item("HORAMARCACION")
                                Else
                                    dHoraPosterior = CDate(entradaAM)
                                End If
                            End If
                        Case 6
                            ' Only a sixth punch after entradaPM can replace dT2Hora. The lateness
                            ' rule is the same as for the fourth punch, and the stretch from the
                            ' fifth punch is then added.
                            If dt.Rows(i).Item("HORAMARCACION") > entradaPM And dt.Rows(i).Item("HORAMARCACION") <= salidapm Then
                                dT2Hora = dt.Rows(i).Item("HORAMARCACION")
                            ElseIf dt.Rows(i).Item("HORAMARCACION") > salidapm Then
                                dHoraMenor = CDate(salidapm).AddMinutes(30)
                                If dt.Rows(i).Item("HORAMARCACION") > dHoraMenor Then
                                    dHoraLibre1 = dt.Rows(i).Item("HORAMARCACION")
                                    dAuxiliar = dAuxiliar + dHoraLibre1.Hour
                                    dT2Hora = dt.Rows(i).Item("HORAMARCACION")
                                Else
                                    dT2Hora = CDate(salidapm)
                                End If
                            End If
                            TotalHoras1 = dT2Hora.Hour - dT1Hora.Hour
                            TotalMinutos1 = dT2Hora.Minute - dT1Hora.Minute
                            If TotalHoras1 >= 1 Then
                                TotalHoras1 = TotalHoras1 * 60
                            End If
                            If TotalHoras1 <> 0 Or TotalMinutos1 <> 0 Then
                                TotalResiduos = TotalResiduos + TotalHoras1 + TotalMinutos1
                                TotalLibre = TotalLibre + TotalHoras1 + TotalMinutos1
                            End If
                            TotalHoras1 = 0
                            TotalMinutos1 = 0
                        Case 7
                        Case 8
                    End Select
                Else
                    ' A row on a new date with type "O" is taken as the close of the previous
                    ' day's shift across midnight. cFecha is not changed, so the schedule is still
                    ' that day's, candias does not grow, and contador continues from the previous
                    ' day's count.
                    If dt.Rows(i).Item("TIPO") = "O" Then
                        entradaAM = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,ENTRADAAM,108),''", "HORARIO", " CAST('" & cFecha & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & cFecha & "' AS DATETIME)) " & _
                                                   " AND CODEMPLEADO = " & cLegajo & " AND CODEMPRESA = " & codEmpresa & " --------", "FULANO", 1))
                        salidaAM = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,SALIDAAM,108),''", "HORARIO", " CAST('" & cFecha & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & cFecha & "' AS DATETIME)) " & _
                                                  " AND CODEMPLEADO = " & cLegajo & " AND CODEMPRESA = " & codEmpresa & " --------", "FULANO", 1))
                        entradaPM = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,ENTRADAPM,108),''", "HORARIO", " CAST('" & cFecha & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & cFecha & "' AS DATETIME)) " & _
                                                  " AND CODEMPLEADO = " & cLegajo & " AND CODEMPRESA = " & codEmpresa & " --------", "FULANO", 1))
                        salidapm = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,SALIDAPM,108),''", "HORARIO", " CAST('" & cFecha & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & cFecha & "' AS DATETIME)) " & _
                                                  " AND CODEMPLEADO = " & cLegajo & " AND CODEMPRESA = " & codEmpresa & " --------", "FULANO", 1))
                        contador = contador + 1

                        ' Only punch numbers 1 and 2 are handled on this path. Any higher count
                        ' leaves the punch without effect.
                        Select Case contador
                            Case 1
                                If dt.Rows(i).Item("HORAMARCACION") <= entradaAM Then
                                    If dt.Rows(i).Item("HORAMARCACION") <= CDate(entradaAM).AddMinutes(-30) Then
                                        If tipo = "I" Or tipo = "" Then
                                            dT1Hora = dt.Rows(i).Item("HORAMARCACION")
                                        Else
                                            dT2Hora = dt.Rows(i).Item("HORAMARCACION")
                                        End If
                                    Else
                                        If tipo = "I" Or tipo = "" Then
                                            dT1Hora = CDate(entradaAM)
                                        Else
                                            dT2Hora = CDate(entradaAM)
                                        End If
                                    End If
                                ElseIf dt.Rows(i).Item("HORAMARCACION") > entradaAM And (dt.Rows(i).Item("HORAMARCACION") < salidaAM Or salidaAM = "00:00:00") Then
                                    If tipo = "I" Or tipo = "" Then
                                        dT1Hora = dt.Rows(i).Item("HORAMARCACION")
                                    Else
                                        dT2Hora = dt.Rows(i).Item("HORAMARCACION")
                                    End If
                                End If

                                ' On this path, a first punch of a type other than "I" or empty
                                ' records dHoraAnterior instead of dHoraPosterior.
                                If dt.Rows(i).Item("HORAMARCACION") < horasalidat.AddMinutes(-30) Then
                                    If dt.Rows(i).Item("HORAMARCACION") >= entradaAM Then
                                        If tipo = "I" Or tipo = "" Then
                                            dHoraPosterior = dt.Rows(i).Item("HORAMARCACION")
                                        Else
                                            dHoraAnterior = dt.Rows(i).Item("HORAMARCACION")
                                        End If
                                    Else
                                        If tipo = "I" Or tipo = "" Then
                                            dHoraPosterior = CDate(entradaAM)
                                        Else
                                            dHoraAnterior = CDate(entradaAM)
                                        End If
                                    End If
                                End If
                            Case 2
                                ' tipo is not re-read on this path, so it still holds the type of
                                ' the last punch handled by the other branches.
                                If tipo = "O" Then
                                    dT1Hora = dt.Rows(i).Item("HORAMARCACION")
                                Else
                                    dT2Hora = dt.Rows(i).Item("HORAMARCACION")
                                End If

                                ' Example: entry 22:15 and exit 06:05 give an hour difference of
                                ' -16, wrapped to 8, so 8 * 60 + (5 - 15) = 470 minutes.
                                TotalHoras1 = dT2Hora.Hour - dT1Hora.Hour
                                TotalMinutos1 = dT2Hora.Minute - dT1Hora.Minute
                                ' A negative hour difference is wrapped by 24 hours, because an
                                ' exit after midnight is earlier on the clock than the entry.
                                If TotalHoras1 < 0 Then
                                    TotalHoras1 = TotalHoras1 + 24
                                End If
                                If TotalHoras1 >= 1 Then
                                    TotalHoras1 = TotalHoras1 * 60
                                End If
                                If TotalHoras1 <> 0 Or TotalMinutos1 <> 0 Then
                                    TotalResiduos = TotalResiduos + TotalHoras1 + TotalMinutos1
                                    TotalLibre = TotalLibre + TotalHoras1 + TotalMinutos1
                                End If
                                TotalHoras1 = 0
                                TotalMinutos1 = 0
                        End Select
                    Else
                        ' A new date opens a new day. candias counts it, and the per-day counter
                        ' and TotalResiduos restart, while TotalLibre keeps accumulating for the
                        ' whole period.
                        candias = candias + 1
                        contador = 0
                        TotalResiduos = 0

                        cLegajo = dt.Rows(i).Item("CODEMPLEADO")
                        NumEmpleado = dt.Rows(i).Item("NUMEMPLEADO")
                        e1 = dt.Rows(i).Item("EMPLEADO")
                        cFecha = dt.Rows(i).Item("FECHAMARCACION")
                        ' Schedule hours and times are read again for the new date, since a
                        ' different HORARIO row may be valid on it.
                        HorasTotales = funcion.Descripcion_Tabla("'') AS NADA, ISNULL(HORASLABORALES,0", "HORARIO", " CAST('" & cFecha & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & cFecha & "' AS DATETIME)) " & _
                                                                 " AND CODEMPLEADO = " & cLegajo & " AND CODEMPRESA = " & codEmpresa & " --------", "FULANO", 1)
                        TotalHoras = CInt(HorasTotales)
                        TotalMinutos = (HorasTotales - TotalHoras) * 100
                        TotalTerminoLaboral = (TotalHoras * 60) + TotalMinutos
                        tipo = dt.Rows(i).Item("TIPO")
                        entradaAM = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,ENTRADAAM,108),''", "HORARIO", " CAST('" & cFecha & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & cFecha & "' AS DATETIME)) " & _
                                                     " AND CODEMPLEADO = " & cLegajo & " AND CODEMPRESA = " & codEmpresa & " --------", "FULANO", 1))
                        salidaAM = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,SALIDAAM,108),''", "HORARIO", " CAST('" & cFecha & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & cFecha & "' AS DATETIME)) " & _
                                                    " AND CODEMPLEADO = " & cLegajo & " AND CODEMPRESA = " & codEmpresa & " --------", "FULANO", 1))
                        entradaPM = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,ENTRADAPM,108),''", "HORARIO", " CAST('" & cFecha & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & cFecha & "' AS DATETIME)) " & _
                                                    " AND CODEMPLEADO = " & cLegajo & " AND CODEMPRESA = " & codEmpresa & " --------", "FULANO", 1))
                        salidapm = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,SALIDAPM,108),''", "HORARIO", " CAST('" & cFecha & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & cFecha & "' AS DATETIME)) " & _
                                                    " AND CODEMPLEADO = " & cLegajo & " AND CODEMPRESA = " & codEmpresa & " --------", "FULANO", 1))

                        contador = contador + 1
                        ' contador was just set to 0 and incremented, so it is 1 here. The Else
                        ' branch always runs and treats this punch as the day's first.
                        If contador <> 1 Then

                        Else
                            If dt.Rows(i).Item("HORAMARCACION") <= entradaAM Then
                                If dt.Rows(i).Item("HORAMARCACION") <= CDate(entradaAM).AddMinutes(-30) Then
                                    If tipo = "I" Or tipo = "" Then
                                        dT1Hora = dt.Rows(i).Item("HORAMARCACION")
                                    Else
                                        dT2Hora = dt.Rows(i).Item("HORAMARCACION")
                                    End If
                                Else
                                    If tipo = "I" Or tipo = "" Then
                                        dT1Hora = CDate(entradaAM)
                                    Else
                                        dT2Hora = CDate(entradaAM)
                                    End If
                                End If
                            ElseIf dt.Rows(i).Item("HORAMARCACION") > entradaAM And (dt.Rows(i).Item("HORAMARCACION") < salidaAM Or salidaAM = "00:00:00") Then
                                If tipo = "I" Or tipo = "" Then
                                    dT1Hora = dt.Rows(i).Item("HORAMARCACION")
                                Else
                                    dT2Hora = dt.Rows(i).Item("HORAMARCACION")
                                End If
                            End If

                            If dt.Rows(i).Item("HORAMARCACION") < horasalidat.AddMinutes(-30) Then
                                If dt.Rows(i).Item("HORAMARCACION") >= entradaAM Then
                                    dHoraPosterior = dt.Rows(i).Item("HORAMARCACION")
                                Else
                                    dHoraPosterior = CDate(entradaAM)
                                End If
                            End If
                        End If
                    End If
                End If

                If i = n Then

                    ' The IPS entry date and the exit date are read from EMPLEADO. An empty exit
                    ' date becomes 01/01/1900, which later means no exit. An empty IPS date makes
                    ' CDate throw, which ends in the Catch.
                    Dim ingresoips As String = funcion.Descripcion_Tabla("ISNULL(CONVERT(VARCHAR(10),FECHAINGRESOIPS,103),'')", "EMPLEADO", "CODEMPLEADO", empleado, codEmpresa)

                    Dim sale As String = funcion.Descripcion_Tabla("ISNULL(CONVERT(VARCHAR(10),FECHASALIDA,103),'')", "EMPLEADO", "CODEMPLEADO", empleado, codEmpresa)
                    If sale = "" Then sale = "01/01/1900"

                    Dim fechaIngresoIps As Date = CDate(ingresoips)

                    ' CantAusentismos is the number of working days the shortfall is measured
                    ' against. A one-day period takes it from diasausencia; otherwise dias is
                    ' applied to the part of the period that applies.
                    If fechadesde = fechahasta Then


                        CantAusentismos = diasausencia(fechadesde, fechahasta, codEmpresa)
                    Else
                        If CDate(fechadesde) < fechaIngresoIps Then

                            ' When IPS coverage starts inside the period, the days before it are
                            ' taken from diashabiles. For example, 26 days with dias returning 8
                            ' for the earlier stretch gives 18.
                            CantAusentismos = diashabiles - (dias(fechadesde, fechaIngresoIps.AddDays(-1), codEmpresa))
                        ElseIf sale <> "01/01/1900" And CDate(sale) <= CDate(fechahasta) Then


                            ' An exit date inside the period stops the count at that date.
                            CantAusentismos = dias(fechadesde, sale, codEmpresa)
                        Else
                            CantAusentismos = dias(fechadesde, fechahasta, codEmpresa)
                        End If
                    End If

                    ' diasLicencia adds the DIAS of this employee's movements of type VACACIONES
                    ' dated within the period for the company. Quotes in the date text are doubled
                    ' before embedding.
                    diasLicencia = CDec(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(SUM(MDE.DIAS),0", "MOVISUELDODETALLE MDE INNER JOIN MOVISUELDO MS ON MDE.CODMOVI = MS.CODMOVI", "MDE.CODEMPLEADO = " & cLegajo & "  AND MS.CODTIPOMOV = " & VACACIONES & " AND MS.FECHAMOVI BETWEEN '" & fechadesde.Replace("'", "''") & "' AND '" & fechahasta.Replace("'", "''") & "' AND MS.CODEMPRESA = " & codEmpresa & " --------", "FULANO", 1))

                    ' 7.3 is 7 hours 30 minutes in hours.minutes form. Turning it into 7.5 decimal
                    ' hours makes the multiplication by 60 give 450.
                    If CDbl(HorasTotales) = 7.3 Then HorasTotales = 7.5

                    ' Schedules of 12, 7.5, 9 or more than 9.3 hours use their own hours. Any
                    ' other length uses the horaslaborales argument.
                    If HorasTotales = 12 Or CDbl(HorasTotales) = 7.5 Or HorasTotales = 9 Or CDbl(HorasTotales) > 9.3 Then

                        ' The comparison removes leave days, but the shortfall is taken over all
                        ' CantAusentismos days. Example: 9 hours, 22 days, 2 leave days and
                        ' TotalLibre 10000 give a bound of 20 * 9 * 60 = 10800, so the shortfall
                        ' is 22 * 9 * 60 - 10000 = 1880 minutes.
                        If TotalLibre <= ((CantAusentismos - diasLicencia) * HorasTotales * 60) Then
                            HorasTotales1 = ((CantAusentismos * HorasTotales) * 60) - TotalLibre
                            ' Splits minutes into whole hours and remaining minutes. 1880 Mod 60 =
                            ' 20, and (1880 - 20) / 60 = 31, so the result is 31 hours 20 minutes.
                            TotalHoras = HorasTotales1 - (HorasTotales1 Mod 60)
                            TotalHoras = TotalHoras / 60
                            TotalMinutos = HorasTotales1 Mod 60
                        Else
                            TotalHoras = 0
                            TotalMinutos = 0
                        End If
                    Else
                        ' For other schedules, worked time at or above the expected minutes for
                        ' non-leave days means no absence. Example: 8 hours, 22 days and 2 leave
                        ' days give 9600 minutes; TotalLibre 9000 leaves 600, which is 10 hours 0
                        ' minutes.
                        If TotalLibre >= ((CantAusentismos - diasLicencia) * horaslaborales * 60) Then
                            TotalHoras = 0
                            TotalMinutos = 0
                        Else
                            HorasTotales1 = ((CantAusentismos - diasLicencia) * horaslaborales * 60) - TotalLibre
                            TotalHoras = HorasTotales1 - (HorasTotales1 Mod 60)
                            TotalHoras = TotalHoras / 60
                            TotalMinutos = HorasTotales1 Mod 60
                        End If
                    End If
                    ' TIPOAUSENCIA comes from the last row, which is the largest value among the
                    ' employee's schedule rows.
                    If dt.Rows(i).Item("TIPOAUSENCIA") = 1 Then
                        If fechadesde = fechahasta Then
                            ' For a one-day period, a shortfall of exactly 480 or 720 minutes, a
                            ' whole 8 or 12 hour day, is reported as zero.
                            If HorasTotales1 = 480 Or HorasTotales1 = 720 Then
                                TotalHoras = 0
                                TotalMinutos = 0
                            End If
                        Else
                            If HorasTotales = 12 Then
                                ' The result becomes the days without any punch times the daily
                                ' hours. With 22 days, 20 days punched and 12 hours, that is 2 *
                                ' 60 * 12 = 1440 minutes, or 24 hours. When the difference is
                                ' negative, only HorasTotales1 is zeroed, and TotalHoras and
                                ' TotalMinutos keep the value from the block above.
                                HorasTotales1 = ((CantAusentismos - candias) * 60) * HorasTotales
                                If HorasTotales1 < 0 Then
                                    HorasTotales1 = 0
                                Else
                                    TotalHoras = HorasTotales1 - (HorasTotales1 Mod 60)
                                    TotalHoras = TotalHoras / 60
                                    TotalMinutos = HorasTotales1 Mod 60
                                End If
                            Else
                                HorasTotales1 = ((CantAusentismos - candias) * 60) * horaslaborales
                                If HorasTotales1 < 0 Then
                                    HorasTotales1 = 0
                                Else
                                    TotalHoras = HorasTotales1 - (HorasTotales1 Mod 60)
                                    TotalHoras = TotalHoras / 60
                                    TotalMinutos = HorasTotales1 Mod 60
                                End If
                            End If
                        End If
                        candias = 0
                    End If
                End If
            Next

            Dim separacion As Char = "?"
            ' Convert.ToInt32 rounds the hour and minute values to whole numbers. A result of 31
            ' hours 20 minutes with salary 4500000 becomes "31,20?4500000".
            Return CStr(Convert.ToInt32(TotalHoras)) & "," & CStr(Convert.ToInt32(TotalMinutos)) & separacion & endineros 'concateno el resultado de la consulta y separo lso resultados con un "?"

        Catch e As Exception
            ' After the error is shown, execution reaches Return 0, so the result is the text "0"
            ' with no "?" part.
            MsgBox(e.ToString)
        Finally

        End Try

        Return 0
    End Function
End Class
