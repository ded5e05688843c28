' Reads loan-installment balances, prices absence minutes from time-clock markings and counts
' working days for the partial Generacion class. TipoDescuentoAdelanto and TotalAusenciaJornal
' build their query in the shared sql field and run it through the shared cmd. They read the
' result with the shared dr reader and leave the amount in the shared importe field, so each call
' overwrites what the previous one left there. Both return their figures joined by the espacio
' character in one string, and return 0 after showing a message box when the Try block throws.
' dias and diasausencia subtract Sundays and a holiday count, fetched through
' funcion.Descripcion_Tabla, from a span of days.
Imports System.Data.SqlClient
Imports BD.Datos
Imports Funcion.Funcion
Imports VelneLin.Auditoria

Partial Public Class Generacion

#Region "TIPO DE DESCUENTO/PAGO PRESTAMO"
    ''' <summary>
    ''' Sums the outstanding installment balance of all of the employee's loans in the company and
    ''' returns the currency code followed by that sum.
    ''' </summary>
    Function TipoDescuentoAdelanto(ByVal empleado As Long, ByVal FECHASALIDA As String, ByVal fecha As String, ByVal opcion As Integer, ByVal canDecimales As Integer, ByVal codEmpresa As Long) As String

        sql = ""
        ' SUM and MAX without GROUP BY always yield exactly one row, so an employee with no open
        ' installments still gets SALDO 0 and an empty MONEDA.
        sql = " DECLARE @EMPRE NUMERIC(9), @CODEMPLEADO  NUMERIC(18) " & _
              " SET @EMPRE = " & codEmpresa & " " & _
              " SET @CODEMPLEADO = " & empleado & " " & _
              " SELECT ISNULL(SUM(PD.SALDOCUOTA),0) AS SALDO, ISNULL(RTRIM(MAX(M.NUMMONEDA)),'') AS MONEDA " & _
              " FROM PRESTAMOEMPLEADODETALLE PD " & _
              " INNER JOIN PRESTAMOEMPLEADO PP ON PD.CODPRESTAMO = PP.CODPRESTAMO " & _
              " INNER JOIN MONEDA M ON PP.CODMONEDA = M.CODMONEDA " & _
              " WHERE CODEMPLEADO = @CODEMPLEADO AND PP.CODEMPRESA = @EMPRE " & _
              " AND PD.SALDOCUOTA <> 0 "

        ' opcion 1 keeps only the lowest-numbered installment with a positive balance in each
        ' loan; opcion 2 also requires that installment to be due by fecha; any other value sums
        ' every installment whose balance is not zero. Example: loan A owes 100 on installments 3
        ' and 4 and loan B owes 50 on installment 1; opcion 1 gives 150 and opcion 0 gives 250.
        If opcion = 1 Then
            sql = sql & " AND PD.NUMEROCUOTA IN (SELECT MIN(DD.NUMEROCUOTA) FROM PRESTAMOEMPLEADODETALLE DD " & _
                        " WHERE DD.CODPRESTAMO = PD.CODPRESTAMO AND DD.SALDOCUOTA > 0) "
        ElseIf opcion = 2 Then
            sql = sql & " AND PD.NUMEROCUOTA IN (SELECT MIN(DD.NUMEROCUOTA) FROM PRESTAMOEMPLEADODETALLE DD " & _
                        " WHERE DD.CODPRESTAMO = PD.CODPRESTAMO AND DD.SALDOCUOTA > 0) " & _
                        " AND PD.FECHAVCTO <= @PFECHA "
        End If


        Try

            cmd.Parameters.Clear()
            ' @PFECHA is always supplied, even when only opcion 2 uses it; a Nothing fecha is sent
            ' as an empty string.
            cmd.Parameters.AddWithValue("@PFECHA", If(fecha, ""))
            cmd.CommandText = sql
            dr = cmd.ExecuteReader
            cmd.Parameters.Clear()
            Dim moneda As String = ""
            Dim espacio As Char = ""
            importe = 0
            If dr.HasRows = True Then
                dr.Read()

                moneda = dr.Item("MONEDA")
                importe = dr.Item("SALDO")
            Else
            End If
            ' The currency and the amount are concatenated with espacio between them, so callers
            ' have to split the string to get the number.
            Return moneda & espacio & importe
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            dr.Close()
        End Try

        ' Reached only after the Catch, so a failed query reports "0" with no currency.
        Return 0

    End Function
#End Region

#Region "TOTAL HORAS AUSENCIAS"
    ''' <summary>
    ''' Prices an employee's absences in a date range from the day's punches against the HORARIO
    ''' schedule and returns absent minutes, their cost and the worked hours reported by the
    ''' database.
    ''' </summary>
    Function TotalAusenciaJornal(ByVal empleado As Long, _
                        ByVal codliquidacion As Long, _
                        ByVal fechadesde As String, _
                        ByVal fechahasta As String, _
                        ByVal mensual As Long, _
                        ByVal destajo As Long, _
                        ByVal jornal As Long, _
                        ByVal diaslaborales As Long, _
                        ByVal horaslaborales As Long, _
                        ByVal candecimales As Integer, _
                        ByVal codEmpresa As Long) As String

        Dim fechaIni As Date = fechahasta
        Dim diaMes As Integer
        Dim primerDia, ultimoDia As String
        diaMes = System.DateTime.DaysInMonth(fechaIni.Year, fechaIni.Month)
        ' Builds day-first first and last dates of fechahasta's month; for month 3 with a
        ' four-digit year "01/3/yyyy" is 9 characters long, so the month is padded to "03". diaMes
        ' is at least 28, so the day never needs padding.
        primerDia = "01" & "/" & fechaIni.Month & "/" & fechaIni.Year

        If Len(primerDia) < 10 Then
            primerDia = "01" & "/0" & fechaIni.Month & "/" & fechaIni.Year
        End If
        ultimoDia = diaMes & "/" & fechaIni.Month & "/" & fechaIni.Year
        If Len(ultimoDia) < 10 Then
            ultimoDia = diaMes & "/0" & fechaIni.Month & "/" & fechaIni.Year
        End If

        'TIENE EN CUENTA LOS DIAS DEL MES, AL MOMENTO DE CALCULAR EL SALARIO POR JORNAL
        sql = ""
        sql = " DECLARE "
        sql &= " @FECHADESDE AS DATETIME, " & _
               " @FECHAHASTA AS DATETIME, " & _
               " @FECHAULTIMO AS DATETIME, " & _
               " @FECHAINICIO AS DATETIME, " & _
               " @FECHAFIN AS DATETIME, " & _
               " @DIASLABORALES AS NUMERIC(18, 5), " & _
               " @HORASLABORALES AS NUMERIC(18, 5), " & _
               " @CANDECIMALES AS INTEGER, " & _
               " @MENSUAL AS NUMERIC(18), " & _
               " @JORNAL AS NUMERIC(18) "

        sql &= " SET @FECHADESDE = CAST(@PFECHADESDE AS DATETIME) " & _
               " SET @FECHAHASTA = CAST(@PFECHAHASTA AS DATETIME) " & _
               " SET @FECHAULTIMO = CAST(@PFECHAHASTA AS DATETIME) " & _
               " SET @FECHAINICIO = CAST('" & primerDia & _
               "' AS DATETIME) " & _
               " SET @FECHAFIN = CAST('" & ultimoDia & _
               "' AS DATETIME) " & _
               " SET @DIASLABORALES = " & diaslaborales & " " & _
               " SET @HORASLABORALES = " & horaslaborales & " " & _
               " SET @CANDECIMALES = " & candecimales & " " & _
               " SET @MENSUAL = " & mensual & " " & _
               " SET @JORNAL = " & jornal & " "


        ' SALARIO is an hourly rate. For the monthly settlement code it is FNIMPORTESALARIO for
        ' the whole month divided by hours times days. For the daily-wage code it is the sum of
        ' salary rows in force at @FECHADESDE and ending by @FECHAHASTA divided by FNCALCULOHORAS.
        ' Any other code gets 0. Each row is one punch, ordered by date and time.
        sql &= " SELECT E.CODEMPLEADO, " & _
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
               " ELSE 0 " & _
               "END AS SALARIO, " & _
               " " & _
               " DBO.FNCALCULOHORAS(E.CODEMPLEADO, @FECHADESDE, @FECHAHASTA, @FECHAULTIMO) AS HORAS " & _
               " FROM EMPLEADO E INNER JOIN HORARIO H ON E.CODEMPLEADO = H.CODEMPLEADO " & _
               " INNER JOIN MARCACIONES M ON E.CODEMPLEADO = M.CODEMPLEADO " & _
               " WHERE E.CODEMPRESA = " & codEmpresa & " " & _
               " AND E.CODEMPLEADO = " & empleado & " " & _
               " AND E.CODLIQUIDACION = " & codliquidacion & " " & _
               " AND M.FECHAMARCACION BETWEEN @FECHADESDE AND @FECHAHASTA " & _
               " ORDER BY M.FECHAMARCACION, M.HORAMARCACION "

        Try

            Dim Afecha As String
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@PFECHADESDE", If(fechadesde, ""))
            cmd.Parameters.AddWithValue("@PFECHAHASTA", If(fechahasta, ""))
            cmd.CommandText = sql
            dr = cmd.ExecuteReader
            cmd.Parameters.Clear()
            ' contador is the position of the current punch within its day; VALOR accumulates
            ' absent minutes across all days. VB names ignore case, so CuentaHoras and cuentahoras
            ' are one variable.
            Dim contador As Integer = 1
            Dim contHora As Integer = 1
            Dim Adifminuto As Decimal = 0
            Dim CuentaHoras As Decimal = 0
            Dim HS As Decimal
            Dim Salario As Decimal
            Dim diaaux As Date
            Dim auxOb As String
            Dim auxHO As Decimal
            Dim VALOR As Decimal

            While dr.Read()
                ' SALARIO and HORAS depend only on the employee, so reading them from the first
                ' row is enough for every day.
                If contador = 1 Then
                    Salario = dr.Item("SALARIO")
                    Afecha = dr.Item("FECHAMARCACION")
                    HS = dr.Item("HORAS")
                    ' The column fragment asks for a COUNT of MARCACIONES rows for that date,
                    ' employee and company; the number, kept in auxHO, tells later branches
                    ' whether the day had exactly two punches.
                    auxOb = CDec(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(COUNT(CODMARCACION),0", "MARCACIONES", _
                                                                      "FECHAMARCACION = '" & Afecha & _
                                                                      "' AND CODEMPLEADO = " & empleado & " AND CODEMPRESA = " _
                                                                      & codEmpresa & " --------", "JUANIE", 1))
                    auxHO = auxOb
                    'TENGO QUE RECORRER LOS REGISTROS POR PAR PARA SACAR LAS HORAS AUSENTES DE LA PRIMERA ENTRADA Y SALIDA
                    If dr.Item("HORAMARCACION") > dr.Item("ENTRADAAM") And dr.Item("HORAMARCACION") > dr.Item("SALIDAAM") Then
                        ' A first punch later than both morning entry and exit means the whole
                        ' morning shift was missed. Example: ENTRADAAM 08:00, SALIDAAM 12:00,
                        ' first punch 13:05 gives 4 hours and 0 minutes.
                        diaaux = dr.Item("ENTRADAAM")
                        Dim A As Date
                        A = dr.Item("SALIDAAM")
                        cuentahoras = A.Hour - diaaux.Hour
                        Adifminuto = A.Minute - diaaux.Minute
                    End If
                    ' Whole hours become minutes before adding the minute difference, so 4 h 30
                    ' min becomes 270; a difference under one hour stays as minutes only.
                    If cuentahoras >= 1 Then cuentahoras = cuentahoras * 60
                    If CuentaHoras <> 0 Or Adifminuto <> 0 Then
                        VALOR += CuentaHoras + Adifminuto
                    End If
                    cuentahoras = 0
                    Adifminuto = 0
                    contador = contador + 1

                Else
                    ' Later punches on the same day only test the afternoon shift.
                    If Afecha = dr.Item("FECHAMARCACION") Then
                        ' Odd positions (third, fifth punch) falling inside the afternoon window
                        ' count the time from the punch to SALIDAPM as absent, provided an
                        ' afternoon entry is scheduled.
                        If ((contador Mod 2) <> 0) Then 'VUELTA B (UNA MARCACIONES EN EL DIA)
                            If dr.Item("HORAMARCACION") > dr.Item("ENTRADAPM") And dr.Item("ENTRADAPM") <> "00:00:00" And dr.Item("HORAMARCACION") < dr.Item("SALIDAPM") Then
                                diaaux = dr.Item("HORAMARCACION")
                                Dim A As Date
                                A = dr.Item("SALIDAPM")
                                cuentahoras = A.Hour - diaaux.Hour
                                Adifminuto = A.Minute - diaaux.Minute
                            End If
                            If cuentahoras >= 1 Then cuentahoras = cuentahoras * 60
                            If CuentaHoras <> 0 Or Adifminuto <> 0 Then
                                VALOR += CuentaHoras + Adifminuto
                            End If
                            cuentahoras = 0
                            Adifminuto = 0
                        ElseIf dr.Item("HORAMARCACION") > dr.Item("ENTRADAPM") And dr.Item("HORAMARCACION") < dr.Item("SALIDAPM") Then
                            ' An even-position punch inside the afternoon window likewise counts
                            ' from the punch to SALIDAPM. Example: punch 16:40 with SALIDAPM 18:00
                            ' gives 2*60 - 40 = 80 minutes.
                            diaaux = dr.Item("HORAMARCACION")
                            Dim A As Date
                            A = dr.Item("SALIDAPM")
                            cuentahoras = A.Hour - diaaux.Hour
                            Adifminuto = A.Minute - diaaux.Minute
                            If cuentahoras >= 1 Then cuentahoras = cuentahoras * 60
                            If CuentaHoras <> 0 Or Adifminuto <> 0 Then
                                VALOR += CuentaHoras + Adifminuto
                            End If
                            cuentahoras = 0
                            Adifminuto = 0
                        ElseIf auxHO = 2 Then
                            ' With exactly two punches that day and this one before the afternoon
                            ' entry, the whole afternoon shift is absent. Example: ENTRADAPM
                            ' 14:00, SALIDAPM 18:00 gives 240 minutes.
                            If (dr.Item("HORAMARCACION") < dr.Item("ENTRADAPM") And dr.Item("HORAMARCACION") < dr.Item("SALIDAPM")) Then
                                Dim A, B As Date
                                A = dr.Item("ENTRADAPM")
                                B = dr.Item("SALIDAPM")
                                cuentahoras = B.Hour - A.Hour
                                Adifminuto = B.Minute - A.Minute
                                If cuentahoras >= 1 Then cuentahoras = cuentahoras * 60
                                If CuentaHoras <> 0 Or Adifminuto <> 0 Then
                                    VALOR += CuentaHoras + Adifminuto
                                End If
                                cuentahoras = 0
                                Adifminuto = 0
                            End If
                        End If
                        contador = contador + 1

                    Else
                        ' The first punch of a new day recounts that day's punches and repeats the
                        ' morning check done for the first row.
                        Afecha = dr.Item("FECHAMARCACION")
                        auxOb = CDec(funcion.Descripcion_Tabla("'') AS NADA, ISNULL(COUNT(CODMARCACION),0", "MARCACIONES", _
                                                                      "FECHAMARCACION = '" & Afecha & _
                                                                      "' AND CODEMPLEADO = " & empleado & " AND CODEMPRESA = " _
                                                                      & codEmpresa & " --------", "CALTAVEL", 1))
                        auxHO = auxOb
                        If dr.Item("HORAMARCACION") > dr.Item("ENTRADAAM") And dr.Item("HORAMARCACION") > dr.Item("SALIDAAM") Then
                            diaaux = dr.Item("ENTRADAAM")
                            Dim A As Date
                            A = dr.Item("SALIDAAM")
                            cuentahoras = A.Hour - diaaux.Hour
                            Adifminuto = A.Minute - diaaux.Minute
                        End If
                        If cuentahoras >= 1 Then cuentahoras = cuentahoras * 60
                        If CuentaHoras <> 0 Or Adifminuto <> 0 Then
                            VALOR += CuentaHoras + Adifminuto
                        End If
                        cuentahoras = 0
                        Adifminuto = 0
                        ' Set to 2 rather than incremented so the next punch of this day is
                        ' treated as the second one.
                        contador = 2
                    End If

                End If
            End While


            Dim espacio As Char = ""
            importe = 0
            dr.Read()
            If VALOR > 0 Then
                ' VALOR is in minutes and Salario per hour. Example: 240 minutes at 5000 per hour
                ' gives 240 * 5000 / 60 = 20000, rounded to candecimales.
                importe = Math.Round(VALOR * (Salario / 60), candecimales)
            End If

            ' With no rows VALOR, importe and HS all stay 0, so the result still carries three
            ' values.
            Return VALOR & espacio & importe & espacio & HS
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            dr.Close()
        End Try

        Return 0

    End Function

#End Region

#Region "FUNCION DE DIAS HABILES"
    ''' <summary>
    ''' Counts working days as the day-of-month taken from fechaips, minus the Sundays among that
    ''' many days starting at inicio, minus the holidays between inicio and fechaips.
    ''' </summary>
    Function dias(ByVal inicio As String, ByVal fechaips As Date, ByVal codempresa As Long) As Decimal
        Dim sumDias As Decimal
        Dim cantDias, dia As Integer
        Dim df As Date
        Dim diascapias As String
        Dim diasi As String
        Dim diadeinicio As Date = inicio
        Dim feriados As String
        ' This lookup and the conversion of inicio run outside the Try, so their exceptions reach
        ' the caller instead of returning 0.
        feriados = funcion.Descripcion_Tabla("'') AS NADA, ISNULL(COUNT(CODFERIADO),0", "FERIADOS", _
                                            "FECHA BETWEEN '" & diadeinicio & "' AND '" & fechaips & "' AND CODEMPRESA = " & codempresa & " --------", "CALTAVEL", 1)

        Try

            diasi = fechaips
            ' The first two characters of fechaips's string form are the day of month only when
            ' the current culture writes dates day first.
            diascapias = diasi.Substring(0, 2)

            ' Walks N consecutive days from inicio, where N is that day number. Example: inicio is
            ' a Monday and fechaips is day 15, so the days checked include two Sundays.
            For dia = 0 To CInt(diascapias) - 1
                df = diadeinicio.AddDays(dia)
                If df.DayOfWeek = DayOfWeek.Sunday Then
                    cantDias += 1
                End If
            Next

            ' Continuing the example with one holiday: 15 - 2 - 1 = 12 working days.
            diascapias = (CDec(diascapias) - cantDias) - feriados

            cantDias = 0
            sumDias = diascapias
        Catch ew As Exception
            MsgBox(ew.ToString)
            ' Any failure shows the exception and returns 0 through the nav label.
            GoTo nav
        End Try
        Return sumDias
nav:
        sumDias = 0
        Return sumDias
    End Function

    ''' <summary>
    ''' Counts absence days between two dates in one month as the difference of their day numbers
    ''' minus Sundays and holidays, never returning 0. The local Integer dias hides the dias
    ''' function inside this method.
    ''' </summary>
    Function diasausencia(ByVal inicio As String, ByVal fechaips As Date, ByVal codempresa As Long) As Decimal
        Dim sumDias As Decimal
        Dim cantDias, dias As Integer
        Dim df As Date
        Dim diascapias As String
        Dim diasi, diasinicio As String
        Dim diadeinicio As Date = inicio
        Dim feriados As String
        feriados = funcion.Descripcion_Tabla("'') AS NADA, ISNULL(COUNT(CODFERIADO),0", "FERIADOS", _
                                            "FECHA BETWEEN '" & diadeinicio & "' AND '" & fechaips & "' AND CODEMPRESA = " & codempresa & " --------", "CALTAVEL", 1)
        Try

            diasi = fechaips
            diascapias = diasi.Substring(0, 2)
            diasinicio = inicio.Substring(0, 2)

            ' Checks every day from inicio's day number to fechaips's day number inclusive,
            ' offsetting each from inicio's date.
            For dias = CInt(diasinicio) To CInt(diascapias)
                df = diadeinicio.AddDays(dias - CInt(diasinicio))
                If df.DayOfWeek = DayOfWeek.Sunday Then
                    cantDias += 1
                End If
            Next

            ' The start day is excluded by the subtraction. Example: days 10 to 12 with no Sunday
            ' or holiday give 12 - 10 = 2.
            diascapias = (CDec(diascapias) - CDec(diasinicio) - cantDias) - feriados
            ' A zero result, such as a single day with no Sunday or holiday, is raised to 1;
            ' negative results are returned as they are.
            If CDbl(diascapias) = 0 Then
                diascapias = 1
            End If

            cantDias = 0
            sumDias = diascapias
        Catch ew As Exception
            MsgBox(ew.ToString)
            GoTo nav
        End Try
        Return sumDias
nav:
        sumDias = 0
        Return sumDias
    End Function
#End Region

End Class
