''' <summary>
''' Generación - Facturas Compras, Retenciones: employees 11501 and 11502 are the suppliers 11501
''' and 11502. In March 2011 supplier 11501 sold 800.000 Gs. (invoice 001-11501, withheld 24.000
''' on the 25th) and 40 US$ at 5.000 (001-11502), both with their forms of payment; supplier
''' 11502 sold 500.000 Gs. without a form of payment (001-11503) and, in April, 300.000 with one.
''' </summary>
Public Class GeneracionProveedoresTests
    Inherits Prueba
    Implements IDisposable

    ''' <summary>
    ''' The concepts of the purchases and the withholdings, numbered COMPRA and RETEN as the screen and
    ''' its generator find them, exist only while these tests run: a concept numbered with letters
    ''' makes ImportarMovi's hours import fail, since it compares NUMTIPOMOV with a number.
    ''' </summary>
    Public Sub New()
        Ejecutar("INSERT INTO TIPOMOVIMIENTOSUELDO(CODTIPOMOV, NUMTIPOMOV, DESTIPOMOV, SUMARESTA, ENRECIBO, LIBROS, NINGUNO, CODEMPRESA) " &
                 "VALUES (47, 'COMPRA', 'FACTURAS COMPRAS', 0, 1, 1, 1, 1), (48, 'RETEN', 'RETENCIONES', 0, 1, 1, 1, 1)")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Ejecutar("DELETE FROM TIPOMOVIMIENTOSUELDO WHERE CODTIPOMOV IN (47, 48)")
    End Sub

    Private Shared cargado As Boolean

    Private Shared Sub Compra(ByVal codigo As Long, ByVal proveedor As Long, ByVal fecha As Date, ByVal moneda As Long,
                              ByVal cotizacion As Decimal, ByVal total As Decimal, ByVal conFormaPago As Boolean)
        Ejecutar("INSERT INTO COMPRAS(CODCOMPRA, NUMCOMPRA, CODPROVEEDOR, CODSUCURSAL, FECHACOMPRA, CODMONEDA, COTIZACION1, TOTALIVA, TOTALCOMPRA, CODEMPRESA) " &
                 "VALUES (@p0, @p1, @p2, 1, @p3, @p4, @p5, ROUND(@p6 / 11, 0), @p6, 1)", codigo, "001-" & codigo, proveedor, fecha, moneda, cotizacion, total)
        If conFormaPago Then Ejecutar("INSERT INTO COMPRASFORMAPAGO(CODCOMPRA, CODTIPOPAGO, IMPORTE, CODEMPRESA) VALUES (@p0, 1, @p1, 1)", codigo, total)
    End Sub

    Private Shared Sub Compras()
        If cargado Then Return
        cargado = True
        For Each codigo As Long In {11501, 11502}
            Empleado(codigo, "PROVEEDOR " & codigo, New Date(2010, 1, 1), 3000000D)
            Ejecutar("INSERT INTO PROVEEDOR(CODPROVEEDOR, NUMPROVEEDOR, APELLIDO, NOMBRE, CODEMPRESA) VALUES (@p0, @p1, 'PRUEBA', 'PROVEEDOR', 1)", codigo, CStr(codigo))
            Ejecutar("UPDATE EMPLEADO SET CODPROVEEDOR = @p0 WHERE CODEMPLEADO = @p0", codigo)
        Next
        Compra(11501, 11501, #3/15/2011#, 1, 1D, 800000D, True)
        Compra(11502, 11501, #3/20/2011#, 2, 5000D, 40D, True)
        Compra(11503, 11502, #3/10/2011#, 1, 1D, 500000D, False)
        Compra(11504, 11502, #4/5/2011#, 1, 1D, 300000D, True)
        Ejecutar("INSERT INTO PAGORETENCION(CODRETEN, NUMRETEN, CODCOMPRA, FECHARETEN, COTIZACION1, IMPORTE, CODEMPRESA) VALUES (11501, '11501', 11501, @p0, 1, 24000, 1)", #3/25/2011#)
    End Sub

    Private Shared Function Concepto(ByVal numero As String) As Long
        Return CLng(Ejecutar("SELECT CODTIPOMOV FROM TIPOMOVIMIENTOSUELDO WHERE NUMTIPOMOV = @p0", numero))
    End Function

    Private Function Pantalla() As GeneracionCtaCteProveedores2
        Compras()
        Dim f As GeneracionCtaCteProveedores2 = Abrir(Of GeneracionCtaCteProveedores2)("Generación", "Generación - Facturas Compras, Retenciones")
        f.Fecha1.Text = "01/03/2011"
        f.Fecha2.Text = "31/03/2011"
        f.Fecha3.Text = "31/03/2011"
        f.TextBox3.Text = "11501"
        f.TextBox4.Text = "11502"
        Return f
    End Function

    <Fact>
    Public Sub DescuentaLasFacturasConFormaDePagoYSusRetenciones()
        Dim f As GeneracionCtaCteProveedores2 = Pantalla()
        f.CheckBox2.Checked = False
        Responder(DialogResult.Yes)
        f.cmdGenerar.Focus()
        f.cmdGenerar.PerformClick()
        Assert.Equal("El Proceso de Generación ha terminado", MDI.lblMensaje.Text)
        ' 800.000 Gs. and 40 US$ at 5.000; the invoice without a form of payment and April's are left.
        Assert.Equal(1000000D, Movido(11501, Concepto("COMPRA"), #3/1/2011#, #3/31/2011#))
        Assert.Equal(0D, Movido(11502, Concepto("COMPRA"), #3/1/2011#, #4/30/2011#))
        ' An invoice is deducted once.
        Responder(DialogResult.Yes)
        f.cmdGenerar.PerformClick()
        Assert.Equal("No existen registros de Empleados para realizar la generación", MDI.lblMensaje.Text)
        Assert.Equal(1000000D, Movido(11501, Concepto("COMPRA"), #3/1/2011#, #3/31/2011#))

        f.RadioButton2.Checked = True
        f.cmdGenerar.PerformClick()
        Assert.Equal("El Proceso de Generación ha terminado", MDI.lblMensaje.Text)
        Assert.Equal(24000D, Movido(11501, Concepto("RETEN"), #3/1/2011#, #3/31/2011#))
        Assert.Equal(24000D, CDec(Ejecutar("SELECT IMPORTERETENCION FROM COMPRASRRHH WHERE CODCOMPRA = 11501")))
        f.Dispose()
    End Sub

    <Fact>
    Public Sub MuestraLasFacturasDelPeriodoYLasQueNoTienenFormaDePago()
        Dim f As GeneracionCtaCteProveedores2 = Pantalla()
        f.cmdGastos.Focus()
        f.cmdGastos.PerformClick()
        Dim facturas As List(Of Dictionary(Of String, String)) = GeneracionInformeCierreTests.Exportado()
        Assert.Equal({"001-11501", "001-11502", "001-11503"}, facturas.Select(Function(r) r("NUMCOMPRA")).OrderBy(Function(n) n).ToArray())
        Assert.Equal("200000", facturas.First(Function(r) r("NUMCOMPRA") = "001-11502")("TOTALCOMPRA"))
        Assert.Equal("0", facturas.First(Function(r) r("NUMCOMPRA") = "001-11503")("FORMAPAGO"))

        f.cmdpago.PerformClick()
        Dim sinFormaPago As List(Of Dictionary(Of String, String)) = GeneracionInformeCierreTests.Exportado()
        Assert.Equal("001-11503", sinFormaPago.Single()("NUMCOMPRA"))
        Assert.Equal("500000", sinFormaPago.Single()("TOTALCOMPRA"))

        f.Fecha1.Text = ""
        f.cmdGenerar.PerformClick()
        Assert.Equal("Ingrese Desde que fecha se debe tener en cuenta para la generación", MDI.lblMensaje.Text)
        f.Dispose()
    End Sub

End Class
