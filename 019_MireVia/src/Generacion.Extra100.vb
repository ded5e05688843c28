' Works out, for one employee and a date range, how many minutes were worked on holidays, using
' clock punches, and returns that figure together with a salary amount. Totalextra100 loads the
' employee's punches in date and time order and walks through them. fecha holds the current day
' and cont holds the punch's position within that day. Entry and exit punches are paired into
' worked minutes, and each day is closed when the date changes or the last row is reached.
' Schedule times come from HORARIO through HoraHorario, which makes them fixed-width text so they
' can be compared with the punch times returned by the query.
Imports System.Data.SqlClient
Imports System.Data
Imports sent.BD.DALHelper
Imports System.Management
Partial Public Class Generacion


    ''' <summary>
    ''' Returns text shaped as "hours,minutes?salary", for example "8,30?1000". The comma separates
    ''' hours from minutes; it is not a decimal point. When no punches are found, the loop never
    ''' runs and the result is "0,0?0". On any exception, the error is shown in a message box and
    ''' "0" is returned. ingreso and fechadesde are parsed by CDate with the current culture, so
    ''' they must be in a form that culture accepts.
    ''' </summary>
    Public Function Totalextra100(ByVal empleado As Long, ByVal codliquidacion As Long, ByVal ingreso As String, ByVal fechadesde As String, ByVal fechahasta As String, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long,
                                   ByVal diaslaborales As Long, ByVal horaslaborales As Long, ByVal porcentaje As Decimal, ByVal candecimales As Integer, ByVal diashabiles As Decimal, codEmpresa As Long) As String
        Dim tabla As New DataTable
        ' The range never starts before the hire date. For example, with ingreso 15/03 and
        ' fechadesde 01/03, the query starts at 15/03.
        If CDate(ingreso) > CDate(fechadesde) Then
            fechadesde = ingreso
        End If
        ' sql, cmd, da, sqlc and ser are not declared in this method, so the query text, command
        ' and connection belong to the class. That is why the command's parameters are cleared
        ' both before and after use.
        sql = ""
        ' Each row is one distinct punch. Grouping by employee number, date and time merges
        ' repeated punches and the extra rows the HORARIO join can add. Chronological order
        ' matters because cont numbers the punches of each day. Times come back as HH:mm:ss text
        ' (style 108) and dates as dd/mm/yyyy (style 103). For salary type 1, SALARIO is
        ' FNIMPORTESALARIO's amount divided by horaslaborales * diaslaborales, for example 240000
        ' / (8 * 30) = 1000. Otherwise it is the sum of SALARIO.IMPORTE for records in force on
        ' @FECHADESDE that end by @FECHAHASTA, where an open end counts as @FECHAHASTA, and 0 when
        ' there are none.
        sql = " SELECT MAX(E.CODEMPLEADO) AS CODEMPLEADO, RTRIM(MAX(E.APELLIDO)) + ' ' + RTRIM(MAX(E.NOMBRE)) AS EMPLEADO, " & _
                      " ISNULL(RTRIM(MAX(E.NUMEMPLEADO)), '') AS NUMEMPLEADO, ISNULL(RTRIM(MAX(E.LEGAJO)),'') AS LEGAJO, " & _
                      " ISNULL(RTRIM(MAX(M.TIPO)),'') AS TIPO, " & _
                      " ISNULL(MAX(H.TIPOAUSENCIA),0) AS TIPOAUSENCIA, " & _
                      " CONVERT(VARCHAR(10),MAX(M.FECHAMARCACION),103) AS FECHAMARCACION,  " & _
                      " CONVERT(VARCHAR(10),MAX(M.HORAMARCACION),108) AS HORAMARCACION,  " & _
                      " Case ISNULL(MAX(E.CODTIPOSALARIO), 0) " & _
                      " WHEN 1 THEN " & _
                      " CASE WHEN ISNULL(DBO.FNIMPORTESALARIO(" & empleado & ", @FECHADESDE, @FECHAHASTA, " & _
                      " " & horaslaborales & ", " & diaslaborales & ", 0,@FECHAHASTA),0) = 0 THEN 0 " & _
                      " ELSE " & _
                      " ISNULL(DBO.FNIMPORTESALARIO(" & empleado & ", @FECHADESDE, @FECHAHASTA, " & _
                      " " & horaslaborales & ", " & diaslaborales & ", 0, @FECHAHASTA),0) / (" & horaslaborales & " * " & diaslaborales & ") " & _
                      " END " & _
                      " WHEN 2 THEN  " & _
                      " CASE WHEN ISNULL((SELECT SUM(S.IMPORTE) FROM SALARIO S " & _
                      " WHERE S.CODEMPLEADO = " & empleado & " " & _
                      " AND @FECHADESDE BETWEEN S.FECHAVIGENCIADESDE AND ISNULL(S.FECHAVIGENCIAHASTA,@FECHAHASTA)  " & _
                      " AND ISNULL(S.FECHAVIGENCIAHASTA,@FECHAHASTA) <= @FECHAHASTA),0) = 0 THEN 0  " & _
                      " ELSE " & _
                      " ISNULL((SELECT SUM(S.IMPORTE) FROM SALARIO S " & _
                      " WHERE S.CODEMPLEADO = " & empleado & " " & _
                      " AND @FECHADESDE BETWEEN S.FECHAVIGENCIADESDE AND ISNULL(S.FECHAVIGENCIAHASTA,@FECHAHASTA) " & _
                      " AND ISNULL(S.FECHAVIGENCIAHASTA,@FECHAHASTA) <= @FECHAHASTA),0) " & _
                      " END " & _
                      " ELSE ISNULL((SELECT SUM(S.IMPORTE) FROM SALARIO S " & _
                      " WHERE S.CODEMPLEADO = " & empleado & " " & _
                      " AND @FECHADESDE BETWEEN S.FECHAVIGENCIADESDE AND ISNULL(S.FECHAVIGENCIAHASTA,@FECHAHASTA) " & _
                      " AND ISNULL(S.FECHAVIGENCIAHASTA,@FECHAHASTA) <= @FECHAHASTA),0) " & _
                      " END AS SALARIO  " & _
                      " FROM MARCACIONES M " & _
                      " INNER JOIN EMPLEADO E ON  M.CODEMPLEADO = E.CODEMPLEADO " & _
                      " INNER JOIN HORARIO H ON E.CODEMPLEADO = H.CODEMPLEADO " & _
                      " WHERE M.CODEMPRESA = " & codEmpresa & " AND E.CODEMPLEADO = " & empleado & " " & _
                      " AND M.FECHAMARCACION BETWEEN @FECHADESDE AND @FECHAHASTA " & _
                      " GROUP BY NUMEMPLEADO, CAST(FECHAMARCACION AS DATETIME), CAST(HORAMARCACION AS DATETIME) " & _
                      " ORDER BY CAST(FECHAMARCACION AS DATETIME), CAST(HORAMARCACION AS DATETIME) "


        Try
            ' The connection is opened here and closed in the Finally block, on both the success
            ' and the error path.
            ser.Abrir(sqlc)
            cmd.Connection = sqlc
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            ' A Nothing date is sent as an empty string, because AddWithValue cannot infer a type
            ' from Nothing.
            cmd.Parameters.AddWithValue("@FECHADESDE", If(fechadesde, ""))
            cmd.Parameters.AddWithValue("@FECHAHASTA", If(fechahasta, ""))
            da = New SqlClient.SqlDataAdapter(cmd)
            ' Fills tabla with every punch row. With zero rows, the loop below is skipped and the
            ' returned values keep their default of 0.
            da.Fill(tabla)

            Dim i As Integer = 0
            Dim itotal As Integer
            Dim codemp As String
            Dim empe As String
            ' manyana holds the start of the span being measured and tardem holds its end. Both
            ' are Date values whose meaningful part is the time of day.
            Dim manyana As Date
            Dim tardem As Date
            ' tolerancia is salidapm plus 30 minutes. An exit punched within that grace window is
            ' counted as exactly salidapm.
            Dim tolerancia As Date
            Dim salario As Decimal
            ' detalle sums worked minutes over the whole range and is never reset. minutos, below,
            ' is the same sum for the current day only.
            Dim detalle As Decimal
            Dim tipo As String
            Dim fecha As String
            ' minutos is reset to 0 each time a day is closed.
            Dim minutos As Decimal
            Dim feriado As String
            Dim entradaam As String
            Dim salidaam As String
            Dim entradapm As String
            Dim salidapm As String

            Dim totalhoras As Decimal
            ' auxhoras accumulates the minutes worked on days found in FERIADOS. Its final value
            ' becomes the hours and minutes in the returned text.
            Dim auxhoras As Decimal
            ' cont is the position of the current punch within its day: 1 for the first punch, 2
            ' for the second, and so on. It is set back to 0 when a day is closed.
            Dim cont As Integer

            ' t_hora and t_min are scratch values for one span's hour and minute differences.
            ' Assigning Nothing to them sets them to 0.
            Dim t_hora As Decimal
            Dim t_min As Decimal
            Dim t_hfer As Decimal
            Dim t_mfer As Decimal


            ' t_hora2 and t_min2 first hold the scheduled break length and later the final holiday
            ' hours and minutes that are returned.
            Dim t_hora2 As Decimal
            Dim t_min2 As Decimal

            For i = 0 To tabla.Rows.Count - 1
                ' itotal is the index of the last row. The day still open is closed when i reaches
                ' it.
                itotal = tabla.Rows.Count - 1
                ' The first row fixes the employee, the salary and the starting day. SALARIO
                ' depends only on the employee and the range, so the first row's value stands for
                ' all of them.
                If i = 0 Then
                    codemp = tabla.Rows(i)("CODEMPLEADO")
                    empe = tabla.Rows(i)("EMPLEADO")
                    salario = tabla.Rows(i)("SALARIO")
                    fecha = tabla.Rows(i)("FECHAMARCACION")
                    totalhoras = funcion.Descripcion_Tabla("'') AS NADA, ISNULL(HORASLABORALES,0", "HORARIO", " CAST('" & fecha & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & fecha & "' AS DATETIME)) " & _
                                              " AND CODEMPLEADO = " & codemp & " AND CODEMPRESA = " & codEmpresa & " --------", "MARTIN", 1)
                    cont = 0
                    ' Splits a schedule value written as hours.minutes. For example, 8.30 gives
                    ' t_hora 8 (Convert.ToInt32 rounds to the nearest whole number), t_min 30 and
                    ' t_hora2 510.
                    t_hora = Convert.ToInt32(totalhoras)
                    t_min = (totalhoras - t_hora) * 100
                    t_hora2 = (t_hora * 60) + t_min
                End If
                ' Compares the day text against the row's date. A match means the punch belongs to
                ' the day being measured.
                If fecha = tabla.Rows(i)("FECHAMARCACION") Then

                    tipo = tabla.Rows(i)("tipo")
                    ' The schedule is read again for each punch, using the row that covers fecha.
                    ' An empty schedule time becomes "00:00:00".
                    entradaam = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,ENTRADAAM,108),''", "HORARIO", " CAST('" & fecha & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & fecha & "' AS DATETIME)) " & _
                                              " AND CODEMPLEADO = " & codemp & " AND CODEMPRESA = " & codEmpresa & " --------", "MARTIN", 1))
                    salidaam = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,SALIDAAM,108),''", "HORARIO", " CAST('" & fecha & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & fecha & "' AS DATETIME)) " & _
                                              " AND CODEMPLEADO = " & codemp & " AND CODEMPRESA = " & codEmpresa & " --------", "MARTIN", 1))
                    entradapm = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,ENTRADAPM,108),''", "HORARIO", " CAST('" & fecha & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & fecha & "' AS DATETIME)) " & _
                                              " AND CODEMPLEADO = " & codemp & " AND CODEMPRESA = " & codEmpresa & " --------", "MARTIN", 1))
                    salidapm = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,SALIDAPM,108),''", "HORARIO", " CAST('" & fecha & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & fecha & "' AS DATETIME)) " & _
                                             " AND CODEMPLEADO = " & codemp & " AND CODEMPRESA = " & codEmpresa & " --------", "MARTIN", 1))
                    ' The punch's position chooses how it is used. Position 1 is the day's first
                    ' entry, 2 the morning exit, 3 the return from the break, 4 the afternoon
                    ' exit, and 5 and 6 an extra pair.
                    cont = cont + 1

                    Select Case cont
                        Case 1
                            ' These comparisons are between HH:mm:ss texts, which sort in time
                            ' order because every part has a fixed width.
                            If tabla.Rows(i)("HORAMARCACION") <= entradaam Then
                                ' An early entry counts only if it is at least 30 minutes before
                                ' entradaam; otherwise the entry is moved to entradaam. For
                                ' example, with entradaam 08:00, a 07:20 punch stays as 07:20, but
                                ' a 07:45 punch becomes 08:00.
                                If tabla.Rows(i)("HORAMARCACION") <= CDate(entradaam).AddMinutes(-30) Then
                                    ' A punch of type "I" or with no type starts a span. Any other
                                    ' type is stored as an end instead.
                                    If tipo = "I" Or tipo = "" Then
                                        manyana = tabla.Rows(i)("HORAMARCACION")
                                    Else
                                        tardem = tabla.Rows(i)("HORAMARCACION")
                                    End If
                                Else
                                    If tipo = "I" Or tipo = "" Then
                                        manyana = entradaam
                                    Else
                                        tardem = entradaam
                                    End If

                                End If
                            Else
                                ' A late first punch is kept as it is if it falls inside the
                                ' morning shift, or if the schedule has no morning exit
                                ' ("00:00:00"), or if it falls inside the afternoon shift.
                                ' Otherwise manyana keeps its earlier value.
                                If tabla.Rows(i)("HORAMARCACION") > entradaam And (tabla.Rows(i)("HORAMARCACION") < salidaam Or salidaam = "00:00:00") Then
                                    If tipo = "I" Or tipo = "" Then
                                        manyana = tabla.Rows(i)("HORAMARCACION")
                                    Else
                                        tardem = tabla.Rows(i)("HORAMARCACION")
                                    End If
                                ElseIf tabla.Rows(i)("HORAMARCACION") >= entradapm And tabla.Rows(i)("HORAMARCACION") < salidapm Then
                                    If tipo = "I" Or tipo = "" Then
                                        manyana = tabla.Rows(i)("HORAMARCACION")
                                    Else
                                        tardem = tabla.Rows(i)("HORAMARCACION")
                                    End If
                                End If

                            End If
                        Case 2
                            ' Worked minutes are the difference in hours times 60 plus the
                            ' difference in minutes. For 08:45 to 12:15 that is 4 * 60 + (15 - 45)
                            ' = 210. A negative minute difference is therefore fine once there is
                            ' at least an hour.
                            tardem = tabla.Rows(i)("HORAMARCACION")
                            t_hora = tardem.Hour - manyana.Hour
                            t_min = tardem.Minute - manyana.Minute
                            ' A zero hour difference stays 0, so the span is just its minute
                            ' difference.
                            If (t_hora >= 1) Then t_hora = t_hora * 60
                            If (t_hora <> 0) Or (t_min <> 0) Then
                                minutos = minutos + t_hora + t_min
                                ' detalle gets the same minutes as minutos, but it carries them
                                ' across days.
                                detalle = detalle + t_hora + t_min
                            End If
                            t_hora = Nothing
                            t_min = Nothing

                        Case 3
                            ' This punch becomes the start of the afternoon span that position 4
                            ' measures.
                            manyana = tabla.Rows(i)("HORAMARCACION")
                            t_min = manyana.Minute - tardem.Minute
                            t_hora = manyana.Hour - tardem.Hour
                            ' The scheduled break runs from salidaam to entradapm. The minutes
                            ' of the actual break beyond it are deducted. For example,
                            ' 12:00-13:00 scheduled and 12:00-14:20 taken subtracts 80.
                            t_min2 = CDate(entradapm).Minute - CDate(salidaam).Minute
                            t_hora2 = CDate(entradapm).Hour - CDate(salidaam).Hour
                            ' Only the excess over the scheduled break is subtracted. A break
                            ' shorter than the schedule adds nothing.
                            If (t_hora * 60 + t_min) > (t_hora2 * 60 + t_min2) Then
                                minutos = minutos - ((t_hora * 60 + t_min) - (t_hora2 * 60 + t_min2))
                                detalle = detalle - ((t_hora * 60 + t_min) - (t_hora2 * 60 + t_min2))
                            End If

                            t_min = Nothing
                            t_hora = Nothing
                            t_min2 = Nothing
                            t_hora2 = Nothing
                        ' An exit on or before salidapm is taken as it is. Within 30 minutes after
                        ' salidapm it counts as salidapm; later than that it is taken as it is.
                        ' For example, with salidapm 18:00, 18:20 counts as 18:00 and 18:45 stays
                        ' 18:45.
                        Case 4
                            If tabla.Rows(i)("HORAMARCACION") <= salidapm Then
                                tardem = tabla.Rows(i)("HORAMARCACION")
                            ElseIf tabla.Rows(i)("HORAMARCACION") > salidapm Then
                                tolerancia = CDate(salidapm).AddMinutes(30)
                                If tabla.Rows(i)("HORAMARCACION") > tolerancia Then
                                    tardem = tabla.Rows(i)("HORAMARCACION")
                                Else
                                    tardem = salidapm
                                End If
                            End If
                            ' Measures the afternoon span from the start that position 3 stored in
                            ' manyana.
                            t_hora = tardem.Hour - manyana.Hour
                            t_min = tardem.Minute - manyana.Minute
                            If (t_hora >= 1) Then t_hora = t_hora * 60
                            If (t_hora <> 0) Or (t_min <> 0) Then
                                minutos = minutos + t_hora + t_min
                                detalle = detalle + t_hora + t_min
                            End If
                            t_hora = Nothing
                            t_min = Nothing
                        ' A fifth punch starts a new span only if it lies between salidaam and
                        ' entradapm or inside the afternoon shift. Otherwise manyana keeps the
                        ' position-3 value.
                        Case 5
                            If (tabla.Rows(i)("HORAMARCACION") > salidaam And tabla.Rows(i)("HORAMARCACION") <= entradapm) Or (tabla.Rows(i)("HORAMARCACION") > entradapm And tabla.Rows(i)("HORAMARCACION") < salidapm) Then
                                manyana = tabla.Rows(i)("HORAMARCACION")
                            End If
                        Case 6
                            ' Same exit rules as position 4, except that an exit has to be later
                            ' than entradapm for the "taken as it is" case.
                            If tabla.Rows(i)("HORAMARCACION") > entradapm And tabla.Rows(i)("HORAMARCACION") <= salidapm Then
                                tardem = tabla.Rows(i)("HORAMARCACION")
                            ElseIf tabla.Rows(i)("HORAMARCACION") > salidapm Then
                                tolerancia = CDate(salidapm).AddMinutes(30)
                                If tabla.Rows(i)("HORAMARCACION") > tolerancia Then
                                    tardem = tabla.Rows(i)("HORAMARCACION")
                                Else
                                    tardem = salidapm
                                End If
                            End If
                            t_hora = tardem.Hour - manyana.Hour
                            t_min = tardem.Minute - manyana.Minute
                            If (t_hora >= 1) Then t_hora = t_hora * 60
                            If (t_hora <> 0) Or (t_min <> 0) Then
                                minutos = minutos + t_hora + t_min
                                detalle = detalle + t_hora + t_min
                            End If
                            t_hora = Nothing
                            t_min = Nothing
                        ' Punches at positions 7 and 8, and any beyond them, match nothing here
                        ' and add no minutes.
                        Case 7

                        Case 8

                    End Select
                Else
                    ' An exit punch dated after fecha is counted as part of the previous day's
                    ' shift. fecha is not moved forward, so further "O" punches on the new date
                    ' also come back to this branch.
                    If tabla.Rows(i)("TIPO") = "O" Then
                        entradaam = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,ENTRADAAM,108),''", "HORARIO", " CAST('" & fecha & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & fecha & "' AS DATETIME)) " & _
                                              " AND CODEMPLEADO = " & codemp & " AND CODEMPRESA = " & codEmpresa & " --------", "MARTIN", 1))
                        salidaam = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,SALIDAAM,108),''", "HORARIO", " CAST('" & fecha & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & fecha & "' AS DATETIME)) " & _
                                                  " AND CODEMPLEADO = " & codemp & " AND CODEMPRESA = " & codEmpresa & " --------", "MARTIN", 1))
                        entradapm = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,ENTRADAPM,108),''", "HORARIO", " CAST('" & fecha & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & fecha & "' AS DATETIME)) " & _
                                              " AND CODEMPLEADO = " & codemp & " AND CODEMPRESA = " & codEmpresa & " --------", "MARTIN", 1))
                        salidapm = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,SALIDAPM,108),''", "HORARIO", " CAST('" & fecha & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & fecha & "' AS DATETIME)) " & _
                                             " AND CODEMPLEADO = " & codemp & " AND CODEMPRESA = " & codEmpresa & " --------", "MARTIN", 1))
                        ' cont continues from the previous day's count, so this punch is numbered
                        ' as the next punch of that day.
                        cont = cont + 1
                        Select Case cont
                            Case 1
                                If tabla.Rows(i)("HORAMARCACION") <= entradaam Then
                                    If tabla.Rows(i)("HORAMARCACION") <= CDate(entradaam).AddMinutes(-30) Then
                                        If tipo = "I" Or tipo = "" Then
                                            manyana = tabla.Rows(i)("HORAMARCACION")
                                        Else
                                            tardem = tabla.Rows(i)("HORAMARCACION")
                                        End If
                                    Else
                                        If tipo = "I" Or tipo = "" Then
                                            manyana = entradaam
                                        Else
                                            tardem = entradaam
                                        End If

                                    End If
                                Else
                                    If tabla.Rows(i)("HORAMARCACION") > entradaam And (tabla.Rows(i)("HORAMARCACION") < salidaam Or salidaam = "00:00:00") Then
                                        If tipo = "I" Or tipo = "" Then
                                            manyana = tabla.Rows(i)("HORAMARCACION")
                                        Else
                                            tardem = tabla.Rows(i)("HORAMARCACION")
                                        End If
                                    End If

                                End If
                            Case 2
                                ' tipo still holds the previous row's type, because this branch
                                ' does not read it again. After an entry of type "I", this exit
                                ' becomes the end of the span.
                                If tipo = "O" Then
                                    manyana = tabla.Rows(i)("HORAMARCACION")
                                Else
                                    tardem = tabla.Rows(i)("HORAMARCACION")
                                End If

                                ' For example, with an entry at 22:00 and an exit at 06:30, t_hora
                                ' is 6 - 22 = -16, which is wrapped to 8, so 8 * 60 + 30 = 510
                                ' minutes.
                                t_hora = tardem.Hour - manyana.Hour
                                t_min = tardem.Minute - manyana.Minute
                                ' A negative hour difference is wrapped by 24 hours because an exit
                                ' after midnight is earlier on the clock than the entry.
                                If (t_hora < 0) Then t_hora = t_hora + 24
                                If (t_hora >= 1) Then t_hora = t_hora * 60
                                If (t_hora <> 0) Or (t_min <> 0) Then
                                    minutos = minutos + t_hora + t_min
                                    detalle = detalle + t_hora + t_min
                                End If
                        End Select
                    Else
                        ' Closes the previous day by splitting its minutes. For example, 255
                        ' minutes gives t_hfer 4 and t_mfer 15.
                        t_hfer = (minutos - (minutos Mod 60)) / 60
                        t_mfer = (minutos Mod 60)

                        ' Looks up fecha, which is still the day being closed, in FERIADOS. An
                        ' empty or "0" answer is treated as a normal day.
                        feriado = funcion.Descripcion_Tabla("ISNULL(CONVERT(VARCHAR(10),FECHA,103),'')", "FERIADOS", "FECHA", fecha, codEmpresa)
                        If feriado <> "" And feriado <> "0" Then

                            ' Recombines the split so the day's full minutes are added to
                            ' auxhoras. For example, 4 * 60 + 15 = 255.
                            t_hora2 = t_hfer * 60
                            t_min2 = t_mfer
                            auxhoras = auxhoras + t_hora2 + t_min2
                        End If

                        ' Starts the new day with no punches and no minutes.
                        cont = 0
                        minutos = Nothing
                        ' fecha has not been moved forward yet, so this reads the schedule value
                        ' of the day that was just closed.
                        totalhoras = funcion.Descripcion_Tabla("'') AS NADA, ISNULL(HORASLABORALES,0", "HORARIO", " CAST('" & fecha & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & fecha & "' AS DATETIME)) " & _
                                                 " AND CODEMPLEADO = " & codemp & " AND CODEMPRESA = " & codEmpresa & " --------", "MARTIN", 1)
                        t_hora = Convert.ToInt32(totalhoras)
                        t_min = (totalhoras - t_hora) * 100

                        t_hora2 = (t_hora * 60) + t_min

                        ' fecha and tipo now describe the new day. The schedule below is read for
                        ' that date.
                        fecha = tabla.Rows(i)("FECHAMARCACION")
                        tipo = tabla.Rows(i)("TIPO")
                        entradaam = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,ENTRADAAM,108),''", "HORARIO", " CAST('" & fecha & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & fecha & "' AS DATETIME)) " & _
                                             " AND CODEMPLEADO = " & codemp & " AND CODEMPRESA = " & codEmpresa & " --------", "MARTIN", 1))
                        salidaam = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,SALIDAAM,108),''", "HORARIO", " CAST('" & fecha & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & fecha & "' AS DATETIME)) " & _
                                                  " AND CODEMPLEADO = " & codemp & " AND CODEMPRESA = " & codEmpresa & " --------", "MARTIN", 1))
                        entradapm = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,ENTRADAPM,108),''", "HORARIO", " CAST('" & fecha & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & fecha & "' AS DATETIME)) " & _
                                                 " AND CODEMPLEADO = " & codemp & " AND CODEMPRESA = " & codEmpresa & " --------", "MARTIN", 1))
                        salidapm = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,SALIDAPM,108),''", "HORARIO", " CAST('" & fecha & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & fecha & "' AS DATETIME)) " & _
                                                 " AND CODEMPLEADO = " & codemp & " AND CODEMPRESA = " & codEmpresa & " --------", "MARTIN", 1))
                        ' The row that opened the new day is its first punch. Unlike the same-day
                        ' branch, a first punch outside the morning window leaves manyana
                        ' unchanged.
                        cont = cont + 1
                        Select Case cont
                            Case 1
                                If tabla.Rows(i)("HORAMARCACION") <= entradaam Then
                                    If tabla.Rows(i)("HORAMARCACION") <= CDate(entradaam).AddMinutes(-30) Then
                                        If tipo = "I" Or tipo = "" Then
                                            manyana = tabla.Rows(i)("HORAMARCACION")
                                        Else
                                            tardem = tabla.Rows(i)("HORAMARCACION")
                                        End If
                                    Else
                                        If tipo = "I" Or tipo = "" Then
                                            manyana = entradaam
                                        Else
                                            tardem = entradaam
                                        End If

                                    End If
                                Else
                                    If tabla.Rows(i)("HORAMARCACION") > entradaam And (tabla.Rows(i)("HORAMARCACION") < salidaam Or salidaam = "00:00:00") Then
                                        If tipo = "I" Or tipo = "" Then
                                            manyana = tabla.Rows(i)("HORAMARCACION")
                                        Else
                                            tardem = tabla.Rows(i)("HORAMARCACION")
                                        End If
                                    End If

                                End If
                        End Select
                    End If

                End If
                ' Runs after the row's own processing, so the last punch is already counted before
                ' the final day is closed.
                If i = itotal Then
                    t_hfer = (minutos - (minutos Mod 60)) / 60
                    t_mfer = (minutos Mod 60)


                    ' Applies the same holiday test to the last day, which no later date change
                    ' would otherwise close.
                    feriado = funcion.Descripcion_Tabla("ISNULL(CONVERT(VARCHAR(10),FECHA,103),'')", "FERIADOS", "FECHA", fecha, codEmpresa)
                    If feriado <> "" And feriado <> "0" Then

                        t_hora2 = t_hfer * 60
                        t_min2 = t_mfer
                        auxhoras = auxhoras + t_hora2 + t_min2
                    End If

                    ' detalle's total for the whole range is split into hours and minutes in
                    ' t_hora and t_min. The returned text uses the holiday split below instead.
                    t_hora = (detalle - (detalle Mod 60)) / 60
                    t_min = (detalle Mod 60)

                    ' For example, auxhoras 510 gives t_hora2 8 and t_min2 30, which appear as
                    ' "8,30" in the result.
                    t_hora2 = (auxhoras - (auxhoras Mod 60)) / 60
                    t_min2 = (auxhoras Mod 60)

                End If
            Next
            Dim separador As Char = "?"
            ' salario is turned into text with the current culture's number format. The caller
            ' separates the time from the salary at the "?".
            Return t_hora2 & "," & t_min2 & separador & salario
        Catch ex As Exception
            ' After showing the error, control passes through Finally and then reaches the Return
            ' 0 at the end of the method.
            MsgBox(ex.ToString)
        Finally
            ' Parameters are cleared so the shared command does not keep this call's dates. The
            ' connection is closed on every path out of the Try block.
            If cmd IsNot Nothing Then cmd.Parameters.Clear()
            ser.Cerrar(sqlc)
        End Try
        ' Reached only after an exception. Because the function returns String, the 0 is returned
        ' as "0".
        Return 0
    End Function

    ' Schedule times are kept as "HH:mm:ss" text so they compare in order with the punch
    ' times. A schedule time with no value is taken as "00:00:00".
    Private Function HoraHorario(ByVal valor As String) As String
        ' This also covers schedule columns that the lookup returned as an empty string.
        If valor = "" Then Return "00:00:00"
        ' Parsing and rewriting keeps two-digit hours, so a value such as 8:05:00 becomes 08:05:00
        ' and still compares correctly as text. A value that CDate cannot parse throws here.
        Return CDate(valor).ToString("HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture)
    End Function
End Class
