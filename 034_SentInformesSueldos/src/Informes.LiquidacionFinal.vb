''' <summary>
''' The final settlement screen's reports: the fixed concepts and loans that its movements discount
''' and the settlement's receipt. Each returns the data set INFORME, whose table Detalle holds the
''' rows.
''' </summary>
Partial Public Class Informes

    ''' <summary>
    ''' What the settlement of employee codEmpleado discounts from his fixed concepts and loans: his
    ''' active fixed lines (CONCEPTOSFIJOS, TIPOCONCEPTO 1) in force between fechaIngreso and
    ''' fechaSalida, and every loan instalment he still owes (SALDOCUOTA &gt; 0), which fall due at
    ''' his exit. ORIGEN tells "CONCEPTO FIJO" from "PRESTAMO"; REFERENCIA is the loan's number and
    ''' instalment.
    ''' </summary>
    Public Function InfLiquidacionFinalDescuentos(ByVal codEmpleado As Long, ByVal fechaIngreso As String, ByVal fechaSalida As String) As DataSet
        Dim ds As New DataSet("INFORME")
        sql = "SELECT 'CONCEPTO FIJO' AS ORIGEN, RTRIM(E.NUMEMPLEADO) AS NUMEMPLEADO, RTRIM(E.APELLIDO) + ' ' + RTRIM(E.NOMBRE) AS EMPLEADO," & vbCrLf & _
        " @PINGRESO AS FECHAINGRESO, @PSALIDA AS FECHASALIDA," & vbCrLf & _
        " ISNULL(RTRIM(TM.NUMTIPOMOV),'') AS NUMTIPOMOV, ISNULL(RTRIM(TM.DESTIPOMOV),'') AS DESTIPOMOV, ISNULL(TM.SUMARESTA,0) AS SUMARESTA," & vbCrLf & _
        " '' AS REFERENCIA, ISNULL(CONVERT(VARCHAR(10), CF.FECHADESDE, 103),'') AS FECHA, ISNULL(CF.IMPORTE,0) AS IMPORTE" & vbCrLf & _
        " FROM CONCEPTOSFIJOS CF WITH(NOLOCK)" & vbCrLf & _
        " INNER JOIN EMPLEADO E WITH(NOLOCK) ON CF.CODEMPLEADO = E.CODEMPLEADO" & vbCrLf & _
        " LEFT JOIN TIPOMOVIMIENTOSUELDO TM WITH(NOLOCK) ON CF.CODTIPOMOV = TM.CODTIPOMOV" & vbCrLf & _
        " WHERE CF.CODEMPLEADO = @CODEMPLEADO AND ISNULL(CF.TIPOCONCEPTO, 0) = 1" & vbCrLf & _
        " AND ISNULL(CF.FECHADESDE, CAST(@PINGRESO AS DATETIME)) <= CAST(@PSALIDA AS DATETIME)" & vbCrLf & _
        " AND ISNULL(CF.FECHAHASTA, CAST(@PSALIDA AS DATETIME)) >= CAST(@PINGRESO AS DATETIME)" & vbCrLf & _
        " UNION ALL" & vbCrLf & _
        " SELECT 'PRESTAMO' AS ORIGEN, RTRIM(E.NUMEMPLEADO) AS NUMEMPLEADO, RTRIM(E.APELLIDO) + ' ' + RTRIM(E.NOMBRE) AS EMPLEADO," & vbCrLf & _
        " @PINGRESO AS FECHAINGRESO, @PSALIDA AS FECHASALIDA," & vbCrLf & _
        " ISNULL(RTRIM(TM.NUMTIPOMOV),'') AS NUMTIPOMOV, ISNULL(RTRIM(TM.DESTIPOMOV),'') AS DESTIPOMOV, ISNULL(TM.SUMARESTA,0) AS SUMARESTA," & vbCrLf & _
        " CAST(P.NUMPRESTAMO AS VARCHAR(20)) + '/' + CAST(PD.NUMEROCUOTA AS VARCHAR(20)) AS REFERENCIA," & vbCrLf & _
        " CONVERT(VARCHAR(10), PD.FECHAVCTO, 103) AS FECHA, ISNULL(PD.SALDOCUOTA,0) AS IMPORTE" & vbCrLf & _
        " FROM PRESTAMOEMPLEADO P WITH(NOLOCK)" & vbCrLf & _
        " INNER JOIN PRESTAMOEMPLEADODETALLE PD WITH(NOLOCK) ON P.CODPRESTAMO = PD.CODPRESTAMO" & vbCrLf & _
        " INNER JOIN EMPLEADO E WITH(NOLOCK) ON P.CODEMPLEADO = E.CODEMPLEADO" & vbCrLf & _
        " LEFT JOIN TIPOMOVIMIENTOSUELDO TM WITH(NOLOCK) ON P.CODTIPOMOV = TM.CODTIPOMOV" & vbCrLf & _
        " WHERE P.CODEMPLEADO = @CODEMPLEADO AND PD.SALDOCUOTA > 0" & vbCrLf & _
        " ORDER BY ORIGEN, FECHA"
        LlenarPrestamos(ds, "Detalle", sql, "@CODEMPLEADO", codEmpleado, "@PINGRESO", If(fechaIngreso, ""), "@PSALIDA", If(fechaSalida, ""))
        Return ds
    End Function

    ''' <summary>
    ''' The receipt of settlement codLiquidacion: one row per line, earnings first, each with the
    ''' settlement's header (employee, document, branch, function, entry, exit and settlement dates,
    ''' seniority, reason, average), the line (concept, dates, days, daily, taxable, HABER or
    ''' DESCUENTO by the concept's SUMARESTA) and the totals: earnings, discounts, the net and the
    ''' net in words, in the currency moneda (DESMONEDA). AGUINALDO is the line's amount when its
    ''' concept is aguinaldo (the proportional year-end bonus), MENSUAL 1 when the employee is paid
    ''' monthly (liquidation type mensual). fechaIngreso and fechaSalida are the dates the screen shows.
    ''' </summary>
    Public Function InfReciboLiquidacionFinalTorvelix(ByVal codLiquidacion As Long, ByVal aguinaldo As Long, ByVal moneda As Long, _
                                                      ByVal mensual As Long, ByVal fechaIngreso As String, ByVal fechaSalida As String) As DataSet
        Dim ds As New DataSet("INFORME")
        sql = "SELECT L.CODLIQUIDACION, RTRIM(E.NUMEMPLEADO) AS NUMEMPLEADO, RTRIM(E.APELLIDO) + ' ' + RTRIM(E.NOMBRE) AS EMPLEADO," & vbCrLf & _
        " ISNULL(RTRIM(E.DOCUMENTOIDENTIDAD),'') AS DOCUMENTOIDENTIDAD, ISNULL(RTRIM(SS.DESSUCURSAL),'') AS DESSUCURSAL," & vbCrLf & _
        " ISNULL(RTRIM(L.FUNCION),'') AS FUNCION, @PINGRESO AS FECHAINGRESO, @PSALIDA AS FECHASALIDA," & vbCrLf & _
        " ISNULL(CONVERT(VARCHAR(10), L.FECHALIQUIDACION, 103),'') AS FECHALIQUIDACION, ISNULL(RTRIM(L.ANTIGUEDAD),'') AS ANTIGUEDAD," & vbCrLf & _
        " ISNULL(RTRIM(L.MOTIVOSALIDA),'') AS MOTIVOSALIDA, ISNULL(L.PROMEDIO,0) AS PROMEDIO," & vbCrLf & _
        " ISNULL(RTRIM(L.OBS1),'') AS OBS1, ISNULL(RTRIM(L.OBS2),'') AS OBS2, ISNULL(RTRIM(L.PREPARO),'') AS PREPARO, ISNULL(RTRIM(L.REVISO),'') AS REVISO," & vbCrLf & _
        " CASE WHEN E.CODLIQUIDACION = @MENSUAL THEN 1 ELSE 0 END AS MENSUAL," & vbCrLf & _
        " ISNULL((SELECT MAX(RTRIM(M.DESMONEDA)) FROM MONEDA M WHERE M.CODMONEDA = @MONEDA),'') AS DESMONEDA," & vbCrLf & _
        " LD.CODLIQUIDACIONDETALLE AS LIN, ISNULL(RTRIM(TM.NUMTIPOMOV),'') AS NUMTIPOMOV, ISNULL(RTRIM(LD.DESCRIPCION),'') AS DESCRIPCION," & vbCrLf & _
        " ISNULL(CONVERT(VARCHAR(10), LD.FECHADESDE, 103),'') AS FECHADESDE, ISNULL(CONVERT(VARCHAR(10), LD.FECHAHASTA, 103),'') AS FECHAHASTA," & vbCrLf & _
        " ISNULL(LD.DIAS,0) AS DIAS, ISNULL(LD.IMPORTEDIARIO,0) AS IMPORTEDIARIO, ISNULL(LD.IMPONIBLE,0) AS IMPONIBLE," & vbCrLf & _
        " CASE WHEN ISNULL(TM.SUMARESTA,0) = 0 THEN 0 ELSE ISNULL(LD.IMPORTE,0) END AS HABER," & vbCrLf & _
        " CASE WHEN ISNULL(TM.SUMARESTA,0) = 0 THEN ISNULL(LD.IMPORTE,0) ELSE 0 END AS DESCUENTO," & vbCrLf & _
        " CASE WHEN LD.CODTIPOMOV = @AGUINALDO THEN ISNULL(LD.IMPORTE,0) ELSE 0 END AS AGUINALDO" & vbCrLf & _
        " FROM LIQUIDACIONSUELDO L WITH(NOLOCK)" & vbCrLf & _
        " INNER JOIN LIQUIDACIONSUELDODETALLE LD WITH(NOLOCK) ON LD.CODLIQUIDACION = L.CODLIQUIDACION" & vbCrLf & _
        " INNER JOIN EMPLEADO E WITH(NOLOCK) ON L.CODEMPLEADO = E.CODEMPLEADO" & vbCrLf & _
        " LEFT JOIN SUCURSAL SS WITH(NOLOCK) ON E.CODSUCURSAL = SS.CODSUCURSAL" & vbCrLf & _
        " LEFT JOIN TIPOMOVIMIENTOSUELDO TM WITH(NOLOCK) ON LD.CODTIPOMOV = TM.CODTIPOMOV" & vbCrLf & _
        " WHERE L.CODLIQUIDACION = @CODLIQUIDACION" & vbCrLf & _
        " ORDER BY ISNULL(TM.SUMARESTA,0) DESC, LD.CODLIQUIDACIONDETALLE"
        Dim dt As DataTable = LlenarPrestamos(ds, "Detalle", sql, "@CODLIQUIDACION", codLiquidacion, "@AGUINALDO", aguinaldo, "@MONEDA", moneda, _
                                              "@MENSUAL", mensual, "@PINGRESO", If(fechaIngreso, ""), "@PSALIDA", If(fechaSalida, ""))
        Dim haberes As Decimal = 0, descuentos As Decimal = 0
        For Each fila As DataRow In dt.Rows
            haberes += CDec(fila("HABER"))
            descuentos += CDec(fila("DESCUENTO"))
        Next
        dt.Columns.Add("TOTALHABER", GetType(Decimal))
        dt.Columns.Add("TOTALDESCUENTO", GetType(Decimal))
        dt.Columns.Add("NETO", GetType(Decimal))
        dt.Columns.Add("NETOLETRAS", GetType(String))
        For Each fila As DataRow In dt.Rows
            fila("TOTALHABER") = haberes
            fila("TOTALDESCUENTO") = descuentos
            fila("NETO") = haberes - descuentos
            fila("NETOLETRAS") = Funcion.Funcion.NumeroaLetras(haberes - descuentos)
        Next
        Return ds
    End Function

End Class
