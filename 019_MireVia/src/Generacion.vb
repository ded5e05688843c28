Imports System.Data.SqlClient

Partial Public Class Generacion
    Dim ser As New BD.ABD
    ''' <summary>
    ''' Used here only by TipoImporteIPS, to read the employee's scheduled daily hours from HORARIO
    ''' before the wage query is built.
    ''' </summary>
    Dim funcion As New Funcion.Funcion
    Dim auditoria As New VelneLin.Auditoria
    Dim sqlc As New SqlConnection
    ''' <summary>
    ''' All four functions share this one command, so calls must not overlap. Each function sets
    ''' CommandText and parameters afresh and clears the parameters in Finally. ExecuteReader needs
    ''' cmd to already hold an open connection, because none of these functions assigns one.
    ''' </summary>
    Dim cmd As New System.Data.SqlClient.SqlCommand
    Dim myTrans As SqlTransaction
    ''' <summary>
    ''' Each function rebuilds sql from scratch before running it, so text from a previous query
    ''' never carries into the next one.
    ''' </summary>
    Dim sql, sql1, sqlInsertar As String
    Dim sqlConcatenar As String
    Dim dtTipo As New System.Data.DataTable("TIPO")
    Dim dtEmpleado As New System.Data.DataTable("EMPLEADO")
    Dim dtConcepto As New System.Data.DataTable("CONCEPTO")
    Dim dtSucursal As System.Data.DataTable
    Dim dtMovimiento As New System.Data.DataTable("MOVIMIENTO")
    Dim dtafectada As New System.Data.DataTable("AFECTADA")
    Dim dtProceso As New System.Data.DataTable("PROCESO")
    ''' <summary>
    ''' This reader is shared by all the functions. Each one closes it in Finally, because a
    ''' SqlConnection without multiple active result sets allows only one open reader, and a reader
    ''' left open would make the next ExecuteReader on cmd fail.
    ''' </summary>
    Dim dr As SqlDataReader
    Dim da As SqlDataAdapter
    Dim t, e, c, m, i, ii, a, p, j, u, n, l As Integer
    Dim strDias, strHoras, strHorasReal, strImporte, strImporteIps, strsalario, strImporteReal, strSalarioReal As String
    Dim strNumeroFactura, strNumeroRetencion As String
    Dim importe As Decimal
    Dim importediferencia As Decimal
    Dim HORAS As Decimal
    Public SUELDO As Long

    ''' <summary>
    ''' Returns the base amount for movement type tipo and the employee at fecha. The batch tests
    ''' the TIPOMOVIMIENTOSUELDO flags in the order minimum, basic, total, none, so the first flag
    ''' set wins. Case 0 takes the minimum wage in force, 1 the employee's basic salary row
    ''' (TIPOSALARIO = 1) in force, and 2 the sum of all the employee's salary rows in force. Type
    ''' 3, or a tipo with no row, gives 0. A null end date counts as open-ended.
    ''' </summary>
    Function TipoImporteEmpleado(ByVal tipo As Long, ByVal empleado As Long, ByVal fecha As String) As Decimal
        sql = ""
        'DEFINICION DE TIPO 
        '// 0 = MINIMO 
        '// 1 = BASICO 
        '// 2 = TOTAL 
        '// 3 = NINGUNO 
        sql = " /*DEFINICION DE TIPO  0 = MINIMO  1 = BASICO  2 = TOTAL  3 = NINGUNO */ " + _
        " DECLARE @CODEMPLEADO AS NUMERIC(18), " + _
        " @CODTIPOMOV AS NUMERIC(18), " + _
        " @CODEMPRESA AS NUMERIC(9), " + _
        " @FECHAMOV AS DATETIME, " + _
        " @TIPO AS NUMERIC(9) " + _
        " SET @CODEMPLEADO = " + CStr(empleado) + " " + _
        " SET @CODTIPOMOV = " + CStr(tipo) + " " + _
        " SET @FECHAMOV = CAST(@pFecha AS DATETIME) " + _
        " SET @TIPO = (SELECT CASE " + _
        " WHEN SALARIOMINIMO = 1 THEN  0 " + _
        " WHEN SALARIOBASICO = 1 THEN  1 " + _
        " WHEN TOTALSALARIO = 1 THEN  2 " + _
        " WHEN NINGUNO = 1 THEN 3 " + _
        " ELSE 3 END " + _
        " FROM TIPOMOVIMIENTOSUELDO " + _
        " WHERE CODTIPOMOV = @CODTIPOMOV) " + _
        " SELECT ISNULL((CASE @TIPO " + _
        " WHEN 0 THEN (SELECT ISNULL(IMPORTE, 0) FROM SALARIOSMINIMOS S " + _
        " WHERE @FECHAMOV >= FECHADESDE " + _
        " AND @FECHAMOV <= ISNULL(FECHAHASTA, @FECHAMOV)) " + _
        " WHEN 1 THEN (SELECT ISNULL(IMPORTE, 0) FROM SALARIO S " + _
        " WHERE S.CODEMPLEADO = @CODEMPLEADO " + _
        " AND TIPOSALARIO = 1 " + _
        " AND @FECHAMOV >= FECHAVIGENCIADESDE " + _
        " AND @FECHAMOV <= ISNULL(FECHAVIGENCIAHASTA, @FECHAMOV)) " + _
        " WHEN 2 THEN (SELECT ISNULL(SUM(IMPORTE), 0) FROM SALARIO S " + _
        " WHERE S.CODEMPLEADO = @CODEMPLEADO " + _
        " AND @FECHAMOV >= FECHAVIGENCIADESDE " + _
        " AND @FECHAMOV <= ISNULL(FECHAVIGENCIAHASTA, @FECHAMOV)) " + _
        " ELSE 0 " + _
        " END), 0)AS IMPORTE "
        Try
            cmd.Parameters.Clear()
            ' Only the date travels as a parameter; employee and type are spliced in as digits.
            ' The server CASTs the string to DATETIME, so fecha must be in a format the server's
            ' date settings accept.
            cmd.Parameters.AddWithValue("@pFecha", fecha)
            cmd.CommandText = sql
            dr = cmd.ExecuteReader
            ' The final SELECT has no FROM and wraps its result in ISNULL, so it yields exactly
            ' one numeric row; this check only guards the Read below.
            If Not dr.HasRows Then
                Return 0
            End If
            dr.Read()
            ' The Object read here is converted to Decimal on return. The value is taken before
            ' Finally closes the reader, so closing does not affect it.
            Return dr("IMPORTE")
        Catch ex As Exception
            Throw
        Finally
            If dr IsNot Nothing Then dr.Close()
            cmd.Parameters.Clear()
        End Try
    End Function

    ''' <summary>
    ''' Prorates the amount of movement type tipo for fecha's month, limited to the days the
    ''' employee was insured (from fechaips) and employed (until fechasalida). On the client it
    ''' normalizes the numeric strings, works out the days to discount (diaslocos) and may replace
    ''' horasLaborales with the scheduled hours. One SQL batch then narrows the date window and
    ''' picks the formula from the type's salary flag.
    ''' </summary>
    Function TipoImporteIPS(ByVal tipo As Long, ByVal empleado As Long, ByVal fecha As String, ByVal fechaips As String, ByVal fechasalida As String, _
    ByVal tipoliquidacion As Integer, ByVal horasLaborales As String, ByVal diasLaborales As String, ByVal mensual As Long, _
    ByVal destajo As Long, ByVal jornal As Long, _
    ByVal diashabiles As Decimal, ByVal canDecimales As Integer, ByVal vacaciones As Long, ByVal horasextras30 As Long, ByVal division As String, ByVal codempresa As Long) As Decimal
        ' Converts a comma-decimal string into the dot form that the server's CAST to
        ' NUMERIC(18,5) expects. For example, "1.234,50" first loses the thousands point to become
        ' "1234,50", then the comma becomes a point, giving "1234.50".
        horasLaborales = horasLaborales.Replace(".", "")
        horasLaborales = horasLaborales.Replace(",", ".")
        Dim horasLaborales0 As String = horasLaborales
        diasLaborales = diasLaborales.Replace(".", "")
        diasLaborales = diasLaborales.Replace(",", ".")
        ' First day of fecha's month, built day-first. Assigning it to a String converts it back
        ' to text, and CDate parses it again below.
        Dim primerdia As String = CDate("01" + "/" + CStr(Month(CDate(fecha))) + "/" + CStr(Year(CDate(fecha))))
        ' 01/01/1900 marks an employee with no exit date. Replacing it with fecha makes the SQL
        ' window end at fecha.
        If fechasalida = "01/01/1900" Or fechasalida = "01/01/1900 00:00:00" Then
            fechasalida = fecha
        End If
        Dim diaslocos As Decimal
        Dim fecha1 As Date = fechaips
        ' When insured entry falls after the first of the month, the days from the first to the
        ' day before entry are discounted, as counted by dias for the company. For example, entry
        ' on the 11th discounts what dias returns for the 1st through the 10th.
        If CDate(fechaips) > CDate(primerdia) Then ' SI EL EMPLEADO INGRESOIPS A TRABAJAR DESPUES DE XX/01/201XEJ.987654321
            diaslocos = dias(primerdia, fecha1.AddDays(-1), codempresa)
        ElseIf fechasalida <> "01/01/1900" And CDate(fechasalida) <= CDate(fecha) Then 'SI ES QUE SALIO DEL TRABAJO ANTES DEL XX/XX/XXXX EJ.20/01/2015
            diaslocos = diashabiles - dias(primerdia, CDate(fechasalida), codempresa)
        Else
            diaslocos = 0
        End If
        ' Reads the scheduled daily hours from the employee's HORARIO row in force at fecha for
        ' this company. fecha is spliced into the filter as a quoted literal.
        Dim HORASREFORZADA As Decimal = funcion.Descripcion_Tabla("'') AS NADA, ISNULL(H.HORASLABORALES,0", _
        "HORARIO H", _
        "H.CODEMPLEADO = " + CStr(empleado) + " AND " + _
            " CAST('" + fecha + "' AS DATETIME) BETWEEN H.FECHADESDE AND ISNULL(H.FECHAHASTA, CAST( '" + fecha + "' AS DATETIME)) " + _
            "AND ISNULL(H.FECHAHASTA, CAST( '" + fecha + "' AS DATETIME)) >= CAST( '" + fecha + "' AS DATETIME)" + _
            " AND H.CODEMPRESA = " + CStr(codempresa) + _
            " --------" _
        , "MARCOS", 1)
        ' The schedule overrides the caller's hours only for these values: 12 stays 12, 7.3
        ' becomes 7.5, and exactly 9 or anything above 9.3 is used as is. Any other value,
        ' including 0 when no schedule row is found, leaves horasLaborales as passed in.
        If HORASREFORZADA = 12 Then 'horaslaborales3.9.2014
            horasLaborales = CStr(12)
        ElseIf CType(HORASREFORZADA, Double) = 7.3 Then
            ' CStr follows the current culture, so the same two replacements turn a comma-decimal
            ' result such as "7,5" into "7.5".
            horasLaborales = CStr(7.5)
            horasLaborales = horasLaborales.Replace(".", "")
            horasLaborales = horasLaborales.Replace(",", ".")
        ElseIf HORASREFORZADA = 9 Or CType(HORASREFORZADA, Double) > 9.3 Then
            horasLaborales = CStr(HORASREFORZADA)
            horasLaborales = horasLaborales.Replace(".", "")
            horasLaborales = horasLaborales.Replace(",", ".")
        End If
        ' The batch starts with a window from the first of the month to fecha. If the insured
        ' entry date falls inside that window, the start moves to the entry date; if fecha is
        ' after the exit date, the end moves to the exit date. It then sums, over the employee's
        ' MOVISUELDO detail rows inside the window, the days of the vacaciones type and the hours
        ' of the horasextras30 type. Each sum defaults to 0.
        sql = ""
        'DEFINICION DE TIPO 
        '// 0 = MINIMO 
        '// 1 = BASICO 
        '// 2 = TOTAL 
        '// 3 = NINGUNO 
        sql = " /*DEFINICION DE TIPO  0 = MINIMO  1 = BASICO  2 = TOTAL  3 = NINGUNO */ " + _
        " DECLARE @CODEMPLEADO AS NUMERIC(18), " + _
        " @CODTIPOMOV AS NUMERIC(18), " + _
        " @CODEMPRESA AS NUMERIC(9), " + _
        " @FECHAINICIO DATETIME, " + _
        " @FECHAINGRESOIPS DATETIME, " + _
        " @FECHASALIDA DATETIME, " + _
        " @FECHAMOV AS DATETIME, " + _
        " @TIPOLIQUIDACION AS INTEGER, " + _
        " @HORASLABORALES NUMERIC(18,5), " + _
        " @DIASLABORALES NUMERIC (18,5), " + _
        " @DIASLOCOS NUMERIC (18,5), " + _
        " @CANDECIMALES INTEGER, " + _
        " @FECHAULTIMO DATETIME, " + _
        " @MENSUAL AS NUMERIC(3), " + _
        " @DESTAJO AS NUMERIC(3), " + _
        " @JORNAL AS NUMERIC(3), " + _
        " @DIASHABILES NUMERIC(18,5), " + _
        " @HORAS30 NUMERIC(18,5), " + _
        " @DIASVACACIONES NUMERIC(18,5), " + _
        " @TIPO AS NUMERIC(9) " + _
        " SET @CODEMPLEADO = " + CStr(empleado) + " " + _
        " SET @CODTIPOMOV = " + CStr(tipo) + " " + _
        " SET @FECHAINGRESOIPS = CAST(@pFechaIps AS DATETIME) " + _
        " SET @FECHAINICIO = '01/' + CAST(MONTH(@pFecha) AS VARCHAR(2)) + '/' + CAST(YEAR(@pFecha) AS VARCHAR (4)) " + _
        " SET @FECHAMOV = CAST(@pFecha AS DATETIME) " + _
        " SET @FECHASALIDA = CAST(@pFechaSalida AS DATETIME) " + _
        " SET @TIPOLIQUIDACION = " + CStr(tipoliquidacion) + " " + _
        " SET @MENSUAL = " + CStr(mensual) + " " + _
        " SET @DESTAJO = " + CStr(destajo) + " " + _
        " SET @JORNAL = " + CStr(jornal) + " " + _
        " SET @DIASHABILES = " + diashabiles.ToString(System.Globalization.CultureInfo.InvariantCulture) + " " + _
        " SET @DIASLOCOS = " + diaslocos.ToString(System.Globalization.CultureInfo.InvariantCulture) + " " + _
        " IF (@FECHAINGRESOIPS BETWEEN  @FECHAINICIO AND @FECHAMOV) AND @FECHAMOV <= @FECHASALIDA " + _
        " BEGIN " + _
        " SET @FECHAINICIO = @FECHAINGRESOIPS " + _
        " SET @FECHAMOV = @FECHAMOV " + _
        " End " + _
        " ELSE IF (@FECHAINGRESOIPS BETWEEN  @FECHAINICIO AND @FECHAMOV) AND @FECHAMOV > @FECHASALIDA " + _
        " BEGIN " + _
        " SET @FECHAINICIO = @FECHAINGRESOIPS " + _
        " SET @FECHAMOV = @FECHASALIDA " + _
        " End " + _
        " ELSE IF (@FECHAINGRESOIPS NOT BETWEEN  @FECHAINICIO AND @FECHAMOV) AND @FECHAMOV <= @FECHASALIDA " + _
        " BEGIN " + _
        " SET @FECHAINICIO = @FECHAINICIO " + _
        " SET @FECHAMOV = @FECHAMOV " + _
        " End " + _
        " ELSE IF (@FECHAINGRESOIPS NOT BETWEEN  @FECHAINICIO AND @FECHAMOV) AND @FECHAMOV > @FECHASALIDA " + _
        " BEGIN " + _
        " SET @FECHAINICIO = @FECHAINICIO " + _
        " SET @FECHAMOV = @FECHASALIDA " + _
        " END " + _
        " SET @HORASLABORALES = CAST(@pHorasLaborales AS NUMERIC(18,5)) " + _
        " SET @DIASLABORALES = CAST(@pDiasLaborales AS NUMERIC(18,5)) " + _
        " SET @CANDECIMALES = " + CStr(canDecimales) + "  " + _
        " SET @FECHAULTIMO = CAST(@pFecha AS DATETIME) " + _
        " SET @TIPO = (SELECT CASE  " + _
        " WHEN SALARIOMINIMO = 1 THEN  0  " + _
        " WHEN SALARIOBASICO = 1 THEN  1  " + _
        " WHEN TOTALSALARIO = 1 THEN  2  " + _
        " WHEN NINGUNO = 1 THEN 3  " + _
        " ELSE 3 END " + _
        "FROM TIPOMOVIMIENTOSUELDO WHERE CODTIPOMOV = @CODTIPOMOV)  " + _
        " SET @DIASVACACIONES = ISNULL((SELECT SUM(MDE.DIAS) FROM MOVISUELDO MS " + _
        " INNER JOIN MOVISUELDODETALLE MDE ON MS.CODMOVI = MDE.CODMOVI " + _
        " WHERE MDE.CODEMPLEADO =  @CODEMPLEADO  " + _
        " AND MS.CODTIPOMOV IN (" + CStr(vacaciones) + ") " + _
        " AND MS.FECHAMOVI BETWEEN @FECHAINICIO AND @FECHAMOV), 0) " + _
        " SET @HORAS30 = ISNULL((SELECT SUM(MDE.HORAS) FROM MOVISUELDO MS " + _
        " INNER JOIN MOVISUELDODETALLE MDE ON MS.CODMOVI = MDE.CODMOVI " + _
        " WHERE MDE.CODEMPLEADO =  @CODEMPLEADO " + _
        " AND MS.CODTIPOMOV IN (" + CStr(horasextras30) + ") " + _
        " AND MS.FECHAMOVI BETWEEN @FECHAINICIO AND @FECHAMOV), 0) " + _
        " SELECT ISNULL((CASE @TIPO  " + _
        " WHEN 0 THEN ((SELECT ISNULL(IMPORTE, 0) FROM SALARIOSMINIMOS S  " + _
        " WHERE  @FECHAINICIO >= FECHADESDE AND @FECHAMOV <= ISNULL(FECHAHASTA, @FECHAMOV)) / @DIASLABORALES " + _
        " * (SELECT CASE DAY(@FECHAMOV) WHEN 31 THEN (SELECT DATEDIFF(DAY,@FECHAINICIO,@FECHAMOV))  " + _
        " ELSE DATEDIFF(DAY,@FECHAINICIO,@FECHAMOV) + 1  " + _
        " END))   " + _
        " WHEN 1 THEN (SELECT CASE @TIPOLIQUIDACION  " + _
        " WHEN @MENSUAL THEN (SELECT ISNULL(DBO.FNIMPORTESALARIO(@CODEMPLEADO, @FECHAINICIO, @FECHAMOV,  " + _
        " @HORASLABORALES, @DIASLABORALES, @CANDECIMALES, @FECHAULTIMO),0) AS IMPORTE  " + _
        " FROM SALARIO S  " + _
        " WHERE S.CODEMPLEADO = @CODEMPLEADO  " + _
        " AND TIPOSALARIO = 1  " + _
        " AND @FECHAMOV >= S.FECHAVIGENCIADESDE  " + _
        " AND @FECHAMOV <= ISNULL(FECHAVIGENCIAHASTA, @FECHAMOV))  " + _
        " ELSE ISNULL(ISNULL((SELECT SUM(S.IMPORTE) FROM SALARIO S  " + _
        " WHERE S.CODEMPLEADO = @CODEMPLEADO  " + _
        " AND @FECHAINICIO BETWEEN S.FECHAVIGENCIADESDE AND ISNULL(S.FECHAVIGENCIAHASTA,@FECHAMOV) " + _
        " AND (ISNULL(S.FECHAVIGENCIAHASTA,@FECHAMOV) <= @FECHAMOV " + _
        " OR S.FECHAVIGENCIAHASTA BETWEEN FECHAVIGENCIADESDE AND FECHAVIGENCIAHASTA)),0) * (((@DIASHABILES - @DIASVACACIONES - @DIASLOCOS )* @HORASLABORALES)- @HORAS30),0)    " + _
        " END) " + _
        " END),0) AS IMPORTE "
        ' Result by type. Type 0 divides the minimum wage by diasLaborales and multiplies by the
        ' window's days, counted as DATEDIFF + 1, except that a window ending on day 31 uses
        ' DATEDIFF alone, so a full 1-to-31 window counts 30. Type 1 uses FNIMPORTESALARIO over
        ' the window when tipoliquidacion equals mensual. Otherwise the salary amounts in force
        ' are multiplied by ((diashabiles - vacation days - diaslocos) * hours) - overtime hours,
        ' e.g. (26 - 2 - 0) * 8 - 4 = 188. Types 2 and 3 have no branch and return 0.
        Try
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@pFecha", fecha)
            cmd.Parameters.AddWithValue("@pFechaIps", fechaips)
            cmd.Parameters.AddWithValue("@pFechaSalida", fechasalida)
            ' These are the normalized strings. The batch casts them to NUMERIC(18,5), so a value
            ' still in comma-decimal form would make the cast fail.
            cmd.Parameters.AddWithValue("@pHorasLaborales", horasLaborales)
            cmd.Parameters.AddWithValue("@pDiasLaborales", diasLaborales)
            cmd.CommandText = sql
            dr = cmd.ExecuteReader
            If Not dr.HasRows Then
                Return 0
            End If
            dr.Read()
            Return dr("IMPORTE")
        Catch ex As Exception
            ' Shows the full exception text in a modal message box, which blocks until dismissed,
            ' before the same exception propagates to the caller.
            MsgBox(ex.ToString)
            Throw
        Finally
            If dr IsNot Nothing Then dr.Close()
            cmd.Parameters.Clear()
        End Try
    End Function

    ''' <summary>
    ''' Computes the half-year bonus base from the start of fecha's semester up to fecha. Months 1
    ''' to 6 start on 01/01 of fecha's year, and months 7 to 12 on 01/07. With tipoliquidacion 1,
    ''' the server function FNIMPORTEAGUINALDO does the calculation. Any other value sums the
    ''' employee's salary amounts whose validity overlaps the window.
    ''' </summary>
    Function TipoImporteAguinaldoSemestral(ByVal fecha As String, ByVal empleado As Long, ByVal tipoliquidacion As Integer, _
    ByVal horasLaborales As String, ByVal diasLaborales As String, ByVal canDecimales As Integer) As Decimal
        horasLaborales = horasLaborales.Replace(".", "")
        horasLaborales = horasLaborales.Replace(",", ".")
        diasLaborales = diasLaborales.Replace(".", "")
        diasLaborales = diasLaborales.Replace(",", ".")
        ' The month number is spliced unquoted into SET @AUX. The comparison @AUX <= 6 converts
        ' the VARCHAR back to a number, so month 10 compares as the number 10, not as text.
        Dim aux As String = CStr(Month(CDate(fecha)))
        ' Parameters are added before the SQL text is chosen because both branches read @pFecha,
        ' and Finally clears them afterwards. Only the first branch uses @pHorasLaborales and
        ' @pDiasLaborales.
        cmd.Parameters.Clear()
        cmd.Parameters.AddWithValue("@pFecha", fecha)
        cmd.Parameters.AddWithValue("@pHorasLaborales", horasLaborales)
        cmd.Parameters.AddWithValue("@pDiasLaborales", diasLaborales)
        If tipoliquidacion = 1 Then
            sql = ""
            ' The window start is a day-first literal, '01/01/' or '01/07/' plus the year. The
            ' server reads it as the first of that month only under a day-first date format. The
            ' SELECT returns one row per SALARIO row of the employee, and only the first row is
            ' read below.
            sql = " DECLARE @FECHADESDE AS DATETIME, " + _
            " @FECHAHASTA AS DATETIME, " + _
            " @FECHAULTIMO AS DATETIME, " + _
            " @HORASLABORALES AS NUMERIC(18,5), " + _
            " @DIASLABORALES AS NUMERIC(18,5), " + _
            " @CANDECIMALES AS INTEGER, " + _
            " @AUX AS VARCHAR(2) " + _
            " SET @AUX = " + aux + " " + _
            " IF @AUX <= 6 " + _
            " BEGIN " + _
            " SET @FECHADESDE = CAST('01/01/" + CStr(CDate(fecha).Year) + "' AS DATETIME) " + _
            " END " + _
            " ELSE " + _
            " BEGIN " + _
            " SET @FECHADESDE = CAST('01/07/" + CStr(CDate(fecha).Year) + "' AS DATETIME) " + _
            " END " + _
            " SET @HORASLABORALES = CAST(@pHorasLaborales AS NUMERIC(18,5)) " + _
            " SET @DIASLABORALES = CAST(@pDiasLaborales AS NUMERIC(18,5)) " + _
            " SET @CANDECIMALES = " + CStr(canDecimales) + " " + _
            " SET @FECHAHASTA = CAST(@pFecha AS DATETIME) " + _
            " SET @FECHAULTIMO = CAST(@pFecha AS DATETIME) " + _
          " SELECT DBO.FNIMPORTEAGUINALDO(S.CODEMPLEADO, @FECHADESDE, @FECHAHASTA, " + _
          " @HORASLABORALES, @DIASLABORALES, @CANDECIMALES, @FECHAULTIMO) AS IMPORTE " + _
          " FROM SALARIO S " + _
          " WHERE S.CODEMPLEADO = " + CStr(empleado) + " "
        Else
            sql = ""
            ' A salary row counts when the window start or end falls within its validity (an open
            ' end is taken as fecha), or when the row begins inside the window. Rows that start
            ' before the window, end after it, or lie wholly inside it are therefore all summed.
            sql = " DECLARE @FECHADESDE AS DATETIME, " + _
            " @FECHAHASTA AS DATETIME, " + _
            " @FECHAULTIMO AS DATETIME, " + _
            " @AUX AS VARCHAR(2), " + _
            " @CANDECIMALES AS INTEGER " + _
            " SET @AUX = " + aux + " " + _
            " SET @CANDECIMALES = " + CStr(canDecimales) + "  " + _
            " IF @AUX <= 6 " + _
            " BEGIN " + _
            " SET @FECHADESDE = CAST('01/01/" + CStr(CDate(fecha).Year) + "' AS DATETIME) " + _
            " END " + _
            " ELSE " + _
            " BEGIN " + _
            " SET @FECHADESDE =  CAST('01/07/" + CStr(CDate(fecha).Year) + "' AS DATETIME) " + _
            " END " + _
            " SET @FECHAHASTA = CAST(@pFecha AS DATETIME) " + _
            " SET @FECHAULTIMO = CAST(@pFecha AS DATETIME) " + _
            " SELECT ISNULL(SUM(IMPORTE),0) AS IMPORTE FROM SALARIO  " + _
            " WHERE CODEMPLEADO = " + CStr(empleado) + " " + _
            " AND( " + _
            " ( @FECHADESDE BETWEEN FECHAVIGENCIADESDE AND ISNULL(FECHAVIGENCIAHASTA, @FECHAULTIMO)) " + _
            " OR  " + _
            " (@FECHAHASTA BETWEEN FECHAVIGENCIADESDE AND ISNULL(FECHAVIGENCIAHASTA, @FECHAULTIMO)) " + _
            " OR " + _
            " (FECHAVIGENCIADESDE BETWEEN @FECHADESDE AND @FECHAHASTA)) "
        End If

        Try
            cmd.CommandText = sql
            dr = cmd.ExecuteReader
            ' When tipoliquidacion is 1 and the employee has no SALARIO rows, the query returns no
            ' rows, and this check turns that into 0. The SUM branch always returns one row.
            If Not dr.HasRows Then
                Return 0
            End If
            dr.Read()
            Return dr("IMPORTE")
        Catch ex As Exception
            Throw
        Finally
            If dr IsNot Nothing Then dr.Close()
            cmd.Parameters.Clear()
        End Try

    End Function

    ''' <summary>
    ''' Works like the semester version, but the window always runs from 1 January of fecha's year
    ''' to fecha, so there is no month test.
    ''' </summary>
    Function TipoImporteAguinaldoAnual(ByVal fecha As String, ByVal empleado As Long, ByVal tipoliquidacion As Integer, _
   ByVal horasLaborales As String, ByVal diasLaborales As String, ByVal canDecimales As Integer) As Decimal
        horasLaborales = horasLaborales.Replace(".", "")
        horasLaborales = horasLaborales.Replace(",", ".")
        diasLaborales = diasLaborales.Replace(".", "")
        diasLaborales = diasLaborales.Replace(",", ".")
        Dim aux As String = CStr(Month(CDate(fecha)))
        cmd.Parameters.Clear()
        cmd.Parameters.AddWithValue("@pFecha", fecha)
        cmd.Parameters.AddWithValue("@pHorasLaborales", horasLaborales)
        cmd.Parameters.AddWithValue("@pDiasLaborales", diasLaborales)
        If tipoliquidacion = 1 Then
            sql = ""
            sql = " DECLARE @FECHADESDE AS DATETIME, " + _
            " @FECHAHASTA AS DATETIME, " + _
            " @FECHAULTIMO AS DATETIME, " + _
            " @HORASLABORALES AS NUMERIC(18,5), " + _
            " @DIASLABORALES AS NUMERIC(18,5), " + _
            " @CANDECIMALES AS INTEGER, " + _
            " @AUX AS VARCHAR(2) " + _
            " SET @FECHADESDE = CAST('01/01/" + CStr(CDate(fecha).Year) + "' AS DATETIME) " + _
            " SET @HORASLABORALES = CAST(@pHorasLaborales AS NUMERIC(18,5)) " + _
            " SET @DIASLABORALES = CAST(@pDiasLaborales AS NUMERIC(18,5)) " + _
            " SET @CANDECIMALES = " + CStr(canDecimales) + " " + _
            " SET @FECHAHASTA = CAST(@pFecha AS DATETIME) " + _
            " SET @FECHAULTIMO = CAST(@pFecha AS DATETIME) " + _
          " SELECT DBO.FNIMPORTEAGUINALDO(S.CODEMPLEADO, @FECHADESDE, @FECHAHASTA, " + _
          " @HORASLABORALES, @DIASLABORALES, @CANDECIMALES, @FECHAULTIMO) AS IMPORTE " + _
          " FROM SALARIO S " + _
          " WHERE S.CODEMPLEADO = " + CStr(empleado) + " "
        Else
            sql = ""
            ' Sums the salary rows that overlap the year-to-date window, using the same three
            ' overlap conditions as the semester version.
            sql = " DECLARE @FECHADESDE AS DATETIME, " + _
            " @FECHAHASTA AS DATETIME, " + _
            " @FECHAULTIMO AS DATETIME, " + _
            " @AUX AS VARCHAR(2), " + _
            " @CANDECIMALES AS INTEGER " + _
            " SET @CANDECIMALES = " + CStr(canDecimales) + "  " + _
            " SET @FECHADESDE = CAST('01/01/" + CStr(CDate(fecha).Year) + "' AS DATETIME) " + _
            " SET @FECHAHASTA = CAST(@pFecha AS DATETIME) " + _
            " SET @FECHAULTIMO = CAST(@pFecha AS DATETIME) " + _
            " SELECT ISNULL(SUM(IMPORTE),0) AS IMPORTE FROM SALARIO  " + _
            " WHERE CODEMPLEADO = " + CStr(empleado) + " " + _
            " AND( " + _
            " ( @FECHADESDE BETWEEN FECHAVIGENCIADESDE AND ISNULL(FECHAVIGENCIAHASTA, @FECHAULTIMO)) " + _
            " OR  " + _
            " (@FECHAHASTA BETWEEN FECHAVIGENCIADESDE AND ISNULL(FECHAVIGENCIAHASTA, @FECHAULTIMO)) " + _
            " OR " + _
            " (FECHAVIGENCIADESDE BETWEEN @FECHADESDE AND @FECHAHASTA)) "
        End If

        Try
            cmd.CommandText = sql
            dr = cmd.ExecuteReader
            ' As in the semester version, an employee with no SALARIO row yields 0 here when
            ' tipoliquidacion is 1.
            If Not dr.HasRows Then
                Return 0
            End If
            dr.Read()
            Return dr("IMPORTE")
        Catch ex As Exception
            Throw
        Finally
            If dr IsNot Nothing Then dr.Close()
            cmd.Parameters.Clear()
        End Try

    End Function

End Class
