using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using Xunit;

// TalnoTec.Informes: the data sets of the stock, sales, purchase, work-order and audit reports
// (a table Detalle with the lines and a table Cabecera with the heading, as DsInforme.xsd lays
// them out), read through the SQL Server stand-in. Company 18 holds this file's rows; its
// product 7801 is sold, bought, transferred and kept in stock in 2018.
public class TalnoTecInformesTests : IDisposable
{
    readonly Dialogos dialogos = new Dialogos();
    public void Dispose() => dialogos.Dispose();

    static readonly string[] Datos18 =
    {
        "INSERT INTO FAMILIA(CODFAMILIA, NUMFAMILIA, DESFAMILIA, CODEMPRESA) VALUES (18001, '18', 'ALMACEN', 18)",
        "INSERT INTO LINEA(CODLINEA, NUMLINEA, DESLINEA, CODEMPRESA) VALUES (18001, '18', 'INFUSIONES', 18)",
        "INSERT INTO RUBRO(CODRUBRO, NUMRUBRO, DESRUBRO, CODEMPRESA) VALUES (18001, '18', 'YERBAS', 18)",
        "INSERT INTO COLOR(NUMCOLOR, DESCOLOR, CODEMPRESA) VALUES ('V', 'VERDE', 18)",
        "INSERT INTO TALLE(NUMTALLE, DESTALLE, CODEMPRESA) VALUES ('M', 'MEDIANO', 18)",
        "INSERT INTO UNIDADMEDIDA(CODMEDIDA, NUMMEDIDA, DESMEDIDA, CODEMPRESA) VALUES (18001, 'KG', 'KILOGRAMO', 18)",
        "INSERT INTO PROVEEDOR(CODPROVEEDOR, NUMPROVEEDOR, APELLIDO, NOMBRE, RUC, CODEMPRESA) VALUES (18001, '18', 'ACOPIADORA', 'SA', '80018-1', 18)",
        "INSERT INTO PRODUCTOS(CODPRODUCTO, CODIGOBARRA, DESPRODUCTO, CODFAMILIA, CODLINEA, CODRUBRO, CODPROVEEDOR, CODMONEDA, CODIVA, CODMEDIDA, " +
            "NUMCOLOR, COL_CODEMPRESA, NUMTALLE, TAL_CODEMPRESA, CODIGOORIGINAL, PRODUCTOACTIVO, FECHAINGRESO, ULTIMOCOSTO, STOCKMINIMO, STOCKMAXIMO, CODEMPRESA) " +
            "VALUES (18001, '7801', 'YERBA 1 KG', 18001, 18001, 18001, 18001, 1, 2, 18001, 'V', 18, 'M', 18, 'Y-1', 1, '10/01/2018', 9000, 5, 50, 18)",
        "INSERT INTO SUCURSAL(CODSUCURSAL, NUMSUCURSAL, DESSUCURSAL, CODEMPRESA) VALUES (18001, '18', 'DEPOSITO 18', 18)",
        "INSERT INTO PRODUCTOSUCURSAL(CODPRODUCTO, CODSUCURSAL, CANTIDAD, CODEMPRESA) VALUES (18001, 1, 12, 18)",
        "INSERT INTO COTIZACION(CODEMPRESA, CODMONEDA, FECHAMOVIMIENTO, FACTORVENTA, FACTORCOBRO) VALUES (18, 1, '01/01/2018', 1, 1)",
        "INSERT INTO TIPOCOMPROBANTE(CODCOMPROBANTE, NUMTIPOCOMPRO, DESCOMPROBANTE, COMPRAS, VENTAS, COBROS, PAGOS, INVENTARIO, NCREDITO, NDEBITO, OTROS, CODEMPRESA) " +
            "VALUES (18001, '18', 'NOTA DE PEDIDO', 1, 0, 0, 0, 1, 0, 0, 0, 18)",
        "INSERT INTO CLIENTES(CODCLIENTE, NUMCLIENTE, APELLIDO, NOMBRE, CODEMPRESA) VALUES (18001, '18', 'GOMEZ', 'JUAN', 18)",
        "INSERT INTO TIPOTRANSPORTE(CODTRANSPORTE, NUMTRANSPORTE, DESTRANSPORTE, CODEMPRESA) VALUES (18001, '18', 'CAMION', 18)",
        "INSERT INTO OTTECNICO(CODTECNICO, NUMTECNICO, DESTECNICO, RECEPCION, CODEMPRESA) VALUES (18001, '18', 'RAMON SOSA', 1, 18)",
        // Sales: March 2 + 3, May 1; an annulled sale (ESTADO 1) is left out.
        "INSERT INTO VENTAS(CODVENTA, NUMVENTA, FECHAVENTA, CODCLIENTE, CODSUCURSAL, CODMONEDA, COTIZACION1, ESTADO, CODEMPRESA) VALUES (18001, '18-1', '05/03/2018', 18001, 1, 1, 1, 0, 18)",
        "INSERT INTO VENTAS(CODVENTA, NUMVENTA, FECHAVENTA, CODCLIENTE, CODSUCURSAL, CODMONEDA, COTIZACION1, ESTADO, CODEMPRESA) VALUES (18002, '18-2', '20/03/2018', 18001, 1, 1, 1, 0, 18)",
        "INSERT INTO VENTAS(CODVENTA, NUMVENTA, FECHAVENTA, CODCLIENTE, CODSUCURSAL, CODMONEDA, COTIZACION1, ESTADO, CODEMPRESA) VALUES (18003, '18-3', '02/05/2018', 18001, 1, 1, 1, 0, 18)",
        "INSERT INTO VENTAS(CODVENTA, NUMVENTA, FECHAVENTA, CODCLIENTE, CODSUCURSAL, CODMONEDA, COTIZACION1, ESTADO, CODEMPRESA) VALUES (18004, '18-4', '10/03/2018', 18001, 1, 1, 1, 1, 18)",
        "INSERT INTO VENTASDETALLE(CODVENTA, CODPRODUCTO, CANTIDADVENTA, PRECIOVENTANETO, PRECIOVENTABRUTO, CODEMPRESA) VALUES (18001, 18001, 2, 10000, 11000, 18)",
        "INSERT INTO VENTASDETALLE(CODVENTA, CODPRODUCTO, CANTIDADVENTA, PRECIOVENTANETO, PRECIOVENTABRUTO, CODEMPRESA) VALUES (18002, 18001, 3, 10000, 11000, 18)",
        "INSERT INTO VENTASDETALLE(CODVENTA, CODPRODUCTO, CANTIDADVENTA, PRECIOVENTANETO, PRECIOVENTABRUTO, CODEMPRESA) VALUES (18003, 18001, 1, 10000, 11000, 18)",
        "INSERT INTO VENTASDETALLE(CODVENTA, CODPRODUCTO, CANTIDADVENTA, PRECIOVENTANETO, PRECIOVENTABRUTO, CODEMPRESA) VALUES (18004, 18001, 100, 10000, 11000, 18)",
        // Purchases: February 30, April 10; an annulled one (ESTADO 1) is left out.
        "INSERT INTO COMPRAS(CODCOMPRA, NUMCOMPRA, FECHACOMPRA, CODSUCURSAL, CODEMPRESA) VALUES (18001, '18-1', '20/02/2018', 1, 18)",
        "INSERT INTO COMPRAS(CODCOMPRA, NUMCOMPRA, FECHACOMPRA, CODSUCURSAL, CODEMPRESA) VALUES (18002, '18-2', '10/04/2018', 1, 18)",
        "INSERT INTO COMPRAS(CODCOMPRA, NUMCOMPRA, FECHACOMPRA, CODSUCURSAL, ESTADO, CODEMPRESA) VALUES (18003, '18-3', '15/01/2018', 1, 1, 18)",
        "INSERT INTO COMPRASDETALLE(CODCOMPRA, CODPRODUCTO, CANTIDADCOMPRA, CODEMPRESA) VALUES (18001, 18001, 30, 18)",
        "INSERT INTO COMPRASDETALLE(CODCOMPRA, CODPRODUCTO, CANTIDADCOMPRA, CODEMPRESA) VALUES (18002, 18001, 10, 18)",
        "INSERT INTO COMPRASDETALLE(CODCOMPRA, CODPRODUCTO, CANTIDADCOMPRA, CODEMPRESA) VALUES (18003, 18001, 99, 18)",
    };

    public TalnoTecInformesTests()
    {
        if (Convert.ToInt32(Datos.Ejecutar("SELECT COUNT(*) FROM PRODUCTOS WHERE CODPRODUCTO = 18001")) > 0) return;
        foreach (string sql in Datos18) Datos.Ejecutar(sql);
    }

    static TalnoTec.Informes Informes(long empresa = 18) => new TalnoTec.Informes { empCodigo = empresa, empDescripcion = "EMPRESA " + empresa };

    static List<DataRow> Detalle(DataSet ds) => ds.Tables["Detalle"].Rows.Cast<DataRow>().ToList();

    static DataRow Cabecera(DataSet ds) => ds.Tables["Cabecera"].Rows.Cast<DataRow>().Single();

    [Fact]
    public void ListadosDeLosMaestros()
    {
        Datos.Ejecutar("INSERT INTO MONEDA(CODMONEDA, NUMMONEDA, DESMONEDA, SIMBOLO, DECIMALES, PRIORIDAD, CODEMPRESA) VALUES (18001, '18', 'PESO', '$', 1, 0, 18)");
        Datos.Ejecutar("INSERT INTO COTIZACION(CODEMPRESA, CODMONEDA, FECHAMOVIMIENTO, FACTORVENTA, FACTORCOBRO) VALUES (18, 18001, '15/03/2018', 7500, 7400)");
        Datos.Ejecutar("INSERT INTO ESTADOPRODUCTO(NUMESTADOPRODUCTO, DESESTADOPRODUCTO, CODEMPRESA) VALUES ('1', 'NUEVO', 18)");
        Datos.Ejecutar("INSERT INTO DESCUENTOPRODUCTO(NUMDESCUENTO, PORCENTAJEDESCUENTO, CODEMPRESA) VALUES ('1', 5, 18)");
        Datos.Ejecutar("INSERT INTO TIPOVENDEDOR(CODTIPOVENDEDOR, DESTIPOVENDEDOR, CODEMPRESA) VALUES (18001, 'MAYORISTA', 18)");
        Datos.Ejecutar("INSERT INTO VENDEDOR(CODVENDEDOR, NUMVENDEDOR, DESVENDEDOR, DIRECCION, TELEFONO, CELULAR, CODTIPOVENDEDOR, CODSUCURSALPERTENECE, USUARIO, CODEMPRESA) " +
                       "VALUES (18001, '18', 'PEDRO DIAZ', 'MCAL. LOPEZ 18', '021 18', '0981 18', 18001, 18001, 1, 18)");
        var informes = Informes();

        DataRow producto = Detalle(informes.infListadoProducto("TODAS", "TODAS", "TODOS", "TODOS", "TODOS", 1)).Single();
        Assert.Equal(new object[] { "7801", "YERBA 1 KG", "ALMACEN", "INFUSIONES", "YERBAS", "Si", "10/01/2018", "ACOPIADORA SA", "VERDE", "MEDIANO" },
            new[] { "Campo1", "Campo2", "Campo4", "Campo6", "Campo8", "Campo9", "Campo11", "Campo12", "Campo14", "Campo15" }.Select(c => producto[c]));
        Assert.Equal(9000m, producto["Numero1"]);
        Assert.Equal(10m, producto["Numero2"]);

        DataRow moneda = Detalle(informes.infMoneda(1)).Single();
        Assert.Equal(new object[] { "18", "PESO", "$", "SI", "NO" }, new[] { "Campo1", "Campo2", "Campo3", "Campo4", "Campo5" }.Select(c => moneda[c]));
        DataSet cotizaciones = informes.InfRangoMonedaCotizacion("18", "18", "01/03/2018", "31/03/2018", " WHERE M.CODMONEDA = 18001 ");
        DataRow cotizacion = Detalle(cotizaciones).Single();
        Assert.Equal("15/03/2018", cotizacion["Campo3"]);
        Assert.Equal(7400m, cotizacion["Numero1"]);
        Assert.Equal(7500m, cotizacion["Numero2"]);
        Assert.Equal("01/03/2018", Cabecera(cotizaciones)["Campo4"]);

        Assert.Equal("NUEVO", Detalle(informes.infEstadoProducto(1)).Single()["Campo2"]);
        Assert.Equal("KILOGRAMO", Detalle(informes.infUnidadMedida(1)).Single()["Campo2"]);
        DataSet familias = informes.infFamilia(1, "Familia");
        Assert.Equal("ALMACEN", Detalle(familias).Single()["Campo2"]);
        Assert.Equal("Listado de Familias", Cabecera(familias)["Campo2"]);
        Assert.Equal("YERBAS", Detalle(informes.infRubro(0, "Rubro")).Single()["Campo2"]);
        Assert.Equal("INFUSIONES", Detalle(informes.infLinea(0, "Lineas")).Single()["Campo2"]);
        DataRow vendedor = Detalle(informes.infVendedor(1, "Vendedores")).Single();
        Assert.Equal(new object[] { "PEDRO DIAZ", "ADMIN", "DEPOSITO 18", "" }, new[] { "Campo2", "Campo6", "Campo7", "Campo8" }.Select(c => vendedor[c]));
        Assert.Equal("5.00", Convert.ToDecimal(Detalle(informes.infDescuentoProducto(1)).Single()["Campo2"]).ToString("0.00", System.Globalization.CultureInfo.InvariantCulture));
        DataRow comprobante = Detalle(informes.infTipoComprobante(1)).Single();
        Assert.Equal(new object[] { "NOTA DE PEDIDO", "X", " ", "X" }, new[] { "Campo2", "Campo3", "Campo6", "Campo9" }.Select(c => comprobante[c]));
        DataRow tecnico = Detalle(informes.infTecnico(1)).Single();
        Assert.Equal("RAMON SOSA", tecnico["Campo2"]);
        Assert.Equal("Si", tecnico["Campo3"]);
        DataRow proveedor = Detalle(informes.infProveedor()).Single();
        Assert.Equal("ACOPIADORA SA", proveedor["Campo2"]);
        Assert.Equal("80018-1", proveedor["Campo4"]);
    }

    [Fact]
    public void ReposicionDeStockYTransferencias()
    {
        var informes = Informes();
        // In the product's own currency the cost stays as it is; the missing 38 units cost 38 * 9000.
        DataRow stock = Detalle(informes.InfReposicionStock("31/12/2018", "", "", "", "", "", "", "", "", "", "", "GUARANIES", "1", 1, 0,
            "", "", "", "", "", "", "", "", "", "", "", "", "", " AND P.CODPRODUCTO = 18001", 1, 0)).Single();
        Assert.Equal("10/04/2018", stock["Campo11"]);
        Assert.Equal(new[] { 12m, 5m, 50m, 38m, 0m, 9000m, 342000m }, Enumerable.Range(1, 7).Select(i => Convert.ToDecimal(stock["Numero" + i])));
        // In another currency the cost goes through the product currency's rate and the report's.
        stock = Detalle(informes.InfReposicionStock("31/12/2018", "", "", "", "", "", "", "", "", "", "", "DOLARES", "6000", 2, 2,
            "", "", "", "", "", "", "", "", "", "", "", "", "", " AND P.CODPRODUCTO = 18001", 1, 0)).Single();
        Assert.Equal(1.5m, stock["Numero6"]);
        Assert.Equal(57m, stock["Numero7"]);

        Datos.Ejecutar("INSERT INTO TRANFERENCIA(CODTRANSFERENCIA, NUMTRANSFERENCIA, FECHATRANSFERENCIA, CODSUCURSAL, SUCURSALDESTINO, CODCOMPROBANTE, CODMONEDA, COTIZACION1, CODEMPRESA) " +
                       "VALUES (18001, 'T-18', '20/03/2018', 1, 18001, 18001, 1, 1, 18)");
        Datos.Ejecutar("INSERT INTO TRANSFERENCIASDETALLE(CODTRANSFERENCIA, CODPRODUCTO, CANTIDADTRANFERENCIA, COSTOULTIMO, CODEMPRESA) VALUES (18001, 18001, 4, 9000, 18)");
        DataRow transferencia = Detalle(informes.InfMovimientoTransferencias(1, "GUARANIES", "1", 0, "1", "CASA MATRIZ", "1", "CASA MATRIZ", "18", "DEPOSITO 18",
            "18", "DEPOSITO 18", "7801", "YERBA", "7801", "YERBA", "01/03/2018", "31/03/2018", " AND T.CODTRANSFERENCIA = 18001 ", 1)).Single();
        Assert.Equal(new object[] { "CASA MATRIZ", "DEPOSITO 18", "20/03/2018", "T-18", "7801" },
            new[] { "Campo15", "Campo16", "Campo2", "Campo4", "Campo7" }.Select(c => transferencia[c]));
        Assert.Equal(4m, transferencia["Numero5"]);
        Assert.Equal(36000m, transferencia["Numero7"]);
        Assert.Equal(36000m, transferencia["Numero8"]);
    }

    [Fact]
    public void EstadisticasDeVentasPorMesYConfiguracion()
    {
        var informes = Informes();
        const string producto = " AND P.CODPRODUCTO = 18001 ";
        var cantidades = Detalle(informes.infEstadisticoVentasCantidad("", "", "", "", "", "", "", "", "", "", "", "", "", "01/01/2018", "31/12/2018", 0, producto, 1, 0));
        Assert.Equal(new[] { 0m, 0m, 5m, 0m, 1m }, Enumerable.Range(1, 5).Select(i => cantidades.Sum(r => Convert.ToDecimal(r["Numero" + i]))));
        Assert.Equal("7801", cantidades[0]["Campo9"]);

        var netos = Detalle(informes.infEstadisticoVentasImporte("", "", "", "", "", "", "", "", "", "", "", "", "", "01/01/2018", "31/12/2018", "GUARANIES", "1", 0, producto, 1, 0, 0));
        Assert.Equal(50000m, netos.Sum(r => Convert.ToDecimal(r["Numero3"])));
        DataSet brutos = informes.infEstadisticoVentasImporte("", "", "", "", "", "", "", "", "", "", "", "", "", "01/01/2018", "31/12/2018", "GUARANIES", "1", 0, producto, 1, 0, 1);
        Assert.Equal(55000m, Detalle(brutos).Sum(r => Convert.ToDecimal(r["Numero3"])));
        Assert.Equal(" Bruto", Cabecera(brutos)["Campo19"]);

        // Per customer: the amount of each month, and next to it the units or (summary) the amount again.
        DataRow marzo = Detalle(informes.InfResumenComprasCliente("GUARANIES", 1, 0, "1", "", "1", "", "18", "", "18", "", "1", "", "1", "", "01/01/2018", "31/12/2018", false, 1, 0, producto))
            .Single(r => Convert.ToDecimal(r["Numero3"]) != 0);
        Assert.Equal("GOMEZ JUAN", marzo["Campo4"]);
        Assert.Equal(50000m, marzo["Numero3"]);
        Assert.Equal(5m, marzo["Numero15"]);
        marzo = Detalle(informes.InfResumenComprasCliente("GUARANIES", 1, 0, "1", "", "1", "", "18", "", "18", "", "1", "", "1", "", "01/01/2018", "31/12/2018", true, 1, 0, producto))
            .Single(r => Convert.ToDecimal(r["Numero3"]) != 0);
        Assert.Equal(50000m, marzo["Numero15"]);

        Datos.Ejecutar("INSERT INTO VENTASCONFIG(CODEMPRESA, VENCIMIENTOFACTURA, PORCIENTODESCUENTO, CONTROLLIMITE, MODIFICAPRECIO, STOCKNEGATIVO, SIMCARD, CLIENTE) " +
                       "VALUES (18, 30, 10, 1, 2, 0, 18001, 18001)");
        DataRow configuracion = Detalle(informes.infVentasConfig()).Single();
        Assert.Equal(new object[] { "Si", "Aumentar o disminuir precio", "No", "INFUSIONES", "18", "JUAN GOMEZ" },
            new[] { "Campo1", "Campo2", "Campo3", "Campo4", "Campo7", "Campo8" }.Select(c => configuracion[c]));
        Assert.Equal(30m, configuracion["Numero1"]);
    }

    [Fact]
    public void EstadisticaDeComprasYOrdenDeCompra()
    {
        var informes = Informes();
        var cantidades = Detalle(informes.infEstadisticoComprasCantidad("", "", "", "", "", "", "", "", "", "", "", "", "", "01/01/2018", "31/12/2018", 0, " AND P.CODPRODUCTO = 18001 ", 1, 1));
        Assert.Equal(new[] { 0m, 30m, 0m, 10m }, Enumerable.Range(1, 4).Select(i => cantidades.Sum(r => Convert.ToDecimal(r["Numero" + i]))));
        Assert.Equal(40m, cantidades.Sum(r => Convert.ToDecimal(r["Numero14"])));

        Datos.Ejecutar("INSERT INTO ORDENCOMPRA(CODORDENCOMPRA, NUMORDENCOMPRA, FECHAORDEN, CODCOMPROBANTE, CODMONEDA, CODPROVEEDOR, CODSUCURSAL, CODTRANSPORTE, COTIZACION1, PLAZOENTREGA, CODEMPRESA) " +
                       "VALUES (18001, '1801', '01/02/2018', 18001, 1, 18001, 1, 18001, 1, '15 DIAS', 18)");
        Datos.Ejecutar("INSERT INTO ORDENCOMPRADETALLE(CODORDENCOMPRA, LINEANUMERO, CODPRODUCTO, CANTIDAD, COSTO, CODEMPRESA) VALUES (18001, 1, 18001, 30, 9000, 18)");
        DataSet orden = informes.ImpOrdenCompra(18001);
        DataRow cabecera = Cabecera(orden);
        Assert.Equal(new object[] { "01/02/2018", "ACOPIADORA, SA", "15 DIAS", "CAMION", "NOTA DE PEDIDO" },
            new[] { "Campo2", "Campo6", "Campo7", "Campo9", "Campo13" }.Select(c => cabecera[c]));
        Assert.Equal(1801m, cabecera["Numero1"]);
        DataRow linea = Detalle(orden).Single();
        Assert.Equal("KILOGRAMO", linea["Campo3"]);
        Assert.Equal(270000m, linea["Numero3"]);
    }

    [Fact]
    public void OrdenesDeTrabajoPorFechaDeProceso()
    {
        Datos.Ejecutar("INSERT INTO OTCABECERA(CODOT, NUMOT, CODSUCURSAL, CODCOMPROBANTE, CODCLIENTE, CODTECNICO, FECHAMOVIMIENTO, FECHAPROCESO, MARCA, MODELO, ESN, ESTADO, OBSERVACION, CODEMPRESA) " +
                       "VALUES (18001, 18, 1, 18001, 18001, 18001, '12/03/2018', '14/03/2018', 'NOKIA', '1100', 'ESN18', 1, 'PANTALLA', 18)");
        Datos.Ejecutar("INSERT INTO OTPROBLEMADETALLE(CODDETALLE, CODOT, DESCRIPCION, CODEMPRESA) VALUES (1, 18001, 'NO ENCIENDE', 18)");
        DataSet ordenes = Informes().infOrdenTrabajoFecha("1", "1", "18", "18", "18", "18", "18", "18", "18", "18", "01/03/2018", "31/03/2018", 1, 1, " AND OT.CODOT = 18001", 1);
        DataRow orden = Detalle(ordenes).Single();
        Assert.Equal(new object[] { "14/03/2018", "GOMEZ JUAN", "RAMON SOSA", "NO ENCIENDE", "NOKIA", "Si" },
            new[] { "Campo3", "Campo8", "Campo10", "Campo12", "Campo13", "Campo16" }.Select(c => orden[c]));
        Assert.Equal("Proceso", Cabecera(ordenes)["Campo14"]);
    }

    [Fact]
    public void AuditoriaDeTablasYMovimientos()
    {
        var auditoria = new VelneLin.Auditoria();
        using (var cn = new BD.ABD().Abrir())
        using (var cmd = new System.Data.SqlClient.SqlCommand { Connection = cn })
        {
            auditoria.InsertarTabla("INFORME 18", "18-1", "ALTA DE PRUEBA", 1, 0, 0, 1, 1, cmd);
            auditoria.InsertarMovimiento("VENTA 18", "1", "FACTURA", "18-7", "GUARANIES", "1", "1", "05/03/2018", "05/03/2018", "", "150000", "2 LINEAS",
                0, 1, 0, "", "", 1, 1, cmd);
        }
        var informes = Informes(1);
        string hoy = DateTime.Today.ToString("dd/MM/yyyy");
        foreach (DataSet tablas in new[] {
            informes.infTablasActPorFecha("ADMIN", "ADMIN", hoy, hoy, " AND A.TABLA = 'INFORME 18'", 1),
            informes.infTablasActPorTabla("ADMIN", "ADMIN", hoy, hoy, " AND A.TABLA = 'INFORME 18'", 2),
            informes.infTablasActPorUsuario("ADMIN", "ADMIN", hoy, hoy, " AND A.TABLA = 'INFORME 18'", 3) })
        {
            DataRow fila = Detalle(tablas).Single();
            Assert.Equal(new object[] { "18-1", "ALTA DE PRUEBA", "ADMIN", "Administrador", hoy, "INFORME 18", "Registro creado" },
                new[] { "Campo1", "Campo2", "Campo3", "Campo4", "Campo5", "Campo7", "Campo8" }.Select(c => fila[c]));
        }
        DataRow movimiento = Detalle(informes.infMovimientosActPorUsuario("ADMIN", "ADMIN", hoy, hoy, " AND A.MOVIMIENTO = 'VENTA 18'", 1)).Single();
        Assert.Equal(new object[] { "1", "FACTURA", "ADMIN", hoy, "VENTA 18", "Registro modificado", "18-7" },
            new[] { "Campo1", "Campo2", "Campo3", "Campo5", "Campo7", "Campo8", "Campo13" }.Select(c => movimiento[c]));
    }
}
