''' <summary>The final settlement of an employee who leaves, and its payment forms, from the menu.</summary>
Public Class LiquidacionFinalTests
    Inherits Prueba

    Private Const Grupo As String = "Préstamos y liquidación final"

    ''' <summary>
    ''' An employee of 3.000.000 a month, in since 01/02/2013, who leaves on 15/06/2013 owing two
    ''' loan instalments of 500.000 (due 30/06 and 30/07/2013; an earlier one is paid).
    ''' </summary>
    Private Shared Sub EmpleadoSalido(ByVal codigo As Long, ByVal nombre As String)
        Empleado(codigo, nombre, #2/1/2013#, 3000000)
        Ejecutar("IF NOT EXISTS (SELECT 1 FROM CARGO WHERE CODCARGO = 13500) " &
                 "INSERT INTO CARGO(CODCARGO, NUMCARGO, DESCARGO, CODEMPRESA) VALUES (13500, '13500', 'CAJERO', 1)")
        Ejecutar("IF NOT EXISTS (SELECT 1 FROM DEPARTAMENTOEMPRESA WHERE CODDEPARTAMENTO = 13500) " &
                 "INSERT INTO DEPARTAMENTOEMPRESA(CODDEPARTAMENTO, NUMDEPARTAMENTO, DESDEPARTAMENTO, CODEMPRESA) VALUES (13500, '13500', 'CAJAS', 1)")
        Ejecutar("IF NOT EXISTS (SELECT 1 FROM DIVISIONEMPRESA WHERE CODDIVISION = 13500) " &
                 "INSERT INTO DIVISIONEMPRESA(CODDIVISION, NUMDIVISION, DESDIVISION, CODEMPRESA) VALUES (13500, '13500', 'SALON', 1)")
        Ejecutar("UPDATE EMPLEADO SET FECHASALIDA = '15/06/2013', CODCARGO = 13500, CODDEPARTAMENTO = 13500, CODDIVISION = 13500 WHERE CODEMPLEADO = @p0", codigo)
        Ejecutar("INSERT INTO PRESTAMOEMPLEADO(CODPRESTAMO, CODEMPLEADO, CODEMPRESA, NUMPRESTAMO, CODMONEDA, FECHAPRESTAMO, CODTIPOMOV, " &
                 "CANTIDADCUOTAS, CAPITAL, CODSUCURSAL, COTIZACION1, COTIZACION2, INTERES, PERIODO, PORINTERES, PRIMERVENCIMIENTO, TOTALPRESTAMO) " &
                 "VALUES (@p0, @p0, 1, @p0, 1, '30/04/2013', 16, 3, 1500000, 1, 1, 1, 0, 1, 0, '30/05/2013', 1500000)", codigo)
        For Each cuota As Object() In {New Object() {1, "30/05/2013", 0}, New Object() {2, "30/06/2013", 500000}, New Object() {3, "30/07/2013", 500000}}
            Ejecutar("INSERT INTO PRESTAMOEMPLEADODETALLE(CODPRESTAMO, NUMEROCUOTA, LIN, FECHAVCTO, IMPORTECUOTA, SALDOCUOTA) " &
                     "VALUES (@p0, @p1, @p1, @p2, 500000, @p3)", codigo, cuota(0), cuota(1), cuota(2))
        Next
    End Sub

    ''' <summary>The loan instalments still owed, as the screen's movement generation discounts them at the exit.</summary>
    Private Shared Function DescontarPrestamos(ByVal codigo As Long) As String
        Return New MireVia.Generacion().DescuentosPrestamosConceptosPorSalida("01/01/1900", "15/06/2013", UsuCodigo, EmpCodigo, SucCodigo,
                   MENSUAL, DESTAJO, JORNAL, 1, 1, 1, "AND E.CODEMPLEADO = " & codigo, 0, 0, 0, MDI.ProgressBar1)
    End Function

    <Fact>
    Public Sub LiquidacionDelSalidoSeGuardaSeImprimeYSuFormaDePagoCierraYSaldaElPrestamo()
        EmpleadoSalido(13501, "LIQFINAL")
        Dim f As LiquidacionFinal = Abrir(Of LiquidacionFinal)(Grupo, "Liquidación Final")
        Assert.Equal("El Proceso de Generación ha terminado", DescontarPrestamos(13501))
        f.cmdNuevo.PerformClick()
        f.cmdGrabar.PerformClick()
        Assert.Equal("Ingrese un Empleado", MDI.lblMensaje.Text)
        f.TextBox1.Text = "13501"
        PrestamosTests.Dejar(f.TextBox1)
        ' The salary of the exit month: 15 days of 3.000.000 / 30; the loan falls due whole.
        Assert.Equal({"1 1500000 0", "16 0 500000", "16 0 500000"},
                     CType(f.dgDetalle.DataSource, DataView).Cast(Of DataRowView).Select(Function(r) r("CODIGO") & " " & CDec(r("SUMA")) & " " & CDec(r("RESTA"))).ToArray())
        f.Fecha5.Text = "20/06/2013"
        PrestamosTests.Dejar(f.TextBox3)
        f.TxtMoneda2.Text = "7300"
        ' Proportional vacations: days × daily.
        f.TextBox7.Text = "21"
        PrestamosTests.Dejar(f.TextBox7)
        f.TxtMoneda3.Text = "5"
        f.TxtMoneda4.Text = "100000"
        PrestamosTests.Dejar(f.TxtMoneda4)
        Assert.Equal(500000D, CDec(f.TxtMoneda5.Text))
        PrestamosTests.Tecla(f.TxtMoneda5, ChrW(13))
        Assert.Equal(1000000D, CDec(f.TxtMoneda6.Text))
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro guardado correctamente", MDI.lblMensaje.Text)
        f.Close()

        Dim codigo As Long = CLng(Ejecutar("SELECT MAX(CODLIQUIDACION) FROM LIQUIDACIONSUELDO WHERE CODEMPLEADO = 13501"))
        Dim liquidacion As New SentLiquidacionFinal.LiquidacionFinal
        Assert.Equal({"1 1500000", "21 500000", "16 500000", "16 500000"},
                     liquidacion.DsRecorrerDetalle(codigo).Rows.Cast(Of DataRow).Select(Function(r) r("CODTIPOMOV") & " " & CDec(r("IMPORTE")).ToString("0")).ToArray())
        ' The vacations line became the employee's movement of the exit month.
        Assert.Equal(500000D, CDec(Ejecutar("SELECT SUM(MD.IMPORTE) FROM MOVISUELDO M INNER JOIN MOVISUELDODETALLE MD ON M.CODMOVI = MD.CODMOVI " &
                                            "WHERE MD.CODEMPLEADO = 13501 AND M.CODTIPOMOV = 21 AND M.FECHAMOVI = '15/06/2013'")))

        Dim g As LiquidacionFinal = Buscada("LIQFINAL")
        Assert.Equal("13501", g.TextBox1.Text)
        Assert.Equal(1000000D, CDec(g.TxtMoneda6.Text))
        Responder(DialogResult.Yes)
        g.cmdImprimir.PerformClick()
        Dim recibo As NPOI.SS.UserModel.ISheet = PrestamosTests.Informe().GetSheet("Detalle")
        Assert.Equal(4, recibo.LastRowNum)
        Assert.Equal("1000000", PrestamosTests.Celda(recibo, 1, "NETO"))

        ' The payment: one line in cash (EFE) for the net, in the main currency.
        AlAbrirseDialogo(Sub(d)
                             Dim p As LiquidacionFormaPago = d
                             p.Fecha2.Text = "20/06/2013"
                             p.TextBox5.Text = "EFE"
                             PrestamosTests.Dejar(p.TextBox5)
                             p.TextBox24.Text = "1"
                             PrestamosTests.Dejar(p.TextBox24)
                             p.TxtMoneda36.Text = "1"
                             p.TxtMoneda34.Text = "1"
                             p.cmdAceptaFormaPago.PerformClick()
                             p.cmdAceptar.PerformClick()
                         End Sub)
        g.cmdforma.PerformClick()
        Assert.Equal("El Proceso de Generación ha terminado", MDI.lblMensaje.Text)
        g.Close()
        Dim pago As Long = CLng(Ejecutar("SELECT CODPAGO FROM LIQUIDACIONFORMAPAGO WHERE CODEMPLEADO = 13501 AND TIPOLIQUIDACION = 7"))
        Dim lineas As DataTable = New SentLiquidacionFormaPago.LiquidacionFormaPago().DsRecorrerFormasPago(pago)
        Assert.Equal(1, lineas.Rows.Count)
        Assert.Equal(1000000D, CDec(lineas.Rows(0)("IMPORTE")))
        Assert.Equal("20/06/2013", lineas.Rows(0)("FECHAPAGO"))
        Assert.True(CInt(Ejecutar("SELECT COUNT(*) FROM PROCESOCIERRE WHERE CODEMPLEADO = 13501 AND TIPOCIERRE = 7 AND CODPAGO = @p0", pago)) > 0)
        ' The movement rows of the close come before the salary row, and carry the employee's salary of the exit month.
        Assert.Equal(1500000D, CDec(Ejecutar("SELECT MIN(SALARIO) FROM PROCESOCIERRE WHERE CODEMPLEADO = 13501 AND TIPOCIERRE = 7")))
        ' The close applied the instalments discounted at the exit: nothing is owed any more.
        Assert.Equal(0D, CDec(Ejecutar("SELECT SUM(SALDOCUOTA) FROM PRESTAMOEMPLEADODETALLE WHERE CODPRESTAMO = 13501")))
    End Sub

    <Fact>
    Public Sub SueldoDelMesDeSalidaTomaLosDiasLaboralesConDecimales()
        Empleado(13512, "MEDIODIA", #2/1/2013#, 3000000)
        ' The salary of the exit month as the screen asks for it: 15 days of 3.000.000 / 22,5.
        Assert.Equal(2000000D, New SentMovimiento.Movimiento().RecuperaImporteSueldo(13512, "15/06/2013", "7,5", "22,5", 0))
    End Sub

    <Fact>
    Public Sub FormaDePagoEnDolaresCierraLaLiquidacionEnLaMonedaPredeterminada()
        EmpleadoSalido(13585, "LIQDOLAR")
        Dim f As LiquidacionFinal = Guardada(13585, True)
        Assert.Equal(2000000D, CDec(f.TxtMoneda6.Text))
        f.Close()

        Dim g As LiquidacionFinal = Buscada("LIQDOLAR")
        Assert.Equal("13585", g.TextBox1.Text)
        ' The payment: one line of 200 dollars at 10.000, the net of 2.000.000.
        AlAbrirseDialogo(Sub(d)
                             Dim p As LiquidacionFormaPago = d
                             p.Fecha2.Text = "20/06/2013"
                             p.TextBox5.Text = "EFE"
                             PrestamosTests.Dejar(p.TextBox5)
                             p.TextBox24.Text = "2"
                             PrestamosTests.Dejar(p.TextBox24)
                             p.TxtMoneda36.Text = "10000"
                             p.TxtMoneda34.Text = "1"
                             p.TxtMoneda32.Text = "200"
                             p.cmdAceptaFormaPago.PerformClick()
                             p.cmdAceptar.PerformClick()
                         End Sub)
        g.cmdforma.PerformClick()
        Assert.Equal("El Proceso de Generación ha terminado", MDI.lblMensaje.Text)
        g.Close()
        ' The close is kept in the company's currency, not in the last payment line's.
        Assert.True(CInt(Ejecutar("SELECT COUNT(*) FROM PROCESOCIERRE WHERE CODEMPLEADO = 13585 AND TIPOCIERRE = 7")) > 0)
        Assert.Equal(0, CInt(Ejecutar("SELECT COUNT(*) FROM PROCESOCIERRE WHERE CODEMPLEADO = 13585 AND TIPOCIERRE = 7 AND CODMONEDA <> 1")))
    End Sub

    ''' <summary>
    ''' A new settlement of the employee who left, on 20/06/2013 at a rate of 7.300, with 5 days of
    ''' vacations of 100.000 if asked, saved; its screen stays open.
    ''' </summary>
    Private Shared Function Guardada(ByVal codigo As Long, Optional ByVal conVacaciones As Boolean = False) As LiquidacionFinal
        Dim f As LiquidacionFinal = Abrir(Of LiquidacionFinal)(Grupo, "Liquidación Final")
        f.cmdNuevo.PerformClick()
        f.TextBox1.Text = CStr(codigo)
        PrestamosTests.Dejar(f.TextBox1)
        f.Fecha5.Text = "20/06/2013"
        PrestamosTests.Dejar(f.TextBox3)
        f.TxtMoneda2.Text = "7300"
        If conVacaciones Then
            f.TextBox7.Text = "21"
            PrestamosTests.Dejar(f.TextBox7)
            f.TxtMoneda3.Text = "5"
            f.TxtMoneda4.Text = "100000"
            PrestamosTests.Dejar(f.TxtMoneda4)
            PrestamosTests.Tecla(f.TxtMoneda5, ChrW(13))
        End If
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro guardado correctamente", MDI.lblMensaje.Text)
        Return f
    End Function

    ''' <summary>A new Liquidación Final screen showing the settlement found by the employee's name.</summary>
    Private Shared Function Buscada(ByVal nombre As String) As LiquidacionFinal
        Dim g As LiquidacionFinal = Abrir(Of LiquidacionFinal)(Grupo, "Liquidación Final")
        AlAbrirseDialogo(Sub(d)
                             Dim b As BuscadoresGrilla = d
                             b.txtBuscar.Text = nombre
                             b.cmdAceptar.PerformClick()
                         End Sub)
        g.cmdBuscar.PerformClick()
        Return g
    End Function

    ''' <summary>
    ''' The settlement of an employee who leaves (net 1.500.000, the salary of the exit month), saved,
    ''' with its payment in cash already stored, found again; accion runs on the payment form opened
    ''' to change that payment, which is then closed unsaved.
    ''' </summary>
    Private Shared Sub CambiarFormaDePago(ByVal codigo As Long, ByVal nombre As String, ByVal accion As Action(Of LiquidacionFormaPago))
        EmpleadoSalido(codigo, nombre)
        Guardada(codigo).Close()
        Ejecutar("INSERT INTO LIQUIDACIONFORMAPAGO(CODPAGO, CODEMPLEADO, CODEMPRESA, TIPOLIQUIDACION, FECHADESDE, FECHAHASTA, FECHAPAGO) " &
                 "VALUES (@p0, @p0, 1, 7, '01/06/2013', '30/06/2013', '20/06/2013')", codigo)
        Ejecutar("INSERT INTO LIQUIDACIONFORMAPAGODETALLE(CODPAGO, LIN, CODTIPOPAGO, CODMONEDA, COTIZACION1, COTIZACION2, IMPORTE, CODBANCO, CODDEBITO, FECHAPAGO, CODEMPRESA) " &
                 "VALUES (@p0, 1, 1, 1, 1, 1, 1500000, 0, 0, '20/06/2013', 1)", codigo)

        Dim g As LiquidacionFinal = Buscada(nombre)
        Assert.Equal(CStr(codigo), g.TextBox1.Text)
        AlAbrirseDialogo(Sub(d)
                             Dim p As LiquidacionFormaPago = d
                             accion(p)
                             p.DialogResult = DialogResult.Cancel
                         End Sub)
        g.cmdforma.PerformClick()
        g.Close()
    End Sub

    ''' <summary>A click on a grid's cell, as the user picks its line.</summary>
    Private Shared Sub Elegir(ByVal grilla As DataGrid, ByVal fila As Integer, ByVal columna As Integer)
        Dim celda As System.Drawing.Rectangle = grilla.GetCellBounds(fila, columna)
        GetType(Control).GetMethod("OnMouseUp", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance).Invoke(grilla,
            {New MouseEventArgs(MouseButtons.Left, 1, celda.X + 2, celda.Y + 2, 0)})
    End Sub

    <Fact>
    Public Sub LineaDePagoAceptadaDeNuevoNoSeCuentaDosVeces()
        Dim elegida As String = "", aceptada As String = ""
        ' The stored line is picked and accepted as it is, then picked and accepted again.
        CambiarFormaDePago(13586, "LIQPAGOSI", Sub(p)
                                                   Elegir(p.dgFormaPago, 0, 0)
                                                   p.cmdAceptaFormaPago.PerformClick()
                                                   Elegir(p.dgFormaPago, 0, 0)
                                                   elegida = p.Label74.Text
                                                   p.cmdAceptaFormaPago.PerformClick()
                                                   aceptada = p.Label74.Text
                                               End Sub)
        ' While the only line is picked nothing else is paid; accepted, it pays the net once.
        Assert.Equal(0D, CDec(elegida))
        Assert.Equal(1500000D, CDec(aceptada))
    End Sub

    <Fact>
    Public Sub LineaDePagoQueNoSeEliminaSigueEnElTotal()
        Dim total As String = ""
        ' The stored line is picked, Eliminar pressed and the question answered No.
        CambiarFormaDePago(13587, "LIQPAGONO", Sub(p)
                                                   Elegir(p.dgFormaPago, 0, 0)
                                                   Responder(DialogResult.No)
                                                   p.cmdEliminaFormaPago.PerformClick()
                                                   total = p.Label74.Text
                                               End Sub)
        Assert.Equal(1500000D, CDec(total))
    End Sub

    <Fact>
    Public Sub LineaQuitadaTrasGuardarUnaModificacionQuitaSuMovimiento()
        EmpleadoSalido(13588, "LIQDOSVECES")
        Dim f As LiquidacionFinal = Guardada(13588, True)
        ' Another employee's payroll movement is written meanwhile, under the next number.
        Ejecutar("INSERT INTO MOVISUELDO(CODMOVI, NUMMOVI, CODTIPOMOV, FECHAMOVI, CODMONEDA, COTIZACION1, COTIZACION2, TIPO, CODEMPRESA, CODSUCURSAL, CODUSUARIO, FECGRA) " &
                 "SELECT MAX(CODMOVI) + 1, MAX(CODMOVI) + 1, 21, '10/06/2013', 1, 1, 1, 1, 1, 1, 1, GETDATE() FROM MOVISUELDO")
        Ejecutar("INSERT INTO MOVISUELDODETALLE(CODMOVIDETALLE, CODMOVI, CODEMPLEADO, IMPORTE, HORAS, DIAS, GENERADO, CODIVA, CODEMPRESA, FECGRA) " &
                 "SELECT 1, MAX(CODMOVI), 13589, 1000, 0, 0, 0, 1, 1, GETDATE() FROM MOVISUELDO")
        ' The settlement is changed and saved as it is, then changed again: the vacations line removed.
        f.cmdModificar.PerformClick()
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro Modificado", MDI.lblMensaje.Text)
        f.cmdModificar.PerformClick()
        f.dgDetalle.CurrentRowIndex = 1
        f.dgDetalle.Select(1)
        Elegir(f.dgDetalle, 1, 1)
        Assert.Equal("21", f.TextBox7.Text)
        Responder(DialogResult.Yes)
        LegajosTests.Clic(f.Borrar2)
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro Modificado", MDI.lblMensaje.Text)
        f.Close()
        ' The employee is no longer paid the vacations through payroll.
        Assert.Equal(0, CInt(Ejecutar("SELECT COUNT(*) FROM MOVISUELDO M INNER JOIN MOVISUELDODETALLE MD ON M.CODMOVI = MD.CODMOVI " &
                                      "WHERE MD.CODEMPLEADO = 13588 AND M.CODTIPOMOV = 21")))
    End Sub

    <Fact>
    Public Sub LiquidacionBuscadaYModificadaGuardaSusCotizaciones()
        EmpleadoSalido(13590, "LIQCOTIZ")
        Guardada(13590).Close()
        Dim g As LiquidacionFinal = Buscada("LIQCOTIZ")
        Assert.Equal(7300D, CDec(g.TxtMoneda2.Text))
        g.cmdModificar.PerformClick()
        g.cmdGrabar.PerformClick()
        Assert.Equal("Registro Modificado", MDI.lblMensaje.Text)
        g.Close()
        Assert.Equal(7300D, CDec(Ejecutar("SELECT COTIZACION2 FROM LIQUIDACIONSUELDO WHERE CODEMPLEADO = 13590")))
    End Sub

    <Fact>
    Public Sub LiquidacionEnModificacionConservaSusLineasAlDejarElEmpleado()
        EmpleadoSalido(13591, "LIQTABULA")
        Dim f As LiquidacionFinal = Guardada(13591)
        ' The settlement is changed: the (read-only) employee box is passed through, then it is saved.
        f.cmdModificar.PerformClick()
        PrestamosTests.Dejar(f.TextBox1)
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro Modificado", MDI.lblMensaje.Text)
        f.Close()
        Dim codigo As Long = CLng(Ejecutar("SELECT MAX(CODLIQUIDACION) FROM LIQUIDACIONSUELDO WHERE CODEMPLEADO = 13591"))
        Assert.Equal({"1 1500000"}, New SentLiquidacionFinal.LiquidacionFinal().DsRecorrerDetalle(codigo).Rows.Cast(Of DataRow).Select(Function(r) r("CODTIPOMOV") & " " & CDec(r("IMPORTE")).ToString("0")).ToArray())
    End Sub

    <Fact>
    Public Sub FormaDePagoDeUnaLiquidacionYaCerradaNoVuelveAceptada()
        Dim resultado As DialogResult = DialogResult.OK
        ' The settlement is already in a close when Aceptar is pressed: nothing is saved.
        CambiarFormaDePago(13592, "LIQCERRADA", Sub(p)
                                                    Ejecutar("INSERT INTO PROCESOCIERRE(CODCIERRE, CODEMPLEADO, CODEMPRESA, FECHADESDE, FECHAHASTA, CODSUCURSAL, TIPOCIERRE) " &
                                                             "VALUES (13592, 13592, 1, '01/06/2013', '30/06/2013', 1, 7)")
                                                    Responder(DialogResult.OK)
                                                    p.cmdAceptar.PerformClick()
                                                    resultado = p.DialogResult
                                                End Sub)
        Assert.NotEqual(DialogResult.OK, resultado)
    End Sub

    <Fact>
    Public Sub FormaDePagoIntegradaNoHabilitaAgregarConEnterEnElImporte()
        Dim habilitado As Boolean = True
        Integrado = 1
        Try
            CambiarFormaDePago(13596, "LIQINTEGRA", Sub(p)
                                                        PrestamosTests.Tecla(p.TxtMoneda32, ChrW(13))
                                                        habilitado = p.cmdAceptaFormaPago.Enabled
                                                    End Sub)
        Finally
            Integrado = 0
        End Try
        Assert.False(habilitado)
    End Sub

    <Fact>
    Public Sub EliminarSinElegirLineaNoBorraLaPrimera()
        Dim lineas As Integer = -1
        ' Eliminar pressed as the form opens, before any line is picked.
        CambiarFormaDePago(13600, "LIQSINELEGIR", Sub(p)
                                                      Responder(DialogResult.Yes)
                                                      p.cmdEliminaFormaPago.PerformClick()
                                                      lineas = p.detFormaPago.Rows.Count
                                                  End Sub)
        Assert.Equal(1, lineas)
    End Sub

    <Fact>
    Public Sub LineaConLaCotizacionBorradaPideLaCotizacion()
        Dim mensaje As String = ""
        CambiarFormaDePago(13604, "LIQSINCOTIZ", Sub(p)
                                                     p.TextBox5.Text = "EFE"
                                                     PrestamosTests.Dejar(p.TextBox5)
                                                     p.TextBox24.Text = "2"
                                                     PrestamosTests.Dejar(p.TextBox24)
                                                     p.TxtMoneda36.Text = ""
                                                     p.TxtMoneda32.Text = "100"
                                                     p.cmdAceptaFormaPago.PerformClick()
                                                     mensaje = MDI.lblMensaje.Text
                                                 End Sub)
        Assert.Equal("Ingrese una cotizacion", mensaje)
    End Sub

    <Fact>
    Public Sub LineaEnDolaresConLaCotizacionBorradaSeRecorreSinError()
        Dim importe As String = ""
        ' Besides the cash line, 100 dollars at 10.000; view only, the dollar line is picked, its rate
        ' cleared and the currency box passed through.
        Ejecutar("INSERT INTO LIQUIDACIONFORMAPAGODETALLE(CODPAGO, LIN, CODTIPOPAGO, CODMONEDA, COTIZACION1, COTIZACION2, IMPORTE, CODBANCO, CODDEBITO, FECHAPAGO, CODEMPRESA) " &
                 "VALUES (13608, 2, 1, 2, 10000, 1, 100, 0, 0, '20/06/2013', 1)")
        Integrado = 1
        Try
            CambiarFormaDePago(13608, "LIQDOLARVISTA", Sub(p)
                                                           Elegir(p.dgFormaPago, 1, 1)
                                                           p.TxtMoneda36.Text = ""
                                                           PrestamosTests.Dejar(p.TextBox24)
                                                           importe = p.TxtMoneda32.Text
                                                       End Sub)
        Finally
            Integrado = 0
        End Try
        Assert.Equal(100D, CDec(importe))
    End Sub

End Class
