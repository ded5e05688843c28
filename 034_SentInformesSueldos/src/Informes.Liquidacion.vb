Imports System.Globalization
''' <summary>
''' The payroll settlement family: settlement sheets and summaries, pay slips, receipts and pay
''' envelopes. Two sources feed them:
''' - the movements of the range (MOVISUELDO / MOVISUELDODETALLE) of the concepts that the report
'''   names, for the receipts, envelopes and sheets of bonuses, advances, commissions, year-end bonus
'''   and vacations, and for the pre-settlement (with the salary earned in the range);
''' - the closed periods (PROCESOCIERRE, written by MireVia.Generacion's closings) that lie within
'''   the range, for the settlement slips, the treasury sheet and the summaries.
''' Every method returns a data set INFORME whose table Detalle holds one row per employee and
''' concept (or per concept in the summaries), ordered by employee, with the employee's totals
''' repeated on each of his rows: TOTALINGRESO, TOTALDESCUENTO, NETO and NETOLETRAS (the net in
''' words). A table Cabecera holds the range and the captions of the screen's filters.
''' The screens' conditions ("AND ...") name the employee as E, his branch SS, department D,
''' division DI, kind of pay TL, salary type TS, payment type TP and the closing PC.
''' </summary>
Partial Public Class Informes

    Private Const UNIONEMPLEADO As String = _
        " INNER JOIN EMPLEADO E WITH(NOLOCK) ON E.CODEMPLEADO = PC.CODEMPLEADO" & vbCrLf & _
        " INNER JOIN TIPOMOVIMIENTOSUELDO T WITH(NOLOCK) ON T.CODTIPOMOV = PC.CODTIPOMOV" & vbCrLf & _
        " LEFT JOIN SUCURSAL SS WITH(NOLOCK) ON SS.CODSUCURSAL = E.CODSUCURSAL" & vbCrLf & _
        " LEFT JOIN DEPARTAMENTOEMPRESA D WITH(NOLOCK) ON D.CODDEPARTAMENTO = E.CODDEPARTAMENTO" & vbCrLf & _
        " LEFT JOIN DIVISIONEMPRESA DI WITH(NOLOCK) ON DI.CODDIVISION = E.CODDIVISION" & vbCrLf & _
        " LEFT JOIN TIPOLIQUIDACION TL WITH(NOLOCK) ON TL.CODLIQUIDACION = E.CODLIQUIDACION" & vbCrLf & _
        " LEFT JOIN TIPOSALARIO TS WITH(NOLOCK) ON TS.CODTIPOSALARIO = E.CODTIPOSALARIO" & vbCrLf & _
        " LEFT JOIN TIPOPAGO TP WITH(NOLOCK) ON TP.CODTIPOPAGO = E.CODTIPOPAGO" & vbCrLf & _
        " LEFT JOIN PLANCUENTAS PL WITH(NOLOCK) ON PL.CODPLANCUENTA = T.CODPLANCUENTAS" & vbCrLf

    Private Const COLUMNAS As String = _
        "SELECT E.CODEMPLEADO, RTRIM(E.NUMEMPLEADO) AS NUMEMPLEADO, RTRIM(E.APELLIDO) + ' ' + RTRIM(E.NOMBRE) AS NOMBRE," & vbCrLf & _
        " ISNULL(RTRIM(E.DOCUMENTOIDENTIDAD), '') AS DOCUMENTO, ISNULL(RTRIM(E.NUMEROIPS), '') AS NUMEROIPS, E.FECHAINGRESO," & vbCrLf & _
        " ISNULL(RTRIM(SS.NUMSUCURSAL), '') AS NUMSUCURSAL, ISNULL(RTRIM(SS.DESSUCURSAL), '') AS DESSUCURSAL," & vbCrLf & _
        " ISNULL(RTRIM(D.NUMDEPARTAMENTO), '') AS NUMDEPARTAMENTO, ISNULL(RTRIM(D.DESDEPARTAMENTO), '') AS DESDEPARTAMENTO," & vbCrLf & _
        " ISNULL(RTRIM(DI.NUMDIVISION), '') AS NUMDIVISION, ISNULL(RTRIM(DI.DESDIVISION), '') AS DESDIVISION," & vbCrLf & _
        " ISNULL(RTRIM(TL.DESLIQUIDACION), '') AS DESLIQUIDACION, ISNULL(RTRIM(TS.NUMTIPOSALARIO), '') AS NUMTIPOSALARIO," & vbCrLf & _
        " ISNULL(RTRIM(TS.DESTIPOSALARIO), '') AS DESTIPOSALARIO, ISNULL(RTRIM(TP.NUMTIPOPAGO), '') AS NUMTIPOPAGO," & vbCrLf & _
        " ISNULL(RTRIM(PL.NUMPLANCUENTA), '') AS NUMPLANCUENTA, ISNULL(RTRIM(PL.DESPLANCUENTA), '') AS DESPLANCUENTA," & vbCrLf & _
        " T.CODTIPOMOV, RTRIM(T.NUMTIPOMOV) AS NUMTIPOMOV, RTRIM(T.DESTIPOMOV) AS DESTIPOMOV, ISNULL(T.SUMARESTA, 0) AS SUMARESTA," & vbCrLf & _
        " PC.HORAS, PC.DIAS, ROUND(PC.IMPORTE, @DECIMALES) AS IMPORTE, PC.SALARIO" & vbCrLf

#Region "Sources"

    Private Shared Function AFecha(ByVal fecha As String) As Date
        Return Date.ParseExact(Trim(fecha), "dd/MM/yyyy", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>The concept codes given, without the ones the company has not set (0) and repeats.</summary>
    Private Shared Function Conceptos(ByVal codigos As IEnumerable(Of Long)) As List(Of Long)
        Dim lista As New List(Of Long)
        For Each c As Long In codigos
            If c > 0 AndAlso Not lista.Contains(c) Then lista.Add(c)
        Next
        Return lista
    End Function

    ''' <summary>
    ''' Runs the query with the range, the company, the decimals and the concepts (@C0, @C1...) as
    ''' parameters and fills Detalle.
    ''' </summary>
    Private Function Llenar(ByVal consulta As String, ByVal desde As String, ByVal hasta As String, _
                            ByVal codEmpresa As Long, ByVal canDecimales As Integer, ByVal codigos As List(Of Long), _
                            Optional ByVal codUsuario As Long = 0) As DataSet
        Dim ds As New DataSet("INFORME")
        Dim dtDetalle As New DataTable("Detalle")
        ds.Tables.Add(dtDetalle)
        Try
            ser.Abrir(sqlc)
            cmd.Connection = sqlc
            cmd.CommandText = consulta
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@DESDE", AFecha(desde))
            cmd.Parameters.AddWithValue("@HASTA", AFecha(hasta))
            cmd.Parameters.AddWithValue("@CODEMPRESA", codEmpresa)
            cmd.Parameters.AddWithValue("@DECIMALES", canDecimales)
            cmd.Parameters.AddWithValue("@CODUSUARIO", codUsuario)
            If codigos IsNot Nothing Then
                For i As Integer = 0 To codigos.Count - 1
                    cmd.Parameters.AddWithValue("@C" & i, codigos(i))
                Next
            End If
            da = New SqlDataAdapter(cmd)
            da.Fill(dtDetalle)
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return ds
    End Function

    Private Shared Function ListaConceptos(ByVal codigos As List(Of Long)) As String
        Dim nombres As New List(Of String)
        For i As Integer = 0 To codigos.Count - 1
            nombres.Add("@C" & i)
        Next
        If nombres.Count = 0 Then Return "NULL"
        Return String.Join(", ", nombres.ToArray())
    End Function

    ''' <summary>
    ''' The movements of the range of the concepts given, per employee and concept, of the company
    ''' codEmpresa, or else of the company of the user codUsuario, or else of every company.
    ''' </summary>
    Private Function Movimientos(ByVal desde As String, ByVal hasta As String, ByVal codEmpresa As Long, ByVal codUsuario As Long, _
                                 ByVal canDecimales As Integer, ByVal condicion As String, ByVal codigos As IEnumerable(Of Long)) As DataSet
        Dim lista As List(Of Long) = Conceptos(codigos)
        sql = COLUMNAS & _
        " FROM (SELECT MD.CODEMPLEADO, M.CODTIPOMOV, SUM(ISNULL(MD.HORAS, 0)) AS HORAS, SUM(ISNULL(MD.DIAS, 0)) AS DIAS," & vbCrLf & _
        "        SUM(ISNULL(MD.IMPORTE, 0) * ISNULL(M.COTIZACION1, 1)) AS IMPORTE, 0 AS SALARIO" & vbCrLf & _
        "       FROM MOVISUELDO M WITH(NOLOCK) INNER JOIN MOVISUELDODETALLE MD WITH(NOLOCK) ON MD.CODMOVI = M.CODMOVI" & vbCrLf & _
        "       WHERE M.FECHAMOVI >= @DESDE AND M.FECHAMOVI <= @HASTA AND M.CODTIPOMOV IN (" & ListaConceptos(lista) & ")" & vbCrLf & _
        "       GROUP BY MD.CODEMPLEADO, M.CODTIPOMOV) PC" & vbCrLf & _
        UNIONEMPLEADO & _
        " WHERE (@CODEMPRESA = 0 OR E.CODEMPRESA = @CODEMPRESA)" & vbCrLf & _
        "   AND (@CODUSUARIO = 0 OR E.CODEMPRESA = (SELECT U.CODEMPRESA FROM USUARIO U WHERE U.CODUSUARIO = @CODUSUARIO)) " & condicion & vbCrLf & _
        " ORDER BY E.CODEMPLEADO, T.CODTIPOMOV"
        Return Llenar(sql, desde, hasta, codEmpresa, canDecimales, lista, If(codEmpresa > 0, 0, codUsuario))
    End Function

    ''' <summary>
    ''' The rows of the closings of the given types (TIPOCIERRE) whose period lies within the range,
    ''' per employee and concept. codEmpresa 0 takes every company.
    ''' </summary>
    Private Function Cierres(ByVal desde As String, ByVal hasta As String, ByVal codEmpresa As Long, ByVal canDecimales As Integer, _
                             ByVal condicion As String, ByVal tipos As IEnumerable(Of Long)) As DataSet
        Dim lista As List(Of Long) = Conceptos(tipos)
        sql = COLUMNAS & _
        " FROM (SELECT P.CODEMPLEADO, P.CODTIPOMOV, SUM(ISNULL(P.HORAMOV, 0)) AS HORAS, 0 AS DIAS," & vbCrLf & _
        "        SUM(ISNULL(P.IMPORTEMOV, 0)) AS IMPORTE, MAX(ISNULL(P.SALARIO, 0)) AS SALARIO" & vbCrLf & _
        "       FROM PROCESOCIERRE P WITH(NOLOCK)" & vbCrLf & _
        "       WHERE P.FECHADESDE >= @DESDE AND P.FECHAHASTA <= @HASTA AND P.TIPOCIERRE IN (" & ListaConceptos(lista) & ")" & vbCrLf & _
        "         AND (@CODEMPRESA = 0 OR P.CODEMPRESA = @CODEMPRESA)" & vbCrLf & _
        "       GROUP BY P.CODEMPLEADO, P.CODTIPOMOV) PC" & vbCrLf & _
        UNIONEMPLEADO & _
        " WHERE PC.IMPORTE <> 0 " & condicion & vbCrLf & _
        " ORDER BY E.CODEMPLEADO, T.CODTIPOMOV"
        Return Llenar(sql, desde, hasta, codEmpresa, canDecimales, lista)
    End Function

    ''' <summary>
    ''' The types of closing of a kind of settlement as the screens number it: 3 the monthly
    ''' settlement (written as type 1 by the monthly closing and 3 by the payment forms), the
    ''' others their own number (2 advance, 4 complement, 5 year-end bonus, 6 extraordinary, 7 final).
    ''' </summary>
    Private Shared Function TiposCierre(ByVal tipoLiquidacion As Long) As Long()
        If tipoLiquidacion = 3 OrElse tipoLiquidacion = 1 Then Return New Long() {1, 3}
        Return New Long() {tipoLiquidacion}
    End Function

    ''' <summary>
    ''' Adds to each row its income or discount (by the concept's SUMARESTA; with pagados every
    ''' amount is paid out, as in an envelope) and the totals of its employee, with the net in words,
    ''' and the table Cabecera with the range and the captions.
    ''' </summary>
    Private Shared Function Totalizar(ByVal ds As DataSet, ByVal desde As String, ByVal hasta As String, ByVal pagados As Boolean, _
                                      ByVal ParamArray titulos() As String) As DataSet
        Dim dt As DataTable = ds.Tables("Detalle")
        dt.Columns.Add("INGRESO", GetType(Decimal))
        dt.Columns.Add("DESCUENTO", GetType(Decimal))
        dt.Columns.Add("TOTALINGRESO", GetType(Decimal))
        dt.Columns.Add("TOTALDESCUENTO", GetType(Decimal))
        dt.Columns.Add("NETO", GetType(Decimal))
        dt.Columns.Add("NETOLETRAS", GetType(String))
        dt.Columns.Add("FECHADESDE", GetType(String))
        dt.Columns.Add("FECHAHASTA", GetType(String))
        Dim ingresos As New Dictionary(Of Decimal, Decimal)
        Dim descuentos As New Dictionary(Of Decimal, Decimal)
        For Each fila As DataRow In dt.Rows
            Dim importe As Decimal = If(IsDBNull(fila("IMPORTE")), 0D, CDec(fila("IMPORTE")))
            Dim empleado As Decimal = CDec(fila("CODEMPLEADO"))
            If Not ingresos.ContainsKey(empleado) Then
                ingresos(empleado) = 0
                descuentos(empleado) = 0
            End If
            If pagados OrElse CDec(fila("SUMARESTA")) = 1 Then
                fila("INGRESO") = importe
                fila("DESCUENTO") = 0D
                ingresos(empleado) += importe
            Else
                fila("INGRESO") = 0D
                fila("DESCUENTO") = importe
                descuentos(empleado) += importe
            End If
        Next
        For Each fila As DataRow In dt.Rows
            Dim empleado As Decimal = CDec(fila("CODEMPLEADO"))
            fila("TOTALINGRESO") = ingresos(empleado)
            fila("TOTALDESCUENTO") = descuentos(empleado)
            fila("NETO") = ingresos(empleado) - descuentos(empleado)
            fila("NETOLETRAS") = Funcion.Funcion.NumeroaLetras(Math.Abs(ingresos(empleado) - descuentos(empleado)))
            fila("FECHADESDE") = desde
            fila("FECHAHASTA") = hasta
        Next
        Dim cabecera As New DataTable("Cabecera")
        cabecera.Columns.Add("FECHADESDE", GetType(String))
        cabecera.Columns.Add("FECHAHASTA", GetType(String))
        For i As Integer = 0 To titulos.Length - 1
            cabecera.Columns.Add("TITULO" & (i + 1), GetType(String))
        Next
        Dim valores As New List(Of Object)
        valores.Add(desde)
        valores.Add(hasta)
        For Each t As String In titulos
            valores.Add(If(t, "").Trim)
        Next
        cabecera.Rows.Add(valores.ToArray())
        ds.Tables.Add(cabecera)
        Return ds
    End Function

    ''' <summary>
    ''' The detail summed up by the key columns given (concept, account, salary type...): one row
    ''' per key with its income, discount and amount, and the number of employees in it.
    ''' </summary>
    Private Shared Function Resumir(ByVal ds As DataSet, ByVal ParamArray claves() As String) As DataSet
        Dim detalle As DataTable = ds.Tables("Detalle")
        Dim resumen As New DataTable("Detalle")
        For Each c As String In claves
            resumen.Columns.Add(c, detalle.Columns(c).DataType)
        Next
        resumen.Columns.Add("SUMARESTA", GetType(Decimal))
        resumen.Columns.Add("EMPLEADOS", GetType(Integer))
        resumen.Columns.Add("HORAS", GetType(Decimal))
        resumen.Columns.Add("INGRESO", GetType(Decimal))
        resumen.Columns.Add("DESCUENTO", GetType(Decimal))
        resumen.Columns.Add("IMPORTE", GetType(Decimal))
        Dim filas As New Dictionary(Of String, DataRow)
        For Each fila As DataRow In detalle.Rows
            Dim partes As New List(Of String)
            For Each c As String In claves
                partes.Add(CStr(fila(c)))
            Next
            Dim clave As String = String.Join(ChrW(1), partes.ToArray())
            Dim r As DataRow = Nothing
            If Not filas.TryGetValue(clave, r) Then
                r = resumen.NewRow
                For Each c As String In claves
                    r(c) = fila(c)
                Next
                r("SUMARESTA") = fila("SUMARESTA")
                r("EMPLEADOS") = 0
                r("HORAS") = 0D
                r("INGRESO") = 0D
                r("DESCUENTO") = 0D
                r("IMPORTE") = 0D
                resumen.Rows.Add(r)
                filas(clave) = r
            End If
            r("EMPLEADOS") = CInt(r("EMPLEADOS")) + 1
            r("HORAS") = CDec(r("HORAS")) + If(IsDBNull(fila("HORAS")), 0D, CDec(fila("HORAS")))
            r("INGRESO") = CDec(r("INGRESO")) + CDec(fila("INGRESO"))
            r("DESCUENTO") = CDec(r("DESCUENTO")) + CDec(fila("DESCUENTO"))
            r("IMPORTE") = CDec(r("IMPORTE")) + If(IsDBNull(fila("IMPORTE")), 0D, CDec(fila("IMPORTE")))
        Next
        Dim cabecera As DataTable = ds.Tables("Cabecera")
        ds.Tables.Clear()
        ds.Tables.Add(resumen)
        ds.Tables.Add(cabecera)
        Return ds
    End Function

#End Region

#Region "Settlement slips and pre-settlement"

    ''' <summary>Monthly settlement slips: the monthly closings within the range.</summary>
    Public Function infLiquidacionMensual(ByVal fechaDesde As String, ByVal fechaHasta As String, ByVal diasLaborales As String, _
            ByVal horasLaborales As String, ByVal ausencias As Long, ByVal horasExtrasNormales As Long, ByVal horasExtrasNocturnas As Long, _
            ByVal aguinaldo As Long, ByVal vacaciones As Long, ByVal tipo As Byte, ByVal ips As Long, ByVal canDecimales As Integer, _
            ByVal condicion As String) As DataSet
        Return Totalizar(Cierres(fechaDesde, fechaHasta, 0, canDecimales, condicion, TiposCierre(3)), fechaDesde, fechaHasta, False)
    End Function

    ''' <summary>Settlement slips of the employees who left: the final settlements within the range.</summary>
    Public Function infLiquidacionTotal(ByVal fechaDesde As String, ByVal fechaHasta As String, ByVal diasLaborales As String, _
            ByVal horasLaborales As String, ByVal ausencias As Long, ByVal horasExtrasNormales As Long, ByVal horasExtrasNocturnas As Long, _
            ByVal aguinaldo As Long, ByVal vacaciones As Long, ByVal tipo As Byte, ByVal ips As Long, ByVal canDecimales As Integer, _
            ByVal condicion As String) As DataSet
        Return Totalizar(Cierres(fechaDesde, fechaHasta, 0, canDecimales, condicion, TiposCierre(7)), fechaDesde, fechaHasta, False)
    End Function

    ''' <summary>Pay slips of the day and piece workers (kind of pay JORNAL or DESTAJO) of the monthly closings.</summary>
    Public Function InfReciboSueldoJornal(ByVal fechaDesde As String, ByVal fechaHasta As String, ByVal diasLaborales As Decimal, _
            ByVal horasLaborales As Decimal, ByVal ausencias As Long, ByVal horasExtrasNormales As Long, ByVal horasExtrasNocturnas As Long, _
            ByVal aguinaldo As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, _
            ByVal ctaCte As Long, ByVal sueldo As Long, ByVal codMoneda As Long, ByVal cotizacion1 As Object, ByVal cotizacion2 As Object, _
            ByVal descontar As Integer, ByVal codUsuario As Long, ByVal tipo As Integer, ByVal canDecimales As Integer, _
            ByVal condicion As String, ByVal barra As Object) As DataSet
        condicion = condicion & " AND E.CODLIQUIDACION IN (" & destajo & ", " & jornal & ")"
        Return Recibos(fechaDesde, fechaHasta, canDecimales, condicion, descontar, ips, sueldo)
    End Function

    ''' <summary>Pay slips of the other employees (monthly pay) of the monthly closings.</summary>
    Public Function InfReciboSueldoMensual(ByVal fechaDesde As String, ByVal fechaHasta As String, ByVal diasLaborales As Decimal, _
            ByVal horasLaborales As Decimal, ByVal ausencias As Long, ByVal horasExtrasNormales As Long, ByVal horasExtrasNocturnas As Long, _
            ByVal aguinaldo As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, _
            ByVal ctaCte As Long, ByVal sueldo As Long, ByVal codMoneda As Long, ByVal cotizacion1 As Object, ByVal cotizacion2 As Object, _
            ByVal descontar As Integer, ByVal codUsuario As Long, ByVal tipo As Integer, ByVal canDecimales As Integer, _
            ByVal condicion As String, ByVal barra As Object) As DataSet
        condicion = condicion & " AND ISNULL(E.CODLIQUIDACION, 0) NOT IN (" & destajo & ", " & jornal & ")"
        Return Recibos(fechaDesde, fechaHasta, canDecimales, condicion, descontar, ips, sueldo)
    End Function

    ''' <summary>
    ''' The pay slips of the monthly closings; with descontar = 1 the IPS discount is worked out as
    ''' in the pre-settlement, in place of the closing's own IPS rows.
    ''' </summary>
    Private Function Recibos(ByVal desde As String, ByVal hasta As String, ByVal canDecimales As Integer, ByVal condicion As String, _
                             ByVal descontar As Integer, ByVal ips As Long, ByVal sueldo As Long) As DataSet
        Dim ds As DataSet = Cierres(desde, hasta, 0, canDecimales, condicion, TiposCierre(3))
        If descontar = 1 AndAlso ips > 0 Then
            For Each fila As DataRow In ds.Tables("Detalle").Select("CODTIPOMOV = " & ips)
                ds.Tables("Detalle").Rows.Remove(fila)
            Next
            AgregarIps(ds, ips, sueldo, canDecimales)
        End If
        Return Totalizar(ds, desde, hasta, False)
    End Function

    ''' <summary>
    ''' Pre-settlement, before the closing: per employee the salary earned in the range (the same
    ''' FNIMPORTESALARIO the monthly closing uses, from his entry date) and the movements of the
    ''' range of every concept shown on the pay slip; with descontar = 1 also the IPS discount on
    ''' the salary plus the incomes that make up its base (the percentage of the IPS concept).
    ''' ids restricts the kinds of pay (TL).
    ''' </summary>
    Public Function InfPreliquidacionOjitos(ByVal fechaDesde As String, ByVal fechaHasta As String, ByVal diasLaborales As Decimal, _
            ByVal horasLaborales As Decimal, ByVal ausencias As Long, ByVal horasExtrasNormales As Long, ByVal horasExtrasNocturnas As Long, _
            ByVal bonificacionFamiliar As Long, ByVal vacaciones As Long, ByVal aguinaldo As Long, ByVal ips As Long, ByVal anticipo As Long, _
            ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, _
            ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ctaCte As Long, ByVal llegadasTardias As Long, _
            ByVal sueldo As Long, ByVal titulo As String, ByVal tipo As Integer, ByVal canDecimales As Integer, ByVal condicion As String, _
            ByVal ids As String, ByVal opcion As Integer, ByVal codMoneda As Long, ByVal cotizacion1 As Object, ByVal cotizacion2 As Object, _
            ByVal descontar As Integer, ByVal codUsuario As Long, ByVal barra As Object) As DataSet
        Dim salario As String = "dbo.FNIMPORTESALARIO(E.CODEMPLEADO, CASE WHEN E.FECHAINGRESO > @DESDE THEN E.FECHAINGRESO ELSE @DESDE END, @HASTA, " & _
            "@HORAS, @DIAS, @DECIMALES, @HASTA)"
        sql = COLUMNAS & _
        " FROM (SELECT X.CODEMPLEADO, X.CODTIPOMOV, SUM(X.HORAS) AS HORAS, SUM(X.DIAS) AS DIAS, SUM(X.IMPORTE) AS IMPORTE, MAX(X.SALARIO) AS SALARIO" & vbCrLf & _
        "       FROM (SELECT E.CODEMPLEADO, @SUELDO AS CODTIPOMOV," & vbCrLf & _
        "              dbo.FNHORASTRABAJADAS(E.CODEMPLEADO, CASE WHEN E.FECHAINGRESO > @DESDE THEN E.FECHAINGRESO ELSE @DESDE END, @HASTA, @HORAS, @DIAS, 2, @HASTA) AS HORAS," & vbCrLf & _
        "              0 AS DIAS, " & salario & " AS IMPORTE, " & salario & " AS SALARIO" & vbCrLf & _
        "             FROM EMPLEADO E WITH(NOLOCK)" & vbCrLf & _
        "             WHERE E.CODEMPRESA = (SELECT U.CODEMPRESA FROM USUARIO U WHERE U.CODUSUARIO = @CODUSUARIO)" & vbCrLf & _
        "               AND E.FECHAINGRESO <= @HASTA AND (E.FECHASALIDA IS NULL OR E.FECHASALIDA >= @HASTA)" & vbCrLf & _
        "             UNION ALL" & vbCrLf & _
        "             SELECT MD.CODEMPLEADO, M.CODTIPOMOV, ISNULL(MD.HORAS, 0), ISNULL(MD.DIAS, 0), ISNULL(MD.IMPORTE, 0) * ISNULL(M.COTIZACION1, 1), 0" & vbCrLf & _
        "             FROM MOVISUELDO M WITH(NOLOCK) INNER JOIN MOVISUELDODETALLE MD WITH(NOLOCK) ON MD.CODMOVI = M.CODMOVI" & vbCrLf & _
        "             INNER JOIN TIPOMOVIMIENTOSUELDO TT WITH(NOLOCK) ON TT.CODTIPOMOV = M.CODTIPOMOV" & vbCrLf & _
        "             WHERE M.FECHAMOVI >= @DESDE AND M.FECHAMOVI <= @HASTA AND TT.ENRECIBO = 1 AND M.CODTIPOMOV <> @IPS) X" & vbCrLf & _
        "       GROUP BY X.CODEMPLEADO, X.CODTIPOMOV) PC" & vbCrLf & _
        UNIONEMPLEADO & _
        " WHERE PC.IMPORTE <> 0 " & condicion & " " & ids & vbCrLf & _
        " ORDER BY E.CODEMPLEADO, T.CODTIPOMOV"
        Dim ds As New DataSet("INFORME")
        Dim dtDetalle As New DataTable("Detalle")
        ds.Tables.Add(dtDetalle)
        Try
            ser.Abrir(sqlc)
            cmd.Connection = sqlc
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@DESDE", AFecha(fechaDesde))
            cmd.Parameters.AddWithValue("@HASTA", AFecha(fechaHasta))
            cmd.Parameters.AddWithValue("@HORAS", horasLaborales)
            cmd.Parameters.AddWithValue("@DIAS", diasLaborales)
            cmd.Parameters.AddWithValue("@DECIMALES", canDecimales)
            cmd.Parameters.AddWithValue("@SUELDO", sueldo)
            cmd.Parameters.AddWithValue("@IPS", ips)
            cmd.Parameters.AddWithValue("@CODUSUARIO", codUsuario)
            da = New SqlDataAdapter(cmd)
            da.Fill(dtDetalle)
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        If descontar = 1 AndAlso ips > 0 Then AgregarIps(ds, ips, sueldo, canDecimales)
        Return Totalizar(ds, fechaDesde, fechaHasta, False)
    End Function

    ''' <summary>
    ''' One IPS row per employee: the IPS concept's percentage of his salary (concept sueldo) plus the incomes of the
    ''' concepts tied to IPS (CONCEPTOTIPOMOVIMIENTOS under the IPS concept, '+' adding, '-' taking away).
    ''' </summary>
    Private Sub AgregarIps(ByVal ds As DataSet, ByVal ips As Long, ByVal sueldo As Long, ByVal canDecimales As Integer)
        Dim concepto As New DataTable
        Dim base As New DataTable
        Try
            ser.Abrir(sqlc)
            cmd.Connection = sqlc
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@IPS", ips)
            cmd.CommandText = "SELECT CODTIPOMOV, RTRIM(NUMTIPOMOV) AS NUMTIPOMOV, RTRIM(DESTIPOMOV) AS DESTIPOMOV, ISNULL(SUMARESTA, 0) AS SUMARESTA, " & _
                " ISNULL(PORCENTAJE, 0) AS PORCENTAJE FROM TIPOMOVIMIENTOSUELDO WITH(NOLOCK) WHERE CODTIPOMOV = @IPS"
            da = New SqlDataAdapter(cmd)
            da.Fill(concepto)
            cmd.CommandText = "SELECT CODTIPOMOV, OPERACION FROM CONCEPTOTIPOMOVIMIENTOS WITH(NOLOCK) WHERE CODTIPOMOVCABECERA = @IPS AND CODTIPOMOV <> @IPS"
            da = New SqlDataAdapter(cmd)
            da.Fill(base)
        Finally
            ser.Cerrar(sqlc)
        End Try
        If concepto.Rows.Count = 0 Then Return
        Dim signos As New Dictionary(Of Decimal, Integer)
        For Each r As DataRow In base.Rows
            signos(CDec(r("CODTIPOMOV"))) = If(Trim(CStr(r("OPERACION"))) = "-", -1, 1)
        Next
        Dim dt As DataTable = ds.Tables("Detalle")
        Dim bases As New Dictionary(Of Decimal, DataRow)
        Dim montos As New Dictionary(Of Decimal, Decimal)
        For Each fila As DataRow In dt.Rows
            Dim empleado As Decimal = CDec(fila("CODEMPLEADO"))
            If Not montos.ContainsKey(empleado) Then
                montos(empleado) = 0
                bases(empleado) = fila
            End If
            Dim codigo As Decimal = CDec(fila("CODTIPOMOV"))
            If codigo = sueldo Then
                montos(empleado) += CDec(fila("IMPORTE"))
            ElseIf signos.ContainsKey(codigo) Then
                montos(empleado) += signos(codigo) * CDec(fila("IMPORTE"))
            End If
        Next
        Dim porcentaje As Decimal = CDec(concepto.Rows(0)("PORCENTAJE"))
        For Each empleado As Decimal In montos.Keys
            Dim nueva As DataRow = dt.NewRow
            nueva.ItemArray = bases(empleado).ItemArray
            nueva("CODTIPOMOV") = concepto.Rows(0)("CODTIPOMOV")
            nueva("NUMTIPOMOV") = concepto.Rows(0)("NUMTIPOMOV")
            nueva("DESTIPOMOV") = concepto.Rows(0)("DESTIPOMOV")
            nueva("SUMARESTA") = concepto.Rows(0)("SUMARESTA")
            nueva("HORAS") = 0D
            nueva("IMPORTE") = Math.Round(montos(empleado) * porcentaje / 100, canDecimales)
            nueva("SALARIO") = 0D
            dt.Rows.Add(nueva)
        Next
        dt.DefaultView.Sort = "CODEMPLEADO, CODTIPOMOV"
        Dim ordenada As DataTable = dt.DefaultView.ToTable("Detalle")
        ds.Tables.Remove(dt)
        ds.Tables.Add(ordenada)
    End Sub

    ''' <summary>
    ''' Treasury settlement sheet of the month: the monthly closings of the range, per employee and
    ''' concept, with the filters' captions.
    ''' </summary>
    Public Function InfPlanillaLiquidacionSueldoTesoreriaMensual(ByVal fechaDesde As String, ByVal fechaHasta As String, _
            ByVal sueldo As Long, ByVal diasLaborales As String, ByVal horasLaborales As String, ByVal horas As Decimal, ByVal anticipo As String, _
            ByVal ausencias As Long, ByVal horasExtrasNormales As Long, ByVal horasExtrasNocturnas As Long, ByVal horasExtras30 As Long, _
            ByVal aguinaldo As Long, ByVal vacaciones As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, _
            ByVal semanal As Long, ByVal faena As Long, ByVal cero As Long, ByVal moneda2 As Long, ByVal cotizacionEval As String, _
            ByVal tipo As Integer, ByVal salarioProporcional As String, ByVal prestamos As Long, ByVal ips As Long, ByVal codMoneda As Long, _
            ByVal cotizacion1 As Object, ByVal cotizacion2 As Object, ByVal importeBase As Object, ByVal canDecimales As Integer, _
            ByVal condicion As String, ByVal condicionFija As String, ByVal uno As Integer, ByVal mutual As String, ByVal tigo As Long, _
            ByVal uniforme As Long, ByVal alternativa As Long, ByVal pagare As Long, ByVal facu As Long, ByVal medico As Long, _
            ByVal codUsuario As Long, ByVal codSucursal As Long, ByVal barra As Object, ByVal adicionalNocturno As Long, _
            ByVal departamentoDesde As String, ByVal departamentoHasta As String, ByVal divisionDesde As String, ByVal divisionHasta As String, _
            ByVal empleadoDesde As String, ByVal empleadoHasta As String, ByVal departamento As Integer, ByVal division As Integer, _
            ByVal verEmpleados As Integer) As DataSet
        Dim empresa As Long = EmpresaDelUsuario(codUsuario)
        Return Totalizar(Cierres(fechaDesde, fechaHasta, empresa, canDecimales, condicion & " " & condicionFija, TiposCierre(3)), _
                         fechaDesde, fechaHasta, False, departamentoDesde, departamentoHasta, divisionDesde, divisionHasta, empleadoDesde, empleadoHasta)
    End Function

    Private Function EmpresaDelUsuario(ByVal codUsuario As Long) As Long
        Try
            ser.Abrir(sqlc)
            cmd.Connection = sqlc
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@CODUSUARIO", codUsuario)
            cmd.CommandText = "SELECT CODEMPRESA FROM USUARIO WITH(NOLOCK) WHERE CODUSUARIO = @CODUSUARIO"
            Dim valor As Object = cmd.ExecuteScalar()
            If valor Is Nothing OrElse IsDBNull(valor) Then Return 0
            Return CLng(valor)
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

#End Region

#Region "Settlement summaries"

    ''' <summary>Settlement control: the closings of the kind given, per employee and concept.</summary>
    Public Function InfResumenLiquidacionSalarioDetalle(ByVal fechaDesde As String, ByVal fechaHasta As String, _
            ByVal sucursalDesde As String, ByVal sucursalHasta As String, ByVal departamentoDesde As String, ByVal departamentoHasta As String, _
            ByVal divisionDesde As String, ByVal divisionHasta As String, ByVal sueldo As Long, ByVal ips As Long, ByVal bonificacion As Long, _
            ByVal condicion As String, ByVal condiciones1 As String, ByVal titulo As Integer, ByVal sucursal As Integer, _
            ByVal departamento As Integer, ByVal division As Integer, ByVal tipoLiquidacion As Integer, ByVal condiciones2 As String) As DataSet
        Return Totalizar(Cierres(fechaDesde, fechaHasta, 0, 0, condicion & " " & condiciones2, TiposCierre(tipoLiquidacion)), fechaDesde, fechaHasta, False, _
                         sucursalDesde, sucursalHasta, departamentoDesde, departamentoHasta, divisionDesde, divisionHasta)
    End Function

    ''' <summary>Settlement summary: the closings of the kind given, summed per concept.</summary>
    Public Function InfResumenLiquidacionSalarioReResumen1(ByVal fechaDesde As String, ByVal fechaHasta As String, _
            ByVal sucursalDesde As String, ByVal sucursalHasta As String, ByVal departamentoDesde As String, ByVal departamentoHasta As String, _
            ByVal divisionDesde As String, ByVal divisionHasta As String, ByVal sueldo As Long, ByVal ips As Long, ByVal bonificacion As Long, _
            ByVal condicion As String, ByVal condiciones1 As String, ByVal titulo As Integer, ByVal sucursal As Integer, _
            ByVal departamento As Integer, ByVal division As Integer, ByVal tipoLiquidacion As Integer, ByVal condiciones2 As String) As DataSet
        Return Resumir(InfResumenLiquidacionSalarioDetalle(fechaDesde, fechaHasta, sucursalDesde, sucursalHasta, departamentoDesde, departamentoHasta, _
                       divisionDesde, divisionHasta, sueldo, ips, bonificacion, condicion, condiciones1, titulo, sucursal, departamento, division, _
                       tipoLiquidacion, condiciones2), "CODTIPOMOV", "NUMTIPOMOV", "DESTIPOMOV")
    End Function

    ''' <summary>Settlement by accounting account: the closings of the kind given, per account and concept.</summary>
    Public Function InfResumenDetalladoLiquidacionSalarioCuentas(ByVal fechaDesde As String, ByVal fechaHasta As String, _
            ByVal sucursalDesde As String, ByVal sucursalHasta As String, ByVal departamentoDesde As String, ByVal departamentoHasta As String, _
            ByVal divisionDesde As String, ByVal divisionHasta As String, ByVal sueldo As Long, ByVal ips As Long, ByVal bonificacion As Long, _
            ByVal condicion As String, ByVal condiciones1 As String, ByVal titulo As Integer, ByVal sucursal As Integer, _
            ByVal departamento As Integer, ByVal division As Integer, ByVal tipoLiquidacion As Integer, ByVal condiciones2 As String) As DataSet
        Return Resumir(InfResumenLiquidacionSalarioDetalle(fechaDesde, fechaHasta, sucursalDesde, sucursalHasta, departamentoDesde, departamentoHasta, _
                       divisionDesde, divisionHasta, sueldo, ips, bonificacion, condicion, condiciones1, titulo, sucursal, departamento, division, _
                       tipoLiquidacion, condiciones2), "NUMPLANCUENTA", "DESPLANCUENTA", "CODTIPOMOV", "NUMTIPOMOV", "DESTIPOMOV")
    End Function

    ''' <summary>Settlement by accounting account and salary type: the closings of the kind given, per salary type, account and concept.</summary>
    Public Function InfResumenLiquidacionSalarioCuentasPORTIPOSALARIO(ByVal fechaDesde As String, ByVal fechaHasta As String, _
            ByVal sucursalDesde As String, ByVal sucursalHasta As String, ByVal departamentoDesde As String, ByVal departamentoHasta As String, _
            ByVal divisionDesde As String, ByVal divisionHasta As String, ByVal sueldo As Long, ByVal ips As Long, ByVal bonificacion As Long, _
            ByVal condicion As String, ByVal condiciones1 As String, ByVal orden As Integer, ByVal sucursal As Integer, _
            ByVal departamento As Integer, ByVal division As Integer, ByVal tipoLiquidacion As Integer, ByVal condiciones2 As String) As DataSet
        Return Resumir(InfResumenLiquidacionSalarioDetalle(fechaDesde, fechaHasta, sucursalDesde, sucursalHasta, departamentoDesde, departamentoHasta, _
                       divisionDesde, divisionHasta, sueldo, ips, bonificacion, condicion, condiciones1, orden, sucursal, departamento, division, _
                       tipoLiquidacion, condiciones2), "NUMTIPOSALARIO", "DESTIPOSALARIO", "NUMPLANCUENTA", "DESPLANCUENTA", "CODTIPOMOV", "NUMTIPOMOV", "DESTIPOMOV")
    End Function

#End Region

#Region "Sheets of the movements"

    ''' <summary>
    ''' Commissionists' settlement sheet: the movements of the range of the concepts given, and of the
    ''' company's commission advance (SUELDOCONFIG MOVI40).
    ''' </summary>
    Public Function InfLiquidacionComision(ByVal fechaDesde As String, ByVal fechaHasta As String, _
            ByVal sucursalDesde As String, ByVal sucursalHasta As String, ByVal departamentoDesde As String, ByVal departamentoHasta As String, _
            ByVal divisionDesde As String, ByVal divisionHasta As String, ByVal empleadoDesde As String, ByVal empleadoHasta As String, _
            ByVal diasLaborales As Decimal, ByVal horasLaborales As Decimal, ByVal horas As Decimal, ByVal ausencias As Long, _
            ByVal horasExtras30 As Long, ByVal horasExtrasNormales As Long, ByVal horasExtrasNocturnas As Long, ByVal bonificacionFamiliar As Long, _
            ByVal vacaciones As Long, ByVal aguinaldo As Long, ByVal ips As Long, ByVal anticipo As Long, ByVal indemnizacion As Long, _
            ByVal preaviso As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal llegadasTardias As Long, _
            ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal aguinaldoProporcional As Long, ByVal clientes As Long, _
            ByVal tigo As Long, ByVal uniforme As Long, ByVal alternativa As Long, ByVal facu As Long, ByVal prestamos As Long, _
            ByVal medico As Long, ByVal mutual As Long, ByVal muestrario As Long, ByVal comisionVenta As Long, ByVal comisionAdministracion As Long, _
            ByVal otros As Long, ByVal contabilidad As Long, ByVal negro50 As Long, ByVal negro100 As Long, ByVal importe As Object, _
            ByVal tipo As Integer, ByVal canDecimales As Integer, ByVal condicion As String, ByVal codEmpresa As Long, _
            ByVal iddep1 As Object, ByVal iddep2 As Object, ByVal idemp1 As Object, ByVal idemp2 As Object, ByVal titulo As Integer, _
            ByVal incluir As Integer, ByVal codMoneda As Long, ByVal cotizacion1 As Object, ByVal cotizacion2 As Object, _
            ByVal visualizar As Object, ByVal codUsuario As Long, ByVal codSucursal As Long, ByVal barra As Object) As DataSet
        Dim anticipoComisionista As Long = Codigo(Detalle("SELECT MAX(MOVI40) FROM SUELDOCONFIG WHERE CODEMPRESA = @p0", codEmpresa).Tables(0).Rows(0)(0))
        Dim codigos As Long() = {comisionVenta, comisionAdministracion, horasExtras30, horasExtrasNormales, horasExtrasNocturnas, _
            bonificacionFamiliar, vacaciones, aguinaldo, aguinaldoProporcional, ausencias, llegadasTardias, ips, anticipo, anticipoComisionista, _
            indemnizacion, preaviso, vacacionesCausadas, vacacionesVencidas, clientes, tigo, _
            uniforme, alternativa, facu, prestamos, medico, mutual, muestrario, otros, contabilidad, negro50, negro100}
        Return Totalizar(Movimientos(fechaDesde, fechaHasta, codEmpresa, codUsuario, canDecimales, condicion, codigos), fechaDesde, fechaHasta, False, _
                         sucursalDesde, sucursalHasta, departamentoDesde, departamentoHasta, divisionDesde, divisionHasta, empleadoDesde, empleadoHasta)
    End Function

    ''' <summary>
    ''' Commissions sheet: the movements of the range of every concept shown on the pay slip, per
    ''' employee and concept, for the company of the user logged in.
    ''' </summary>
    Public Function InfPlanillaComisiones(ByVal fechaDesde As String, ByVal fechaHasta As String, _
            ByVal sucursalDesde As String, ByVal sucursalHasta As String, ByVal departamentoDesde As String, ByVal departamentoHasta As String, _
            ByVal divisionDesde As String, ByVal divisionHasta As String, ByVal empleadoDesde As String, ByVal empleadoHasta As String, _
            ByVal diasLaborales As String, ByVal horasLaborales As String, ByVal ausencias As Long, ByVal horasExtrasNormales As Long, _
            ByVal horasExtrasNocturnas As Long, ByVal bonificacionFamiliar As Long, ByVal cuota As Long, ByVal aguinaldo As Long, _
            ByVal ips As Long, ByVal anticipo As Long, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal vacacionesCausadas As Long, _
            ByVal vacacionesVencidas As Long, ByVal canDecimales As String, ByVal tipo As Integer, ByVal condicion As String, _
            ByVal simple As Boolean) As DataSet
        Return Totalizar(Movimientos(fechaDesde, fechaHasta, 0, 0, CInt(Val(canDecimales)), " AND T.ENRECIBO = 1 " & condicion, ConceptosEnRecibo()), _
                         fechaDesde, fechaHasta, False, sucursalDesde, sucursalHasta, departamentoDesde, departamentoHasta, divisionDesde, divisionHasta, empleadoDesde, empleadoHasta)
    End Function

    ''' <summary>Social dues sheet: the movements of the range of the social dues concept (CUOTA).</summary>
    Public Function InfPlanillaCuotaSocial(ByVal fechaDesde As String, ByVal fechaHasta As String, _
            ByVal sucursalDesde As String, ByVal sucursalHasta As String, ByVal departamentoDesde As String, ByVal departamentoHasta As String, _
            ByVal divisionDesde As String, ByVal divisionHasta As String, ByVal empleadoDesde As String, ByVal empleadoHasta As String, _
            ByVal diasLaborales As Decimal, ByVal horasLaborales As Decimal, ByVal ausencias As Long, ByVal horasExtrasNormales As Long, _
            ByVal horasExtrasNocturnas As Long, ByVal bonificacionFamiliar As Long, ByVal cuota As Long, ByVal aguinaldo As Long, _
            ByVal ips As Long, ByVal anticipo As Long, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal vacacionesCausadas As Long, _
            ByVal vacacionesVencidas As Long, ByVal canDecimales As Integer, ByVal tipo As Integer, ByVal condicion As String) As DataSet
        Return Totalizar(Movimientos(fechaDesde, fechaHasta, 0, 0, canDecimales, condicion, New Long() {cuota}), fechaDesde, fechaHasta, True, _
                         sucursalDesde, sucursalHasta, departamentoDesde, departamentoHasta, divisionDesde, divisionHasta, empleadoDesde, empleadoHasta)
    End Function

    ''' <summary>Year-end bonus sheet: the movements of the range of the year-end bonus concepts, the advance discounted.</summary>
    Public Function InfPlanillaAguinaldoTXT(ByVal fechaDesde As String, ByVal fechaHasta As String, ByVal condicion As String, _
            ByVal titulo As Integer, ByVal codEmpresa As Long, ByVal incluyeSalidos As Long, ByVal sucursal As Integer, ByVal departamento As Integer, _
            ByVal division As Integer, ByVal aguinaldo As Long, ByVal aguinaldoHorasExtras As Long, ByVal aguinaldoPremios As Long, _
            ByVal aguinaldoComisiones As Long, ByVal adelantoAguinaldo As Long, ByVal sucursalDesde As String, ByVal sucursalHasta As String, _
            ByVal departamentoDesde As String, ByVal departamentoHasta As String, ByVal divisionDesde As String, ByVal divisionHasta As String, _
            ByVal empleadoDesde As String, ByVal empleadoHasta As String) As DataSet
        Dim codigos As Long() = {aguinaldo, aguinaldoHorasExtras, aguinaldoPremios, aguinaldoComisiones, adelantoAguinaldo}
        Return Totalizar(Movimientos(fechaDesde, fechaHasta, codEmpresa, 0, 0, condicion, codigos), fechaDesde, fechaHasta, False, _
                         sucursalDesde, sucursalHasta, departamentoDesde, departamentoHasta, divisionDesde, divisionHasta, empleadoDesde, empleadoHasta)
    End Function

    ''' <summary>
    ''' Bonus and advances sheet: the movements of the range of the incomes other than the salary
    ''' (the bonuses) and of the advance concept (SUELDOCONFIG MOVI7 and MOVI15 of the company).
    ''' </summary>
    Public Function PLANILLAPREMIOSADELANTOS(ByVal fechaDesde As String, ByVal fechaHasta As String, _
            ByVal departamentoDesde As String, ByVal departamentoHasta As String, ByVal divisionDesde As String, ByVal divisionHasta As String, _
            ByVal empleadoDesde As String, ByVal empleadoHasta As String, ByVal condicion As String, ByVal codEmpresa As Long) As DataSet
        condicion = " AND ((T.SUMARESTA = 1 AND T.CODTIPOMOV <> (SELECT ISNULL(MAX(C.MOVI7), 0) FROM SUELDOCONFIG C WHERE C.CODEMPRESA = E.CODEMPRESA))" & _
                    " OR T.CODTIPOMOV = (SELECT ISNULL(MAX(C.MOVI15), 0) FROM SUELDOCONFIG C WHERE C.CODEMPRESA = E.CODEMPRESA)) " & condicion
        Return Totalizar(Movimientos(fechaDesde, fechaHasta, codEmpresa, 0, 0, condicion, ConceptosEnRecibo()), fechaDesde, fechaHasta, True, _
                         departamentoDesde, departamentoHasta, divisionDesde, divisionHasta, empleadoDesde, empleadoHasta)
    End Function

    ''' <summary>
    ''' Bonus and incentives sheet: the movements of the range of the incomes other than the salary
    ''' (SUELDOCONFIG MOVI7 of the company).
    ''' </summary>
    Public Function PLANILLAINCENTIVOPREMIO(ByVal fechaDesde As String, ByVal fechaHasta As String, _
            ByVal departamentoDesde As String, ByVal departamentoHasta As String, ByVal divisionDesde As String, ByVal divisionHasta As String, _
            ByVal empleadoDesde As String, ByVal empleadoHasta As String, ByVal condicion As String, ByVal codEmpresa As Long) As DataSet
        condicion = " AND T.SUMARESTA = 1 AND T.CODTIPOMOV <> (SELECT ISNULL(MAX(C.MOVI7), 0) FROM SUELDOCONFIG C WHERE C.CODEMPRESA = E.CODEMPRESA) " & condicion
        Return Totalizar(Movimientos(fechaDesde, fechaHasta, codEmpresa, 0, 0, condicion, ConceptosEnRecibo()), fechaDesde, fechaHasta, True, _
                         departamentoDesde, departamentoHasta, divisionDesde, divisionHasta, empleadoDesde, empleadoHasta)
    End Function

    ''' <summary>Every movement type shown on the pay slip (TIPOMOVIMIENTOSUELDO.ENRECIBO = 1).</summary>
    Private Function ConceptosEnRecibo() As List(Of Long)
        Dim dt As New DataTable
        Try
            ser.Abrir(sqlc)
            cmd.Connection = sqlc
            cmd.Parameters.Clear()
            cmd.CommandText = "SELECT CODTIPOMOV FROM TIPOMOVIMIENTOSUELDO WITH(NOLOCK) WHERE ENRECIBO = 1 ORDER BY CODTIPOMOV"
            da = New SqlDataAdapter(cmd)
            da.Fill(dt)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Dim lista As New List(Of Long)
        For Each r As DataRow In dt.Rows
            lista.Add(CLng(r(0)))
        Next
        Return lista
    End Function

#End Region

#Region "Receipts and envelopes"

    ''' <summary>Commission receipts: the movements of the range of the movement type chosen.</summary>
    Public Function InfReciboComision(ByVal codTipoMovimiento As Long, ByVal desTipoMovimiento As String, ByVal fechaDesde As String, _
            ByVal fechaHasta As String, ByVal diasLaborales As Decimal, ByVal horasLaborales As Decimal, ByVal ausencias As Long, _
            ByVal horasExtrasNormales As Long, ByVal horasExtrasNocturnas As Long, ByVal aguinaldo As Long, ByVal mensual As Long, _
            ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal ctaCte As Long, ByVal sueldo As Long, _
            ByVal codUsuario As Long, ByVal tipo As Byte, ByVal canDecimales As Integer, ByVal condicion As String, ByVal barra As Object) As DataSet
        Return Totalizar(Movimientos(fechaDesde, fechaHasta, 0, codUsuario, canDecimales, condicion, New Long() {codTipoMovimiento}), _
                         fechaDesde, fechaHasta, True, desTipoMovimiento)
    End Function

    ''' <summary>Envelopes of bonuses and advances: the bonus (premio) and advance (anticipo) paid in the range.</summary>
    Public Function IMPRIMIRSOBRES(ByVal fechaDesde As String, ByVal fechaHasta As String, ByVal sueldo As Long, ByVal diasLaborales As Decimal, _
            ByVal horasLaborales As Decimal, ByVal horas As Decimal, ByVal anticipo As Long, ByVal ausencias As Long, ByVal horasExtrasNormales As Long, _
            ByVal horasExtrasNocturnas As Long, ByVal horasExtras30 As Long, ByVal aguinaldo As Long, ByVal vacaciones As Long, ByVal mensual As Long, _
            ByVal destajo As Long, ByVal jornal As Long, ByVal semanal As Long, ByVal faena As Long, ByVal cero As Long, ByVal moneda2 As Long, _
            ByVal diasMes As Decimal, ByVal tipo As Integer, ByVal salarioProporcional As Long, ByVal prestamos As Long, ByVal ips As Long, _
            ByVal codMoneda As Long, ByVal cotizacion1 As Object, ByVal cotizacion2 As Object, ByVal otro As Long, ByVal canDecimales As Integer, _
            ByVal condicion As String, ByVal uno As Object, ByVal dos As Object, ByVal mutual As Long, ByVal tigo As Long, ByVal uniforme As Long, _
            ByVal alternativa As Long, ByVal pagare As Long, ByVal facu As Long, ByVal medico As Long, ByVal codUsuario As Long, _
            ByVal codSucursal As Long, ByVal barra As Object, ByVal premio As Long) As DataSet
        Return Totalizar(Movimientos(fechaDesde, fechaHasta, 0, codUsuario, canDecimales, condicion, New Long() {premio, anticipo}), fechaDesde, fechaHasta, True)
    End Function

    ''' <summary>Envelopes of bonuses, incentives and commissions: the bonus and the commission (comision) paid in the range.</summary>
    Public Function IMPRIMIRSOBRESCOMISION(ByVal fechaDesde As String, ByVal fechaHasta As String, ByVal sueldo As Long, ByVal diasLaborales As Decimal, _
            ByVal horasLaborales As Decimal, ByVal horas As Decimal, ByVal anticipo As Long, ByVal ausencias As Long, ByVal horasExtrasNormales As Long, _
            ByVal horasExtrasNocturnas As Long, ByVal horasExtras30 As Long, ByVal aguinaldo As Long, ByVal vacaciones As Long, ByVal mensual As Long, _
            ByVal destajo As Long, ByVal jornal As Long, ByVal semanal As Long, ByVal faena As Long, ByVal cero As Long, ByVal moneda2 As Long, _
            ByVal diasMes As Decimal, ByVal tipo As Integer, ByVal salarioProporcional As Long, ByVal prestamos As Long, ByVal ips As Long, _
            ByVal codMoneda As Long, ByVal cotizacion1 As Object, ByVal cotizacion2 As Object, ByVal comision As Long, ByVal canDecimales As Integer, _
            ByVal condicion As String, ByVal uno As Object, ByVal dos As Object, ByVal mutual As Long, ByVal tigo As Long, ByVal uniforme As Long, _
            ByVal alternativa As Long, ByVal pagare As Long, ByVal facu As Long, ByVal medico As Long, ByVal codUsuario As Long, _
            ByVal codSucursal As Long, ByVal barra As Object, ByVal premio As Long) As DataSet
        Return Totalizar(Movimientos(fechaDesde, fechaHasta, 0, codUsuario, canDecimales, condicion, New Long() {premio, comision}), fechaDesde, fechaHasta, True)
    End Function

    ''' <summary>Envelopes of vacations: the vacation pay of the range.</summary>
    Public Function IMPRIMIRSOBRESVACACIONES(ByVal fechaDesde As String, ByVal fechaHasta As String, ByVal sueldo As Long, ByVal diasLaborales As Decimal, _
            ByVal horasLaborales As Decimal, ByVal horas As Decimal, ByVal anticipo As Long, ByVal ausencias As Long, ByVal horasExtrasNormales As Long, _
            ByVal horasExtrasNocturnas As Long, ByVal horasExtras30 As Long, ByVal aguinaldo As Long, ByVal vacaciones As Long, ByVal mensual As Long, _
            ByVal destajo As Long, ByVal jornal As Long, ByVal semanal As Long, ByVal faena As Long, ByVal cero As Long, ByVal moneda2 As Long, _
            ByVal diasMes As Decimal, ByVal tipo As Integer, ByVal salarioProporcional As Long, ByVal prestamos As Long, ByVal ips As Long, _
            ByVal codMoneda As Long, ByVal cotizacion1 As Object, ByVal cotizacion2 As Object, ByVal comision As Long, ByVal canDecimales As Integer, _
            ByVal condicion As String, ByVal uno As Object, ByVal dos As Object, ByVal mutual As Long, ByVal tigo As Long, ByVal uniforme As Long, _
            ByVal alternativa As Long, ByVal pagare As Long, ByVal facu As Long, ByVal medico As Long, ByVal codUsuario As Long, _
            ByVal codSucursal As Long, ByVal barra As Object, ByVal premio As Long) As DataSet
        Return Totalizar(Movimientos(fechaDesde, fechaHasta, 0, codUsuario, canDecimales, condicion, New Long() {vacaciones}), fechaDesde, fechaHasta, True)
    End Function

    ''' <summary>
    ''' The year-end bonus concepts of a receipt or envelope: 1 the advance of the bonus alone, 3 the
    ''' bonus on commissions, any other the bonus with its parts on bonuses and overtime, less the advance.
    ''' </summary>
    Private Shared Function ConceptosAguinaldo(ByVal opcion As Long, ByVal aguinaldo As Long, ByVal adelantoAguinaldo As Long, _
            ByVal aguinaldoPremios As Long, ByVal aguinaldoHorasExtras As Long, ByVal aguinaldoComisiones As Long) As Long()
        Select Case opcion
            Case 1
                Return New Long() {adelantoAguinaldo}
            Case 3
                Return New Long() {aguinaldoComisiones}
            Case Else
                Return New Long() {aguinaldo, aguinaldoPremios, aguinaldoHorasExtras, adelantoAguinaldo}
        End Select
    End Function

    ''' <summary>Envelopes of the year-end bonus: marca 1 the advance, 3 the bonus on commissions, 2 the bonus less the advance.</summary>
    Public Function IMPRIMIRSOBRESAGUINALDO(ByVal fechaDesde As String, ByVal fechaHasta As String, ByVal sueldo As Long, ByVal diasLaborales As Decimal, _
            ByVal horasLaborales As Decimal, ByVal horas As Decimal, ByVal anticipo As Long, ByVal ausencias As Long, ByVal horasExtrasNormales As Long, _
            ByVal horasExtrasNocturnas As Long, ByVal horasExtras30 As Long, ByVal aguinaldo As Long, ByVal vacaciones As Long, ByVal mensual As Long, _
            ByVal destajo As Long, ByVal jornal As Long, ByVal semanal As Long, ByVal faena As Long, ByVal cero As Long, ByVal moneda2 As Long, _
            ByVal diasMes As Decimal, ByVal tipo As Integer, ByVal salarioProporcional As Long, ByVal prestamos As Long, ByVal ips As Long, _
            ByVal codMoneda As Long, ByVal cotizacion1 As Object, ByVal cotizacion2 As Object, ByVal otro As Long, ByVal canDecimales As Integer, _
            ByVal condicion As String, ByVal uno As Object, ByVal dos As Object, ByVal mutual As Long, ByVal tigo As Long, ByVal uniforme As Long, _
            ByVal alternativa As Long, ByVal pagare As Long, ByVal facu As Long, ByVal medico As Long, ByVal codUsuario As Long, _
            ByVal codSucursal As Long, ByVal barra As Object, ByVal premio As Long, ByVal adelantoAguinaldo As Long, ByVal marca As Long, _
            ByVal paraCalculo As Long, ByVal aguinaldoPremios As Long, ByVal aguinaldoHorasExtras As Long, ByVal aguinaldoComisiones As Long) As DataSet
        Dim codigos As Long() = ConceptosAguinaldo(marca, aguinaldo, adelantoAguinaldo, aguinaldoPremios, aguinaldoHorasExtras, aguinaldoComisiones)
        Return Totalizar(Movimientos(fechaDesde, fechaHasta, 0, codUsuario, canDecimales, condicion, codigos), fechaDesde, fechaHasta, marca <> 2)
    End Function

    ''' <summary>Receipts of the year-end bonus: opcion 1 the advance, 3 the bonus on commissions, 2 the bonus less the advance.</summary>
    Public Function RECIBOAGUINALDO(ByVal fechaDesde As String, ByVal fechaHasta As String, ByVal sueldo As Long, ByVal diasLaborales As Decimal, _
            ByVal horasLaborales As Decimal, ByVal horas As Decimal, ByVal anticipo As Long, ByVal ausencias As Long, ByVal horasExtrasNormales As Long, _
            ByVal horasExtrasNocturnas As Long, ByVal horasExtras30 As Long, ByVal aguinaldo As Long, ByVal vacaciones As Long, ByVal mensual As Long, _
            ByVal destajo As Long, ByVal jornal As Long, ByVal semanal As Long, ByVal faena As Long, ByVal cero As Long, ByVal moneda2 As Long, _
            ByVal diasMes As Decimal, ByVal tipo As Byte, ByVal salarioProporcional As String, ByVal prestamos As Long, ByVal ips As Long, _
            ByVal codMoneda As Long, ByVal cotizacion1 As Object, ByVal cotizacion2 As Object, ByVal otro As Long, ByVal canDecimales As Integer, _
            ByVal condicion As String, ByVal uno As Object, ByVal dos As Object, ByVal mutual As String, ByVal tigo As Long, ByVal uniforme As Long, _
            ByVal alternativa As Long, ByVal pagare As Long, ByVal facu As Long, ByVal medico As Long, ByVal codUsuario As Long, _
            ByVal codSucursal As Long, ByVal barra As Object, ByVal premio As String, ByVal adelantoAguinaldo As Long, ByVal opcion As Long, _
            ByVal paraCalculo As Long, ByVal tipoInforme As Long, ByVal aguinaldoPremios As Long, ByVal aguinaldoHorasExtras As Long, _
            ByVal aguinaldoComisiones As Long) As DataSet
        Dim codigos As Long() = ConceptosAguinaldo(opcion, aguinaldo, adelantoAguinaldo, aguinaldoPremios, aguinaldoHorasExtras, aguinaldoComisiones)
        Return Totalizar(Movimientos(fechaDesde, fechaHasta, 0, codUsuario, canDecimales, condicion, codigos), fechaDesde, fechaHasta, opcion <> 2)
    End Function

    ''' <summary>Receipts of the advance of the year-end bonus, in the layout with letterhead: the same rows as RECIBOAGUINALDO.</summary>
    Public Function RECIBOAGUINALDO2(ByVal fechaDesde As String, ByVal fechaHasta As String, ByVal sueldo As Long, ByVal diasLaborales As Decimal, _
            ByVal horasLaborales As Decimal, ByVal horas As Decimal, ByVal anticipo As Long, ByVal ausencias As Long, ByVal horasExtrasNormales As Long, _
            ByVal horasExtrasNocturnas As Long, ByVal horasExtras30 As Long, ByVal aguinaldo As Long, ByVal vacaciones As Long, ByVal mensual As Long, _
            ByVal destajo As Long, ByVal jornal As Long, ByVal semanal As Long, ByVal faena As Long, ByVal cero As Long, ByVal moneda2 As Long, _
            ByVal diasMes As Decimal, ByVal tipo As Byte, ByVal salarioProporcional As String, ByVal prestamos As Long, ByVal ips As Long, _
            ByVal codMoneda As Long, ByVal cotizacion1 As Object, ByVal cotizacion2 As Object, ByVal otro As Long, ByVal canDecimales As Integer, _
            ByVal condicion As String, ByVal uno As Object, ByVal dos As Object, ByVal mutual As String, ByVal tigo As Long, ByVal uniforme As Long, _
            ByVal alternativa As Long, ByVal pagare As Long, ByVal facu As Long, ByVal medico As Long, ByVal codUsuario As Long, _
            ByVal codSucursal As Long, ByVal barra As Object, ByVal premio As String, ByVal adelantoAguinaldo As Long, ByVal opcion As Long, _
            ByVal paraCalculo As Long, ByVal tipoInforme As Long, ByVal aguinaldoPremios As Long, ByVal aguinaldoHorasExtras As Long, _
            ByVal aguinaldoComisiones As Long) As DataSet
        Return RECIBOAGUINALDO(fechaDesde, fechaHasta, sueldo, diasLaborales, horasLaborales, horas, anticipo, ausencias, horasExtrasNormales, _
            horasExtrasNocturnas, horasExtras30, aguinaldo, vacaciones, mensual, destajo, jornal, semanal, faena, cero, moneda2, diasMes, tipo, _
            salarioProporcional, prestamos, ips, codMoneda, cotizacion1, cotizacion2, otro, canDecimales, condicion, uno, dos, mutual, tigo, _
            uniforme, alternativa, pagare, facu, medico, codUsuario, codSucursal, barra, premio, adelantoAguinaldo, opcion, paraCalculo, _
            tipoInforme, aguinaldoPremios, aguinaldoHorasExtras, aguinaldoComisiones)
    End Function

    ''' <summary>Commission receipts: the commission paid in the range.</summary>
    Public Function RECIBOCOMISION(ByVal fechaDesde As String, ByVal fechaHasta As String, ByVal sueldo As Long, ByVal diasLaborales As Decimal, _
            ByVal horasLaborales As Decimal, ByVal horas As Decimal, ByVal anticipo As Long, ByVal ausencias As Long, ByVal horasExtrasNormales As Long, _
            ByVal horasExtrasNocturnas As Long, ByVal horasExtras30 As Long, ByVal aguinaldo As Long, ByVal vacaciones As Long, ByVal mensual As Long, _
            ByVal destajo As Long, ByVal jornal As Long, ByVal semanal As Long, ByVal faena As Long, ByVal cero As Long, ByVal moneda2 As Long, _
            ByVal diasMes As Decimal, ByVal tipo As Integer, ByVal salarioProporcional As Long, ByVal prestamos As Long, ByVal ips As Long, _
            ByVal codMoneda As Long, ByVal cotizacion1 As Object, ByVal cotizacion2 As Object, ByVal otro As Long, ByVal canDecimales As Integer, _
            ByVal condicion As String, ByVal uno As Object, ByVal dos As Object, ByVal mutual As Long, ByVal tigo As Long, ByVal uniforme As Long, _
            ByVal alternativa As Long, ByVal pagare As Long, ByVal facu As Long, ByVal medico As Long, ByVal codUsuario As Long, _
            ByVal codSucursal As Long, ByVal barra As Object, ByVal comision As Long) As DataSet
        Return Totalizar(Movimientos(fechaDesde, fechaHasta, 0, codUsuario, canDecimales, condicion, New Long() {comision}), fechaDesde, fechaHasta, True)
    End Function

    ''' <summary>Bonus and incentive receipts: the bonus paid in the range.</summary>
    Public Function RECIBOPREMIOS(ByVal fechaDesde As String, ByVal fechaHasta As String, ByVal sueldo As Long, ByVal diasLaborales As String, _
            ByVal horasLaborales As String, ByVal horas As Decimal, ByVal anticipo As String, ByVal ausencias As Long, ByVal horasExtrasNormales As Long, _
            ByVal horasExtrasNocturnas As Long, ByVal horasExtras30 As Long, ByVal aguinaldo As Long, ByVal vacaciones As Long, ByVal mensual As Long, _
            ByVal destajo As Long, ByVal jornal As Long, ByVal semanal As Long, ByVal faena As Long, ByVal cero As Long, ByVal moneda2 As Long, _
            ByVal diasMes As Decimal, ByVal tipo As Byte, ByVal salarioProporcional As String, ByVal prestamos As Long, ByVal ips As Long, _
            ByVal codMoneda As Long, ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal otro As String, ByVal canDecimales As Integer, _
            ByVal condicion As String, ByVal uno As String, ByVal dos As Object, ByVal mutual As String, ByVal tigo As Long, ByVal uniforme As Long, _
            ByVal alternativa As Long, ByVal pagare As Long, ByVal facu As Long, ByVal medico As Long, ByVal codUsuario As Long, _
            ByVal codSucursal As Long, ByVal barra As Object, ByVal premio As String) As DataSet
        Return Totalizar(Movimientos(fechaDesde, fechaHasta, 0, codUsuario, canDecimales, condicion, New Long() {CLng(Val(premio))}), fechaDesde, fechaHasta, True)
    End Function

    ''' <summary>Vacation receipts: the vacation pay of the range, with the observation typed.</summary>
    Public Function RECIBOVACACIONES(ByVal fechaDesde As String, ByVal fechaHasta As String, ByVal sueldo As Long, ByVal diasLaborales As Decimal, _
            ByVal horasLaborales As Decimal, ByVal horas As Decimal, ByVal anticipo As Long, ByVal ausencias As Long, ByVal horasExtrasNormales As Long, _
            ByVal horasExtrasNocturnas As Long, ByVal horasExtras30 As Long, ByVal aguinaldo As Long, ByVal vacaciones As Long, ByVal mensual As Long, _
            ByVal destajo As Long, ByVal jornal As Long, ByVal semanal As Long, ByVal faena As Long, ByVal cero As Long, ByVal moneda2 As Long, _
            ByVal diasMes As Decimal, ByVal tipo As Integer, ByVal salarioProporcional As Long, ByVal prestamos As Long, ByVal ips As Long, _
            ByVal codMoneda As Long, ByVal cotizacion1 As Object, ByVal cotizacion2 As Object, ByVal otro As Long, ByVal canDecimales As Integer, _
            ByVal condicion As String, ByVal uno As Object, ByVal dos As Object, ByVal mutual As Long, ByVal tigo As Long, ByVal uniforme As Long, _
            ByVal alternativa As Long, ByVal pagare As Long, ByVal facu As Long, ByVal medico As Long, ByVal codUsuario As Long, _
            ByVal codSucursal As Long, ByVal barra As Object, ByVal premio As Long, ByVal observacion As String) As DataSet
        Return Totalizar(Movimientos(fechaDesde, fechaHasta, 0, codUsuario, canDecimales, condicion, New Long() {vacaciones}), fechaDesde, fechaHasta, True, observacion)
    End Function

#End Region

End Class
