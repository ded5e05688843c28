Imports System.Data.SqlClient
Imports System.Windows.Forms

Partial Public Class Generacion

#Region "GENERACION DE MOVIMIENTOS"
    ' The generators below write one payroll movement (MOVISUELDO) of one concept, dated on the
    ' day they are given, with one line (MOVISUELDODETALLE) per employee of the company that the
    ' screen's condition lets through and whose amount is not zero. Each works out its amounts in
    ' one query that gives CODEMPLEADO, IMPORTE, HORAS and DIAS per employee (and CODTIPOMOV when
    ' each line has its concept); lines of amount zero are left out. The condition uses
    ' the aliases E (EMPLEADO), SS (SUCURSAL), D (DEPARTAMENTOEMPRESA) and DI (DIVISIONEMPRESA).
    ' The query reads @DESDE, @HASTA and @FECHA as dates, @VALOR as the number the screen gives,
    ' @CANDECIMALES, and @DIASLABORALES and @HORASLABORALES from the company's SUELDOCONFIG.

    Private Const SinEmpleados As String = "No existen registros de Empleados para realizar la generación"
    Private Const Terminado As String = "El Proceso de Generación ha terminado"
    Private Const Cancelado As String = "Ha ocurrido un error! El proceso de Generación ha sido cancelado."

    ''' <summary>The employees of the company with their branch, department and division.</summary>
    Private Const DeEmpleados As String = " FROM EMPLEADO E " &
        " INNER JOIN SUCURSAL SS ON E.CODSUCURSAL = SS.CODSUCURSAL " &
        " LEFT OUTER JOIN DEPARTAMENTOEMPRESA D ON E.CODDEPARTAMENTO = D.CODDEPARTAMENTO " &
        " LEFT OUTER JOIN DIVISIONEMPRESA DI ON E.CODDIVISION = DI.CODDIVISION "

    ''' <summary>Salary earned from the later of @DESDE and the employee's entry to @HASTA.</summary>
    Private Const SalarioPeriodo As String = "ISNULL(DBO.FNIMPORTESALARIO(E.CODEMPLEADO, " &
        " CASE WHEN E.FECHAINGRESO > @DESDE THEN E.FECHAINGRESO ELSE @DESDE END, @HASTA, " &
        " @HORASLABORALES, @DIASLABORALES, @CANDECIMALES, @HASTA), 0)"

    ''' <summary>
    ''' A number as the screens give it ("1.500.000", "5,5", "9"), read as the other generators
    ''' read their rates: the dots dropped and the comma taken as the decimal sign; 0 if none.
    ''' The movement screens hand their rates already so turned ("1.0000", "7350.50"): a lone dot
    ''' with no comma and not followed by three digits is that decimal point.
    ''' </summary>
    Private Function Numero(ByVal texto As Object) As Decimal
        Dim valor As Decimal
        Dim limpio As String = CStr(If(texto, "")).Trim
        If System.Text.RegularExpressions.Regex.IsMatch(limpio, "^-?\d*\.(\d{1,2}|\d{4,})$") Then limpio = limpio.Replace(".", ",")
        limpio = limpio.Replace(".", "").Replace(",", ".")
        If Decimal.TryParse(limpio, Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, valor) Then Return valor
        Return 0
    End Function

    ''' <summary>
    ''' Runs the query of one generator and writes what it gives as one movement of the concept
    ''' tipo dated fecha, in the transaction nombre; returns the message the screens show.
    ''' </summary>
    Private Function GenerarMovimiento(ByVal nombre As String, ByVal tipo As Long, ByVal fecha As String,
                                       ByVal fechadesde As String, ByVal fechahasta As String, ByVal valor As Decimal,
                                       ByVal codusuario As Long, ByVal codempresa As Long, ByVal codmoneda As Long,
                                       ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal canDecimales As Integer,
                                       ByVal consulta As String, ByVal barra As ProgressBar,
                                       Optional ByVal extras As Dictionary(Of String, Object) = Nothing,
                                       Optional ByVal porLinea As Action(Of DataRow, Long) = Nothing,
                                       Optional ByVal calcular As Action(Of DataRow) = Nothing) As String
        Dim lineas As New DataTable("LINEAS")
        ser.Abrir(sqlc)
        Try
            myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, nombre)
            cmd.Connection = sqlc
            cmd.Transaction = myTrans
            cmd.CommandTimeout = 999999999
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@pDesde", If(fechadesde, ""))
            cmd.Parameters.AddWithValue("@pHasta", If(fechahasta, ""))
            cmd.Parameters.AddWithValue("@pFecha", If(fecha, ""))
            cmd.Parameters.AddWithValue("@VALOR", valor)
            cmd.Parameters.AddWithValue("@CANDECIMALES", canDecimales)
            cmd.Parameters.AddWithValue("@CODEMPRESA", codempresa)
            cmd.Parameters.AddWithValue("@TIPO", tipo)
            If extras IsNot Nothing Then
                For Each extra As KeyValuePair(Of String, Object) In extras
                    cmd.Parameters.AddWithValue(extra.Key, extra.Value)
                Next
            End If
            cmd.CommandText = " DECLARE @DESDE DATETIME, @HASTA DATETIME, @FECHA DATETIME, " &
                " @DIASLABORALES NUMERIC(18,5), @HORASLABORALES NUMERIC(18,5) " &
                " SET @DESDE = CAST(@pDesde AS DATETIME) " &
                " SET @HASTA = CAST(@pHasta AS DATETIME) " &
                " SET @FECHA = CAST(@pFecha AS DATETIME) " &
                " SET @DIASLABORALES = ISNULL((SELECT MAX(DIASLABORALES) FROM SUELDOCONFIG WHERE CODEMPRESA = @CODEMPRESA), 30) " &
                " SET @HORASLABORALES = ISNULL((SELECT MAX(HORASLABORALES) FROM SUELDOCONFIG WHERE CODEMPRESA = @CODEMPRESA), 8) " &
                " SELECT * FROM (" & consulta & ") AS L ORDER BY L.CODEMPLEADO "
            da = New SqlDataAdapter(cmd)
            da.Fill(lineas)
            cmd.Parameters.Clear()
            ' Amounts that the helpers beside these methods work out one employee at a time.
            If calcular IsNot Nothing Then
                lineas.Columns("IMPORTE").ReadOnly = False
                For Each fila As DataRow In lineas.Rows
                    calcular(fila)
                Next
            End If
            For l As Integer = lineas.Rows.Count - 1 To 0 Step -1
                If IsDBNull(lineas.Rows(l)("IMPORTE")) OrElse CDec(lineas.Rows(l)("IMPORTE")) = 0 Then lineas.Rows.RemoveAt(l)
            Next
            If lineas.Rows.Count = 0 Then
                myTrans.Rollback(nombre)
                Return SinEmpleados
            End If
            If barra.Parent.Visible = False Then
                barra.Maximum = lineas.Rows.Count
                barra.Step = 1
                barra.Value = 0
                barra.Parent.Visible = True
            End If

            ' One movement per concept: the query's CODTIPOMOV when it gives one, else tipo.
            Dim porConcepto As Boolean = lineas.Columns.Contains("CODTIPOMOV")
            Dim conceptos As New List(Of Long)
            For Each fila As DataRow In lineas.Rows
                Dim concepto As Long = If(porConcepto, CLng(fila("CODTIPOMOV")), tipo)
                If Not conceptos.Contains(concepto) Then conceptos.Add(concepto)
            Next
            Dim avance As Integer = 0
            For Each concepto As Long In conceptos
                cmd.Parameters.Clear()
                cmd.CommandText = " DECLARE @CODIGO NUMERIC(18) " &
                    " SET @CODIGO = (SELECT ISNULL(MAX(CODMOVI), 0) + 1 FROM MOVISUELDO) " &
                    " INSERT INTO MOVISUELDO(CODMOVI, NUMMOVI, CODTIPOMOV, FECHAMOVI, CODMONEDA, COTIZACION1, COTIZACION2, TIPO, " &
                    " CODEMPRESA, CODSUCURSAL, CODUSUARIO, FECGRA, OBSERVACION) " &
                    " VALUES(@CODIGO, @CODIGO, @pTipo, CAST(@pFecha AS DATETIME), @pMoneda, @pCotizacion1, @pCotizacion2, 1, " &
                    " @pEmpresa, (SELECT MIN(CODSUCURSAL) FROM SUCURSAL WHERE CODEMPRESA = @pEmpresa AND TIPO = 0), @pUsuario, GETDATE(), @pObservacion) " &
                    " SELECT @CODIGO AS CODIGO "
                cmd.Parameters.AddWithValue("@pTipo", concepto)
                cmd.Parameters.AddWithValue("@pFecha", If(fecha, ""))
                cmd.Parameters.AddWithValue("@pMoneda", codmoneda)
                cmd.Parameters.AddWithValue("@pCotizacion1", If(Numero(cotizacion1) = 0, 1D, Numero(cotizacion1)))
                cmd.Parameters.AddWithValue("@pCotizacion2", If(Numero(cotizacion2) = 0, 1D, Numero(cotizacion2)))
                cmd.Parameters.AddWithValue("@pEmpresa", codempresa)
                cmd.Parameters.AddWithValue("@pUsuario", codusuario)
                cmd.Parameters.AddWithValue("@pObservacion", "GENERACION - " & nombre)
                Dim codigo As Long = CLng(cmd.ExecuteScalar())
                Dim linea As Integer = 0
                For Each fila As DataRow In lineas.Rows
                    If If(porConcepto, CLng(fila("CODTIPOMOV")), tipo) <> concepto Then Continue For
                    linea += 1
                    barra.Value = Math.Min(avance, barra.Maximum)
                    avance += 1
                    cmd.Parameters.Clear()
                    cmd.CommandText = " INSERT INTO MOVISUELDODETALLE(CODMOVIDETALLE, CODMOVI, CODEMPLEADO, IMPORTE, HORAS, DIAS, " &
                        " FECHADESDE, FECHAHASTA, OBSERVACION, GENERADO, CODIVA, CODEMPRESA, FECGRA) " &
                        " VALUES(@pLinea, @pCodigo, @pEmpleado, @pImporte, @pHoras, @pDias, " &
                        " CAST(@pDesde AS DATETIME), CAST(@pHasta AS DATETIME), @pObservacion, 1, 1, @pEmpresa, GETDATE()) "
                    cmd.Parameters.AddWithValue("@pLinea", linea)
                    cmd.Parameters.AddWithValue("@pCodigo", codigo)
                    cmd.Parameters.AddWithValue("@pEmpleado", fila("CODEMPLEADO"))
                    cmd.Parameters.AddWithValue("@pImporte", fila("IMPORTE"))
                    cmd.Parameters.AddWithValue("@pHoras", fila("HORAS"))
                    cmd.Parameters.AddWithValue("@pDias", fila("DIAS"))
                    cmd.Parameters.AddWithValue("@pDesde", If(fechadesde, ""))
                    cmd.Parameters.AddWithValue("@pHasta", If(fechahasta, ""))
                    cmd.Parameters.AddWithValue("@pObservacion", "GENERACION - " & nombre)
                    cmd.Parameters.AddWithValue("@pEmpresa", codempresa)
                    cmd.ExecuteNonQuery()
                    If porLinea IsNot Nothing Then
                        cmd.Parameters.Clear()
                        porLinea(fila, codigo)
                    End If
                Next
                cmd.Parameters.Clear()
                auditoria.InsertarTabla("MOVISUELDO", CStr(codigo), "GENERACION - " & nombre, 1, 0, 0, codusuario, codempresa, cmd)
            Next
            myTrans.Commit()
            Return Terminado
        Catch ex As Exception
            MsgBox(ex.ToString)
            Try
                myTrans.Rollback(nombre)
            Catch
            End Try
            Return Cancelado
        Finally
            cmd.Parameters.Clear()
            barra.Parent.Visible = False
            ser.Cerrar(sqlc)
        End Try
    End Function
#End Region

#Region "ANTICIPO DE SALARIO"
    ''' <summary>
    ''' Salary advance (screen AnticipoSalario): each employee gets porcentaje per cent of the
    ''' salary he earns from fechadesde (or his entry, if later) to fechahasta, rounded to
    ''' canDecimales, as one movement of the advance concept dated fechadesde.
    ''' </summary>
    Public Function GENERARADELANTO(ByVal tipomovimiento As Long, ByVal fechadesde As String, ByVal fechahasta As String,
                                    ByVal codusuario As Long, ByVal codempresa As Long, ByVal codmoneda As Long,
                                    ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal condicion As String,
                                    ByVal canDecimales As Integer, ByVal tipo As Object, ByVal barra As ProgressBar,
                                    ByVal porcentaje As String) As String
        ' tipo, the type of the concept's fixed lines that the screen reads, plays no part in the amount.
        Dim consulta As String = " SELECT E.CODEMPLEADO, ROUND(" & SalarioPeriodo & " * @VALOR / 100, @CANDECIMALES) AS IMPORTE, " &
            " 0 AS HORAS, 0 AS DIAS " & DeEmpleados &
            " WHERE E.CODEMPRESA = @CODEMPRESA AND E.FECHAINGRESO <= @HASTA " & condicion
        Return GenerarMovimiento("ANTICIPO DE SALARIO", tipomovimiento, fechadesde, fechadesde, fechahasta, Numero(porcentaje),
                                 codusuario, codempresa, codmoneda, cotizacion1, cotizacion2, canDecimales, consulta, barra)
    End Function
#End Region

#Region "CUOTA SOCIAL"
    ''' <summary>
    ''' Social-club dues (screen CuotaSocial), as one movement of the dues concept dated
    ''' fechadesde: with the formula type 1 of the concept's fixed lines (CONCEPTOSFIJOS.TIPO)
    ''' each employee pays monto per cent of the salary he earns in the period; otherwise each
    ''' pays monto.
    ''' </summary>
    Public Function CUOTASOCIAL(ByVal tipomovimiento As Long, ByVal fechadesde As String, ByVal fechahasta As String,
                                ByVal codusuario As Long, ByVal codempresa As Long, ByVal codmoneda As Long,
                                ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal condicion As String,
                                ByVal canDecimales As Integer, ByVal barra As ProgressBar, ByVal tipoformula As Object,
                                ByVal monto As String) As String
        Dim importe As String = "@VALOR"
        If Val(tipoformula) = 1 Then importe = "ROUND(" & SalarioPeriodo & " * @VALOR / 100, @CANDECIMALES)"
        Dim consulta As String = " SELECT E.CODEMPLEADO, " & importe & " AS IMPORTE, 0 AS HORAS, 0 AS DIAS " & DeEmpleados &
            " WHERE E.CODEMPRESA = @CODEMPRESA AND E.FECHAINGRESO <= @HASTA " & condicion
        Return GenerarMovimiento("CUOTA SOCIAL", tipomovimiento, fechadesde, fechadesde, fechahasta, Numero(monto),
                                 codusuario, codempresa, codmoneda, cotizacion1, cotizacion2, canDecimales, consulta, barra)
    End Function
#End Region

#Region "MOVIMIENTOS FIJOS DEL MES"
    ''' <summary>
    ''' The fixed lines (CONCEPTOSFIJOS) in force in the period, active (TIPOCONCEPTO = 1) and of
    ''' the period kind asked for (TIPO: 0 fortnight, 1 month end), with their concept.
    ''' </summary>
    Private Const LineasFijas As String = " INNER JOIN CONCEPTOSFIJOS CF ON CF.CODEMPLEADO = E.CODEMPLEADO " &
        " INNER JOIN TIPOMOVIMIENTOSUELDO T ON T.CODTIPOMOV = CF.CODTIPOMOV " &
        " WHERE E.CODEMPRESA = @CODEMPRESA AND E.FECHAINGRESO <= @HASTA " &
        " AND ISNULL(CF.TIPOCONCEPTO, 0) = 1 AND ISNULL(CF.TIPO, 0) = @PERIODO " &
        " AND ISNULL(CF.FECHADESDE, @DESDE) <= @HASTA AND ISNULL(CF.FECHAHASTA, @HASTA) >= @DESDE "

    Private Function Periodo(ByVal mes As Integer) As Dictionary(Of String, Object)
        Dim extras As New Dictionary(Of String, Object)
        extras.Add("@PERIODO", If(mes = 0, 0, 1))
        Return extras
    End Function

    ''' <summary>
    ''' Advances of the period (screen GeneracionMovimientosFijosVital): the amount of each
    ''' employee's fixed line of the advance concept for the period kind mes (0 fortnight, 1 month
    ''' end), as one movement of that concept dated fechahasta.
    ''' </summary>
    Public Function ADELANTOSANTELL(ByVal mes As Integer, ByVal anticipo As Long, ByVal fechadesde As String, ByVal fechahasta As String,
                                    ByVal codusuario As Long, ByVal codempresa As Long, ByVal codmoneda As Long,
                                    ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal condicion As String,
                                    ByVal opcion1 As Integer, ByVal opcion2 As Integer, ByVal canDecimales As Integer,
                                    ByVal barra As ProgressBar) As String
        Dim consulta As String = " SELECT E.CODEMPLEADO, ROUND(SUM(ISNULL(CF.IMPORTE, 0)), @CANDECIMALES) AS IMPORTE, 0 AS HORAS, 0 AS DIAS " &
            DeEmpleados & LineasFijas & " AND CF.CODTIPOMOV = @TIPO " & condicion & " GROUP BY E.CODEMPLEADO "
        Return GenerarMovimiento("ADELANTOS", anticipo, fechahasta, fechadesde, fechahasta, 0, codusuario, codempresa, codmoneda,
                                 cotizacion1, cotizacion2, canDecimales, consulta, barra, Periodo(mes))
    End Function

    ''' <summary>
    ''' The other fixed concepts (screens GeneracionMovimientosFijosVital and
    ''' GeneracionMovimientosFijos2): every employee's fixed lines of the period kind mes, of any
    ''' concept but the company's advance (SUELDOCONFIG.MOVI15, generated by ADELANTOSANTELL),
    ''' one movement per concept dated fechahasta. condicionConceptos filters the concepts (alias T).
    ''' </summary>
    Public Function OTROSCONCEPTOSFIJOS(ByVal mes As Integer, ByVal fechadesde As String, ByVal fechahasta As String,
                                        ByVal codusuario As Long, ByVal codempresa As Long, ByVal codmoneda As Long,
                                        ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal condicion As String,
                                        ByVal opcion1 As Integer, ByVal opcion2 As Integer, ByVal canDecimales As Integer,
                                        ByVal condicionConceptos As String, ByVal barra As ProgressBar) As String
        Dim consulta As String = " SELECT E.CODEMPLEADO, CF.CODTIPOMOV, ROUND(SUM(ISNULL(CF.IMPORTE, 0)), @CANDECIMALES) AS IMPORTE, " &
            " 0 AS HORAS, 0 AS DIAS " & DeEmpleados & LineasFijas &
            " AND CF.CODTIPOMOV <> ISNULL((SELECT MAX(MOVI15) FROM SUELDOCONFIG WHERE CODEMPRESA = @CODEMPRESA), 0) " &
            condicion & " " & condicionConceptos & " GROUP BY E.CODEMPLEADO, CF.CODTIPOMOV "
        Return GenerarMovimiento("CONCEPTOS FIJOS", 0, fechahasta, fechadesde, fechahasta, 0, codusuario, codempresa, codmoneda,
                                 cotizacion1, cotizacion2, canDecimales, consulta, barra, Periodo(mes))
    End Function

    Public Function OTROSCONCEPTOSFIJOS(ByVal mes As Integer, ByVal fechadesde As String, ByVal fechahasta As String,
                                        ByVal codusuario As Long, ByVal codempresa As Long, ByVal codmoneda As Long,
                                        ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal condicion As String,
                                        ByVal opcion1 As Integer, ByVal opcion2 As Integer, ByVal canDecimales As Integer,
                                        ByVal barra As ProgressBar) As String
        Return OTROSCONCEPTOSFIJOS(mes, fechadesde, fechahasta, codusuario, codempresa, codmoneda, cotizacion1, cotizacion2,
                                   condicion, opcion1, opcion2, canDecimales, "", barra)
    End Function

    ''' <summary>
    ''' Loan instalments (screen GeneracionMovimientosFijosVital): every instalment of the
    ''' employees' loans due in the period and still owed (PRESTAMOEMPLEADODETALLE.SALDOCUOTA),
    ''' in the main currency (a loan in another currency at cotizacionPrestamo), as one movement of
    ''' each loan's concept dated fechahasta. Each instalment taken is written to PRESTAMOAFECTADO,
    ''' which the closing (PROCESARAPLICACION) applies to the instalment's balance.
    ''' </summary>
    Public Function DescuentosPrestamosConceptos(ByVal fechadesde As String, ByVal fechahasta As String, ByVal codusuario As Long,
                                                 ByVal codempresa As Long, ByVal codsucursal As Long, ByVal mensual As Long,
                                                 ByVal destajo As Long, ByVal jornal As Long, ByVal codmoneda As Long,
                                                 ByVal cotizacion1 As String, ByVal cotizacionPrestamo As String, ByVal condicion As String,
                                                 ByVal opcion1 As Integer, ByVal canDecimales As Integer, ByVal opcion2 As Integer,
                                                 ByVal barra As ProgressBar) As String
        Dim extras As New Dictionary(Of String, Object)
        extras.Add("@COTIZACIONPRESTAMO", If(Numero(cotizacionPrestamo) = 0, 1D, Numero(cotizacionPrestamo)))
        Dim consulta As String = " SELECT E.CODEMPLEADO, P.CODTIPOMOV, P.CODPRESTAMO, PD.NUMEROCUOTA, PD.SALDOCUOTA, " &
            " ROUND(PD.SALDOCUOTA * CASE WHEN P.CODMONEDA = (SELECT MIN(CODMONEDA) FROM MONEDA WHERE CODEMPRESA = @CODEMPRESA AND PRIORIDAD = 1) " &
            " THEN 1 ELSE @COTIZACIONPRESTAMO END, @CANDECIMALES) AS IMPORTE, 0 AS HORAS, 0 AS DIAS " & DeEmpleados &
            " INNER JOIN PRESTAMOEMPLEADO P ON P.CODEMPLEADO = E.CODEMPLEADO " &
            " INNER JOIN PRESTAMOEMPLEADODETALLE PD ON PD.CODPRESTAMO = P.CODPRESTAMO " &
            " WHERE E.CODEMPRESA = @CODEMPRESA AND P.CODEMPRESA = @CODEMPRESA AND PD.SALDOCUOTA > 0 " &
            " AND PD.FECHAVCTO BETWEEN @DESDE AND @HASTA " &
            " AND NOT EXISTS (SELECT PA.CODPRESTAMO FROM PRESTAMOAFECTADO PA WHERE PA.CODPRESTAMO = P.CODPRESTAMO " &
            " AND PA.CODNUMEROCUOTA = PD.NUMEROCUOTA AND PA.GENERADO <> 2) " & condicion
        Dim afectar As Action(Of DataRow, Long) =
            Sub(fila As DataRow, codigo As Long)
                cmd.CommandText = " INSERT INTO PRESTAMOAFECTADO(CODAFECTADO, CODEMPLEADO, CODPRESTAMO, CODNUMEROCUOTA, NUMMOVI, CODTIPOMOVI, " &
                    " IMPORTETOTAL, IMPORTEAFECTADO, FECHAGENERACION, GENERADO, CODEMPRESA) " &
                    " VALUES((SELECT ISNULL(MAX(CODAFECTADO), 0) + 1 FROM PRESTAMOAFECTADO), @pEmpleado, @pPrestamo, @pCuota, @pMovimiento, " &
                    " @pTipo, @pSaldo, @pSaldo, CAST(@pFecha AS DATETIME), 0, @pEmpresa) "
                cmd.Parameters.AddWithValue("@pEmpleado", fila("CODEMPLEADO"))
                cmd.Parameters.AddWithValue("@pPrestamo", fila("CODPRESTAMO"))
                cmd.Parameters.AddWithValue("@pCuota", fila("NUMEROCUOTA"))
                cmd.Parameters.AddWithValue("@pMovimiento", codigo)
                cmd.Parameters.AddWithValue("@pTipo", fila("CODTIPOMOV"))
                cmd.Parameters.AddWithValue("@pSaldo", fila("SALDOCUOTA"))
                cmd.Parameters.AddWithValue("@pFecha", If(fechahasta, ""))
                cmd.Parameters.AddWithValue("@pEmpresa", codempresa)
                cmd.ExecuteNonQuery()
            End Sub
        Return GenerarMovimiento("PRESTAMOS", 0, fechahasta, fechadesde, fechahasta, 0, codusuario, codempresa, codmoneda,
                                 cotizacion1, cotizacion1, canDecimales, consulta, barra, extras, afectar)
    End Function

    ''' <summary>
    ''' Family bonus (screens GeneracionMovimientosFijosVital, LiquidacionFinal), on the rule of
    ''' TipoImporteBonificacion: an employee whose salary of the month is above zero and below
    ''' two minimum salaries (SALARIOSMINIMOS in force at the month's end) gets porcentaje per cent
    ''' of the minimum salary for each child under 18 (HIJOS), as one movement dated fecha.
    ''' </summary>
    Public Function BONIFICACION(ByVal tipomovimiento As Long, ByVal fecha As String, ByVal codusuario As Long,
                                 ByVal codempresa As Long, ByVal codmoneda As Long, ByVal cotizacion1 As String,
                                 ByVal cotizacion2 As String, ByVal condicion As String, ByVal porcentaje As Object,
                                 ByVal opcion As Integer, ByVal canDecimales As Integer, ByVal barra As ProgressBar) As String
        Dim dia As Date = CDate(fecha)
        Dim desde As String = New Date(dia.Year, dia.Month, 1).ToString("dd/MM/yyyy")
        Dim hasta As String = New Date(dia.Year, dia.Month, Date.DaysInMonth(dia.Year, dia.Month)).ToString("dd/MM/yyyy")
        Dim consulta As String = " SELECT B.CODEMPLEADO, ROUND(B.MINIMO * @VALOR / 100, @CANDECIMALES) * B.HIJOS AS IMPORTE, " &
            " 0 AS HORAS, 0 AS DIAS FROM (SELECT E.CODEMPLEADO, " & SalarioPeriodo & " AS SALARIO, " &
            " ISNULL((SELECT MAX(IMPORTE) FROM SALARIOSMINIMOS WHERE CODEMPRESA = @CODEMPRESA AND FECHADESDE <= @HASTA " &
            " AND ISNULL(FECHAHASTA, @HASTA) >= @HASTA), 0) AS MINIMO, " &
            " (SELECT COUNT(*) FROM HIJOS H WHERE H.CODEMPLEADO = E.CODEMPLEADO AND H.FECHANACIMIENTO <= @HASTA " &
            " AND DATEADD(YEAR, 18, H.FECHANACIMIENTO) > @HASTA) AS HIJOS " & DeEmpleados &
            " WHERE E.CODEMPRESA = @CODEMPRESA AND E.FECHAINGRESO <= @HASTA " & condicion & ") AS B " &
            " WHERE B.SALARIO > 0 AND B.SALARIO < B.MINIMO * 2 "
        Return GenerarMovimiento("BONIFICACION FAMILIAR", tipomovimiento, hasta, desde, hasta, Numero(porcentaje), codusuario, codempresa,
                                 codmoneda, cotizacion1, cotizacion2, canDecimales, consulta, barra)
    End Function

    ''' <summary>
    ''' Social security (IPS) of the period fechadesde..fecha (screens GeneracionMovimientosFijosVital,
    ''' LiquidacionFinal, the bank payment screens): for each employee insured (FECHAINGRESOIPS),
    ''' porcentaje per cent of his IPS base, rounded to canDecimales, as one movement dated fecha.
    ''' The base, as the closings keep it in the IPS row's NETO: the salary earned from his IPS
    ''' entry (or fechadesde) to his exit (or fecha), plus the incomes and minus the discounts of the
    ''' period of the concepts that CONCEPTOTIPOMOVIMIENTOS ties to the IPS concept.
    ''' </summary>
    Public Function IPS(ByVal tipomovimiento As Long, ByVal fecha As String, ByVal codusuario As Long, ByVal codempresa As Long,
                        ByVal codmoneda As Long, ByVal cotizacion1 As String, ByVal cotizacion2 As String,
                        ByVal condicion As String, ByVal porcentaje As Object, ByVal canDecimales As Integer,
                        ByVal horasLaborales As Object, ByVal diasLaborales As Object, ByVal vacaciones As Long,
                        ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal sueldo As Long,
                        ByVal horasextras30 As Long, ByVal opcion1 As Integer, ByVal opcion2 As Integer,
                        ByVal fechadesde As String, ByVal barra As ProgressBar) As String
        Dim consulta As String = " SELECT E.CODEMPLEADO, ROUND((ISNULL(DBO.FNIMPORTESALARIO(E.CODEMPLEADO, " &
            " CASE WHEN E.FECHAINGRESOIPS > @DESDE THEN E.FECHAINGRESOIPS ELSE @DESDE END, " &
            " CASE WHEN E.FECHASALIDA < @HASTA THEN E.FECHASALIDA ELSE @HASTA END, " &
            " @HORASLABORALES, @DIASLABORALES, @CANDECIMALES, @HASTA), 0) " &
            " + ISNULL((SELECT SUM(CASE WHEN T.SUMARESTA = 1 THEN 1 ELSE -1 END * MD.IMPORTE * ISNULL(M.COTIZACION1, 1)) " &
            " FROM MOVISUELDO M INNER JOIN MOVISUELDODETALLE MD ON M.CODMOVI = MD.CODMOVI " &
            " INNER JOIN TIPOMOVIMIENTOSUELDO T ON T.CODTIPOMOV = M.CODTIPOMOV " &
            " WHERE MD.CODEMPLEADO = E.CODEMPLEADO AND M.FECHAMOVI BETWEEN @DESDE AND @HASTA " &
            " AND M.CODTIPOMOV IN (SELECT C.CODTIPOMOV FROM CONCEPTOTIPOMOVIMIENTOS C " &
            " WHERE C.CODTIPOMOVCABECERA = @TIPO AND C.CODTIPOMOV <> @TIPO)), 0)) * @VALOR / 100, @CANDECIMALES) AS IMPORTE, " &
            " 0 AS HORAS, 0 AS DIAS " & DeEmpleados &
            " WHERE E.CODEMPRESA = @CODEMPRESA AND E.FECHAINGRESOIPS IS NOT NULL AND E.FECHAINGRESOIPS <= @HASTA " &
            " AND (E.FECHASALIDA IS NULL OR E.FECHASALIDA >= @DESDE) " & condicion
        Return GenerarMovimiento("IPS", tipomovimiento, fecha, fechadesde, fecha, Numero(porcentaje), codusuario, codempresa, codmoneda,
                                 cotizacion1, cotizacion2, canDecimales, consulta, barra)
    End Function
#End Region

End Class
