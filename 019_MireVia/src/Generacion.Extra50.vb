Imports System.Data.SqlClient

Partial Public Class Generacion

    Public Function Totalextra50(ByVal empleado As Long, ByVal codliquidacion As Long, ByVal ingresos As String, ByVal fechadesde As String, ByVal fechahasta As String, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal diaslaborales As Long, ByVal horaslaborales As Long, ByVal porcentaje As Decimal, ByVal candecimales As Integer, ByVal vacaciones As Long, ByVal diashabiles As Decimal, ByVal codEmpresa As Long) As String
        Dim dt As New DataTable
        If CDate(ingresos) > CDate(fechadesde) Then
        Else
            ingresos = fechadesde
        End If

        sql = ""
        sql = " SELECT MAX(E.CODEMPLEADO) AS CODEMPLEADO, ISNULL(MAX(E.FECHAINGRESOIPS),'') AS INGRESO, " & _
              "RTRIM(MAX(E.APELLIDO)) + ' ' + RTRIM(MAX(E.NOMBRE)) AS EMPLEADO, " & _
              " ISNULL(RTRIM(MAX(E.NUMEMPLEADO)), '') AS NUMEMPLEADO, ISNULL(RTRIM(MAX(E.LEGAJO)),'') AS LEGAJO, " & _
              " ISNULL(RTRIM(MAX(M.TIPO)),'') AS TIPO, " & _
              " ISNULL(MAX(H.TIPOAUSENCIA),0) AS TIPOAUSENCIA, " & _
              " CONVERT(VARCHAR(10),MAX(M.FECHAMARCACION),103) AS FECHAMARCACION, " & _
              "  CONVERT(VARCHAR(10),MAX(M.HORAMARCACION),108) AS HORAMARCACION,  " & _
              " Case ISNULL(MAX(E.CODTIPOSALARIO), 0) " & _
              " WHEN 1 THEN " & _
              " CASE WHEN ISNULL(DBO.FNIMPORTESALARIO(" & empleado & ", @ingresos, @fechahasta,  " & horaslaborales & _
              ", " & diaslaborales & ", 0, @fechahasta),0) = 0 THEN 0 " & _
              " ELSE " & _
              " ISNULL(DBO.FNIMPORTESALARIO(" & empleado & ", @ingresos, @fechahasta,  " & horaslaborales & _
              ", " & diaslaborales & ", 0, @fechahasta),0) / (" & horaslaborales & " * " & diaslaborales & ")  END " & _
              " WHEN 2 THEN  " & _
              " CASE WHEN ISNULL((SELECT SUM(S.IMPORTE) FROM SALARIO S  WHERE S.CODEMPLEADO = " & empleado & _
              "  AND @ingresos BETWEEN S.FECHAVIGENCIADESDE AND ISNULL(S.FECHAVIGENCIAHASTA, @fechahasta)  " & _
              " AND ISNULL(S.FECHAVIGENCIAHASTA, @fechahasta) <= @fechahasta" & _
              "),0) = 0 THEN 0  " & _
              " ELSE " & _
              " ISNULL((SELECT SUM(S.IMPORTE) FROM SALARIO S  WHERE S.CODEMPLEADO = " & empleado & _
              "  AND @ingresos BETWEEN S.FECHAVIGENCIADESDE AND ISNULL(S.FECHAVIGENCIAHASTA, @fechahasta) " & _
              " AND ISNULL(S.FECHAVIGENCIAHASTA, @fechahasta) <= @fechahasta),0) " & _
              " END " & _
              " ELSE ISNULL((SELECT SUM(S.IMPORTE) FROM SALARIO S  WHERE S.CODEMPLEADO = " & empleado & _
              "  AND @ingresos BETWEEN S.FECHAVIGENCIADESDE AND ISNULL(S.FECHAVIGENCIAHASTA, @fechahasta) " & _
              " AND ISNULL(S.FECHAVIGENCIAHASTA, @fechahasta) <= @fechahasta),0) " & _
              " END AS SALARIO  " & _
              " FROM MARCACIONES M " & _
              " INNER JOIN EMPLEADO E ON " & _
              " M.CODEMPLEADO = E.CODEMPLEADO " & _
              " INNER JOIN HORARIO H ON E.CODEMPLEADO = H.CODEMPLEADO " & _
              " WHERE M.CODEMPRESA = " & codEmpresa & _
              " AND E.CODEMPLEADO = " & empleado & _
              "  AND M.FECHAMARCACION BETWEEN @ingresos" & _
              " AND @fechahasta " & _
              " GROUP BY NUMEMPLEADO, CAST(FECHAMARCACION AS DATETIME), CAST(HORAMARCACION AS DATETIME) " & _
              " ORDER BY CAST(FECHAMARCACION AS DATETIME), CAST(HORAMARCACION AS DATETIME) "


        Dim exadescontada As Decimal
        Dim empleg1, fech1, ingreso, em1 As String
        Dim ext1, exa2, ext2 As Decimal
        Dim i As Integer
        Dim tiempotrabajado As Integer = 0

        Try
            ser.Abrir(sqlc)
            cmd.Connection = sqlc
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.Add("@ingresos", SqlDbType.VarChar).Value = ingresos
            cmd.Parameters.Add("@fechahasta", SqlDbType.VarChar).Value = fechahasta
            da = New SqlDataAdapter(cmd)
            Try
                da.Fill(dt)
            Finally
                cmd.Parameters.Clear()
                ser.Cerrar(sqlc)
            End Try
            i = 0
            Dim hora20 As Date = "20:00:00"
            Dim hora06 As Date = "06:00:00"
            Dim tm1, tma, tm, tm2, tad, q, r As Date
            Dim horaE1, horaE2, tipo As String
            Dim total, faltantes As Decimal
            Dim diferenciaH, diferenciaM As Decimal
            Dim dif1H, dif1M As Decimal
            Dim totalH, restahora, hora48, auxHoraA1, auxHoraL1, auxHoraA2, auxHoraL2, t50descontadamin, t50restadosmin As Decimal
            Dim salidaau1, salidaau As String
            Dim total50descontados As Decimal = 0
            Dim total50restados As Decimal = 0
            Dim dif2, dif2M, dif2H, dif3H, dif3M, dif0H, dif0M, dif4H, dif4M, dif5M, dif5H, totalC50, hab As Decimal
            Dim feriado As String
            Dim separador As Char
            Dim dias50, ausencia2, totalh50, horasHorario, salario As Decimal
            For i = 0 To dt.Rows.Count - 1

                Dim cont As Integer = dt.Rows.Count - 1
                If i = 0 Then

                    empleg1 = dt.Rows(i)("CODEMPLEADO")

                    em1 = dt.Rows(i)("NUMEMPLEADO")
                    em1 = dt.Rows(i)("EMPLEADO")
                    ingreso = dt.Rows(i)("INGRESO")
                    salario = dt.Rows(i)("SALARIO")
                    '================================================================================================
                    fech1 = dt.Rows(i)("FECHAMARCACION")
                    horasHorario = funcion.Descripcion_Tabla("'') AS NADA, ISNULL(HORASLABORALES,0", "HORARIO", _
                                                " CAST('" & fech1 & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, " & _
                                                "CAST( '" & fech1 & "' AS DATETIME)) " & _
                                                " AND CODEMPLEADO = " & empleg1 & " AND CODEMPRESA = " & codEmpresa & _
                                                " --------", "CALTAVEL", 1)

                    auxHoraL1 = Math.Truncate(horasHorario)
                    auxHoraA1 = (horasHorario - auxHoraL1) * 100
                    hora48 = auxHoraL1 * 60 + auxHoraA1
                    tiempotrabajado = 0
                End If
                '===============================================================================
                If fech1 = dt.Rows(i)("FECHAMARCACION") Then
                    tipo = dt.Rows(i)("TIPO")
                    '-------------------------------------------------------
                    horaE1 = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,ENTRADAAM,108),''", "HORARIO", _
                                                " CAST('" & fech1 & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, " & _
                                                "CAST( '" & fech1 & "' AS DATETIME)) " & _
                                                " AND CODEMPLEADO = " & empleg1 & " AND CODEMPRESA = " & codEmpresa & _
                                                " --------", "CALTAVEL", 1))
                    salidaau1 = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,SALIDAAM,108),''", "HORARIO", _
                                                " CAST('" & fech1 & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, " & _
                                                "CAST( '" & fech1 & "' AS DATETIME)) " & _
                                                " AND CODEMPLEADO = " & empleg1 & " AND CODEMPRESA = " & codEmpresa & _
                                                " --------", "CALTAVEL", 1))
                    horaE2 = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,ENTRADAPM,108),''", "HORARIO", _
                                                " CAST('" & fech1 & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, " & _
                                                "CAST( '" & fech1 & "' AS DATETIME)) " & _
                                               " AND CODEMPLEADO = " & empleg1 & " AND CODEMPRESA = " & codEmpresa & _
                                               " --------", "CALTAVEL", 1))
                    salidaau = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,SALIDAPM,108),''", "HORARIO", _
                                               " CAST('" & fech1 & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, " & _
                                               "CAST( '" & fech1 & "' AS DATETIME)) " & _
                                              " AND CODEMPLEADO = " & empleg1 & " AND CODEMPRESA = " & codEmpresa & _
                                              " --------", "CALTAVEL", 1))


                    tiempotrabajado = tiempotrabajado + 1
                    Select Case tiempotrabajado
                        Case 1

                            '1er marcacion
                            '-------------------------------------------------------------------------------------
                            If dt.Rows(i)("HORAMARCACION") <= horaE1 Then
                                'si es entrada am 
                                If dt.Rows(i)("HORAMARCACION") <= CDate(horaE1).AddMinutes(-30) Then
                                    'si es entrada am menor o igual a 30 min de la entrada am del horairo
                                    '1-1
                                    If tipo = "I" Or tipo = "" Then
                                        tm = dt.Rows(i)("HORAMARCACION")
                                    Else
                                        tm1 = dt.Rows(i)("HORAMARCACION")
                                    End If
                                Else
                                    '1-2
                                    If tipo = "I" Or tipo = "" Then
                                        tm = horaE1
                                    Else
                                        tm1 = horaE1
                                    End If
                                End If
                            ElseIf (dt.Rows(i)("HORAMARCACION") > horaE1) And (dt.Rows(i)("HORAMARCACION") < salidaau1 Or salidaau1 = "00:00:00") Then
                                'si es entrada am entre la entradaam y la salidaam del horario
                                '1-3
                                If tipo = "I" Or tipo = "" Then
                                    tm = dt.Rows(i)("HORAMARCACION")
                                Else
                                    tm1 = dt.Rows(i)("HORAMARCACION")
                                End If
                            End If
                            'Nocturna
                            If dt.Rows(i)("HORAMARCACION") < hora06.AddMinutes(-30) Then
                                'si es entrada am menor  30 min de las 06 am
                                '1-4  
                                If dt.Rows(i)("HORAMARCACION") >= horaE1 Then
                                    tma = dt.Rows(i)("HORAMARCACION")
                                Else
                                    tma = horaE1
                                End If
                            End If
                            '-------------------------------------------------------------------------------------
                            'todas las otras marcaciones
                        Case 2
                            '2-1
                            tm1 = dt.Rows(i)("HORAMARCACION")
                            diferenciaH = tm1.Hour - tm.Hour
                            diferenciaM = tm1.Minute - tm.Minute

                            If diferenciaH < 0 Then
                                diferenciaH = diferenciaH * -1
                            End If
                            If diferenciaH >= 1 Then
                                diferenciaH = diferenciaH * 60
                            End If
                            If diferenciaH <> 0 Or diferenciaM <> 0 Then
                                total = total + diferenciaH + diferenciaM
                                faltantes = faltantes + diferenciaH + diferenciaM
                            End If
                            diferenciaH = 0
                            diferenciaM = 0

                            'Nocturna
                            dif2H = 0
                            dif2M = 0
                            If tma <> "00:00:00" Then
                                If dt.Rows(i)("HORAMARCACION") > hora06 And dt.Rows(i)("HORAMARCACION") < hora20 Then
                                    'si es entrada am entre la entradaam y la salidaam del horario
                                    '2-10
                                    If tma > hora06 Then
                                        tad = tma
                                    Else
                                        tad = hora06
                                    End If

                                    dif1H = tad.Hour - tma.Hour
                                    dif1M = tad.Minute - tma.Minute

                                ElseIf dt.Rows(i)("HORAMARCACION") > hora20 Then
                                    '2-11
                                    If tm > hora20 Then
                                        tma = tm
                                    Else
                                        tma = hora20
                                    End If
                                    tad = dt.Rows(i)("HORAMARCACION")
                                    dif1H = tad.Hour - tma.Hour
                                    dif1M = tad.Minute - tma.Minute
                                Else
                                    'si es entrada am antes salida am del horario
                                    '2-12
                                    tad = dt.Rows(i)("HORAMARCACION")
                                    dif1H = tad.Hour - tma.Hour
                                    dif1M = tad.Minute - tma.Minute
                                End If
                                If dif1H >= 1 Then
                                    dif1H = dif1H * 60
                                End If
                                If dif1H <> 0 Or dif1M <> 0 Then
                                    totalH = totalH + dif1H + dif1M
                                    restahora = restahora + dif1H + dif1M
                                End If

                                dif1H = 0
                                dif1M = 0

                                tma = hora06
                                tad = hora06
                            Else
                                If tm1 > hora20 Then
                                    tma = hora20
                                    tad = tm1
                                    dif1H = tad.Hour - tma.Hour
                                    dif1M = tad.Minute - tma.Minute
                                    If dif1H >= 1 Then
                                        dif1H = dif1H * 60
                                    End If
                                    If dif1H <> 0 Or dif1M <> 0 Then
                                        totalH = totalH + dif1H + dif1M
                                        restahora = restahora + dif1H + dif1M
                                    End If

                                    dif1H = 0
                                    dif1M = 0

                                    tma = hora06
                                    tad = hora06
                                End If
                            End If

                        Case 3
                            'por si trabaja doble turno
                            '3-1
                            tm = dt.Rows(i)("HORAMARCACION")
                            diferenciaM = tm.Minute - tm1.Minute
                            diferenciaH = tm.Hour - tm1.Hour

                            auxHoraL2 = CDate(horaE2).Hour - CDate(salidaau1).Hour
                            auxHoraA2 = CDate(horaE2).Minute - CDate(salidaau1).Minute
                            If (diferenciaH * 60 + diferenciaM) > (auxHoraL2 * 60 + auxHoraA2) Then
                                total = total - ((diferenciaH * 60 + diferenciaM) - (auxHoraL2 * 60 + auxHoraA2))
                                faltantes = faltantes - ((diferenciaH * 60 + diferenciaM) - (auxHoraL2 * 60 + auxHoraA2))
                            End If
                            diferenciaM = 0
                            auxHoraA2 = 0
                            diferenciaH = 0
                            auxHoraL2 = 0

                            '3-2
                            If dt.Rows(i)("HORAMARCACION") < hora06.AddMinutes(-30) Then
                                'si es entrada am menor o igual a 30 min de la entrada am del horairo
                                If dt.Rows(i)("HORAMARCACION") >= horaE1 Then
                                    tma = dt.Rows(i)("HORAMARCACION")
                                Else
                                    tma = horaE1
                                End If
                            End If
                        Case 4
                            If dt.Rows(i)("HORAMARCACION") <= salidaau Then
                                'si es entrada am menor o igual a 30 min de la entrada am del horairo
                                '4-1
                                tm1 = dt.Rows(i)("HORAMARCACION")
                            ElseIf dt.Rows(i)("HORAMARCACION") > salidaau Then
                                tm2 = CDate(salidaau).AddMinutes(30)
                                If dt.Rows(i)("HORAMARCACION") > tm2 Then
                                    tm1 = dt.Rows(i)("HORAMARCACION")
                                Else
                                    tm1 = salidaau
                                End If
                            End If

                            diferenciaH = tm1.Hour - tm.Hour
                            diferenciaM = tm1.Minute - tm.Minute

                            If diferenciaH >= 1 Then
                                diferenciaH = diferenciaH * 60
                            End If
                            If diferenciaH <> 0 Or diferenciaM <> 0 Then
                                total = total + diferenciaH + diferenciaM
                                faltantes = faltantes + diferenciaH + diferenciaM
                            End If
                            diferenciaH = 0
                            diferenciaM = 0
                            'Nocturna
                            '4-1c
                            If dt.Rows(i)("HORAMARCACION") > hora06 And dt.Rows(i)("HORAMARCACION") < hora20 Then
                                'si es entrada am entre la entradaam y la salidaam del horario
                                tad = hora06
                                tma = hora06
                                dif1H = tad.Hour - tma.Hour
                                dif1M = tad.Minute - tma.Minute
                            ElseIf dt.Rows(i)("HORAMARCACION") > hora20 Then
                                'si es entrada am entre la entradaam y la salidaam del horario
                                If tm > hora20 Then
                                    tma = tm
                                Else
                                    tma = hora20
                                End If
                                tad = dt.Rows(i)("HORAMARCACION")
                                dif1H = tad.Hour - tma.Hour
                                dif1M = tad.Minute - tma.Minute
                            Else
                                'si es entrada am antes salida am del horario
                                tad = dt.Rows(i)("HORAMARCACION")
                                dif1H = tad.Hour - tma.Hour
                                dif1M = tad.Minute - tma.Minute
                            End If
                            If dif1H >= 1 Then
                                dif1H = dif1H * 60
                            End If
                            If dif1H <> 0 Or dif1M <> 0 Then
                                totalH = totalH + dif1H + dif1M
                                restahora = restahora + dif1H + dif1M
                            End If
                            dif1H = 0
                            dif1M = 0
                        Case 5
                            'si tipo I es entrada del tipo del horario y marcacion
                            '5-1
                            If (dt.Rows(i)("HORAMARCACION") > salidaau1 And dt.Rows(i)("HORAMARCACION") <= horaE2) Or (dt.Rows(i)("HORAMARCACION") > horaE2 And dt.Rows(i)("HORAMARCACION") < salidaau) Then
                                tm = dt.Rows(i)("HORAMARCACION")
                            End If

                            If dt.Rows(i)("HORAMARCACION") < hora06.AddMinutes(-30) Then
                                'si es entrada am menor o igual a 30 min de la entrada am del horairo
                                If dt.Rows(i)("HORAMARCACION") >= horaE1 Then
                                    tma = dt.Rows(i)("HORAMARCACION")
                                Else
                                    tma = horaE1
                                End If
                            End If

                        Case 6
                            'si tipo O es entrada del tipo del horario y marcacion
                            'si es segunda salida
                            '6-1
                            If dt.Rows(i)("HORAMARCACION") > horaE2 And dt.Rows(i)("HORAMARCACION") <= salidaau Then
                                'si es entrada pm y salida pm
                                tm1 = dt.Rows(i)("HORAMARCACION")
                            ElseIf dt.Rows(i)("HORAMARCACION") > salidaau Then
                                tm2 = CDate(salidaau).AddMinutes(30)
                                If dt.Rows(i)("HORAMARCACION") > tm2 Then
                                    tm1 = dt.Rows(i)("HORAMARCACION")
                                Else
                                    tm1 = salidaau
                                End If
                            End If

                            diferenciaH = tm1.Hour - tm.Hour
                            diferenciaM = tm1.Minute - tm.Minute

                            If diferenciaH >= 1 Then
                                diferenciaH = diferenciaH * 60
                            End If
                            If diferenciaH <> 0 Or diferenciaM <> 0 Then
                                total = total + diferenciaH + diferenciaM
                                faltantes = faltantes + diferenciaH + diferenciaM
                            End If
                            diferenciaH = 0
                            diferenciaM = 0
                        Case 7

                        Case 8

                    End Select
                Else
                    'siguiente dia
                    If dt.Rows(i)("TIPO") = "O" Then
                        horaE1 = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,ENTRADAAM,108),''", "HORARIO", _
                                                " CAST('" & fech1 & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, " & _
                                                "CAST( '" & fech1 & "' AS DATETIME)) " & _
                                                " AND CODEMPLEADO = " & empleg1 & " AND CODEMPRESA = " & codEmpresa & _
                                                " --------", "CALTAVEL", 1))
                        salidaau1 = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,SALIDAAM,108),''", "HORARIO", _
                                                " CAST('" & fech1 & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, " & _
                                                "CAST( '" & fech1 & "' AS DATETIME)) " & _
                                                " AND CODEMPLEADO = " & empleg1 & " AND CODEMPRESA = " & codEmpresa & _
                                                " --------", "CALTAVEL", 1))
                        horaE2 = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,ENTRADAPM,108),''", "HORARIO", _
                                                " CAST('" & fech1 & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, " & _
                                                "CAST( '" & fech1 & "' AS DATETIME)) " & _
                                               " AND CODEMPLEADO = " & empleg1 & " AND CODEMPRESA = " & codEmpresa & _
                                               " --------", "CALTAVEL", 1))
                        salidaau = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,SALIDAPM,108),''", "HORARIO", _
                                               " CAST('" & fech1 & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, " & _
                                               "CAST( '" & fech1 & "' AS DATETIME)) " & _
                                              " AND CODEMPLEADO = " & empleg1 & " AND CODEMPRESA = " & codEmpresa & _
                                              " --------", "CALTAVEL", 1))


                        tiempotrabajado = tiempotrabajado + 1
                        Select Case tiempotrabajado
                            Case 1

                                '1er marcacion
                                '-------------------------------------------------------------------------------------
                                If dt.Rows(i)("HORAMARCACION") <= horaE1 Then
                                    'si es entrada am 
                                    If dt.Rows(i)("HORAMARCACION") <= CDate(horaE1).AddMinutes(-30) Then
                                        'si es entrada am menor o igual a 30 min de la entrada am del horairo
                                        '1-1
                                        If tipo = "I" Or tipo = "" Then
                                            tm = dt.Rows(i)("HORAMARCACION")
                                        Else
                                            tm1 = dt.Rows(i)("HORAMARCACION")
                                        End If
                                    Else
                                        '1-2
                                        If tipo = "I" Or tipo = "" Then
                                            tm = horaE1
                                        Else
                                            tm1 = horaE1
                                        End If
                                    End If
                                ElseIf (dt.Rows(i)("HORAMARCACION") > horaE1) And (dt.Rows(i)("HORAMARCACION") < salidaau1 Or salidaau1 = "00:00:00") Then
                                    'si es entrada am entre la entradaam y la salidaam del horario
                                    '1-3
                                    If tipo = "I" Or tipo = "" Then
                                        tm = dt.Rows(i)("HORAMARCACION")
                                    Else
                                        tm1 = dt.Rows(i)("HORAMARCACION")
                                    End If
                                End If

                                If dt.Rows(i)("HORAMARCACION") < hora06.AddMinutes(-30) Then
                                    'si es entrada am menor o igual a 30 min de la entrada am del horairo
                                    '1-4   
                                    If dt.Rows(i)("HORAMARCACION") >= horaE1 Then
                                        If tipo = "I" Or tipo = "" Then
                                            tma = dt.Rows(i)("HORAMARCACION")
                                        Else
                                            tad = dt.Rows(i)("HORAMARCACION")
                                        End If
                                    Else
                                        If tipo = "I" Or tipo = "" Then
                                            tma = horaE1
                                        Else
                                            tad = horaE1
                                        End If
                                    End If
                                End If
                                '-------------------------------------------------------------------------------------
                                'todas las otras marcaciones
                            Case 2
                                'si tipo es salida del tipo del horario y marcacion
                                '2-1c
                                If tipo = "O" Then
                                    tm = dt.Rows(i)("HORAMARCACION")
                                Else
                                    tm1 = dt.Rows(i)("HORAMARCACION")
                                End If
                                diferenciaH = tm1.Hour - tm.Hour
                                diferenciaM = tm1.Minute - tm.Minute

                                If diferenciaH < 0 Then
                                    diferenciaH = diferenciaH + 24
                                End If
                                If diferenciaH >= 1 Then
                                    diferenciaH = diferenciaH * 60
                                End If
                                If diferenciaH <> 0 Or diferenciaM <> 0 Then
                                    total = total + diferenciaH + diferenciaM
                                    faltantes = faltantes + diferenciaH + diferenciaM
                                End If
                                'Nocturna
                                '2-13c
                                If CDate(horaE1) > hora20 Then
                                    q = CDate(horaE1)
                                Else
                                    q = CDate(CStr(hora20))
                                End If
                                If CDate(salidaau) > hora06 Then
                                    r = CDate(CStr(hora06))
                                Else
                                    r = CDate(salidaau)
                                End If
                                dif2H = q.Hour - r.Hour
                                dif2M = q.Minute - r.Minute
                                If dif2H < 0 Then
                                    dif2H = dif2H * -1
                                Else
                                    If dif2H > 10 Then
                                        dif2H = 10
                                    End If
                                End If
                                If dif2H >= 1 Then
                                    dif2H = dif2H * 60
                                End If
                                dif2 = dif2H + dif2M
                                totalH = totalH + dif2
                                restahora = restahora + dif2

                                diferenciaH = 0
                                diferenciaM = 0
                                dif2H = 0
                                dif2M = 0
                        End Select
                    Else
                        'si hay mas de dos marcaciones
                        '2-0Q
                        '-------------------------------------------------------------------------

                        '--------------------------------------------------------------------------------------------------------
                        ' MINUTOS 30 DESCONTADOS --------------------------------------------
                        exadescontada = (total - (total Mod 60)) / 60
                        ext1 = total Mod 60
                        feriado = funcion.Descripcion_Tabla("ISNULL(CONVERT(VARCHAR(10),FECHA,103),'')", "FERIADOS", "FECHA", fech1, codEmpresa)
                        If CDate(fech1).DayOfWeek = DayOfWeek.Sunday Then

                        Else
                            If feriado = fech1 Then
                                hab = exadescontada * 60
                                dias50 = ext1
                                total50descontados = total50descontados + hab + dias50

                                If tipo = "" Then
                                    restahora = restahora - totalH
                                    totalH = totalH - totalH
                                End If
                            Else
                                If total >= (hora48 + 30) Then
                                    t50descontadamin = (exadescontada - auxHoraL1) * 60
                                    t50restadosmin = ext1 - auxHoraA1
                                    total50restados = total50restados + t50descontadamin + t50restadosmin
                                End If
                            End If
                        End If
                        tiempotrabajado = 0
                        total = 0
                        ' MINUTOS 30 DESCONTADOS --------------------------------------------
                        fech1 = dt.Rows(i)("FECHAMARCACION")
                        horasHorario = funcion.Descripcion_Tabla("'') AS NADA, ISNULL(HORASLABORALES,0", "HORARIO", _
                                                " CAST('" & fech1 & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, " & _
                                                "CAST( '" & fech1 & "' AS DATETIME)) " & _
                                                " AND CODEMPLEADO = " & empleg1 & " AND CODEMPRESA = " & codEmpresa & _
                                                " --------", "CALTAVEL", 1)

                        auxHoraL1 = Math.Truncate(horasHorario)
                        auxHoraA1 = (horasHorario - auxHoraL1) * 100
                        hora48 = auxHoraL1 * 60 + auxHoraA1

                        tipo = dt.Rows(i)("TIPO")
                        '-------------------------------------------------------
                        horaE1 = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,ENTRADAAM,108),''", "HORARIO", _
                                                " CAST('" & fech1 & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, " & _
                                                "CAST( '" & fech1 & "' AS DATETIME)) " & _
                                                " AND CODEMPLEADO = " & empleg1 & " AND CODEMPRESA = " & codEmpresa & _
                                                " --------", "CALTAVEL", 1))
                        salidaau1 = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,SALIDAAM,108),''", "HORARIO", _
                                                " CAST('" & fech1 & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, " & _
                                                "CAST( '" & fech1 & "' AS DATETIME)) " & _
                                                " AND CODEMPLEADO = " & empleg1 & " AND CODEMPRESA = " & codEmpresa & _
                                                " --------", "CALTAVEL", 1))
                        horaE2 = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,ENTRADAPM,108),''", "HORARIO", _
                                                " CAST('" & fech1 & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, " & _
                                                "CAST( '" & fech1 & "' AS DATETIME)) " & _
                                               " AND CODEMPLEADO = " & empleg1 & " AND CODEMPRESA = " & codEmpresa & _
                                               " --------", "CALTAVEL", 1))
                        salidaau = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,SALIDAPM,108),''", "HORARIO", _
                                               " CAST('" & fech1 & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, " & _
                                               "CAST( '" & fech1 & "' AS DATETIME)) " & _
                                              " AND CODEMPLEADO = " & empleg1 & " AND CODEMPRESA = " & codEmpresa & _
                                              " --------", "CALTAVEL", 1))


                        tiempotrabajado = tiempotrabajado + 1

                        Select Case tiempotrabajado
                            Case 1

                                '1er marcacion
                                '-------------------------------------------------------------------------------------
                                If dt.Rows(i)("HORAMARCACION") <= horaE1 Then
                                    'si es entrada am 
                                    If dt.Rows(i)("HORAMARCACION") <= CDate(horaE1).AddMinutes(-30) Then
                                        'si es entrada am menor o igual a 30 min de la entrada am del horairo
                                        '1-1
                                        If tipo = "I" Or tipo = "" Then
                                            tm = dt.Rows(i)("HORAMARCACION")
                                        Else
                                            tm1 = dt.Rows(i)("HORAMARCACION")
                                        End If
                                    Else
                                        '1-2
                                        If tipo = "I" Or tipo = "" Then
                                            tm = horaE1
                                        Else
                                            tm1 = horaE1
                                        End If
                                    End If
                                ElseIf (dt.Rows(i)("HORAMARCACION") > horaE1) And (dt.Rows(i)("HORAMARCACION") < salidaau1 Or salidaau1 = "00:00:00") Then
                                    'si es entrada am entre la entradaam y la salidaam del horario
                                    '1-3
                                    If tipo = "I" Or tipo = "" Then
                                        tm = dt.Rows(i)("HORAMARCACION")
                                    Else
                                        tm1 = dt.Rows(i)("HORAMARCACION")
                                    End If
                                End If

                                If dt.Rows(i)("HORAMARCACION") < hora06.AddMinutes(-30) Then
                                    'si es entrada am menor o igual a 30 min de la entrada am del horairo
                                    '1-4   
                                    If dt.Rows(i)("HORAMARCACION") >= horaE1 Then
                                        tma = dt.Rows(i)("HORAMARCACION")
                                    Else
                                        tma = horaE1
                                    End If
                                End If
                        End Select

                    End If
                End If

                If i = cont Then
                    'total marca
                    t50descontadamin = 0
                    t50restadosmin = 0
                    ' MINUTOS 30 DESCONTADOS --------------------------------------------
                    exadescontada = (total - (total Mod 60)) / 60
                    ext1 = total Mod 60
                    feriado = funcion.Descripcion_Tabla("ISNULL(CONVERT(VARCHAR(10),FECHA,103),'')", "FERIADOS", "FECHA", fech1, codEmpresa)
                    If CDate(fech1).DayOfWeek = DayOfWeek.Sunday Then

                    Else
                        If feriado = fech1 Then
                            hab = exadescontada * 60
                            dias50 = ext1
                            total50descontados = total50descontados + hab + dias50

                        Else
                            If total >= (hora48 + 30) Then
                                t50descontadamin = (exadescontada - auxHoraL1) * 60
                                t50restadosmin = ext1 - auxHoraA1
                            End If
                        End If
                    End If

                    If (t50descontadamin + t50restadosmin) > totalH Then
                        total50restados = total50restados + t50descontadamin + t50restadosmin - restahora
                    Else
                        total50restados = total50restados + t50descontadamin + t50restadosmin
                    End If

                    exa2 = (faltantes - (faltantes Mod 60)) / 60
                    ext2 = faltantes Mod 60
                    '-----------------------------
                    Dim diashabil As Decimal
                    If CDate(ingreso) > CDate(fechadesde) Then
                        Dim diastrabajados As String
                        diastrabajados = dias(fechadesde, CDate(fechahasta), codEmpresa)
                        diashabil = CDbl(diastrabajados) - CDbl(dias(fechadesde, CDate(ingreso).AddDays(-1), codEmpresa))
                    Else
                        diashabil = dias(fechadesde, CDate(fechahasta), codEmpresa)
                    End If
                    ausencia2 = funcion.Descripcion_Tabla("'') AS NADA, ISNULL(SUM(MDE.DIAS),0", "MOVISUELDODETALLE MDE INNER JOIN MOVISUELDO MS ON MDE.CODMOVI = MS.CODMOVI", _
                                                          "MDE.CODEMPLEADO = " & empleg1 & "  AND MS.CODTIPOMOV = " & vacaciones & " AND MS.FECHAMOVI BETWEEN '" & fechadesde & _
                                                          "' AND '" & fechahasta & "' AND MS.CODEMPRESA = " & codEmpresa & " --------", "CALTAVEL", 1)


                    If dt.Rows(i)("TIPOAUSENCIA") = 0 Then
                        If horasHorario = 7.3 Then
                            horasHorario = 7.5
                        End If
                        If horasHorario = 12 Or horasHorario = 7.5 Or horasHorario = 9 Or horasHorario > 9.3 Then
                            If faltantes <= (((diashabil - ausencia2) * horasHorario) * 60) Then
                                total50restados = 0
                                totalh50 = faltantes
                            Else
                                totalh50 = (((diashabil - ausencia2) * horasHorario) * 60)
                            End If

                        Else
                            If faltantes >= (((diashabil - ausencia2) * horaslaborales) * 60) Then
                                totalh50 = (((diashabil - ausencia2) * horaslaborales) * 60)
                            Else
                                restahora = 0
                                total50restados = 0
                                totalh50 = faltantes
                            End If

                        End If
                    Else
                        If fechadesde = fechahasta Then

                        Else
                            total50restados = 0
                        End If

                    End If

                    '-----------------------------
                    dif0H = (total50restados - (total50restados Mod 60)) / 60
                    dif0M = total50restados Mod 60

                    dif4H = (total50descontados - (total50descontados Mod 60)) / 60
                    dif4M = total50descontados Mod 60
                    dif5H = (restahora - (restahora Mod 60)) / 60
                    dif5M = restahora Mod 60
                    dif3H = ((totalh50 - restahora) - (totalh50 - restahora) Mod 60) / 60
                    dif3M = (totalh50 - restahora) Mod 60

                    totalC50 = total50restados + total50descontados + (dif3H * 60) + dif3M + restahora

                    If faltantes < totalC50 Then
                        If total50restados >= faltantes - totalC50 Then
                            total50restados = total50restados + (faltantes - totalC50)
                            dif0H = (total50restados - (total50restados Mod 60)) / 60
                            dif0M = total50restados Mod 60
                        End If
                    End If
                End If

            Next
            separador = "?"
            If dif0H < 0 Then
                dif0H = 0
            End If

            If dif0M < 0 Then
                dif0M = 0
            End If


            Return CInt(dif0H) & "," & CInt(dif0M) & separador & salario

        Catch es As Exception
            MsgBox(es.ToString)
        Finally

        End Try

        Return 0
    End Function

End Class
