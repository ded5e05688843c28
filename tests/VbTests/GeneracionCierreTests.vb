''' <summary>Proceso Cierre: the monthly closing of two employees, its revert, and the empty period.</summary>
Public Class GeneracionCierreTests
    Inherits Prueba

    Private Function Cerrado(ByVal empleado As Long) As Object
        Return Ejecutar("SELECT SUM(IMPORTEMOV) FROM PROCESOCIERRE WHERE CODEMPLEADO = @p0 AND CODTIPOMOV = 1 " &
                        "AND FECHADESDE = '01/03/2024' AND TIPOCIERRE = 1", empleado)
    End Function

    ''' <summary>Opens Proceso Cierre from the menu and closes the period for the two employees.</summary>
    Private Function Cerrar(ByVal desde As String, ByVal hasta As String) As GeneracionProcesoCierre
        Dim f As GeneracionProcesoCierre = Abrir(Of GeneracionProcesoCierre)("Generación", "Proceso Cierre")
        f.Fecha1.Text = desde
        f.Fecha2.Text = hasta
        f.TextBox3.Text = "11001"
        f.TextBox4.Text = "11002"
        Responder(DialogResult.Yes)
        f.cmdprocesar.Focus()
        f.cmdprocesar.PerformClick()
        Assert.Equal("El Proceso de Generación ha terminado", MDI.lblMensaje.Text)
        Return f
    End Function

    <Fact>
    Public Sub CierraElMesConElSalarioDeCadaEmpleadoYLoRevierte()
        PrepararEmpleados()
        Dim f As GeneracionProcesoCierre = Cerrar("01/03/2024", "31/03/2024")
        ' A whole month pays the monthly salary: FNIMPORTESALARIO = IMPORTE / 30 * 30 days.
        Assert.Equal(3000000D, CDec(Cerrado(11001)))
        Assert.Equal(4500000D, CDec(Cerrado(11002)))

        f.Fecha1.Text = "01/03/2024"
        f.Fecha2.Text = "31/03/2024"
        f.TextBox3.Text = "11001"
        f.TextBox4.Text = "11002"
        Responder(DialogResult.Yes)
        f.cmdrevertir.Focus()
        f.cmdrevertir.PerformClick()
        Assert.Equal("El Proceso se ha revertido correctamente", MDI.lblMensaje.Text)
        Assert.True(IsDBNull(Cerrado(11001)))
        Assert.True(IsDBNull(Cerrado(11002)))
        f.Close()
    End Sub

    <Fact>
    Public Sub CadaFilaDelCierreLlevaElSalarioDeSuEmpleado()
        PrepararEmpleados()
        Movimiento(COMISION, #5/15/2025#, 11001, 700000D)
        Movimiento(ANTICIPO, #5/20/2025#, 11002, 300000D)
        Dim f As GeneracionProcesoCierre = Cerrar("01/05/2025", "31/05/2025")
        f.Close()
        ' The movement rows come before their employee's salary row, and carry his salary.
        Assert.Equal(3000000D, CDec(Ejecutar("SELECT SALARIO FROM PROCESOCIERRE WHERE CODEMPLEADO = 11001 AND CODTIPOMOV = @p0 AND FECHADESDE = '01/05/2025'", COMISION)))
        Assert.Equal(4500000D, CDec(Ejecutar("SELECT SALARIO FROM PROCESOCIERRE WHERE CODEMPLEADO = 11002 AND CODTIPOMOV = @p0 AND FECHADESDE = '01/05/2025'", ANTICIPO)))
    End Sub

    <Fact>
    Public Sub ElNetoDelCierreEsElSalarioMenosLoGeneradoAFinDeMes()
        PrepararEmpleados()
        Ejecutar("INSERT INTO CONCEPTOSFIJOS(CODCONCEPTOFIJO, CODTIPOMOV, CODEMPLEADO, IMPORTE, TIPO, TIPOCONCEPTO, FECHADESDE, FECHAHASTA, CODEMPRESA) " &
                 "VALUES (11021, @p0, 11001, 500000, 1, 1, '01/03/2023', '31/03/2023', 1)", ANTICIPO)
        Ejecutar("INSERT INTO CONCEPTOSFIJOS(CODCONCEPTOFIJO, CODTIPOMOV, CODEMPLEADO, IMPORTE, TIPO, TIPOCONCEPTO, FECHADESDE, FECHAHASTA, CODEMPRESA) " &
                 "VALUES (11022, @p0, 11002, 75000, 0, 1, '01/03/2023', '31/03/2023', 1)", MUTUAL)
        Dim q As GeneracionMovimientosFijos2 = Abrir(Of GeneracionMovimientosFijos2)("Generación", "Generación Conceptos Fijos")
        q.Fecha1.Text = "01/03/2023"
        q.Fecha2.Text = "15/03/2023"
        q.FlatComboBox3.SelectedItem = "Quincena"
        q.TextBox3.Text = "11001"
        q.TextBox4.Text = "11002"
        q.TextBox1.Text = CStr(MUTUAL)
        q.TextBox2.Text = CStr(MUTUAL)
        q.cmdGenerar.Focus()
        q.cmdGenerar.PerformClick()
        q.Dispose()
        Dim g As GeneracionMovimientosFijosVital = Abrir(Of GeneracionMovimientosFijosVital)("Generación", "Generación - Movimientos")
        g.Fecha1.Text = "01/03/2023"
        g.Fecha2.Text = "31/03/2023"
        g.TextBox3.Text = "11001"
        g.TextBox4.Text = "11002"
        g.cmdGenerar.Focus()
        g.cmdGenerar.PerformClick()
        g.Dispose()
        Dim f As GeneracionProcesoCierre = Cerrar("01/03/2023", "31/03/2023")
        ' The salary less the advance or the fortnight's dues, and IPS (9 %), all at the day's rate of 1.
        Dim neto As String = "SELECT NETO FROM PROCESOCIERRE WHERE CODEMPLEADO = @p0 AND CODTIPOMOV = @p1 AND FECHADESDE = '01/03/2023'"
        Assert.Equal(3000000D - 500000D - 270000D, CDec(Ejecutar(neto, 11001, SUELDO)))
        Assert.Equal(4500000D - 75000D - 405000D, CDec(Ejecutar(neto, 11002, SUELDO)))
        f.Close()
    End Sub

    <Fact>
    Public Sub ElSalarioDelQueEntraAlIpsEnElMesSeCuentaDesdeEsaFecha()
        PrepararEmpleados()
        ' In since 01/01/2022, in IPS since 16/09/2022: September pays its last 15 days.
        Empleado(11010, "CARLA", New Date(2022, 1, 1), 3000000D)
        Ejecutar("UPDATE EMPLEADO SET CODDEPARTAMENTO = 11, CODDIVISION = 11, FECHAINGRESOIPS = '16/09/2022' WHERE CODEMPLEADO = 11010")
        Dim f As GeneracionProcesoCierre = Abrir(Of GeneracionProcesoCierre)("Generación", "Proceso Cierre")
        f.Fecha1.Text = "01/09/2022"
        f.Fecha2.Text = "30/09/2022"
        f.TextBox3.Text = "11010"
        f.TextBox4.Text = "11010"
        Responder(DialogResult.Yes)
        f.cmdprocesar.Focus()
        f.cmdprocesar.PerformClick()
        Assert.Equal("El Proceso de Generación ha terminado", MDI.lblMensaje.Text)
        f.Close()
        Assert.Equal(1500000D, CDec(Ejecutar("SELECT IMPORTEMOV FROM PROCESOCIERRE WHERE CODEMPLEADO = 11010 AND CODTIPOMOV = @p0 AND FECHADESDE = '01/09/2022'", SUELDO)))
    End Sub

    <Fact>
    Public Sub SinFechaOSinEmpleadosDaSuMensaje()
        PrepararEmpleados()
        Dim f As GeneracionProcesoCierre = Abrir(Of GeneracionProcesoCierre)("Generación", "Proceso Cierre")
        f.Fecha2.Text = "31/03/2024"
        f.cmdrevertir.Focus()
        f.cmdrevertir.PerformClick()
        Assert.Equal("Debe Ingresar la Fecha Inicial en el que se efectuará el cierre", MDI.lblMensaje.Text)
        ' A month with none of the employees asked for closes nothing.
        f.Fecha1.Text = "01/03/2024"
        f.TextBox3.Text = "11990"
        f.TextBox4.Text = "11999"
        Responder(DialogResult.Yes)
        f.cmdprocesar.Focus()
        f.cmdprocesar.PerformClick()
        Assert.Equal("No existen registros de Empleados para realizar la generación", MDI.lblMensaje.Text)
        f.Close()
    End Sub

    <Fact>
    Public Sub SinFechaFinProcesarLaPide()
        Dim f As GeneracionProcesoCierre = Abrir(Of GeneracionProcesoCierre)("Generación", "Proceso Cierre")
        f.Fecha1.Text = "01/03/2024"
        f.cmdprocesar.Focus()
        f.cmdprocesar.PerformClick()
        Assert.Equal("Debe Ingresar la Fecha Fin en el que se efectuará el cierre ", MDI.lblMensaje.Text)
        f.Close()
    End Sub

    <Fact>
    Public Sub SinTipoMarcadoRevierteTodosLosCierresDelPeriodo()
        PrepararEmpleados()
        Dim f As GeneracionProcesoCierre = Cerrar("01/06/2024", "30/06/2024")
        f.Fecha1.Text = "01/06/2024"
        f.Fecha2.Text = "30/06/2024"
        f.TextBox3.Text = "11001"
        f.TextBox4.Text = "11002"
        ' Neither Liquidación Mensual nor Liquidación Final marked: every closing type is reverted.
        f.CheckBox1.Checked = False
        f.CheckBox2.Checked = False
        Responder(DialogResult.Yes)
        f.cmdrevertir.Focus()
        f.cmdrevertir.PerformClick()
        Assert.Equal("El Proceso se ha revertido correctamente", MDI.lblMensaje.Text)
        Assert.Equal(0, CInt(Ejecutar("SELECT COUNT(*) FROM PROCESOCIERRE WHERE CODEMPLEADO IN (11001, 11002) AND FECHADESDE = '01/06/2024'")))
        f.Close()
    End Sub

    <Fact>
    Public Sub UnCierreMensualCuyaLecturaFallaDaElMensajeDeError()
        PrepararEmpleados()
        ' A date the server cannot read fails the load, before any transaction is started.
        Responder(DialogResult.OK)
        Assert.Equal("Ha ocurrido un error! El proceso de Generación ha sido cancelado.",
                     CStr(New MireVia.Generacion().InsertarprocesocierreMensual("31/02/2025", "28/02/2025", SUELDO, "30", "8", 8, AUSENCIAS, HORASEXTRASNORMALES,
                          HORASEXTRASNOCTURNAS, HORASEXTRAS30, AGUINALDO, VACACIONES, MENSUAL, DESTAJO, JORNAL, 0, CByte(IPS), 0, 1, "1", "1",
                          UsuCodigo, EmpCodigo, "", 0, 3, MDI.ProgressBar1)))
    End Sub

End Class
