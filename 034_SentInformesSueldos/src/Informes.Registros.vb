''' <summary>
''' The data sets of the legal registers and staff summaries: the register of employees and
''' workers, the employer's data, the wages registers (monthly, half-yearly and yearly), the
''' summaries of persons employed and the monthly social security (IPS) sheet and its file. The
''' payroll figures come from the monthly closings (PROCESOCIERRE), leaving out the advance ones
''' (TIPOCIERRE 2); the staff from the employees who were in the company during the period.
''' condiciones is the screen's filter, a text that starts with AND and names E (EMPLEADO),
''' SS (SUCURSAL), D (DEPARTAMENTOEMPRESA) and DI (DIVISIONEMPRESA).
''' </summary>
Partial Public Class Informes

    ''' <summary>The joins that the screens' filters name.</summary>
    Private Const JoinsRegistro As String = " LEFT JOIN SUCURSAL SS ON SS.CODSUCURSAL = E.CODSUCURSAL" & vbCrLf & _
        " LEFT JOIN DEPARTAMENTOEMPRESA D ON D.CODDEPARTAMENTO = E.CODDEPARTAMENTO" & vbCrLf & _
        " LEFT JOIN DIVISIONEMPRESA DI ON DI.CODDIVISION = E.CODDIVISION" & vbCrLf

    ''' <summary>A branch code as a screen hands it over (a Tag, a number or nothing): 0 when none.</summary>
    Private Shared Function CodigoDe(ByVal valor As Object) As Long
        If valor Is Nothing OrElse IsDBNull(valor) Then Return 0
        Return CLng(Val(CStr(valor)))
    End Function

    ''' <summary>The first and last day of a year, or of its half-year 1 or 2 when semestre says so.</summary>
    Private Shared Sub PeriodoAnual(ByVal anho As Integer, ByVal semestre As String, ByRef desde As Date, ByRef hasta As Date)
        Select Case Val(semestre)
            Case 1
                desde = New Date(anho, 1, 1) : hasta = New Date(anho, 6, 30)
            Case 2
                desde = New Date(anho, 7, 1) : hasta = New Date(anho, 12, 31)
            Case Else
                desde = New Date(anho, 1, 1) : hasta = New Date(anho, 12, 31)
        End Select
    End Sub

    ''' <summary>A new INFORME data set holding the table given as Detalle.</summary>
    Private Shared Function ComoInforme(ByVal dtDetalle As DataTable) As DataSet
        Dim ds As New DataSet("INFORME")
        dtDetalle.TableName = "Detalle"
        ds.Tables.Add(dtDetalle)
        Return ds
    End Function

#Region " Register of employees and workers "

    ''' <summary>
    ''' The employees who were in the company at some time of the period (entered by its end and
    ''' not gone before its start), of the employer number patronal when given and of branch
    ''' codSucursal when not 0, with their personal data, post, schedule and dates.
    ''' </summary>
    Private Function EmpleadosDelPeriodo(ByVal desde As Date, ByVal hasta As Date, ByVal patronal As String, ByVal codSucursal As Long, ByVal condiciones As String) As DataTable
        Return Detalle("SELECT E.CODEMPLEADO, RTRIM(E.NUMEMPLEADO) AS NUMEMPLEADO, ISNULL(RTRIM(SS.NUMPATRONAL), '') AS NUMPATRONAL, " & vbCrLf & _
        " ISNULL(RTRIM(E.DOCUMENTOIDENTIDAD), '') AS DOCUMENTO, ISNULL(RTRIM(E.NOMBRE), '') AS NOMBRE, ISNULL(RTRIM(E.APELLIDO), '') AS APELLIDO, " & vbCrLf & _
        " ISNULL(RTRIM(SX.DESSEXO), '') AS SEXO, ISNULL(RTRIM(EC.DESCIVIL), '') AS ESTADOCIVIL, E.FECHANACIMIENTO, " & vbCrLf & _
        " ISNULL(RTRIM(N.DESNACIONALIDAD), '') AS NACIONALIDAD, ISNULL(RTRIM(E.DIRECCION), '') AS DOMICILIO, " & vbCrLf & _
        " (SELECT COUNT(*) FROM HIJOS H WHERE H.CODEMPLEADO = E.CODEMPLEADO) AS HIJOS, " & vbCrLf & _
        " ISNULL(RTRIM(CG.DESCARGO), '') AS CARGO, ISNULL(RTRIM(PR.DESPROFESION), '') AS PROFESION, E.FECHAINGRESO, E.FECHASALIDA, " & vbCrLf & _
        " ISNULL((SELECT TOP 1 CONVERT(VARCHAR(5), HO.ENTRADAAM, 108) + ' a ' + CONVERT(VARCHAR(5), ISNULL(HO.SALIDAPM, HO.SALIDAAM), 108) " & vbCrLf & _
        "   FROM HORARIO HO WHERE HO.CODEMPLEADO = E.CODEMPLEADO ORDER BY HO.FECHADESDE DESC), '') AS HORARIO, " & vbCrLf & _
        " ISNULL(RTRIM(C.DESCATEGORIA), '') AS CATEGORIA, ISNULL(RTRIM(SS.DESSUCURSAL), '') AS SUCURSAL" & vbCrLf & _
        " FROM EMPLEADO E" & vbCrLf & JoinsRegistro & _
        " LEFT JOIN SEXO SX ON SX.CODSEXO = E.CODSEXO LEFT JOIN ESTADOCIVIL EC ON EC.CODCIVIL = E.CODCIVIL" & vbCrLf & _
        " LEFT JOIN NACIONALIDAD N ON N.CODNACIONALIDAD = E.CODNACIONALIDAD LEFT JOIN CARGO CG ON CG.CODCARGO = E.CODCARGO" & vbCrLf & _
        " LEFT JOIN PROFESION PR ON PR.CODPROFESION = E.CODPROFESION LEFT JOIN CATEGORIA C ON C.CODCATEGORIA = E.CODCATEGORIA" & vbCrLf & _
        " WHERE E.FECHAINGRESO <= @p0 AND (E.FECHASALIDA IS NULL OR E.FECHASALIDA >= @p1)" & vbCrLf & _
        " AND (@p2 = '' OR SS.NUMPATRONAL = @p2) AND (@p3 = 0 OR E.CODSUCURSAL = @p3) " & condiciones & vbCrLf & _
        " ORDER BY E.APELLIDO, E.NOMBRE", hasta, desde, If(patronal, "").Trim, codSucursal).Tables(0)
    End Function

    ''' <summary>
    ''' The register's rows under the names that its screens read: for each Campo name, the column
    ''' of EmpleadosDelPeriodo that it holds. Numero3 is the number of children.
    ''' </summary>
    Private Function RegistroEmpleados(ByVal empleados As DataTable, ByVal campos As String()) As DataSet
        Dim dt As New DataTable
        For i As Integer = 0 To campos.Length - 1 Step 2
            dt.Columns.Add(campos(i), empleados.Columns(campos(i + 1)).DataType)
        Next
        dt.Columns.Add("Numero3", GetType(Decimal))
        dt.Columns.Add("NUMEMPLEADO", GetType(String))
        For Each e As DataRow In empleados.Rows
            Dim fila As DataRow = dt.NewRow
            For i As Integer = 0 To campos.Length - 1 Step 2
                fila(campos(i)) = e(campos(i + 1))
            Next
            fila("Numero3") = e("HIJOS")
            fila("NUMEMPLEADO") = e("NUMEMPLEADO")
            dt.Rows.Add(fila)
        Next
        Return ComoInforme(dt)
    End Function

    ''' <summary>
    ''' The register of employees and workers of year anho (of its half-year semestre when tipo is
    ''' 1), for the employer number patronal (all when empty) and the branches from codSucDesde to
    ''' codSucHasta as condiciones filters them.
    ''' </summary>
    Public Function infRegistroEmpleados(ByVal patronal As String, ByVal codSucDesde As Long, ByVal codSucHasta As Long, ByVal anho As String, ByVal semestre As Integer, ByVal tipo As Integer, ByVal condiciones As String) As DataSet
        Dim desde, hasta As Date
        PeriodoAnual(CInt(anho), If(tipo = 1, CStr(semestre), ""), desde, hasta)
        Return RegistroEmpleados(EmpleadosDelPeriodo(desde, hasta, patronal, 0, condiciones), New String() { _
            "Campo19", "NUMPATRONAL", "Campo1", "DOCUMENTO", "Campo2", "NOMBRE", "Campo3", "APELLIDO", "Campo10", "SEXO", _
            "Campo5", "ESTADOCIVIL", "Campo17", "FECHANACIMIENTO", "Campo7", "NACIONALIDAD", "Campo4", "DOMICILIO", _
            "Campo12", "CARGO", "Campo11", "PROFESION", "Campo15", "FECHAINGRESO", "Campo9", "HORARIO", _
            "Campo13", "FECHASALIDA", "Campo21", "CATEGORIA", "Campo22", "SUCURSAL"})
    End Function

    ''' <summary>
    ''' The register of employees and workers of year anho (of its half-year semestre when 1 or 2)
    ''' in the layout of the labour ministry's workbook.
    ''' </summary>
    Public Function infRegistroEmpleadosNUEVO(ByVal patronal As String, ByVal anho As Integer, ByVal semestre As Integer, ByVal codSucDesde As Long, ByVal codSucHasta As Long, ByVal condiciones As String) As DataSet
        Dim desde, hasta As Date
        PeriodoAnual(anho, CStr(semestre), desde, hasta)
        Dim ds As DataSet = RegistroEmpleados(EmpleadosDelPeriodo(desde, hasta, patronal, 0, condiciones), New String() { _
            "Campo19", "NUMPATRONAL", "Campo1", "DOCUMENTO", "Campo2", "NOMBRE", "Campo27", "APELLIDO", "Campo10", "SEXO", _
            "Campo5", "ESTADOCIVIL", "Campo23", "FECHANACIMIENTO", "Campo4", "NACIONALIDAD", "Campo3", "DOMICILIO", _
            "Campo12", "CARGO", "Campo11", "PROFESION", "Campo15", "FECHAINGRESO", "Campo9", "HORARIO", _
            "Campo13", "FECHASALIDA", "Campo21", "CATEGORIA"})
        ' The columns of the minors' data, which the employee record does not hold.
        For Each nombre As String In New String() {"Campo6", "Campo7", "Campo8", "Campo14"}
            ds.Tables("Detalle").Columns.Add(nombre, GetType(String)).DefaultValue = ""
            For Each fila As DataRow In ds.Tables("Detalle").Rows
                fila(nombre) = ""
            Next
        Next
        Return ds
    End Function

    ''' <summary>
    ''' The employer's data for the labour ministry: the company's name and taxpayer number, the
    ''' employer numbers (labour ministry and IPS), town, address and telephone of branch
    ''' codSucursal, and the contact person given on the screen.
    ''' </summary>
    Public Function InfDatosdelaEmpresAexcel(ByVal condiciones As String, ByVal sueldo As Long, ByVal ips As Long, ByVal ausencias As Long, ByVal horasExtrasNormales As Long, ByVal horasExtrasNocturnas As Long, ByVal bonificacionFamiliar As Long, _
                                             ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As Decimal, _
                                             ByVal diasLaborales As Decimal, ByVal reposo As Long, ByVal horasExtras30 As Long, ByVal aguinaldoProporcional As Long, ByVal vacacionesProporcionales As Long, ByVal canDecimales As Integer, _
                                             ByVal anho As String, ByVal codSucursal As Object, ByVal codEmpresa As Long, ByVal contacto As String, ByVal telefono As String, ByVal celular As String, ByVal email As String) As DataSet
        Return Detalle("SELECT RTRIM(EM.NUMEMPRESA) AS Campo1, @p2 AS Campo2, ISNULL(RTRIM(EM.NOMCONTRIBUYENTE), RTRIM(EM.DESEMPRESA)) AS Campo3, " & vbCrLf & _
        " ISNULL(RTRIM(EM.RUCCONTRIBUYENTE), '') AS Campo4, ISNULL(RTRIM(SS.NUMPATRONALIPS), '') AS Campo5, " & vbCrLf & _
        " ISNULL(NULLIF(RTRIM(SS.NUMPATRONAL), ''), ISNULL(RTRIM(EM.NUMREGPATRONAL), '')) AS Campo6, " & vbCrLf & _
        " ISNULL(RTRIM(EM.LOCALIDAD), '') AS Campo7, ISNULL(NULLIF(RTRIM(SS.DIRECCION), ''), ISNULL(RTRIM(EM.DIRECCION), '')) AS Campo8, " & vbCrLf & _
        " ISNULL(NULLIF(RTRIM(SS.TELEFONO), ''), ISNULL(RTRIM(EM.TELEFONO), '')) AS Campo9, " & vbCrLf & _
        " @p3 AS Campo10, @p4 AS Campo11, @p5 AS Campo12, @p6 AS Campo13" & vbCrLf & _
        " FROM EMPRESA EM LEFT JOIN SUCURSAL SS ON SS.CODEMPRESA = EM.CODEMPRESA AND SS.CODSUCURSAL = @p1" & vbCrLf & _
        " WHERE EM.CODEMPRESA = @p0", codEmpresa, CodigoDe(codSucursal), If(anho, ""), If(contacto, "").Trim, If(telefono, "").Trim, If(celular, "").Trim, If(email, "").Trim)
    End Function

#End Region

#Region " Wages registers "

    ''' <summary>
    ''' The closed payroll of the period, one row per closing line: the employee's data, the month,
    ''' the concept, whether it adds (SUMARESTA 1) and its hours and amount.
    ''' </summary>
    Private Function MovimientosCerrados(ByVal desde As Date, ByVal hasta As Date, ByVal patronal As String, ByVal codSucursal As Long, ByVal condiciones As String) As DataTable
        Return Detalle("SELECT E.CODEMPLEADO, RTRIM(E.NUMEMPLEADO) AS NUMEMPLEADO, ISNULL(RTRIM(E.APELLIDO), '') AS APELLIDO, ISNULL(RTRIM(E.NOMBRE), '') AS NOMBRE, " & vbCrLf & _
        " ISNULL(RTRIM(E.DOCUMENTOIDENTIDAD), '') AS DOCUMENTO, ISNULL(RTRIM(E.NUMEROIPS), '') AS NUMEROIPS, ISNULL(RTRIM(SS.NUMPATRONAL), '') AS NUMPATRONAL, " & vbCrLf & _
        " ISNULL(RTRIM(SS.NUMPATRONALIPS), '') AS NUMPATRONALIPS, ISNULL(RTRIM(SS.DESSUCURSAL), '') AS SUCURSAL, ISNULL(RTRIM(TP.DESTIPOPAGO), '') AS FORMAPAGO, " & vbCrLf & _
        " ISNULL(RTRIM(C.NUMCATEGORIA), '') AS CATEGORIA, ISNULL(SS.CODIGOACTIVIDAD, 0) AS ACTIVIDAD, E.FECHAINGRESO, " & vbCrLf & _
        " ISNULL((SELECT TOP 1 S.IMPORTE FROM SALARIO S WHERE S.CODEMPLEADO = E.CODEMPLEADO AND S.FECHAVIGENCIADESDE <= @p1 ORDER BY S.FECHAVIGENCIADESDE DESC), 0) AS SALARIO, " & vbCrLf & _
        " DATEPART(MONTH, P.FECHADESDE) AS MES, P.CODTIPOMOV, ISNULL(T.SUMARESTA, ISNULL(P.SUMARESTA, 1)) AS SUMARESTA, " & vbCrLf & _
        " ISNULL(P.HORAMOV, 0) AS HORAS, ISNULL(P.IMPORTEMOV, 0) AS IMPORTE" & vbCrLf & _
        " FROM PROCESOCIERRE P INNER JOIN EMPLEADO E ON E.CODEMPLEADO = P.CODEMPLEADO" & vbCrLf & JoinsRegistro & _
        " LEFT JOIN TIPOPAGO TP ON TP.CODTIPOPAGO = E.CODTIPOPAGO LEFT JOIN CATEGORIA C ON C.CODCATEGORIA = E.CODCATEGORIA" & vbCrLf & _
        " LEFT JOIN TIPOMOVIMIENTOSUELDO T ON T.CODTIPOMOV = P.CODTIPOMOV" & vbCrLf & _
        " WHERE P.FECHADESDE >= @p0 AND P.FECHADESDE <= @p1 AND ISNULL(P.TIPOCIERRE, 1) <> 2" & vbCrLf & _
        " AND (@p2 = '' OR SS.NUMPATRONAL = @p2) AND (@p3 = 0 OR E.CODSUCURSAL = @p3) " & condiciones & vbCrLf & _
        " ORDER BY E.APELLIDO, E.NOMBRE, E.CODEMPLEADO", desde, hasta, If(patronal, "").Trim, codSucursal).Tables(0)
    End Function

    ''' <summary>Where the hours and the pay of each month go: (hours, pay) column numbers, January first.</summary>
    Private Shared ReadOnly ColumnasMes(,) As Integer = {{3, 4}, {5, 6}, {7, 8}, {9, 10}, {11, 12}, {13, 14}, _
                                                         {29, 26}, {27, 28}, {39, 40}, {33, 34}, {35, 36}, {37, 38}}

    ''' <summary>
    ''' The wages register: one row per employee with closed payroll in the period. Campo1 and
    ''' Campo5 the identity document, Campo2 the name, Campo3 the form of payment, Campo4 and Campo9
    ''' the employer number, Campo6 the employee number, Campo7 the branch; Numero2 the salary, the
    ''' hours and pay of each month (ColumnasMes), overtime at 50% (hours Numero15 and Numero17, pay
    ''' Numero31) and at 100% (night and 30% overtime: hours Numero16, pay Numero32), Numero20 the
    ''' year-end bonus, Numero21 the family bonus, Numero22 the vacations, Numero23 the other
    ''' earnings, Numero18 and Numero19 the total hours and pay, Numero24 the total earned,
    ''' Numero25 the IPS withheld and Numero30 the absences.
    ''' </summary>
    Private Function RegistroSueldos(ByVal movimientos As DataTable, ByVal sueldo As Long, ByVal ips As Long, ByVal ausencias As Long, _
                                     ByVal horasExtrasNormales As Long, ByVal horasExtrasNocturnas As Long, ByVal horasExtras30 As Long, _
                                     ByVal bonificacionFamiliar As Long, ByVal aguinaldos As Long(), ByVal vacaciones As Long(), ByVal canDecimales As Integer) As DataSet
        Dim dt As New DataTable
        dt.Columns.Add("CODEMPLEADO", GetType(Decimal))
        For Each nombre As String In New String() {"NUMEMPLEADO", "EMPLEADO", "DOCUMENTO", "NUMPATRONAL"}
            dt.Columns.Add(nombre, GetType(String))
        Next
        For i As Integer = 1 To 10
            dt.Columns.Add("Campo" & i, GetType(String))
        Next
        For i As Integer = 1 To 40
            dt.Columns.Add("Numero" & i, GetType(Decimal)).DefaultValue = 0D
        Next
        Dim fila As DataRow = Nothing
        For Each m As DataRow In movimientos.Rows
            If fila Is Nothing OrElse CDec(fila("CODEMPLEADO")) <> CDec(m("CODEMPLEADO")) Then
                fila = dt.NewRow
                fila("CODEMPLEADO") = m("CODEMPLEADO")
                fila("NUMEMPLEADO") = m("NUMEMPLEADO")
                fila("EMPLEADO") = (m("APELLIDO") & " " & m("NOMBRE")).Trim
                fila("DOCUMENTO") = m("DOCUMENTO")
                fila("NUMPATRONAL") = m("NUMPATRONAL")
                fila("Campo1") = m("DOCUMENTO") : fila("Campo5") = m("DOCUMENTO")
                fila("Campo2") = fila("EMPLEADO")
                fila("Campo3") = m("FORMAPAGO")
                fila("Campo4") = m("NUMPATRONAL") : fila("Campo9") = m("NUMPATRONAL")
                fila("Campo6") = m("NUMEMPLEADO")
                fila("Campo7") = m("SUCURSAL")
                fila("Numero2") = Math.Round(CDec(m("SALARIO")), canDecimales)
                dt.Rows.Add(fila)
            End If
            Dim concepto As Long = CLng(m("CODTIPOMOV"))
            Dim horas As Decimal = CDec(m("HORAS"))
            Dim importe As Decimal = Math.Round(CDec(m("IMPORTE")), canDecimales)
            Dim mes As Integer = CInt(m("MES")) - 1
            If concepto = sueldo Then
                Sumar(fila, ColumnasMes(mes, 0), horas)
                Sumar(fila, ColumnasMes(mes, 1), importe)
                Sumar(fila, 18, horas)
                Sumar(fila, 19, importe)
            ElseIf concepto = horasExtrasNormales Then
                Sumar(fila, 15, horas) : Sumar(fila, 17, horas) : Sumar(fila, 31, importe)
                Sumar(fila, 18, horas) : Sumar(fila, 19, importe)
            ElseIf concepto = horasExtrasNocturnas OrElse concepto = horasExtras30 Then
                Sumar(fila, 16, horas) : Sumar(fila, 32, importe)
                Sumar(fila, 18, horas) : Sumar(fila, 19, importe)
            ElseIf Array.IndexOf(aguinaldos, concepto) >= 0 Then
                Sumar(fila, 20, importe)
            ElseIf concepto = bonificacionFamiliar Then
                Sumar(fila, 21, importe)
            ElseIf Array.IndexOf(vacaciones, concepto) >= 0 Then
                Sumar(fila, 22, importe)
            ElseIf concepto = ips Then
                Sumar(fila, 25, importe)
            ElseIf concepto = ausencias Then
                Sumar(fila, 30, importe)
            ElseIf CInt(m("SUMARESTA")) = 1 Then
                Sumar(fila, 23, importe)
            End If
            If concepto <> ips AndAlso CInt(m("SUMARESTA")) = 1 Then Sumar(fila, 24, importe)
        Next
        Return ComoInforme(dt)
    End Function

    Private Shared Sub Sumar(ByVal fila As DataRow, ByVal numero As Integer, ByVal valor As Decimal)
        fila("Numero" & numero) = CDec(fila("Numero" & numero)) + valor
    End Sub

    ''' <summary>
    ''' The wages register of a month (from fechaDesde to fechaHasta) for the employer number
    ''' patronal and branch codSucursal, in RegistroSueldos' columns.
    ''' </summary>
    Public Function infRegistroSueldoJornales(ByVal patronal As String, ByVal fechaDesde As String, ByVal fechaHasta As String, ByVal condiciones As String, ByVal ausencias As Long, ByVal horasExtrasNormales As Long, ByVal horasExtrasNocturnas As Long, ByVal horasExtras30 As Long, _
                                              ByVal bonificacionFamiliar As Long, ByVal vacaciones As Long, ByVal aguinaldo As Long, ByVal horasLaborales As Decimal, ByVal horasLaborales2 As Decimal, ByVal diasLaborales As Decimal, _
                                              ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, _
                                              ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal aguinaldoProporcional As Long, ByVal vacacionesProporcionales As Long, ByVal sueldo As Long, _
                                              ByVal columnas As Integer, ByVal ips As Long, ByVal diasPagados As String, ByVal canDecimales As Integer, ByVal codSucursal As Double) As DataSet
        Return RegistroSueldos(MovimientosCerrados(CDate(fechaDesde), CDate(fechaHasta), patronal, CLng(codSucursal), condiciones), sueldo, ips, ausencias, _
                               horasExtrasNormales, horasExtrasNocturnas, horasExtras30, bonificacionFamiliar, New Long() {aguinaldo, aguinaldoProporcional}, _
                               New Long() {vacaciones, vacacionesCausadas, vacacionesVencidas, vacacionesProporcionales}, canDecimales)
    End Function

    ''' <summary>The yearly wages register (of the half-year semestre when 1 or 2).</summary>
    Private Function RegistroSueldosAnual(ByVal patronal As String, ByVal condiciones As String, ByVal sueldo As Long, ByVal ips As Long, ByVal ausencias As Long, ByVal horasExtrasNormales As Long, ByVal horasExtrasNocturnas As Long, _
                                          ByVal bonificacionFamiliar As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, _
                                          ByVal horasExtras30 As Long, ByVal aguinaldoProporcional As Long, ByVal vacacionesProporcionales As Long, ByVal canDecimales As Integer, _
                                          ByVal anho As Integer, ByVal codSucursal As Long, ByVal semestre As String) As DataSet
        Dim desde, hasta As Date
        PeriodoAnual(anho, semestre, desde, hasta)
        Return RegistroSueldos(MovimientosCerrados(desde, hasta, patronal, codSucursal, condiciones), sueldo, ips, ausencias, _
                               horasExtrasNormales, horasExtrasNocturnas, horasExtras30, bonificacionFamiliar, New Long() {aguinaldo, aguinaldoProporcional}, _
                               New Long() {vacaciones, vacacionesCausadas, vacacionesVencidas, vacacionesProporcionales}, canDecimales)
    End Function

    ''' <summary>The yearly wages register of the employer number patronal and branch codSucursal.</summary>
    Public Function InfRegistroSueldoJornalesSemestralesAnual(ByVal patronal As String, ByVal condiciones As String, ByVal sueldo As Long, ByVal ips As Long, ByVal ausencias As Long, ByVal horasExtrasNormales As Long, ByVal horasExtrasNocturnas As Long, _
                                                              ByVal bonificacionFamiliar As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, _
                                                              ByVal horasLaborales As Decimal, ByVal diasLaborales As Decimal, ByVal reposo As Long, ByVal horasExtras30 As Long, ByVal aguinaldoProporcional As Long, _
                                                              ByVal vacacionesProporcionales As Long, ByVal canDecimales As Integer, ByVal anho As Integer, ByVal codSucursal As Double, ByVal tipo As Integer) As DataSet
        Return RegistroSueldosAnual(patronal, condiciones, sueldo, ips, ausencias, horasExtrasNormales, horasExtrasNocturnas, bonificacionFamiliar, vacaciones, vacacionesCausadas, vacacionesVencidas, _
                                    aguinaldo, horasExtras30, aguinaldoProporcional, vacacionesProporcionales, canDecimales, anho, CLng(codSucursal), "")
    End Function

    ''' <summary>The wages register of the half-year semestre (1 or 2; the whole year when empty).</summary>
    Public Function infRegistroSueldoJornalesSemestralesVarios(ByVal condiciones As String, ByVal sueldo As Long, ByVal ips As Long, ByVal ausencias As Long, ByVal horasExtrasNormales As Long, ByVal horasExtrasNocturnas As Long, _
                                                               ByVal bonificacionFamiliar As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, _
                                                               ByVal horasLaborales As Decimal, ByVal diasLaborales As Decimal, ByVal reposo As Long, ByVal horasExtras30 As Long, ByVal aguinaldoProporcional As Long, _
                                                               ByVal vacacionesProporcionales As Long, ByVal canDecimales As Integer, ByVal anho As Integer, ByVal semestre As String) As DataSet
        Return RegistroSueldosAnual("", condiciones, sueldo, ips, ausencias, horasExtrasNormales, horasExtrasNocturnas, bonificacionFamiliar, vacaciones, vacacionesCausadas, vacacionesVencidas, _
                                    aguinaldo, horasExtras30, aguinaldoProporcional, vacacionesProporcionales, canDecimales, anho, 0, semestre)
    End Function

    ''' <summary>
    ''' The wages register for the workbook: of year anho (of the half-year semestre when 1 or 2),
    ''' branch codSucursal. Suspensions count as absences: their amounts go with Numero30.
    ''' </summary>
    Public Function InfRegistroSueldoJornalesSemestralesAnualExcel(ByVal condiciones As String, ByVal sueldo As Long, ByVal ips As Long, ByVal ausencias As Long, ByVal horasExtrasNormales As Long, ByVal horasExtrasNocturnas As Long, _
                                                                   ByVal bonificacionFamiliar As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, _
                                                                   ByVal horasLaborales As Decimal, ByVal diasLaborales As Decimal, ByVal reposo As Long, ByVal horasExtras30 As Long, ByVal aguinaldoProporcional As Long, _
                                                                   ByVal vacacionesProporcionales As Long, ByVal canDecimales As Integer, ByVal anho As Integer, ByVal codSucursal As Double, ByVal semestre As String, _
                                                                   ByVal suspencion As Long, ByVal ausenciaSuspencion As Long) As DataSet
        Return RegistroSueldosAnual("", condiciones, sueldo, ips, ausencias, horasExtrasNormales, horasExtrasNocturnas, bonificacionFamiliar, vacaciones, vacacionesCausadas, vacacionesVencidas, _
                                    aguinaldo, horasExtras30, aguinaldoProporcional, vacacionesProporcionales, canDecimales, anho, CLng(codSucursal), semestre)
    End Function

    ''' <summary>The wages register for the 2014 workbook: of the employer number patronal and branch codSucursal.</summary>
    Public Function InfRegistroSueldoJornalesSemestralesAnualCOPIAexcel(ByVal patronal As String, ByVal condiciones As String, ByVal sueldo As Long, ByVal ips As Long, ByVal ausencias As Long, ByVal horasExtrasNormales As Long, ByVal horasExtrasNocturnas As Long, _
                                                                        ByVal bonificacionFamiliar As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, _
                                                                        ByVal horasLaborales As Decimal, ByVal diasLaborales As Decimal, ByVal reposo As Long, ByVal horasExtras30 As Long, ByVal aguinaldoProporcional As Long, _
                                                                        ByVal vacacionesProporcionales As Long, ByVal canDecimales As Integer, ByVal anho As String, ByVal codSucursal As Object, ByVal semestre As String) As DataSet
        Return RegistroSueldosAnual(patronal, condiciones, sueldo, ips, ausencias, horasExtrasNormales, horasExtrasNocturnas, bonificacionFamiliar, vacaciones, vacacionesCausadas, vacacionesVencidas, _
                                    aguinaldo, horasExtras30, aguinaldoProporcional, vacacionesProporcionales, canDecimales, CInt(anho), CodigoDe(codSucursal), semestre)
    End Function

#End Region

#Region " Summaries of persons employed "

    ''' <summary>
    ''' The persons employed in year anho, one row per employer number: Campo3 the number (the
    ''' branch's, else numeroPatronal), Campo4 the district, and by category and sex the supervisors
    ''' (Numero1 men, Numero2 women), employees (Numero3, Numero5), workers (Numero6, Numero7) and
    ''' minors (Numero8, Numero9); Numero4 the supervisors and employees together, Numero10 all.
    ''' Only the employer number patronal when given, and branch codSucursal when not 0.
    ''' </summary>
    Private Function PersonasOcupadas(ByVal anho As Integer, ByVal patronal As String, ByVal codSucursal As Long, ByVal numeroPatronal As String, ByVal distrito As String, _
                                      ByVal supervisor As Long, ByVal empleados As Long, ByVal obrero As Long, ByVal menor As Long, ByVal masculino As Long, ByVal femenino As Long) As DataSet
        Dim personas As DataTable = Detalle("SELECT ISNULL(NULLIF(RTRIM(SS.NUMPATRONAL), ''), @p4) AS PATRONAL, ISNULL(E.CODCATEGORIA, 0) AS CODCATEGORIA, ISNULL(E.CODSEXO, 0) AS CODSEXO" & vbCrLf & _
        " FROM EMPLEADO E" & vbCrLf & JoinsRegistro & _
        " WHERE E.FECHAINGRESO <= @p0 AND (E.FECHASALIDA IS NULL OR E.FECHASALIDA >= @p1)" & vbCrLf & _
        " AND (@p2 = '' OR SS.NUMPATRONAL = @p2) AND (@p3 = 0 OR E.CODSUCURSAL = @p3)" & vbCrLf & _
        " ORDER BY 1", New Date(anho, 12, 31), New Date(anho, 1, 1), If(patronal, "").Trim, codSucursal, If(numeroPatronal, "").Trim).Tables(0)
        Dim dt As New DataTable
        dt.Columns.Add("Campo3", GetType(String))
        dt.Columns.Add("Campo4", GetType(String))
        dt.Columns.Add("ANHO", GetType(Integer))
        For i As Integer = 1 To 10
            dt.Columns.Add("Numero" & i, GetType(Decimal)).DefaultValue = 0D
        Next
        Dim categorias As Long() = {supervisor, empleados, obrero, menor}
        Dim columnas(,) As Integer = {{1, 2}, {3, 5}, {6, 7}, {8, 9}}
        Dim fila As DataRow = Nothing
        For Each p As DataRow In personas.Rows
            If fila Is Nothing OrElse CStr(fila("Campo3")) <> CStr(p("PATRONAL")) Then
                fila = dt.NewRow
                fila("Campo3") = p("PATRONAL")
                fila("Campo4") = If(distrito, "")
                fila("ANHO") = anho
                dt.Rows.Add(fila)
            End If
            Dim c As Integer = Array.IndexOf(categorias, CLng(p("CODCATEGORIA")))
            Dim sexo As Long = CLng(p("CODSEXO"))
            If c >= 0 AndAlso (sexo = masculino OrElse sexo = femenino) Then
                Sumar(fila, columnas(c, If(sexo = masculino, 0, 1)), 1)
                If c <= 1 Then Sumar(fila, 4, 1)
            End If
            Sumar(fila, 10, 1)
        Next
        Return ComoInforme(dt)
    End Function

    ''' <summary>The general summary of year anho for the company's employer number patronal (branch codSucursal when given).</summary>
    Public Function infResumenGeneralInforme(ByVal ausencias As Long, ByVal horasExtrasNormales As Long, ByVal horasExtrasNocturnas As Long, ByVal bonificacionFamiliar As Long, ByVal vacaciones As Long, ByVal aguinaldo As Long, _
                                             ByVal horasLaborales As Decimal, ByVal diasLaborales As Decimal, ByVal supervisor As Long, ByVal empleados As Long, ByVal obrero As Long, ByVal menor As Long, _
                                             ByVal masculino As Long, ByVal femenino As Long, ByVal canDecimales As Integer, ByVal anho As Integer, ByVal codSucursal As Object, ByVal patronal As String, ByVal ips As Long) As DataSet
        Return PersonasOcupadas(anho, "", CodigoDe(codSucursal), patronal, "", supervisor, empleados, obrero, menor, masculino, femenino)
    End Function

    ''' <summary>The general summary for the workbook: the same rows as infResumenGeneralInforme.</summary>
    Public Function infResumenGeneralExcel(ByVal ausencias As Long, ByVal horasExtrasNormales As Long, ByVal horasExtrasNocturnas As Long, ByVal bonificacionFamiliar As Long, ByVal vacaciones As Long, ByVal aguinaldo As Long, _
                                           ByVal horasLaborales As Decimal, ByVal diasLaborales As Decimal, ByVal supervisor As Long, ByVal empleados As Long, ByVal obrero As Long, ByVal menor As Long, _
                                           ByVal masculino As Long, ByVal femenino As Long, ByVal canDecimales As Integer, ByVal anho As Integer, ByVal codSucursal As Object, ByVal patronal As String, ByVal ips As Long) As DataSet
        Return infResumenGeneralInforme(ausencias, horasExtrasNormales, horasExtrasNocturnas, bonificacionFamiliar, vacaciones, aguinaldo, horasLaborales, diasLaborales, _
                                        supervisor, empleados, obrero, menor, masculino, femenino, canDecimales, anho, codSucursal, patronal, ips)
    End Function

    ''' <summary>The persons employed in year anho under the employer number patronal (all when empty), branch codSucursal when given.</summary>
    Public Function infResumenPersonasOcupadasAnual(ByVal ausencias As Long, ByVal horasExtrasNormales As Long, ByVal horasExtrasNocturnas As Long, ByVal bonificacionFamiliar As Long, ByVal vacaciones As Long, ByVal aguinaldo As Long, _
                                                    ByVal horasLaborales As Decimal, ByVal diasLaborales As Decimal, ByVal supervisor As Long, ByVal empleados As Long, ByVal obrero As Long, ByVal menor As Long, _
                                                    ByVal masculino As Long, ByVal femenino As Long, ByVal canDecimales As Integer, ByVal anho As Integer, ByVal codSucursal As Object, ByVal patronal As String, ByVal ips As Long) As DataSet
        Return PersonasOcupadas(anho, patronal, CodigoDe(codSucursal), "", "", supervisor, empleados, obrero, menor, masculino, femenino)
    End Function

    ''' <summary>The persons employed for the workbook, with the employer's district (Campo4).</summary>
    Public Function infResumenPersonasOcupadasAnual(ByVal ausencias As Long, ByVal horasExtrasNormales As Long, ByVal horasExtrasNocturnas As Long, ByVal bonificacionFamiliar As Long, ByVal vacaciones As Long, ByVal aguinaldo As Long, _
                                                    ByVal horasLaborales As Decimal, ByVal diasLaborales As Decimal, ByVal supervisor As Long, ByVal empleados As Long, ByVal obrero As Long, ByVal menor As Long, _
                                                    ByVal masculino As Long, ByVal femenino As Long, ByVal canDecimales As Integer, ByVal anho As Integer, ByVal patronal As String, ByVal codSucursal As Long, ByVal ips As Long, ByVal distrito As String) As DataSet
        Return PersonasOcupadas(anho, patronal, codSucursal, "", distrito, supervisor, empleados, obrero, menor, masculino, femenino)
    End Function

    ''' <summary>The persons employed for the other workbook: the same rows as infResumenPersonasOcupadasAnual.</summary>
    Public Function infResumenPersonasOcupadasAnualExcell(ByVal ausencias As Long, ByVal horasExtrasNormales As Long, ByVal horasExtrasNocturnas As Long, ByVal bonificacionFamiliar As Long, ByVal vacaciones As Long, ByVal aguinaldo As Long, _
                                                          ByVal horasLaborales As Decimal, ByVal diasLaborales As Decimal, ByVal supervisor As Long, ByVal empleados As Long, ByVal obrero As Long, ByVal menor As Long, _
                                                          ByVal masculino As Long, ByVal femenino As Long, ByVal canDecimales As Integer, ByVal anho As Integer, ByVal codSucursal As Object, ByVal patronal As String, ByVal ips As Long) As DataSet
        Return PersonasOcupadas(anho, patronal, CodigoDe(codSucursal), "", "", supervisor, empleados, obrero, menor, masculino, femenino)
    End Function

#End Region

#Region " Social security (IPS) sheet "

    ''' <summary>
    ''' The monthly IPS sheet: one row per employee with closed payroll from fechaDesde to
    ''' fechaHasta. PATRONAL the branch's IPS employer number (its labour ministry one when it has
    ''' none), SEGURO the employee's IPS number, CEDULA the identity document, CATEGORIA his
    ''' category, DIAS the days worked (the salary's hours over the working hours of a day, at most
    ''' diasLaborales), SALARIO the taxable pay (the concepts that CONCEPTOTIPOMOVIMIENTOS puts
    ''' under the IPS concept, adding or subtracting; the salary alone when it puts none), IPS the
    ''' contribution withheld, FECHA the month (MMyyyy), ACTIVIDAD the branch's activity code.
    ''' </summary>
    Private Function PlanillaIPS(ByVal fechaDesde As String, ByVal fechaHasta As String, ByVal condicion As String, ByVal sueldo As Long, ByVal ips As Long, _
                                 ByVal horasLaborales As Decimal, ByVal diasLaborales As Decimal, ByVal canDecimales As Integer) As DataTable
        Dim desde As Date = CDate(fechaDesde)
        Dim movimientos As DataTable = MovimientosCerrados(desde, CDate(fechaHasta), "", 0, " " & condicion)
        Dim signos As New Dictionary(Of Long, Integer)
        For Each c As DataRow In Detalle("SELECT CODTIPOMOVDET, OPERACION FROM CONCEPTOTIPOMOVIMIENTOS WHERE CODTIPOMOVCABECERA = @p0", ips).Tables(0).Rows
            signos(CLng(c("CODTIPOMOVDET"))) = If(CStr(c("OPERACION")).Trim = "-", -1, 1)
        Next
        If signos.Count = 0 Then signos(sueldo) = 1
        Dim dt As New DataTable("Detalle")
        For Each nombre As String In New String() {"NUMEMPLEADO", "PATRONAL", "NUMPATRONAL", "SEGURO", "CEDULA", "APELLIDO", "NOMBRE", "CATEGORIA", "SUCURSAL", "FECHA"}
            dt.Columns.Add(nombre, GetType(String))
        Next
        For Each nombre As String In New String() {"DIAS", "HORAS", "SALARIO", "IPS", "ACTIVIDAD"}
            dt.Columns.Add(nombre, GetType(Decimal)).DefaultValue = 0D
        Next
        Dim fila As DataRow = Nothing
        For Each m As DataRow In movimientos.Rows
            If fila Is Nothing OrElse CStr(fila("NUMEMPLEADO")) <> CStr(m("NUMEMPLEADO")) Then
                fila = dt.NewRow
                fila("NUMEMPLEADO") = m("NUMEMPLEADO")
                fila("PATRONAL") = If(CStr(m("NUMPATRONALIPS")) <> "", m("NUMPATRONALIPS"), m("NUMPATRONAL"))
                fila("NUMPATRONAL") = m("NUMPATRONAL")
                fila("SEGURO") = m("NUMEROIPS")
                fila("CEDULA") = m("DOCUMENTO")
                fila("APELLIDO") = m("APELLIDO")
                fila("NOMBRE") = m("NOMBRE")
                fila("CATEGORIA") = m("CATEGORIA")
                fila("SUCURSAL") = m("SUCURSAL")
                fila("FECHA") = desde.ToString("MMyyyy")
                fila("ACTIVIDAD") = m("ACTIVIDAD")
                dt.Rows.Add(fila)
            End If
            Dim concepto As Long = CLng(m("CODTIPOMOV"))
            Dim importe As Decimal = Math.Round(CDec(m("IMPORTE")), canDecimales)
            If concepto = sueldo Then fila("HORAS") = CDec(fila("HORAS")) + CDec(m("HORAS"))
            If concepto = ips Then fila("IPS") = CDec(fila("IPS")) + importe
            If signos.ContainsKey(concepto) Then fila("SALARIO") = CDec(fila("SALARIO")) + signos(concepto) * importe
        Next
        For Each f As DataRow In dt.Rows
            f("DIAS") = If(horasLaborales > 0, Math.Min(Math.Round(CDec(f("HORAS")) / horasLaborales), If(diasLaborales > 0, diasLaborales, 30D)), 0D)
        Next
        Return dt
    End Function

    ''' <summary>The IPS sheet with the ranges asked for (code and name of each end) beside every row.</summary>
    Private Function PlanillaIPSInforme(ByVal fechaDesde As String, ByVal fechaHasta As String, ByVal rangos As String(), ByVal condicion As String, ByVal sueldo As Long, ByVal ips As Long, _
                                        ByVal horasLaborales As Decimal, ByVal diasLaborales As Decimal, ByVal canDecimales As String) As DataSet
        Dim dt As DataTable = PlanillaIPS(fechaDesde, fechaHasta, condicion, sueldo, ips, horasLaborales, diasLaborales, CInt(Val(canDecimales)))
        Dim nombres As String() = {"SUCURSALDESDE", "SUCURSALHASTA", "DEPARTAMENTODESDE", "DEPARTAMENTOHASTA", "DIVISIONDESDE", "DIVISIONHASTA", "EMPLEADODESDE", "EMPLEADOHASTA", "FECHADESDE", "FECHAHASTA"}
        Dim valores(nombres.Length - 1) As String
        rangos.CopyTo(valores, 0)
        valores(8) = fechaDesde
        valores(9) = fechaHasta
        For i As Integer = 0 To nombres.Length - 1
            dt.Columns.Add(nombres(i), GetType(String)).DefaultValue = If(valores(i), "").Trim
            For Each f As DataRow In dt.Rows
                f(nombres(i)) = If(valores(i), "").Trim
            Next
        Next
        Return ComoInforme(dt)
    End Function

    ''' <summary>The IPS sheet in its simple layout.</summary>
    Public Function InfPlanillaIPSCALDALIOSIMPLEcopiaREIWIN(ByVal fechaDesde As String, ByVal fechaHasta As String, ByVal sucursalDesde As String, ByVal sucursalHasta As String, ByVal departamentoDesde As String, ByVal departamentoHasta As String, _
                                                            ByVal divisionDesde As String, ByVal divisionHasta As String, ByVal empleadoDesde As String, ByVal empleadoHasta As String, _
                                                            ByVal diasLaborales As Decimal, ByVal horasLaborales As Decimal, ByVal horasLaborales2 As Decimal, ByVal ausencias As Long, ByVal horasExtrasNormales As Long, _
                                                            ByVal horasExtrasNocturnas As Long, ByVal bonificacionFamiliar As Long, ByVal vacaciones As Long, ByVal aguinaldo As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                                            ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, _
                                                            ByVal horasExtras30 As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal aguinaldoProporcional As Long, ByVal sueldo As Long, _
                                                            ByVal diasHabiles As Long, ByVal canDecimales As String, ByVal condicion As String, ByVal sucursalExiste As Long, ByVal departamentoExiste As Long, ByVal configMen As Long) As DataSet
        Return PlanillaIPSInforme(fechaDesde, fechaHasta, {sucursalDesde, sucursalHasta, departamentoDesde, departamentoHasta, divisionDesde, divisionHasta, empleadoDesde, empleadoHasta}, _
                                  condicion, sueldo, ips, horasLaborales, diasLaborales, canDecimales)
    End Function

    ''' <summary>The IPS sheet in its full layout. The salary concept is the company's (SUELDOCONFIG.MOVI7).</summary>
    Public Function InfPlanillaIPSCALDALIOcopia(ByVal fechaDesde As String, ByVal fechaHasta As String, ByVal sucursalDesde As String, ByVal sucursalHasta As String, ByVal departamentoDesde As String, ByVal departamentoHasta As String, _
                                                ByVal divisionDesde As String, ByVal divisionHasta As String, ByVal empleadoDesde As String, ByVal empleadoHasta As String, _
                                                ByVal diasLaborales As Decimal, ByVal horasLaborales As Decimal, ByVal horasLaborales2 As Decimal, ByVal ausencias As Long, ByVal horasExtrasNormales As Long, _
                                                ByVal horasExtrasNocturnas As Long, ByVal bonificacionFamiliar As Long, ByVal vacaciones As Long, ByVal aguinaldo As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                                ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, _
                                                ByVal horasExtras30 As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal aguinaldoProporcional As Long, _
                                                ByVal diasHabiles As Long, ByVal canDecimales As String, ByVal condicion As String) As DataSet
        Dim sueldo As Long = CLng(Val(CStr(Detalle("SELECT ISNULL(MAX(MOVI7), 0) FROM SUELDOCONFIG").Tables(0).Rows(0)(0))))
        Return PlanillaIPSInforme(fechaDesde, fechaHasta, {sucursalDesde, sucursalHasta, departamentoDesde, departamentoHasta, divisionDesde, divisionHasta, empleadoDesde, empleadoHasta}, _
                                  condicion, sueldo, ips, horasLaborales, diasLaborales, canDecimales)
    End Function

    ''' <summary>The rows of the IPS upload file (REIWIN), in PlanillaIPS' columns.</summary>
    Public Function infRegistroSueldoJornalesArchivoREIWIN(ByVal fechaDesde As String, ByVal fechaHasta As String, ByVal condicion As String, ByVal ausencias As Long, ByVal horasExtrasNormales As Long, _
                                                           ByVal horasExtrasNocturnas As Long, ByVal horasExtras30 As Long, ByVal bonificacionFamiliar As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, _
                                                           ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As Decimal, ByVal horasLaborales2 As Decimal, ByVal diasLaborales As Decimal, _
                                                           ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, _
                                                           ByVal destajo As Long, ByVal jornal As Long, ByVal aguinaldoProporcional As Long, ByVal ips As Long, ByVal diasHabiles As Decimal, _
                                                           ByVal canDecimales As Integer, ByVal sueldo As Long, ByVal configMen As Long, ByVal ausenciaConAviso As Long) As DataTable
        Return PlanillaIPS(fechaDesde, fechaHasta, condicion, sueldo, ips, horasLaborales, diasLaborales, canDecimales)
    End Function

#End Region

End Class
