using System;
using System.Data;
using System.Linq;
using Xunit;

// SentTipoMovimiento.TipoMovimiento: the payroll movement types, the types linked to a type and
// their concepts, read through the SQL Server stand-in. Company 18 holds this file's rows.
public class TipoMovimientoTests : IDisposable
{
    readonly Dialogos dialogos = new Dialogos();
    public void Dispose() => dialogos.Dispose();

    static void Tipo(int codigo, string numero, string descripcion, object cuenta, object provision)
    {
        Datos.Ejecutar("INSERT INTO TIPOMOVIMIENTOSUELDO(CODTIPOMOV, NUMTIPOMOV, DESTIPOMOV, SUMARESTA, ENRECIBO, LIBROS, IMPORTE, PORCENTAJE, " +
                       "SALARIOMINIMO, SALARIOBASICO, TOTALSALARIO, NINGUNO, CODEMPRESA, CODPLANCUENTAS, CUENTAPROVISION) " +
                       "VALUES (@p0, @p1, @p2, 1, 1, 0, 150000, 0, 0, 0, 0, 1, 18, @p3, @p4)", codigo, numero, descripcion, cuenta, provision);
    }

    [Fact]
    public void TiposDeLaEmpresaSeListanYSeLeenConSusCuentas()
    {
        Datos.Ejecutar("INSERT INTO PLANCUENTAS(CODPLANCUENTA, NUMPLANCUENTA, DESPLANCUENTA, CODEMPRESA) VALUES (18001, '5.1.18  ', 'SUELDOS Y JORNALES', 18)");
        Tipo(18001, "1801", "PREMIO POR PRODUCCION", 18001, null);
        var tipos = new SentTipoMovimiento.TipoMovimiento();

        DataRow listado = tipos.DsRecorrerCodigo(18).Rows.Cast<DataRow>().Single(r => Convert.ToInt32(r["CODIGO"]) == 18001);
        Assert.Equal("1801", listado["NUMTIPOMOV"]);

        DataRow tipo = tipos.DsRecorrerDescripcion(18001).Rows[0];
        Assert.Equal("PREMIO POR PRODUCCION", tipo["DESTIPOMOV"]);
        Assert.Equal(150000m, tipo["IMPORTE"]);
        Assert.Equal("5.1.18", tipo["NUMPLANCUENTA"]);
        Assert.Equal("SUELDOS Y JORNALES", tipo["DESPLANCUENTA"]);
        // No provision account: the left join keeps the type, with 0 and empty text.
        Assert.Equal(0m, tipo["CODPROVISION"]);
        Assert.Equal("", tipo["DESPROVISION"]);
    }

    [Fact]
    public void UnTipoListaSusTiposDeDetalleYLosConceptosConSuOperacion()
    {
        Tipo(18010, "1810", "LIQUIDACION", null, null);
        Tipo(18011, "1811", "BONIFICACION", null, null);
        Tipo(18012, "1812", "DESCUENTO", null, null);
        Tipo(18013, "1813", "HORAS EXTRA", null, null);
        Datos.Ejecutar("INSERT INTO TIPOMOVIMIENTOSUELDODETALLE(CODTIPOMOV, CODTIPOMOVDET, CODEMPRESA) VALUES (18010, 18011, 18)");
        Datos.Ejecutar("INSERT INTO TIPOMOVIMIENTOSUELDODETALLE(CODTIPOMOV, CODTIPOMOVDET, CODEMPRESA) VALUES (18010, 18012, 18)");
        Datos.Ejecutar("INSERT INTO CONCEPTOTIPOMOVIMIENTOS(CODTIPOMOV, CODTIPOMOVCABECERA, CODTIPOMOVDET, OPERACION, CODEMPRESA) VALUES (18013, 18010, 18011, '+', 18)");
        var tipos = new SentTipoMovimiento.TipoMovimiento();

        Assert.Equal(new[] { "1811 BONIFICACION", "1812 DESCUENTO" },
            tipos.DtCargarTipo(18010).Rows.Cast<DataRow>().Select(r => r["NUMERO"] + " " + r["DESCRIPCION"]).OrderBy(s => s));

        var leidos = new DataTable();
        using (var dr = tipos.DrCargarDetalle(18010)) leidos.Load(dr);
        Assert.Equal(2, leidos.Rows.Count);

        DataRow concepto = tipos.DtCargarConcepto(18011, 18010).Rows.Cast<DataRow>().Single();
        Assert.Equal(18013m, concepto["CODIGO"]);
        Assert.Equal("HORAS EXTRA (+)", concepto["DESCRIPCION"]);
    }
}
