Imports System.Data.SqlClient

Partial Public Class Generacion

#Region "Calcula los Minutos de Trabajo en el Horario Partido"
    Public Function Totalextra30(ByVal empleado As Long, _
                                 ByVal codliquidacion As Long, _
                                 ByVal ingreso As String, _
                                 ByVal fechadesde As String, _
                                 ByVal fechahasta As String, _
                                 ByVal mensual As Long, _
                                 ByVal destajo As Long, _
                                 ByVal jornal As Long, _
                                 ByVal diaslaborales As Long, _
                                 ByVal horaslaborales As Long, _
                                 ByVal porcentaje As Decimal, _
                                 ByVal candecimales As Integer, _
                                 ByVal diashabiles As Decimal, _
                                 ByVal vacaciones As Long, _
                                 ByVal codEmpresa As Long) As String

        If CDate(ingreso) < CDate(fechadesde) Then ingreso = fechadesde

        Dim dtMarcaciones As New DataTable

        sql = ""
        sql = " SELECT MAX(E.CODEMPLEADO) AS CODEMPLEADO, RTRIM(MAX(E.APELLIDO)) + ' ' + RTRIM(MAX(E.NOMBRE)) AS EMPLEADO,  ISNULL(RTRIM(MAX(E.NUMEMPLEADO)), '') AS NUMEMPLEADO, ISNULL(RTRIM(MAX(E.LEGAJO)),'') AS LEGAJO,  ISNULL(RTRIM(MAX(M.TIPO)),'') AS TIPO,  ISNULL(MAX(H.TIPOAUSENCIA),0) AS TIPOAUSENCIA,  CONVERT(VARCHAR(10),MAX(M.FECHAMARCACION),103) AS FECHAMARCACION,   CONVERT(VARCHAR(10),MAX(M.HORAMARCACION),108) AS HORAMARCACION,   Case ISNULL(MAX(E.CODTIPOSALARIO), 0)  WHEN 1 THEN  CASE WHEN ISNULL(DBO.FNIMPORTESALARIO(" & empleado & ", @ingreso, @fechahasta,  " & horaslaborales & ", " & diaslaborales & ", 0,@fechahasta),0) = 0 THEN 0  ELSE  ISNULL(DBO.FNIMPORTESALARIO(" & empleado & ", @ingreso, @fechahasta,  " & horaslaborales & ", " & diaslaborales & ", 0, @fechahasta),0) / (" & horaslaborales & " * " & diaslaborales & ")  END  WHEN 2 THEN   CASE WHEN ISNULL((SELECT SUM(S.IMPORTE) FROM SALARIO S  WHERE S.CODEMPLEADO = " & empleado & "  AND @ingreso BETWEEN S.FECHAVIGENCIADESDE AND ISNULL(S.FECHAVIGENCIAHASTA,@fechahasta)   AND ISNULL(S.FECHAVIGENCIAHASTA,@fechahasta) <= @fechahasta),0) = 0 THEN 0   ELSE  ISNULL((SELECT SUM(S.IMPORTE) FROM SALARIO S  WHERE S.CODEMPLEADO = " & empleado & "  AND @ingreso BETWEEN S.FECHAVIGENCIADESDE AND ISNULL(S.FECHAVIGENCIAHASTA,@fechahasta)  AND ISNULL(S.FECHAVIGENCIAHASTA,@fechahasta) <= @fechahasta),0)  END  ELSE ISNULL((SELECT SUM(S.IMPORTE) FROM SALARIO S  WHERE S.CODEMPLEADO = " & empleado & "  AND @ingreso BETWEEN S.FECHAVIGENCIADESDE AND ISNULL(S.FECHAVIGENCIAHASTA,@fechahasta)  AND ISNULL(S.FECHAVIGENCIAHASTA,@fechahasta) <= @fechahasta),0)  END AS SALARIO   FROM MARCACIONES M  INNER JOIN EMPLEADO E ON  M.CODEMPLEADO = E.CODEMPLEADO  INNER JOIN HORARIO H ON E.CODEMPLEADO = H.CODEMPLEADO  WHERE M.CODEMPRESA = " & codEmpresa & " AND E.CODEMPLEADO = " & empleado & "  AND M.FECHAMARCACION BETWEEN @ingreso AND @fechahasta  GROUP BY NUMEMPLEADO, CAST(FECHAMARCACION AS DATETIME), CAST(HORAMARCACION AS DATETIME)  ORDER BY CAST(FECHAMARCACION AS DATETIME), CAST(HORAMARCACION AS DATETIME) "

        Dim contador As Integer
        ' Datos Feriados
        Dim feriado As String
        ' Declarando los DateTime de la Entrada y Salida Truncas
        Dim ET As DateTime
        Dim HET As DateTime
        Dim fechalaboral As DateTime
        Dim auxET, auxST As DateTime
        Dim ST As DateTime
        Dim HST As DateTime
        Dim MinutosET As Decimal
        Dim SalidaTrunca As Decimal
        Dim TotMinutos As Decimal
        Dim TotalDia As Decimal
        Dim MinPM_H As Decimal
        Dim MinAM_H As Decimal
        Dim auxhsD As Decimal
        Dim auxmiD As Decimal
        Dim TotalD As Decimal

        Dim fechamarcacion As String
        ' Inclusion de Empleado en la Operacion
        Dim codigo As String
        Dim nombreempleado As String
        Dim tipo As String
        Dim EAM_H As String
        Dim SAM_H As String
        Dim EPM_H As String
        Dim SPM_H As String

        Dim HorasLaboralesDia As Decimal
        Dim Minutos As Decimal
        Dim horaslab As Decimal
        Dim horaslaboralescup As Decimal
        Dim minutoscup As Decimal
        Dim horasTotalescup As Decimal
        Dim salario As Decimal
        Dim horasferiado As Decimal
        Dim minutosferiado As Decimal
        Dim TotalLunes As Decimal
        Dim minutostrab As Decimal
        Dim diasvacaciones As Decimal

        ' Pausa de la Cena
        Dim MinutosST As Decimal
        Dim SalidaAnterior As Decimal
        Dim MinutosPausaCena As Decimal
        Dim TotalCena As Decimal
        Dim hh As Decimal
        Dim ms As Decimal

        Dim auxcontador As Integer

        Try
            ser.Abrir(sqlc)
            cmd.Connection = sqlc
            cmd.CommandText = sql    ' Asignando a cmd el sql de las Marcaciones Entre Fechas
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@ingreso", ingreso)
            cmd.Parameters.AddWithValue("@fechahasta", fechahasta)
            da = New SqlDataAdapter(cmd)
            da.Fill(dtMarcaciones)
            cmd.Parameters.Clear()

            contador = 0

            Dim contadoraux As Integer
            Dim timeEDOS As DateTime = CDate("20:00:00")    ' Entrada Doble Escritorio
            Dim timeSDOS As DateTime = CDate("06:00:00")    ' Salida Doble Escritorio
            Dim separador As Char

            For contador = 0 To dtMarcaciones.Rows.Count - 1
                contadoraux = (dtMarcaciones.Rows.Count - 1)
                ' Inicializa la Variable
                If contador = 0 Then

                    codigo = dtMarcaciones.Rows(contador)("CODEMPLEADO")                                ' Codigo del Empleado
                    nombreempleado = dtMarcaciones.Rows(contador)("EMPLEADO")                           ' Datos del Empleado
                    salario = dtMarcaciones.Rows(contador)("SALARIO")                                   ' Salario del Empleado
                    fechamarcacion = dtMarcaciones.Rows(contador)("FECHAMARCACION")                     ' Fechas de Marcaciones
                    ' Extraigo las Horas Laborales
                    horaslab = funcion.Descripcion_Tabla("'') AS NADA, ISNULL(HORASLABORALES,0", "HORARIO", " CAST('" & fechamarcacion & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & fechamarcacion & "' AS DATETIME))  AND CODEMPLEADO = " & codigo & " AND CODEMPRESA = " & codEmpresa & " --------", "MARCOS", 1) ' Horas Laborales Por Empleado

                    ' Calculo las Horas Laboarales
                    horaslaboralescup = CInt(horaslab)
                    minutoscup = (horaslab - horaslaboralescup) * 100
                    horasTotalescup = ((horaslaboralescup * 60) + minutoscup)

                    auxcontador = 0

                End If

                If fechamarcacion = dtMarcaciones.Rows(contador)("FECHAMARCACION") Then

                    tipo = dtMarcaciones.Rows(contador)("TIPO")

                    ' Extraemos las Horas de Entrada y Salida Mañana y Tarde
                    EAM_H = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,ENTRADAAM,108),''", "HORARIO", " CAST('" & fechamarcacion & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & fechamarcacion & "' AS DATETIME))  AND CODEMPLEADO = " & codigo & " AND CODEMPRESA = " & codEmpresa & " --------", "MARCOS", 1))     ' Entrada Mañana
                    SAM_H = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,SALIDAAM,108),''", "HORARIO", " CAST('" & fechamarcacion & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & fechamarcacion & "' AS DATETIME))  AND CODEMPLEADO = " & codigo & " AND CODEMPRESA = " & codEmpresa & " --------", "MARCOS", 1))     ' Salida Mañana
                    EPM_H = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,ENTRADAPM,108),''", "HORARIO", " CAST('" & fechamarcacion & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & fechamarcacion & "' AS DATETIME))  AND CODEMPLEADO = " & codigo & " AND CODEMPRESA = " & codEmpresa & " --------", "MARCOS", 1))     ' Entrada Tarde
                    SPM_H = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,SALIDAPM,108),''", "HORARIO", " CAST('" & fechamarcacion & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & fechamarcacion & "' AS DATETIME))  AND CODEMPLEADO = " & codigo & " AND CODEMPRESA = " & codEmpresa & " --------", "MARCOS", 1))     ' Salida Tarde
                    auxcontador = auxcontador + 1                                                           ' Cuento las Marcaciones

                    Select Case auxcontador
                        Case 1  ' Entrada de la Mañana
                            If dtMarcaciones.Rows(contador)("HORAMARCACION") <= EAM_H Then
                                ' Si llego Media Hora o mas antes de la Entrada tomo la Hora Real de Marcacion
                                If dtMarcaciones.Rows(contador)("HORAMARCACION") <= CDate(EAM_H).AddMinutes(-30) Then
                                    If tipo = "I" Or tipo = "" Then
                                        ET = dtMarcaciones.Rows(contador)("HORAMARCACION")
                                    Else
                                        HET = dtMarcaciones.Rows(contador)("HORAMARCACION")
                                    End If
                                Else
                                    ' Si no tomo la Hora de Entrada del Horario
                                    If tipo = "I" Or tipo = "" Then
                                        ET = EAM_H
                                    Else
                                        HET = EAM_H
                                    End If
                                End If
                            Else
                                If dtMarcaciones.Rows(contador)("HORAMARCACION") > EAM_H And (dtMarcaciones.Rows(contador)("HORAMARCACION") < SAM_H Or SAM_H = "00:00:00") Then
                                    ' Si llego Tarde tomo la Hora Real de Marcacion
                                    If tipo = "I" Or tipo = "" Then
                                        ET = dtMarcaciones.Rows(contador)("HORAMARCACION")
                                    Else
                                        HET = dtMarcaciones.Rows(contador)("HORAMARCACION")
                                    End If
                                End If
                            End If

                            ' Determino las Salidas Sin Descanso donde deben Afectarce
                            If dtMarcaciones.Rows(contador)("HORAMARCACION") < timeSDOS.AddMinutes(-30) Then
                                If dtMarcaciones.Rows(contador)("HORAMARCACION") >= EAM_H Then
                                    ST = dtMarcaciones.Rows(contador)("HORAMARCACION")
                                Else
                                    ST = EAM_H
                                End If
                            End If

                        Case 2  ' Salida de la Mañana
                            ' Calculo la Diferencia de Tiempos para Pasarla a Minutos
                            HET = dtMarcaciones.Rows(contador)("HORAMARCACION")
                            MinutosET = HET.Hour - ET.Hour
                            SalidaTrunca = HET.Minute - ET.Minute

                            If MinutosET >= 1 Then MinutosET = MinutosET * 60

                            If MinutosET <> 0 Or SalidaTrunca <> 0 Then
                                TotMinutos = TotMinutos + MinutosET + SalidaTrunca
                                TotalDia = TotalDia + MinutosET + SalidaTrunca
                            End If

                            MinutosET = 0
                            SalidaTrunca = 0

                            ' Tomo Salidas que Superen las Salidas Antes de la Pausa Maximo Hasta la Cena
                            If ST <> "00:00:00" Then

                                If dtMarcaciones.Rows(contador)("HORAMARCACION") > timeSDOS And dtMarcaciones.Rows(contador)("HORAMARCACION") < timeEDOS Then

                                    If ST > timeSDOS Then
                                        HST = ST
                                    Else
                                        HST = timeSDOS
                                    End If

                                    MinutosST = HST.Hour - ST.Hour
                                    SalidaAnterior = HST.Minute - ST.Minute

                                ElseIf dtMarcaciones.Rows(contador)("HORAMARCACION") > timeEDOS Then

                                    If ET > timeEDOS Then
                                        ST = ET
                                    Else
                                        ST = timeEDOS
                                    End If

                                    HST = dtMarcaciones.Rows(contador)("HORAMARCACION")

                                    MinutosST = HST.Hour - ST.Hour
                                    SalidaAnterior = HST.Minute - ST.Minute
                                Else

                                    HST = dtMarcaciones.Rows(contador)("HORAMARCACION")

                                    MinutosST = HST.Hour - ST.Hour
                                    SalidaAnterior = HST.Minute - ST.Minute
                                End If

                                If MinutosST >= 1 Then MinutosST = MinutosST * 60
                                If MinutosST <> 0 Or SalidaAnterior <> 0 Then
                                    MinutosPausaCena = MinutosPausaCena + MinutosST + SalidaAnterior
                                    TotalCena = TotalCena + MinutosST + SalidaAnterior
                                End If

                                ' Reseteo las Variables Calculadas
                                MinutosST = 0
                                SalidaAnterior = 0
                                ' Reseteo las Variables Originales a sus Valores Normales
                                ST = timeSDOS
                                HST = timeSDOS

                                Exit Select
                            Else

                                If HET > timeEDOS Then
                                    ST = timeEDOS
                                    HST = HET
                                    MinutosST = HST.Hour - ST.Hour
                                    SalidaAnterior = HST.Minute - ST.Minute

                                    If MinutosST >= 1 Then MinutosST = MinutosST * 60
                                    If MinutosST <> 0 Or SalidaAnterior <> 0 Then
                                        MinutosPausaCena = MinutosPausaCena + MinutosST + SalidaAnterior
                                        TotalCena = TotalCena + MinutosST + SalidaAnterior
                                    End If

                                    ' Reseteo las Variables Calculadas
                                    MinutosST = 0
                                    SalidaAnterior = 0
                                    ' Reseteo las Variables Originales a sus Valores Normales
                                    ST = timeSDOS
                                    HST = timeSDOS
                                End If
                            End If

                        Case 3  ' Entrada de la Tarde
                            ET = dtMarcaciones.Rows(contador)("HORAMARCACION")
                            SalidaTrunca = ET.Minute - HET.Minute
                            MinutosET = ET.Hour - HET.Hour

                            ' Calculo Minutos y Horas de la Pausa Normal de Horario
                            MinAM_H = CDate(EPM_H).Hour - CDate(SAM_H).Hour
                            MinPM_H = CDate(EPM_H).Minute - CDate(SAM_H).Minute

                            ' Descuento los Minutos que Exceden la Pausa del Horario
                            If (MinutosET * 60 + SalidaTrunca) > (MinAM_H * 60 + MinPM_H) Then
                                TotMinutos = TotMinutos - ((MinutosET * 60 + SalidaTrunca) - (MinAM_H * 60 + MinPM_H))
                                TotalDia = TotalDia - ((MinutosET * 60 + SalidaTrunca) - (MinAM_H * 60 + MinPM_H))
                            End If

                            ' Limpio Variables
                            SalidaTrunca = Nothing
                            MinPM_H = Nothing
                            MinutosET = Nothing
                            MinAM_H = Nothing

                            If dtMarcaciones.Rows(contador)("HORAMARCACION") < timeSDOS.AddMinutes(-30) Then
                                If dtMarcaciones.Rows(contador)("HORAMARCACION") >= EAM_H Then
                                    ST = dtMarcaciones.Rows(contador)("HORAMARCACION")
                                Else
                                    ST = EAM_H
                                End If
                            End If

                        Case 4  ' Salida de la Tarde
                            If dtMarcaciones.Rows(contador)("HORAMARCACION") <= SPM_H Then
                                HET = dtMarcaciones.Rows(contador)("HORAMARCACION")
                            ElseIf dtMarcaciones.Rows(contador)("HORAMARCACION") > SPM_H Then
                                fechalaboral = CDate(SPM_H).AddMinutes(30)
                                If dtMarcaciones.Rows(contador)("HORAMARCACION") > fechalaboral Then
                                    HET = dtMarcaciones.Rows(contador)("HORAMARCACION")
                                Else
                                    HET = SPM_H
                                End If
                            End If

                            MinutosET = HET.Hour - ET.Hour
                            SalidaTrunca = HET.Minute - ET.Minute

                            If MinutosET >= 1 Then MinutosET = MinutosET * 60

                            If MinutosET <> 0 Or SalidaTrunca <> 0 Then
                                TotMinutos = TotMinutos + MinutosET + SalidaTrunca         ' Si existen Minutos o Horas Ejecuto la Suma
                                TotalDia = TotalDia + MinutosET + SalidaTrunca             ' Si existen Minutos o Horas Ejecuto la Suma
                            End If

                            ' Limpio las Variables Usadas
                            MinutosET = Nothing
                            SalidaTrunca = Nothing

                            If dtMarcaciones.Rows(contador)("HORAMARCACION") > timeSDOS And dtMarcaciones.Rows(contador)("HORAMARCACION") < timeEDOS Then
                                HST = timeSDOS                      ' Asigno la Hora Salida Doble Escritorio
                                ST = timeSDOS
                                MinutosST = HST.Hour - ST.Hour
                                SalidaAnterior = HST.Minute - ST.Minute
                            Else
                                ' if de Control Para Entrada Cena
                                If dtMarcaciones.Rows(contador)("HORAMARCACION") > timeEDOS Then
                                    If ET > timeEDOS Then
                                        ST = ET                         ' Asigno las Horas Truncas de Marcacion ya que Llegaron Despues de las 20:00 Hs
                                    Else
                                        ST = timeEDOS                   ' Asigno la Hora Entrada Doble Escritorio
                                    End If

                                    HST = dtMarcaciones.Rows(contador)("HORAMARCACION")
                                    MinutosST = HST.Hour - ST.Hour
                                    SalidaAnterior = HST.Minute - ST.Minute
                                Else
                                    HST = dtMarcaciones.Rows(contador)("HORAMARCACION")
                                    MinutosST = HST.Hour - ST.Hour
                                    SalidaAnterior = HST.Minute - ST.Minute
                                End If
                            End If

                            If MinutosST >= 1 Then MinutosST = MinutosST * 60

                            If MinutosST <> 0 Or SalidaAnterior <> 0 Then
                                MinutosPausaCena = MinutosPausaCena + MinutosST + SalidaAnterior
                                TotalCena = TotalCena + MinutosST + SalidaAnterior
                            End If

                            ' Limpio las Variables Usadas
                            MinutosST = Nothing
                            SalidaAnterior = Nothing
                        Case 5  ' Entrada de la Tarde
                            If (dtMarcaciones.Rows(contador)("HORAMARCACION") > SAM_H And dtMarcaciones.Rows(contador)("HORAMARCACION") <= EPM_H) Or (dtMarcaciones.Rows(contador)("HORAMARCACION") > EPM_H And dtMarcaciones.Rows(contador)("HORAMARCACION") < SPM_H) Then
                                ET = dtMarcaciones.Rows(contador)("HORAMARCACION")
                            End If

                            If dtMarcaciones.Rows(contador)("HORAMARCACION") < timeSDOS.AddMinutes(-30) Then
                                If dtMarcaciones.Rows(contador)("HORAMARCACION") >= EAM_H Then
                                    ST = dtMarcaciones.Rows(contador)("HORAMARCACION")
                                Else
                                    ST = EAM_H
                                End If
                            End If
                        Case 6  ' Salidas de la Tarde Que Generan Minutos y Extras

                            If dtMarcaciones.Rows(contador)("HORAMARCACION") > EPM_H And dtMarcaciones.Rows(contador)("HORAMARCACION") <= SPM_H Then
                                HET = dtMarcaciones.Rows(contador)("HORAMARCACION")
                            ElseIf dtMarcaciones.Rows(contador)("HORAMARCACION") > SPM_H Then
                                fechalaboral = CDate(SPM_H).AddMinutes(30)
                                If dtMarcaciones.Rows(contador)("HORAMARCACION") > fechalaboral Then
                                    HET = dtMarcaciones.Rows(contador)("HORAMARCACION")
                                Else
                                    HET = SPM_H
                                End If
                            End If

                            MinutosET = HET.Hour - ET.Hour
                            SalidaTrunca = HET.Minute - ET.Minute

                            If MinutosET >= 1 Then MinutosET = MinutosET * 60

                            If MinutosET <> 0 Or SalidaTrunca <> 0 Then
                                TotMinutos = TotMinutos + MinutosET + SalidaTrunca         ' Si existen Minutos o Horas Ejecuto la Suma
                                TotalDia = TotalDia + MinutosET + SalidaTrunca             ' Si existen Minutos o Horas Ejecuto la Suma
                            End If

                            ' Limpio las Variables Usadas
                            MinutosET = Nothing
                            SalidaTrunca = Nothing

                            If dtMarcaciones.Rows(contador)("HORAMARCACION") > timeSDOS And dtMarcaciones.Rows(contador)("HORAMARCACION") < timeEDOS Then
                                HST = timeSDOS                      ' Salida Doble a Horas
                            Else
                                ' if de Control Para Entrada Cena
                                If dtMarcaciones.Rows(contador)("HORAMARCACION") > timeEDOS Then
                                    If ET > timeEDOS Then
                                        ST = ET                         ' Asigno las Horas Truncas de Marcacion ya que Llegaron Despues de las 20:00 Hs
                                    Else
                                        ST = timeEDOS                   ' Asigno la Hora Entrada Doble Escritorio
                                    End If

                                    HST = dtMarcaciones.Rows(contador)("HORAMARCACION")
                                Else
                                    HST = dtMarcaciones.Rows(contador)("HORAMARCACION")
                                End If
                            End If
                            MinutosST = HST.Hour - ST.Hour
                            SalidaAnterior = HST.Minute - ST.Minute

                            If MinutosST >= 1 Then MinutosST = MinutosST * 60

                            If MinutosST <> 0 Or SalidaAnterior <> 0 Then
                                MinutosPausaCena = MinutosPausaCena + MinutosST + SalidaAnterior
                                TotalCena = TotalCena + MinutosST + SalidaAnterior
                            End If

                            MinutosST = Nothing
                            SalidaAnterior = Nothing

                        Case 7  ' Salida Ultima Para Cuando se Termina el Horario de Salida Tarde
                        Case 8  ' Salida Para Cuando se Termina el Horario de Salida NIGHT
                    End Select
                Else    ' Cambio la Fecha de Marcacion

                    ' Pregunto si es Otro
                    If dtMarcaciones.Rows(contador)("TIPO") = "O" Then

                        EAM_H = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,ENTRADAAM,108),''", "HORARIO", " CAST('" & fechamarcacion & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & fechamarcacion & "' AS DATETIME))  AND CODEMPLEADO = " & codigo & " AND CODEMPRESA = " & codEmpresa & " --------", "MARCOS", 1))     ' Entrada Mañana
                        SAM_H = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,SALIDAAM,108),''", "HORARIO", " CAST('" & fechamarcacion & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & fechamarcacion & "' AS DATETIME))  AND CODEMPLEADO = " & codigo & " AND CODEMPRESA = " & codEmpresa & " --------", "MARCOS", 1))     ' Salida Mañana
                        EPM_H = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,ENTRADAPM,108),''", "HORARIO", " CAST('" & fechamarcacion & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & fechamarcacion & "' AS DATETIME))  AND CODEMPLEADO = " & codigo & " AND CODEMPRESA = " & codEmpresa & " --------", "MARCOS", 1))     ' Entrada Tarde
                        SPM_H = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,SALIDAPM,108),''", "HORARIO", " CAST('" & fechamarcacion & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & fechamarcacion & "' AS DATETIME))  AND CODEMPLEADO = " & codigo & " AND CODEMPRESA = " & codEmpresa & " --------", "MARCOS", 1))     ' Salida Tarde
                        auxcontador = auxcontador + 1

                        Select Case auxcontador
                            Case 1  ' Entrada
                                If dtMarcaciones.Rows(contador)("HORAMARCACION") <= EAM_H Then
                                    ' Si llego Media Hora o mas antes de la Entrada tomo la Hora Real de Marcacion
                                    If dtMarcaciones.Rows(contador)("HORAMARCACION") <= CDate(EAM_H).AddMinutes(-30) Then
                                        If tipo = "I" Or tipo = "" Then
                                            ET = dtMarcaciones.Rows(contador)("HORAMARCACION")
                                        Else
                                            HET = dtMarcaciones.Rows(contador)("HORAMARCACION")
                                        End If
                                    Else
                                        ' Si no tomo la Hora de Entrada del Horario
                                        If tipo = "I" Or tipo = "" Then
                                            ET = EAM_H
                                        Else
                                            HET = EAM_H
                                        End If
                                    End If
                                Else
                                    If dtMarcaciones.Rows(contador)("HORAMARCACION") > EAM_H And (dtMarcaciones.Rows(contador)("HORAMARCACION") < SAM_H Or SAM_H = "00:00:00") Then
                                        ' Si llego Tarde tomo la Hora Real de Marcacion
                                        If tipo = "I" Or tipo = "" Then
                                            ET = dtMarcaciones.Rows(contador)("HORAMARCACION")
                                        Else
                                            HET = dtMarcaciones.Rows(contador)("HORAMARCACION")
                                        End If
                                    End If
                                End If

                                ' Determino las Salidas Sin Descanso donde deben Afectarce
                                If dtMarcaciones.Rows(contador)("HORAMARCACION") < timeSDOS.AddMinutes(-30) Then
                                    If dtMarcaciones.Rows(contador)("HORAMARCACION") >= EAM_H Then
                                        If tipo = "I" Or tipo = "" Then
                                            ST = dtMarcaciones.Rows(contador)("HORAMARCACION")
                                        Else
                                            HST = dtMarcaciones.Rows(contador)("HORAMARCACION")
                                        End If
                                    Else
                                        If tipo = "I" Or tipo = "" Then
                                            ST = EAM_H
                                        Else
                                            HST = EAM_H
                                        End If
                                    End If
                                End If

                            Case 2  ' Son Generalmente Salidas
                                If tipo = "O" Then
                                    ET = dtMarcaciones.Rows(contador)("HORAMARCACION")
                                Else
                                    HET = dtMarcaciones.Rows(contador)("HORAMARCACION")
                                End If
                                ' Calculo Minutos y Horas Trabajadas
                                MinutosET = HET.Hour - ET.Hour
                                SalidaTrunca = HET.Minute - ET.Minute

                                If MinutosET < 0 Then MinutosET = MinutosET + 24
                                If MinutosET >= 1 Then MinutosET = MinutosET * 60

                                ' Agrego los Minutos y Horas a los Totales
                                If MinutosET <> 0 Or SalidaTrunca <> 0 Then
                                    TotMinutos = TotMinutos + MinutosET + SalidaTrunca
                                    TotalDia = TotalDia + MinutosET + SalidaTrunca
                                End If

                                ' Comparo si la Entrada es Mayor a la 20:00 Hs
                                If CDate(EAM_H) > timeEDOS Then
                                    auxET = CDate(EAM_H)
                                Else
                                    auxET = CDate(CStr(timeEDOS))
                                End If

                                ' Comparo si la Salida es Mayor a la 06:00 Hs
                                If CDate(SPM_H) > timeSDOS Then
                                    auxST = CDate(CStr(timeSDOS))
                                Else
                                    auxST = CDate(SPM_H)
                                End If

                                ' Calculo Cuanto pasaron de horas
                                auxhsD = auxET.Hour - auxST.Hour
                                auxmiD = auxET.Minute - auxST.Minute

                                If auxhsD < 0 Then
                                    auxhsD = auxhsD * -1
                                ElseIf auxhsD > 10 Then
                                    auxhsD = 10
                                End If

                                If auxhsD >= 1 Then auxhsD = auxhsD * 60

                                TotalD = auxhsD + auxmiD
                                MinutosPausaCena = MinutosPausaCena + TotalD
                                TotalCena = TotalCena + TotalD

                                MinutosET = Nothing
                                SalidaTrunca = Nothing
                                auxhsD = Nothing
                                auxmiD = Nothing

                        End Select
                    Else

                        ' Separo las Horas y los Minutos Trabajados en el Dia
                        HorasLaboralesDia = (TotMinutos - (TotMinutos Mod 60)) / 60
                        Minutos = TotMinutos Mod 60

                        ' Analizo si el Dia Trabajado era Feriado
                        feriado = funcion.Descripcion_Tabla("ISNULL(CONVERT(VARCHAR(10),FECHA,103),'')", "FERIADOS", "FECHA", fechamarcacion, codEmpresa)
                        If CDate(fechamarcacion).DayOfWeek = DayOfWeek.Sunday Then
                            ' Los Domingos no se Computan como Feriado
                        ElseIf feriado = fechamarcacion Then
                            horasferiado = HorasLaboralesDia * 60
                            minutosferiado = Minutos
                            TotalLunes = TotalLunes + horasferiado + minutosferiado
                            TotalCena = TotalCena - MinutosPausaCena
                            MinutosPausaCena = MinutosPausaCena - MinutosPausaCena
                        End If

                        ' Reseteo las Variables de Control y Minuteo
                        auxcontador = 0
                        TotMinutos = Nothing
                        MinutosPausaCena = Nothing

                        fechamarcacion = dtMarcaciones.Rows(contador)("FECHAMARCACION")     ' Asigna el Nuevo dia

                        horaslab = funcion.Descripcion_Tabla("'') AS NADA, ISNULL(HORASLABORALES,0", "HORARIO", " CAST('" & fechamarcacion & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & fechamarcacion & "' AS DATETIME))  AND CODEMPLEADO = " & codigo & " AND CODEMPRESA = " & codEmpresa & " --------", "MARCOS", 1) ' Horas Laborales Por Empleado

                        ' Calculo las Horas Laboarales
                        horaslaboralescup = CInt(horaslab)
                        minutoscup = (horaslab - horaslaboralescup) * 100
                        horasTotalescup = ((horaslaboralescup * 60) + minutoscup)

                        tipo = dtMarcaciones.Rows(contador)("TIPO")

                        ' Consulto la Entrada a la Mañana
                        EAM_H = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,ENTRADAAM,108),''", "HORARIO", " CAST('" & fechamarcacion & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & fechamarcacion & "' AS DATETIME))  AND CODEMPLEADO = " & codigo & " AND CODEMPRESA = " & codEmpresa & " --------", "MARCOS", 1))
                        ' Consulto la Salida a la Mañana
                        SAM_H = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,SALIDAAM,108),''", "HORARIO", " CAST('" & fechamarcacion & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & fechamarcacion & "' AS DATETIME))  AND CODEMPLEADO = " & codigo & " AND CODEMPRESA = " & codEmpresa & " --------", "MARCOS", 1))
                        ' Entrada a la Tarde
                        EPM_H = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,ENTRADAPM,108),''", "HORARIO", " CAST('" & fechamarcacion & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & fechamarcacion & "' AS DATETIME))  AND CODEMPLEADO = " & codigo & " AND CODEMPRESA = " & codEmpresa & " --------", "MARCOS", 1))
                        ' Salida a la Tarde
                        SPM_H = HoraHorario(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(CONVERT(VARCHAR,SALIDAPM,108),''", "HORARIO", " CAST('" & fechamarcacion & "' AS DATETIME) BETWEEN FECHADESDE AND ISNULL(FECHAHASTA, CAST( '" & fechamarcacion & "' AS DATETIME))  AND CODEMPLEADO = " & codigo & " AND CODEMPRESA = " & codEmpresa & " --------", "MARCOS", 1))

                        auxcontador = auxcontador + 1                                           ' Cuento las Marcaciones

                        If auxcontador = 1 Then

                            If dtMarcaciones.Rows(contador)("HORAMARCACION") <= EAM_H Then
                                ' Si llego Media Hora o mas antes de la Entrada tomo la Hora Real de Marcacion
                                If dtMarcaciones.Rows(contador)("HORAMARCACION") <= CDate(EAM_H).AddMinutes(-30) Then
                                    If tipo = "I" Or tipo = "" Then
                                        ET = dtMarcaciones.Rows(contador)("HORAMARCACION")
                                    Else
                                        HET = dtMarcaciones.Rows(contador)("HORAMARCACION")
                                    End If
                                Else
                                    ' Si no tomo la Hora de Entrada del Horario
                                    If tipo = "I" Or tipo = "" Then
                                        ET = EAM_H
                                    Else
                                        HET = EAM_H
                                    End If
                                End If
                            Else
                                If dtMarcaciones.Rows(contador)("HORAMARCACION") > EAM_H And (dtMarcaciones.Rows(contador)("HORAMARCACION") < SAM_H Or SAM_H = "00:00:00") Then
                                    ' Si llego Tarde tomo la Hora Real de Marcacion
                                    If tipo = "I" Or tipo = "" Then
                                        ET = dtMarcaciones.Rows(contador)("HORAMARCACION")
                                    Else
                                        HET = dtMarcaciones.Rows(contador)("HORAMARCACION")
                                    End If
                                End If
                            End If

                            ' Determino las Salidas Sin Descanso donde deben Afectarce
                            If dtMarcaciones.Rows(contador)("HORAMARCACION") < timeSDOS.AddMinutes(-30) Then
                                If dtMarcaciones.Rows(contador)("HORAMARCACION") >= EAM_H Then
                                    ST = dtMarcaciones.Rows(contador)("HORAMARCACION")
                                Else
                                    ST = EAM_H
                                End If
                            End If
                        End If

                    End If
                End If

                ' Ultima Marcacion: Cierro el Dia y Calculo los Totales
                If contador = contadoraux Then
                    HorasLaboralesDia = (TotMinutos - (TotMinutos Mod 60)) / 60
                    Minutos = TotMinutos Mod 60

                    ' Analizo si el Dia Trabajado era Feriado
                    feriado = funcion.Descripcion_Tabla("ISNULL(CONVERT(VARCHAR(10),FECHA,103),'')", "FERIADOS", "FECHA", fechamarcacion, codEmpresa)
                    If CDate(fechamarcacion).DayOfWeek = DayOfWeek.Sunday Then
                        ' Los Domingos no se Computan como Feriado
                    ElseIf feriado = fechamarcacion Then
                        horasferiado = HorasLaboralesDia * 60
                        minutosferiado = Minutos
                        TotalLunes = TotalLunes + horasferiado + minutosferiado
                        TotalCena = TotalCena - MinutosPausaCena
                        MinutosPausaCena = MinutosPausaCena - MinutosPausaCena
                    End If

                    ' Dias del Periodo
                    Dim diastrabajadosenperiodo As Decimal
                    If CDate(ingreso) > CDate(fechadesde) Then
                        Dim totaldias As String = dias(fechadesde, CDate(fechahasta), codEmpresa)
                        diastrabajadosenperiodo = CDbl(totaldias) - CDbl(dias(fechadesde, CDate(ingreso).AddDays(-1), codEmpresa))
                    Else
                        diastrabajadosenperiodo = dias(fechadesde, CDate(fechahasta), codEmpresa)
                    End If

                    ' Dias de Vacaciones en el Periodo
                    diasvacaciones = funcion.Descripcion_Tabla("'') AS NADA, ISNULL(SUM(MDE.DIAS),0", "MOVISUELDODETALLE MDE INNER JOIN MOVISUELDO MS ON MDE.CODMOVI = MS.CODMOVI", "MDE.CODEMPLEADO = " & codigo & "  AND MS.CODTIPOMOV = " & vacaciones & " AND MS.FECHAMOVI BETWEEN '" & fechadesde & "' AND '" & fechahasta & "' AND MS.CODEMPRESA = " & codEmpresa & " --------", "MARCOS", 1)

                    If dtMarcaciones.Rows(contador)("TIPOAUSENCIA") = 0 Then
                        If horaslab = 7.3 Then horaslab = 7.5
                        If horaslab = 12 Or horaslab = 9 Or horaslab = 7.5 Or horaslab > 9.3 Then
                            If TotalDia > (((diastrabajadosenperiodo - diasvacaciones) * horaslab) * 60) Then       ' Si se trabajo mas horas
                                minutostrab = (((diastrabajadosenperiodo - diasvacaciones) * horaslab) * 60)          ' Tomo el Maximo del Horario
                            Else
                                minutostrab = TotalDia                                                                 ' Tomo lo Trabajado
                            End If
                        Else
                            If TotalDia < (((diastrabajadosenperiodo - diasvacaciones) * horaslaborales) * 60) Then ' Si se trabajo menos horas
                                minutostrab = TotalDia                                                                 ' Tomo lo Trabajado
                            Else
                                minutostrab = (((diastrabajadosenperiodo - diasvacaciones) * horaslaborales) * 60)    ' Tomo el Maximo del Horario
                            End If
                        End If
                    Else
                        If fechadesde = fechahasta Then
                        Else
                            TotalCena = Nothing
                        End If
                    End If

                    hh = (TotalCena - (TotalCena Mod 60)) / 60
                    ms = TotalCena Mod 60
                End If

            Next

            separador = "?"c

            Return hh & "," & ms & separador & salario

        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return 0

    End Function
#End Region

End Class
