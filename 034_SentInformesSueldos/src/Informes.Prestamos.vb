''' <summary>
''' Loans and final settlements: the listing of loan instalments, the loan receipt, the control
''' list of final settlements and the settlement's receipt and discounts. Each returns the data set
''' INFORME, whose table Detalle holds the rows; the listings also carry a table Cabecera with the
''' ranges that were asked for, as the screens send them.
''' </summary>
Partial Public Class Informes

    ''' <summary>Fills a new table of the data set from sql with the parameters given (name, value, ...).</summary>
    Private Function LlenarPrestamos(ByVal ds As DataSet, ByVal tabla As String, ByVal consulta As String, ByVal ParamArray valores() As Object) As DataTable
        Dim dt As New DataTable(tabla)
        ds.Tables.Add(dt)
        Try
            ser.Abrir(sqlc)
            cmd.Connection = sqlc
            cmd.CommandText = consulta
            cmd.Parameters.Clear()
            For i As Integer = 0 To valores.Length - 2 Step 2
                cmd.Parameters.AddWithValue(CStr(valores(i)), If(valores(i + 1), DBNull.Value))
            Next
            da = New SqlDataAdapter(cmd)
            da.Fill(dt)
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dt
    End Function

    ''' <summary>A one-row table Cabecera whose columns Campo1, Campo2, ... hold the values given.</summary>
    Private Sub CabeceraPrestamos(ByVal ds As DataSet, ByVal ParamArray valores() As Object)
        Dim dt As New DataTable("Cabecera")
        For i As Integer = 0 To valores.Length - 1
            dt.Columns.Add("Campo" & (i + 1), GetType(String))
        Next
        Dim fila As DataRow = dt.NewRow
        For i As Integer = 0 To valores.Length - 1
            fila(i) = CStr(valores(i))
        Next
        dt.Rows.Add(fila)
        ds.Tables.Add(dt)
    End Sub

    ''' <summary>
    ''' The instalments of the company's loans, one row each, with the loan, its movement type, the
    ''' employee and his branch, division and department (aliases P, PD, TM, E, SS, DI and D, which
    ''' the screen's condiciones name). The ranges and the loan state chosen go to Cabecera.
    ''' </summary>
    Public Function InfListadoPrestamos(ByVal desdeFecha As String, ByVal hastaFecha As String, _
                                        ByVal desdeTipo As String, ByVal hastaTipo As String, _
                                        ByVal desdeSucursal As String, ByVal hastaSucursal As String, _
                                        ByVal desdeDepartamento As String, ByVal hastaDepartamento As String, _
                                        ByVal desdeDivision As String, ByVal hastaDivision As String, _
                                        ByVal desdeEmpleado As String, ByVal hastaEmpleado As String, _
                                        ByVal condiciones As String, ByVal titulo As Byte, ByVal opcion As String, _
                                        ByVal codEmpresa As Long) As DataSet
        Dim ds As New DataSet("INFORME")
        sql = "SELECT P.CODPRESTAMO, P.NUMPRESTAMO, CONVERT(VARCHAR(10), P.FECHAPRESTAMO, 103) AS FECHAPRESTAMO," & vbCrLf & _
        " ISNULL(RTRIM(TM.NUMTIPOMOV),'') AS NUMTIPOMOV, ISNULL(RTRIM(TM.DESTIPOMOV),'') AS DESTIPOMOV," & vbCrLf & _
        " RTRIM(E.NUMEMPLEADO) AS NUMEMPLEADO, RTRIM(E.APELLIDO) + ' ' + RTRIM(E.NOMBRE) AS EMPLEADO," & vbCrLf & _
        " ISNULL(RTRIM(SS.NUMSUCURSAL),'') AS NUMSUCURSAL, ISNULL(RTRIM(SS.DESSUCURSAL),'') AS DESSUCURSAL," & vbCrLf & _
        " ISNULL(RTRIM(DI.DESDIVISION),'') AS DESDIVISION, ISNULL(RTRIM(D.DESDEPARTAMENTO),'') AS DESDEPARTAMENTO," & vbCrLf & _
        " ISNULL(P.CAPITAL,0) AS CAPITAL, ISNULL(P.INTERES,0) AS INTERES, ISNULL(P.TOTALPRESTAMO,0) AS TOTALPRESTAMO," & vbCrLf & _
        " ISNULL(P.CANTIDADCUOTAS,0) AS CANTIDADCUOTAS, PD.NUMEROCUOTA, CONVERT(VARCHAR(10), PD.FECHAVCTO, 103) AS FECHAVCTO," & vbCrLf & _
        " ISNULL(PD.IMPORTECUOTA,0) AS IMPORTECUOTA, ISNULL(PD.SALDOCUOTA,0) AS SALDOCUOTA" & vbCrLf & _
        " FROM PRESTAMOEMPLEADO P WITH(NOLOCK)" & vbCrLf & _
        " INNER JOIN PRESTAMOEMPLEADODETALLE PD WITH(NOLOCK) ON P.CODPRESTAMO = PD.CODPRESTAMO" & vbCrLf & _
        " INNER JOIN EMPLEADO E WITH(NOLOCK) ON P.CODEMPLEADO = E.CODEMPLEADO" & vbCrLf & _
        " LEFT JOIN TIPOMOVIMIENTOSUELDO TM WITH(NOLOCK) ON P.CODTIPOMOV = TM.CODTIPOMOV" & vbCrLf & _
        " LEFT JOIN SUCURSAL SS WITH(NOLOCK) ON P.CODSUCURSAL = SS.CODSUCURSAL" & vbCrLf & _
        " LEFT JOIN DIVISIONEMPRESA DI WITH(NOLOCK) ON E.CODDIVISION = DI.CODDIVISION" & vbCrLf & _
        " LEFT JOIN DEPARTAMENTOEMPRESA D WITH(NOLOCK) ON E.CODDEPARTAMENTO = D.CODDEPARTAMENTO" & vbCrLf & _
        " WHERE P.CODEMPRESA = @CODEMPRESA " & condiciones & vbCrLf & _
        " ORDER BY P.FECHAPRESTAMO, P.NUMPRESTAMO, PD.NUMEROCUOTA"
        LlenarPrestamos(ds, "Detalle", sql, "@CODEMPRESA", codEmpresa)
        CabeceraPrestamos(ds, titulo, opcion, desdeFecha, hastaFecha, desdeTipo, hastaTipo, desdeSucursal, hastaSucursal, _
                          desdeDepartamento, hastaDepartamento, desdeDivision, hastaDivision, desdeEmpleado, hastaEmpleado)
        Return ds
    End Function

    ''' <summary>
    ''' The final settlements (LIQUIDACIONSUELDO L) with their employee, branch, department and
    ''' division (E, S, D, DI, which condicion names), their earnings, discounts and net amount, and
    ''' the payment date of their payment forms (LIQUIDACIONFORMAPAGO LF2, of settlement type 7,
    ''' within condicion3). With versinpago 0 only the settlements that have a payment form are
    ''' listed; with 1 those without one too. Cabecera holds the ranges and the control counts: the
    ''' settlements in the dates (ls2, condicion2) and the settlement payment forms in the dates
    ''' (CFP, condicion4) of the employees in the range (EE, condicion5).
    ''' </summary>
    Public Function InfControlCargaLiquidacionFinal(ByVal desdeFecha As String, ByVal hastaFecha As String, _
                                                    ByVal desdeEmpleado As String, ByVal hastaEmpleado As String, _
                                                    ByVal desdeSucursal As String, ByVal hastaSucursal As String, _
                                                    ByVal desdeDepartamento As String, ByVal hastaDepartamento As String, _
                                                    ByVal desdeDivision As String, ByVal hastaDivision As String, _
                                                    ByVal condicion As String, ByVal condicion2 As String, ByVal condicion3 As String, _
                                                    ByVal condicion4 As String, ByVal condicion5 As String, ByVal versinpago As Byte) As DataSet
        Dim ds As New DataSet("INFORME")
        sql = "SELECT L.CODLIQUIDACION, RTRIM(E.NUMEMPLEADO) AS NUMEMPLEADO, RTRIM(E.APELLIDO) + ' ' + RTRIM(E.NOMBRE) AS EMPLEADO," & vbCrLf & _
        " ISNULL(RTRIM(S.DESSUCURSAL),'') AS DESSUCURSAL, ISNULL(RTRIM(D.DESDEPARTAMENTO),'') AS DESDEPARTAMENTO," & vbCrLf & _
        " ISNULL(RTRIM(DI.DESDIVISION),'') AS DESDIVISION," & vbCrLf & _
        " ISNULL(CONVERT(VARCHAR(10), L.FECHAINGRESO, 103),'') AS FECHAINGRESO, ISNULL(CONVERT(VARCHAR(10), L.FECHASALIDA, 103),'') AS FECHASALIDA," & vbCrLf & _
        " ISNULL(CONVERT(VARCHAR(10), L.FECHALIQUIDACION, 103),'') AS FECHALIQUIDACION, ISNULL(RTRIM(L.MOTIVOSALIDA),'') AS MOTIVOSALIDA," & vbCrLf & _
        " ISNULL((SELECT SUM(LD.IMPORTE) FROM LIQUIDACIONSUELDODETALLE LD INNER JOIN TIPOMOVIMIENTOSUELDO TM ON LD.CODTIPOMOV = TM.CODTIPOMOV" & vbCrLf & _
        "   WHERE LD.CODLIQUIDACION = L.CODLIQUIDACION AND TM.SUMARESTA <> 0), 0) AS HABERES," & vbCrLf & _
        " ISNULL((SELECT SUM(LD.IMPORTE) FROM LIQUIDACIONSUELDODETALLE LD INNER JOIN TIPOMOVIMIENTOSUELDO TM ON LD.CODTIPOMOV = TM.CODTIPOMOV" & vbCrLf & _
        "   WHERE LD.CODLIQUIDACION = L.CODLIQUIDACION AND TM.SUMARESTA = 0), 0) AS DESCUENTOS," & vbCrLf & _
        " ISNULL((SELECT SUM(CASE WHEN TM.SUMARESTA = 0 THEN -LD.IMPORTE ELSE LD.IMPORTE END) FROM LIQUIDACIONSUELDODETALLE LD" & vbCrLf & _
        "   INNER JOIN TIPOMOVIMIENTOSUELDO TM ON LD.CODTIPOMOV = TM.CODTIPOMOV WHERE LD.CODLIQUIDACION = L.CODLIQUIDACION), 0) AS NETO," & vbCrLf & _
        " ISNULL((SELECT MAX(CONVERT(VARCHAR(10), LF2.FECHAPAGO, 103)) FROM LIQUIDACIONFORMAPAGO LF2" & vbCrLf & _
        "   WHERE LF2.CODEMPLEADO = L.CODEMPLEADO AND LF2.TIPOLIQUIDACION = 7 " & condicion3 & "), '') AS FECHAPAGO" & vbCrLf & _
        " FROM LIQUIDACIONSUELDO L WITH(NOLOCK)" & vbCrLf & _
        " INNER JOIN EMPLEADO E WITH(NOLOCK) ON L.CODEMPLEADO = E.CODEMPLEADO" & vbCrLf & _
        " LEFT JOIN SUCURSAL S WITH(NOLOCK) ON E.CODSUCURSAL = S.CODSUCURSAL" & vbCrLf & _
        " LEFT JOIN DEPARTAMENTOEMPRESA D WITH(NOLOCK) ON E.CODDEPARTAMENTO = D.CODDEPARTAMENTO" & vbCrLf & _
        " LEFT JOIN DIVISIONEMPRESA DI WITH(NOLOCK) ON E.CODDIVISION = DI.CODDIVISION" & vbCrLf & _
        " WHERE (@VERSINPAGO = 1 OR EXISTS (SELECT 1 FROM LIQUIDACIONFORMAPAGO LF2" & vbCrLf & _
        "   WHERE LF2.CODEMPLEADO = L.CODEMPLEADO AND LF2.TIPOLIQUIDACION = 7 " & condicion3 & ")) " & condicion & vbCrLf & _
        " ORDER BY L.FECHALIQUIDACION, E.NUMEMPLEADO"
        LlenarPrestamos(ds, "Detalle", sql, "@VERSINPAGO", versinpago)
        sql = "SELECT (SELECT COUNT(*) FROM LIQUIDACIONSUELDO ls2 WHERE 1 = 1 " & condicion2 & ") AS LIQUIDACIONES," & vbCrLf & _
        " (SELECT COUNT(*) FROM LIQUIDACIONFORMAPAGO CFP INNER JOIN EMPLEADO EE ON CFP.CODEMPLEADO = EE.CODEMPLEADO" & vbCrLf & _
        "   WHERE CFP.TIPOLIQUIDACION = 7 " & condicion4 & condicion5 & ") AS PAGADAS"
        Dim control As DataTable = LlenarPrestamos(ds, "Control", sql)
        Dim liquidaciones As Object = 0, pagadas As Object = 0
        If control.Rows.Count > 0 Then
            liquidaciones = control.Rows(0)("LIQUIDACIONES")
            pagadas = control.Rows(0)("PAGADAS")
        End If
        ds.Tables.Remove(control)
        CabeceraPrestamos(ds, versinpago, desdeFecha, hastaFecha, desdeEmpleado, hastaEmpleado, desdeSucursal, hastaSucursal, _
                          desdeDepartamento, hastaDepartamento, desdeDivision, hastaDivision, liquidaciones, pagadas)
        Return ds
    End Function

    ''' <summary>
    ''' The loan receipt: one row per instalment of loan codigo, each with the loan's header (number,
    ''' date, employee and document, movement type, currency, capital, interest and total), the total
    ''' in words and the instalment's number, due date and amount.
    ''' </summary>
    Public Function InfImpresionPrestamo(ByVal codigo As String) As DataSet
        Dim ds As New DataSet("INFORME")
        sql = "SELECT P.NUMPRESTAMO, CONVERT(VARCHAR(10), P.FECHAPRESTAMO, 103) AS FECHAPRESTAMO," & vbCrLf & _
        " RTRIM(E.NUMEMPLEADO) AS NUMEMPLEADO, RTRIM(E.APELLIDO) + ' ' + RTRIM(E.NOMBRE) AS EMPLEADO," & vbCrLf & _
        " ISNULL(RTRIM(E.DOCUMENTOIDENTIDAD),'') AS DOCUMENTOIDENTIDAD, ISNULL(RTRIM(TM.DESTIPOMOV),'') AS DESTIPOMOV," & vbCrLf & _
        " ISNULL(RTRIM(M.DESMONEDA),'') AS DESMONEDA, ISNULL(RTRIM(M.SIMBOLO),'') AS SIMBOLO," & vbCrLf & _
        " ISNULL(P.CAPITAL,0) AS CAPITAL, ISNULL(P.PORINTERES,0) AS PORINTERES, ISNULL(P.INTERES,0) AS INTERES," & vbCrLf & _
        " ISNULL(P.TOTALPRESTAMO,0) AS TOTALPRESTAMO, ISNULL(P.CANTIDADCUOTAS,0) AS CANTIDADCUOTAS," & vbCrLf & _
        " PD.NUMEROCUOTA, CONVERT(VARCHAR(10), PD.FECHAVCTO, 103) AS FECHAVCTO, ISNULL(PD.IMPORTECUOTA,0) AS IMPORTECUOTA," & vbCrLf & _
        " ISNULL(PD.SALDOCUOTA,0) AS SALDOCUOTA" & vbCrLf & _
        " FROM PRESTAMOEMPLEADO P WITH(NOLOCK)" & vbCrLf & _
        " INNER JOIN EMPLEADO E WITH(NOLOCK) ON P.CODEMPLEADO = E.CODEMPLEADO" & vbCrLf & _
        " INNER JOIN PRESTAMOEMPLEADODETALLE PD WITH(NOLOCK) ON P.CODPRESTAMO = PD.CODPRESTAMO" & vbCrLf & _
        " LEFT JOIN TIPOMOVIMIENTOSUELDO TM WITH(NOLOCK) ON P.CODTIPOMOV = TM.CODTIPOMOV" & vbCrLf & _
        " LEFT JOIN MONEDA M WITH(NOLOCK) ON P.CODMONEDA = M.CODMONEDA" & vbCrLf & _
        " WHERE P.CODPRESTAMO = @CODPRESTAMO" & vbCrLf & _
        " ORDER BY PD.NUMEROCUOTA"
        Dim dt As DataTable = LlenarPrestamos(ds, "Detalle", sql, "@CODPRESTAMO", Val(codigo))
        dt.Columns.Add("TOTALLETRAS", GetType(String))
        For Each fila As DataRow In dt.Rows
            fila("TOTALLETRAS") = Funcion.Funcion.NumeroaLetras(CDec(fila("TOTALPRESTAMO")))
        Next
        Return ds
    End Function

End Class
