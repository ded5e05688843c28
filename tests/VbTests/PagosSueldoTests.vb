Imports P = VbTests.PagosBancariosTests

''' <summary>
''' The bank payment screens of salaries, complements and vacations, opened from the menu: two
''' employees with an account in the bank and a month closed by the program's own closing (or its
''' complement, or a vacation payment movement) give the bank's file with their accounts and net
''' amounts and a control list with the same total; a wrong bank gives its message. Each test pays
''' its own month of 2015, so that it sees only its own closing.
''' </summary>
Public Class PagosSueldoTests
    Inherits Prueba

    Private Const Grupo As String = "Pagos bancarios"

#Region "Datos y ayudas"

    ''' <summary>
    ''' Employees in since the first of the month and out on its last day, so that only its closing
    ''' pays them, with the salary given (triples code, account in the EMPLEADO column named, salary).
    ''' </summary>
    Private Shared Sub Empleados(ByVal mes As Date, ByVal columnaCuenta As String, ByVal ParamArray empleados() As Object)
        For i As Integer = 0 To empleados.Length - 1 Step 3
            Dim codigo As Long = CLng(empleados(i))
            Empleado(codigo, "EMPLEADO " & codigo, mes, CDec(empleados(i + 2)))
            Ejecutar("UPDATE EMPLEADO SET " & columnaCuenta & " = @p1, FECHASALIDA = @p2 WHERE CODEMPLEADO = @p0", codigo, empleados(i + 1), UltimoDia(mes))
        Next
    End Sub

    ''' <summary>A movement of the concept on the date, paying the employee the amount (pairs employee, amount).</summary>
    Private Shared Sub Movimiento(ByVal codigo As Long, ByVal tipo As Long, ByVal fecha As Date, ByVal ParamArray lineas() As Object)
        Ejecutar("INSERT INTO MOVISUELDO(CODMOVI, NUMMOVI, FECHAMOVI, CODTIPOMOV, CODEMPRESA, CODMONEDA, COTIZACION1, COTIZACION2, CODSUCURSAL, CODUSUARIO) " &
                 "VALUES (@p0, @p0, @p1, @p2, 1, 1, 1, 1, 1, 1)", codigo, fecha, tipo)
        For i As Integer = 0 To lineas.Length - 1 Step 2
            Ejecutar("INSERT INTO MOVISUELDODETALLE(CODMOVIDETALLE, CODMOVI, CODEMPLEADO, IMPORTE, HORAS, CODEMPRESA) VALUES (@p0, @p1, @p2, @p3, 0, 1)",
                     i + 1, codigo, lineas(i), lineas(i + 1))
        Next
    End Sub

    ''' <summary>
    ''' The month closed by P_CIERRE_MENSUAL: as the payment of salaries closes it (TIPOCIERRE 3), or
    ''' with tipo 1 as the closing of the period does.
    ''' </summary>
    Private Shared Sub Cerrar(ByVal mes As Date, Optional ByVal tipo As Integer = 3)
        Dim generacion As New MireVia.Generacion
        Assert.Equal("El Proceso de Generación ha terminado",
                     CStr(generacion.InsertarprocesocierreMensualOtro(mes.ToString("dd/MM/yyyy"), UltimoDia(mes).ToString("dd/MM/yyyy"), SUELDO, "30", "8", 8, AUSENCIAS,
                          HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, AGUINALDO, VACACIONES, MENSUAL, DESTAJO, JORNAL, 0, CByte(IPS), 0, 1, "1", "1",
                          UsuCodigo, EmpCodigo, "", 0, tipo, MDI.ProgressBar1)))
    End Sub

    ''' <summary>
    ''' The complement of the month's closing, as the payment of a complement closes it (TIPOCIERRE
    ''' 4, P_CIERRE_COMPLEMENTO): what the month's movements owe beyond what its closing paid.
    ''' </summary>
    Private Shared Sub Complementar(ByVal mes As Date)
        Dim cierre As Long = CLng(Ejecutar("SELECT MAX(CODCIERRE) FROM PROCESOCIERRE WHERE TIPOCIERRE = 3 AND FECHADESDE = @p0", mes))
        Dim generacion As New MireVia.Generacion
        Assert.Equal("El Proceso de Generación ha terminado",
                     CStr(generacion.InsertarprocesocierreComplemento(mes.ToString("dd/MM/yyyy"), UltimoDia(mes).ToString("dd/MM/yyyy"), SUELDO, "30", "8", 8, AUSENCIAS,
                          HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, AGUINALDO, VACACIONES, MENSUAL, DESTAJO, JORNAL, 0, CByte(IPS), 0, 1, "1", "1",
                          UsuCodigo, EmpCodigo, "", 0, 4, cierre, MDI.ProgressBar1)))
    End Sub

    Private Shared Function UltimoDia(ByVal mes As Date) As Date
        Return New Date(mes.Year, mes.Month, Date.DaysInMonth(mes.Year, mes.Month))
    End Function

    ''' <summary>
    ''' Fills a salary screen for the month as the user does: the month's first and last days, the
    ''' bank and company account, process and crediting dates and the concept.
    ''' </summary>
    Private Shared Sub Completar(ByVal f As Form, ByVal mes As Date, ByVal banco As String, ByVal cuenta As String)
        P.Completar(f, mes, banco, cuenta)
        P.Campo(f, "Fecha2").Text = UltimoDia(mes).ToString("dd/MM/yyyy")
    End Sub

#End Region

    <Fact>
    Public Sub SalarioContinentalDaElArchivoAplipagoConLosNetosDelCierreYElListadoConElMismoTotal()
        Ingresar()
        P.Banco(15001, "CONTI", "001-23-1500100-01")
        Empleados(#1/1/2015#, "NROCUENTA", 15001, "002-23-7770001-01", 3000000D, 15002, "003-23-7770002-01", 2400000D, 15003, "", 2000000D)
        Movimiento(15001, ANTICIPO, #1/15/2015#, 15001, 500000D)
        Cerrar(#1/1/2015#)
        Dim f As RangoPagoSalario = Abrir(Of RangoPagoSalario)(Grupo, "Proceso - Pago Salario - Continental")
        P.BancoErrado(f, #1/31/2015#, "ITAU", "El tipo de Banco elegido no corresponde a esta pantalla. Favor verificar, Continental")
        Completar(f, #1/1/2015#, "CONTI", "001-23-1500100-01")
        Dim ruta As String = P.Carpeta()
        P.Responder(ruta)
        f.cmdbanco.PerformClick()
        Assert.Equal("Exportación finalizada", MDI.lblMensaje.Text)
        Dim lineas() As String = P.LineasDe(IO.Path.Combine(ruta, "Aplipago.txt"))
        Assert.Equal(3, lineas.Length)
        Assert.StartsWith("00123" & "0001500100" & "001", lineas(0))
        Assert.Contains("000000004900000" & "03012015" & "00002", lineas(0))
        Assert.StartsWith("00223" & "0007770001" & "001", lineas(1))
        Assert.Contains("000000002500000", lineas(1))
        Assert.StartsWith("00323" & "0007770002" & "001", lineas(2))
        Assert.Contains("000000002400000", lineas(2))
        f.cmdcontrol.PerformClick()
        Assert.Equal(4900000D, P.TotalInforme("IMPORTE"))
        f.Close()
    End Sub

    <Fact>
    Public Sub SalarioBancoRegionalDaLaPlanillaDeCuentas()
        Ingresar()
        P.Banco(15003, "REGIONAL", "5001500")
        Empleados(#2/1/2015#, "NROCUENTA", 15011, "6101500", 2000000D, 15012, "6201500", 1500000D)
        Cerrar(#2/1/2015#)
        Dim f As RangoPagoSalarioRegional = Abrir(Of RangoPagoSalarioRegional)(Grupo, "Proceso - Pago Salario - Banco Regional")
        P.BancoErrado(f, #2/28/2015#, "NOHAY", "Codigo no existe...Verifique!!!")
        Completar(f, #2/1/2015#, "REGIONAL", "5001500")
        Dim ruta As String = IO.Path.Combine(P.Carpeta(), "regional.xls")
        P.Responder(ruta)
        f.cmdcontrol.PerformClick()
        Dim filas() As String = P.Hoja(ruta)
        Assert.Equal("Numero_de_cuenta|Importe_del_Movimiento|Tipo", filas(0))
        Assert.Equal(New String() {"6101500|2000000", "6201500|1500000"}, filas.Skip(1).OrderBy(Function(l) l).ToArray())
        f.Close()
    End Sub

    <Fact>
    Public Sub SalarioItauDaElArchivoTransferConSuTotal()
        Ingresar()
        P.Banco(15005, "ITAU", "3001500")
        Empleados(#3/1/2015#, "NROCUENTAITAU", 15021, "9201", 1800000D, 15022, "9202", 1200000D)
        Cerrar(#3/1/2015#)
        Dim f As RangoPagoSalarioITAU = Abrir(Of RangoPagoSalarioITAU)(Grupo, "Proceso - Pago Salario - ITAU")
        P.BancoErrado(f, #3/31/2015#, "NOHAY", "Codigo no existe...Verifique!!!")
        Completar(f, #3/1/2015#, "ITAU", "3001500")
        f.TextBox4.Text = ""
        Dim ruta As String = P.Carpeta()
        P.Responder(ruta)
        f.cmdbanco.PerformClick()
        Assert.Equal("Exportación finalizada", MDI.lblMensaje.Text)
        Dim lineas() As String = P.LineasDe(IO.Path.Combine(ruta, "TRANSFER.txt"))
        Assert.Equal(3, lineas.Length)
        Assert.Contains("0000009201CPRUEBA, EMPLEADO 15021", lineas(0))
        Assert.Contains("000000001800000", lineas(0))
        Assert.Contains("0000009202CPRUEBA, EMPLEADO 15022", lineas(1))
        Assert.StartsWith("C", lineas(2))
        Assert.Contains("000000003000000", lineas(2))
        f.Close()
    End Sub

    <Fact>
    Public Sub SalarioIxbevoPideLosDiasHabilesYDaLaPlanilla()
        Ingresar()
        P.Banco(15006, "IXBEVO", "2001500")
        Empleados(#4/1/2015#, "NROCUENTA", 15031, "1301", 2200000D, 15032, "1302", 2600000D)
        Cerrar(#4/1/2015#)
        Dim f As RangoPagoSalarioIXBEVO = Abrir(Of RangoPagoSalarioIXBEVO)(Grupo, "Proceso - Pago Salario - IXBEVO")
        P.BancoErrado(f, #4/30/2015#, "NOHAY", "Codigo no existe...Verifique!!!")
        Completar(f, #4/1/2015#, "IXBEVO", "2001500")
        f.cmdbanco.PerformClick()
        Assert.Equal("Debe ingresar la cantidad de días habiles para este periodo de fecha", MDI.lblMensaje.Text)
        P.DiasHabiles(#4/1/2015#)
        Dim ruta As String = IO.Path.Combine(P.Carpeta(), "ixbevo.xls")
        P.Responder(ruta)
        f.cmdbanco.PerformClick()
        Dim filas() As String = P.Hoja(ruta)
        Assert.Equal("NRO_CTA|IMPORTE|NOMBRE|NRO_DOC|CARGO", filas(0))
        Assert.Equal(New String() {"1301|2200000|PRUEBA, EMPLEADO 15031|15031|", "1302|2600000|PRUEBA, EMPLEADO 15032|15032|"}, filas.Skip(1).ToArray())
        f.Close()
    End Sub

    <Fact>
    Public Sub SalarioSudamerisDaElArchivoSueldosYElListadoConElMismoTotal()
        Ingresar()
        P.Banco(15007, "SUDA", "4001500")
        Empleados(#5/1/2015#, "NROCUENTA", 15041, "7301", 1900000D, 15042, "7302", 2100000D)
        Cerrar(#5/1/2015#)
        Dim f As RangoPagoSalarioSudameris = Abrir(Of RangoPagoSalarioSudameris)(Grupo, "Proceso - Pago Salario - Sudameris")
        P.BancoErrado(f, #5/31/2015#, "CONTI", "El tipo de Banco elegido no corresponde a esta pantalla. Favor verificar, Sudameris")
        Completar(f, #5/1/2015#, "SUDA", "4001500")
        Dim ruta As String = P.Carpeta()
        P.Responder(ruta)
        f.cmdbanco.PerformClick()
        Assert.Equal("Exportación finalizada", MDI.lblMensaje.Text)
        Dim lineas() As String = P.LineasDe(IO.Path.Combine(ruta, "SUELDOS20150501.txt"))
        Assert.Equal(3, lineas.Length)
        Assert.StartsWith("H;", lineas(0))
        Assert.Contains(";4000000.00;2;03/05/2015;20150501;", lineas(0))
        Assert.Contains(";1900000.00;03/05/2015;CTA;7301;", lineas(1))
        Assert.Contains(";2100000.00;03/05/2015;CTA;7302;", lineas(2))
        f.cmdcontrol.PerformClick()
        Assert.Equal(4000000D, P.TotalInforme("IMPORTE"))
        f.Close()
    End Sub

    <Fact>
    Public Sub ComplementoContinentalPagaLoQueElMesDebeMasAllaDeSuCierre()
        Ingresar()
        P.Banco(15001, "CONTI", "001-23-1500100-01")
        Empleados(#6/1/2015#, "NROCUENTA", 15051, "002-23-7770051-01", 2000000D, 15052, "003-23-7770052-01", 2000000D)
        Cerrar(#6/1/2015#)
        Movimiento(15051, HORASEXTRASNORMALES, #6/20/2015#, 15051, 200000D, 15052, 300000D)
        Complementar(#6/1/2015#)
        Dim f As RangoPagoComplemento = Abrir(Of RangoPagoComplemento)(Grupo, "Proceso - Pago Complemento Mensual - Continental")
        P.BancoErrado(f, #6/30/2015#, "ITAU", "El tipo de Banco elegido no corresponde a esta pantalla. Favor verificar, Continental")
        Completar(f, #6/1/2015#, "CONTI", "001-23-1500100-01")
        Dim ruta As String = P.Carpeta()
        P.Responder(ruta)
        f.cmdbanco.PerformClick()
        Assert.Equal("Exportación finalizada", MDI.lblMensaje.Text)
        Dim lineas() As String = P.LineasDe(IO.Path.Combine(ruta, "Aplipago.txt"))
        Assert.Equal(3, lineas.Length)
        Assert.Contains("000000000500000" & "03062015" & "00002", lineas(0))
        Assert.StartsWith("00223" & "0007770051" & "001", lineas(1))
        Assert.Contains("000000000200000", lineas(1))
        Assert.StartsWith("00323" & "0007770052" & "001", lineas(2))
        Assert.Contains("000000000300000", lineas(2))
        f.cmdcontrol.PerformClick()
        Assert.Equal(500000D, P.TotalInforme("IMPORTE"))
        f.Close()
    End Sub

    <Fact>
    Public Sub ElComplementoDejaFueraAlQueSoloTieneUnDescuento()
        Ingresar()
        Empleados(#2/1/2014#, "NROCUENTA", 15191, "002-23-7770191-01", 2000000D, 15192, "003-23-7770192-01", 2000000D)
        Cerrar(#2/1/2014#)
        ' After the closing, an advance for one and extra hours for the other.
        Movimiento(15191, ANTICIPO, #2/20/2014#, 15191, 150000D)
        Movimiento(15192, HORASEXTRASNORMALES, #2/20/2014#, 15192, 200000D)
        Complementar(#2/1/2014#)
        Dim filas As String = "SELECT COUNT(*) FROM PROCESOCIERRE WHERE CODEMPLEADO = @p0 AND TIPOCIERRE = 4 AND FECHADESDE = '01/02/2014'"
        ' The complement would pay him -150.000: he is left out of it.
        Assert.Equal(0, CInt(Ejecutar(filas, 15191)))
        Assert.Equal(1, CInt(Ejecutar(filas, 15192)))
    End Sub

    <Fact>
    Public Sub ComplementoItauDaElArchivoTransferYLaPlanillaConElMismoTotal()
        Ingresar()
        P.Banco(15005, "ITAU", "3001500")
        Empleados(#7/1/2015#, "NROCUENTAITAU", 15061, "9261", 2000000D, 15062, "9262", 2000000D)
        Cerrar(#7/1/2015#)
        Movimiento(15061, HORASEXTRASNORMALES, #7/20/2015#, 15061, 250000D, 15062, 150000D)
        Complementar(#7/1/2015#)
        Dim f As RangoPagoComplementoItau = Abrir(Of RangoPagoComplementoItau)(Grupo, "Proceso - Pago Complemento ITAU")
        P.BancoErrado(f, #7/31/2015#, "CONTI", "El tipo de Banco elegido no corresponde a esta pantalla. Favor verificar, ITAU")
        Completar(f, #7/1/2015#, "ITAU", "3001500")
        Dim ruta As String = P.Carpeta()
        P.Responder(ruta)
        f.cmdbanco.PerformClick()
        Assert.Equal("Exportación finalizada", MDI.lblMensaje.Text)
        Dim lineas() As String = P.LineasDe(IO.Path.Combine(ruta, "TRANSFER.txt"))
        Assert.Equal(2, lineas.Length)
        Assert.StartsWith("D01", lineas(0))
        Assert.Contains("0000009261CPRUEBA, EMPLEADO 15061", lineas(0))
        Assert.Contains("000000000250000", lineas(0))
        Assert.Contains("0000009262CPRUEBA, EMPLEADO 15062", lineas(1))
        Assert.Contains("000000000150000", lineas(1))
        f.cmdcontrol.PerformClick()
        Assert.Equal(400000D, P.TotalInforme("IMPORTE"))
        f.Close()
    End Sub

    <Fact>
    Public Sub ComplementoSudamerisDaElArchivoComplementoYElListadoConElMismoTotal()
        Ingresar()
        P.Banco(15007, "SUDA", "4001500")
        Empleados(#8/1/2015#, "NROCUENTA", 15071, "7371", 2000000D, 15072, "7372", 2000000D)
        Cerrar(#8/1/2015#)
        Movimiento(15071, HORASEXTRASNORMALES, #8/20/2015#, 15071, 120000D, 15072, 180000D)
        Complementar(#8/1/2015#)
        Dim f As RangoPagoComplementoSudameris = Abrir(Of RangoPagoComplementoSudameris)(Grupo, "Proceso - Pago Complemento Mensual - Sudameris")
        P.BancoErrado(f, #8/31/2015#, "CONTI", "El tipo de Banco elegido no corresponde a esta pantalla. Favor verificar, Sudameris")
        Completar(f, #8/1/2015#, "SUDA", "4001500")
        Dim ruta As String = P.Carpeta()
        P.Responder(ruta)
        f.cmdbanco.PerformClick()
        Assert.Equal("Exportación finalizada", MDI.lblMensaje.Text)
        Dim lineas() As String = P.LineasDe(IO.Path.Combine(ruta, "COMPLEMENTO20150801.txt"))
        Assert.Equal(3, lineas.Length)
        Assert.Contains(";300000.00;2;03/08/2015;20150801;", lineas(0))
        Assert.Contains(";120000.00;03/08/2015;CTA;7371;", lineas(1))
        Assert.Contains(";180000.00;03/08/2015;CTA;7372;", lineas(2))
        f.cmdcontrol.PerformClick()
        Assert.Equal(300000D, P.TotalInforme("IMPORTE"))
        f.Close()
    End Sub

    <Fact>
    Public Sub VacacionesContinentalDaElArchivoWebYElListadoConElMismoTotal()
        Ingresar()
        P.Banco(15001, "CONTI", "001-23-1500100-01")
        P.Movimiento(15081, PAGOVACACIONES, #10/15/2015#, "NROCUENTA", 15081, "004-23-7770081-02", 1000000D, 15082, "004-23-7770082-02", 800000D)
        Dim f As RangoPagoVacacionesContinental = Abrir(Of RangoPagoVacacionesContinental)(Grupo, "Acreditación Vacaciones por Bco Continental")
        P.BancoErrado(f, #10/1/2015#, "NOHAY", "Codigo no existe...Verifique!!!")
        Completar(f, #10/1/2015#, "CONTI", "001-23-1500100-01")
        f.TextBox2.Text = "15081"
        f.TextBox3.Text = "15082"
        Dim ruta As String = P.Carpeta()
        P.Responder(ruta)
        f.cmdWeb.PerformClick()
        Assert.Equal("Exportación finalizada", MDI.lblMensaje.Text)
        Assert.Equal(New String() {"""15081"",""004777008102"",""PAGO VACACIONES"",""1000000.00"",""NO""", """15082"",""004777008202"",""PAGO VACACIONES"",""800000.00"",""NO"""},
                     P.LineasDe(IO.Path.Combine(ruta, "Webpago.txt")))
        f.cmdcontrol.PerformClick()
        Assert.Equal(1800000D, P.TotalInforme("IMPORTE"))
        f.Close()
    End Sub

    <Fact>
    Public Sub VacacionesIxbevoDaLaPlanillaDeLosPagosDeVacaciones()
        Ingresar()
        P.Banco(15006, "IXBEVO", "2001500")
        P.Movimiento(15091, PAGOVACACIONES, #11/16/2015#, "NROCUENTA", 15091, "1391", 650000D, 15092, "1392", 350000D)
        Dim f As RangoVacacionesIXBEVO = Abrir(Of RangoVacacionesIXBEVO)(Grupo, "Proceso - Pago Vacaciones - IXBEVO")
        P.BancoErrado(f, #11/30/2015#, "NOHAY", "Codigo no existe...Verifique!!!")
        Completar(f, #11/1/2015#, "IXBEVO", "2001500")
        f.TextBox3.Text = "15091"
        f.TextBox2.Text = "15092"
        P.DiasHabiles(#11/1/2015#)
        Dim ruta As String = IO.Path.Combine(P.Carpeta(), "vacaciones.xls")
        P.Responder(ruta)
        f.cmdbanco.PerformClick()
        Dim filas() As String = P.Hoja(ruta)
        Assert.Equal("NRO_CTA|IMPORTE|NOMBRE|NRO_DOC|CARGO", filas(0))
        Assert.Equal(New String() {"1391|650000|PRUEBA, EMPLEADO 15091|15091|", "1392|350000|PRUEBA, EMPLEADO 15092|15092|"}, filas.Skip(1).ToArray())
        f.Close()
    End Sub

    <Fact>
    Public Sub ComplementoBancoFamiliarDaLaPlanillaExcelYLaSolicitudConElMismoTotal()
        Ingresar()
        P.Banco(15002, "FAMI", "7001500")
        Empleados(#9/1/2015#, "NROCUENTAFAMILIAR", 15101, "8201", 2000000D, 15102, "8202", 2000000D)
        Cerrar(#9/1/2015#)
        Movimiento(15101, HORASEXTRASNORMALES, #9/20/2015#, 15101, 400000D, 15102, 100000D)
        Complementar(#9/1/2015#)
        Dim f As RangoPagoComplementoBancoFamiliar = Abrir(Of RangoPagoComplementoBancoFamiliar)(Grupo, "Proceso - Pago Complemento Mensual - Banco Familiar")
        P.BancoErrado(f, #9/30/2015#, "CONTI", "El tipo de Banco elegido no corresponde a esta pantalla. Favor verificar, Grupo Ventisca")
        Completar(f, #9/1/2015#, "FAMI", "7001500")
        Dim ruta As String = IO.Path.Combine(P.Carpeta(), "familiar.xls")
        P.Responder(ruta)
        f.cmdcontrol.PerformClick()
        Dim filas() As String = P.Hoja(ruta)
        Assert.Contains(filas, Function(l) l.StartsWith("CI|15101|PRUEBA, EMPLEADO 15101|400000"))
        Assert.Contains(filas, Function(l) l.StartsWith("CI|15102|PRUEBA, EMPLEADO 15102|100000"))
        Assert.Contains(filas, Function(l) l.Contains("la suma de Gs.  500000"))
        f.cmdGenerar.PerformClick()
        Assert.Equal(500000D, P.TotalInforme("TOTAL"))
        f.Close()
    End Sub

    <Fact>
    Public Sub SalarioDeUnPeriodoYaCerradoDaElListadoPeroNoElArchivo()
        Ingresar()
        P.Banco(15001, "CONTI", "001-23-1500100-01")
        Empleados(#12/1/2015#, "NROCUENTA", 15111, "002-23-7770111-01", 1700000D)
        Cerrar(#12/1/2015#, 1)
        Dim f As RangoPagoSalario = Abrir(Of RangoPagoSalario)(Grupo, "Proceso - Pago Salario - Continental")
        Completar(f, #12/1/2015#, "CONTI", "001-23-1500100-01")
        Dim aviso As String = ""
        AlAbrirseDialogo(Sub(d)
                             aviso = CStr(d.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(d))
                             d.DialogResult = DialogResult.OK
                         End Sub)
        Dim ruta As String = P.Carpeta()
        f.cmdbanco.PerformClick()
        Assert.Contains("Pertenece a un Liquidacion cerrada", aviso)
        Assert.False(IO.File.Exists(IO.Path.Combine(ruta, "Aplipago.txt")))
        f.cmdcontrol.PerformClick()
        Assert.Equal(1700000D, P.TotalInforme("IMPORTE"))
        f.Close()
    End Sub

End Class
