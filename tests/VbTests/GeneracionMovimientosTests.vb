''' <summary>
''' Generación - Movimientos (month end: advances, loan instalments, family bonus, IPS and the
''' other fixed concepts) and Generación Conceptos Fijos (a fortnight's fixed concepts).
''' </summary>
Public Class GeneracionMovimientosTests
    Inherits Prueba

    <Fact>
    Public Sub FinDeMesGeneraAdelantosPrestamosBonificacionIpsYConceptosFijos()
        PrepararEmpleados()
        Ejecutar("INSERT INTO SALARIOSMINIMOS(CODSALARIO, CODEMPRESA, CODMONEDA, IMPORTE, FECHADESDE, FECHAHASTA) VALUES (11, 1, 1, 2680373, '01/06/2024', '30/06/2024')")
        Ejecutar("INSERT INTO HIJOS(CODEMPLEADO, CODSEXO, CODEMPRESA, NOMBRE, FECHANACIMIENTO) VALUES (11001, 1, 1, 'HIJO', '10/03/2015')")
        Ejecutar("INSERT INTO HIJOS(CODEMPLEADO, CODSEXO, CODEMPRESA, NOMBRE, FECHANACIMIENTO) VALUES (11001, 2, 1, 'HIJA', '05/09/2020')")
        Ejecutar("INSERT INTO HIJOS(CODEMPLEADO, CODSEXO, CODEMPRESA, NOMBRE, FECHANACIMIENTO) VALUES (11001, 2, 1, 'MAYOR', '05/01/2000')")
        Ejecutar("INSERT INTO PRESTAMOEMPLEADO(CODPRESTAMO, NUMPRESTAMO, CODEMPLEADO, CODEMPRESA, CODMONEDA, CODTIPOMOV, FECHAPRESTAMO, CANTIDADCUOTAS, CAPITAL, TOTALPRESTAMO) " &
                 "VALUES (11001, 11001, 11001, 1, 1, @p0, '01/05/2024', 2, 400000, 400000)", PRESTAMOS)
        Ejecutar("INSERT INTO PRESTAMOEMPLEADODETALLE(CODPRESTAMO, NUMEROCUOTA, FECHAVCTO, IMPORTECUOTA, SALDOCUOTA) VALUES (11001, 1, '15/06/2024', 200000, 200000)")
        Ejecutar("INSERT INTO PRESTAMOEMPLEADODETALLE(CODPRESTAMO, NUMEROCUOTA, FECHAVCTO, IMPORTECUOTA, SALDOCUOTA) VALUES (11001, 2, '15/07/2024', 200000, 200000)")
        Ejecutar("INSERT INTO CONCEPTOSFIJOS(CODCONCEPTOFIJO, CODTIPOMOV, CODEMPLEADO, IMPORTE, TIPO, TIPOCONCEPTO, FECHADESDE, CODEMPRESA) VALUES (11001, @p0, 11001, 500000, 1, 1, '01/01/2024', 1)", ANTICIPO)
        Ejecutar("INSERT INTO CONCEPTOSFIJOS(CODCONCEPTOFIJO, CODTIPOMOV, CODEMPLEADO, IMPORTE, TIPO, TIPOCONCEPTO, FECHADESDE, CODEMPRESA) VALUES (11002, @p0, 11002, 100000, 1, 1, '01/01/2024', 1)", PREMIO)

        Dim f As GeneracionMovimientosFijosVital = Abrir(Of GeneracionMovimientosFijosVital)("Generación", "Generación - Movimientos")
        f.Fecha1.Text = "01/06/2024"
        f.Fecha2.Text = "30/06/2024"
        f.TextBox3.Text = "11001"
        f.TextBox4.Text = "11002"
        f.cmdGenerar.Focus()
        f.cmdGenerar.PerformClick()
        Assert.Equal("El Proceso de Generación ha terminado", MDI.lblMensaje.Text)
        Dim desde As Date = #6/1/2024#, hasta As Date = #6/30/2024#
        ' The month-end fixed line of the advance concept.
        Assert.Equal(500000D, Movido(11001, ANTICIPO, desde, hasta))
        ' The instalment due in June, not July's; the closing will apply it.
        Assert.Equal(200000D, Movido(11001, PRESTAMOS, desde, hasta))
        Assert.Equal(200000D, CDec(Ejecutar("SELECT IMPORTEAFECTADO FROM PRESTAMOAFECTADO WHERE CODPRESTAMO = 11001 AND CODNUMEROCUOTA = 1")))
        ' 5 % of the minimum salary (134.019) for each of the two children under 18; the salary of
        ' 11002 is as low, but he has no children.
        Assert.Equal(268038D, Movido(11001, BONIFICACIONFAMILIAR, desde, hasta))
        Assert.Equal(0D, Movido(11002, BONIFICACIONFAMILIAR, desde, hasta))
        ' 9 % of the month's salary.
        Assert.Equal(270000D, Movido(11001, IPS, desde, hasta))
        Assert.Equal(405000D, Movido(11002, IPS, desde, hasta))
        Assert.Equal(100000D, Movido(11002, PREMIO, desde, hasta))
        f.Dispose()
    End Sub

    <Fact>
    Public Sub QuincenaGeneraSoloLosConceptosFijosDeLaQuincenaYDelRango()
        PrepararEmpleados()
        Ejecutar("INSERT INTO CONCEPTOSFIJOS(CODCONCEPTOFIJO, CODTIPOMOV, CODEMPLEADO, IMPORTE, TIPO, TIPOCONCEPTO, FECHADESDE, CODEMPRESA) VALUES (11003, @p0, 11001, 75000, 0, 1, '01/01/2024', 1)", MUTUAL)
        Ejecutar("INSERT INTO CONCEPTOSFIJOS(CODCONCEPTOFIJO, CODTIPOMOV, CODEMPLEADO, IMPORTE, TIPO, TIPOCONCEPTO, FECHADESDE, CODEMPRESA) VALUES (11004, @p0, 11002, 60000, 0, 1, '01/01/2024', 1)", TIGO)
        Ejecutar("INSERT INTO CONCEPTOSFIJOS(CODCONCEPTOFIJO, CODTIPOMOV, CODEMPLEADO, IMPORTE, TIPO, TIPOCONCEPTO, FECHADESDE, CODEMPRESA) VALUES (11005, @p0, 11002, 90000, 1, 1, '01/01/2024', 1)", MUTUAL)
        Dim f As GeneracionMovimientosFijos2 = Abrir(Of GeneracionMovimientosFijos2)("Generación", "Generación Conceptos Fijos")
        f.Fecha1.Text = "01/07/2024"
        f.Fecha2.Text = "15/07/2024"
        f.FlatComboBox3.SelectedItem = "Quincena"
        f.TextBox3.Text = "11001"
        f.TextBox4.Text = "11002"
        f.TextBox1.Text = CStr(MUTUAL)
        f.TextBox2.Text = CStr(MUTUAL)
        f.cmdGenerar.Focus()
        f.cmdGenerar.PerformClick()
        Assert.Equal("El Proceso de Generación ha terminado", MDI.lblMensaje.Text)
        Dim desde As Date = #7/1/2024#, hasta As Date = #7/15/2024#
        Assert.Equal(75000D, Movido(11001, MUTUAL, desde, hasta))
        ' Another concept, and a month-end line, stay out.
        Assert.Equal(0D, Movido(11002, TIGO, desde, hasta))
        Assert.Equal(0D, Movido(11002, MUTUAL, desde, hasta))
        f.Dispose()
    End Sub

End Class
