using System;
using System.Data;
using System.Linq;
using Xunit;

// SentOTFennobex.Orden: the bank movements imported from a workbook (IMPORTARDATOS and its lines),
// saved, read, changed and deleted through the SQL Server stand-in. Orden.Importar, which reads
// the workbook through OleDb's Excel provider, is not tested: Mono has no such provider.
public class OrdenTests : IDisposable
{
    readonly Dialogos dialogos = new Dialogos();
    public void Dispose() => dialogos.Dispose();

    // The rows as Importar hands them over: text cells, amounts with thousands dots and a decimal comma.
    static DataTable Planilla(params string[][] filas)
    {
        var t = new DataTable();
        foreach (string c in new[] { "fecha_mov", "comprobante", "tipo_mov", "importeC", "importeD" }) t.Columns.Add(c);
        foreach (string[] f in filas) t.Rows.Add(f);
        return t;
    }

    static long Importar(SentOTFennobex.Orden orden, string numoperacion, DataTable planilla)
    {
        Assert.True(orden.Insertar(18, 1, 18, "180-1", numoperacion, planilla));
        return orden.DsRecorrerCodigo(18).Rows.Cast<DataRow>().Select(r => Convert.ToInt64(r["CODOPERACION"])).Max();
    }

    public OrdenTests()
    {
        if (Convert.ToInt32(Datos.Ejecutar("SELECT COUNT(*) FROM BANCO WHERE CODBANCO = 18")) > 0) return;
        Datos.Ejecutar("INSERT INTO BANCO(CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (18, '18', 'BANCO DIECIOCHO', 18)");
        Datos.Ejecutar("INSERT INTO CUENTABANCARIA(CODBANCO, NUMCUENTA, DESCRIPCION, CODEMPRESA, CODMONEDA) VALUES (18, '180-1', 'CUENTA CORRIENTE', 18, 1)");
    }

    [Fact]
    public void ImportacionSeGuardaSeModificaYSeElimina()
    {
        var orden = new SentOTFennobex.Orden();
        long codigo = Importar(orden, "OP-18", Planilla(
            new[] { "05/03/2018", "A-1", "DEPOSITO  ", "1.500.000,50", "" },
            new[] { "06/03/2018", "A-2", "CHEQUE", "", "250.000" }));

        DataRow cabecera = orden.DsRecorrerDescripcion(codigo).Rows[0];
        Assert.Equal("BANCO DIECIOCHO", cabecera["DESBANCO"]);
        Assert.Equal("180-1", cabecera["NUMEROCUENTA"]);
        Assert.Equal("OP-18", cabecera["NUMOPERACION"]);

        var lineas = orden.DsRecorrerDetalle(codigo).Rows.Cast<DataRow>().OrderBy(r => r["COMPROBANTE"]).ToList();
        Assert.Equal(new[] { "05/03/2018", "06/03/2018" }, lineas.Select(r => r["FECHA_MOV"]));
        Assert.Equal("DEPOSITO", lineas[0]["TIPO_MOV"]);
        Assert.Equal(1500000.50m, lineas[0]["IMPORTEC"]);
        Assert.Equal(0m, lineas[0]["IMPORTED"]);
        Assert.Equal(250000m, lineas[1]["IMPORTED"]);

        // A change replaces the lines and numbers them again from 1.
        Assert.True(orden.Modificar(codigo, "180-9", 1, 18, Planilla(new[] { "07/03/2018", "B-1", "TRANSFERENCIA", "90.000", "" })));
        DataRow linea = orden.DsRecorrerFilas(codigo).Rows.Cast<DataRow>().Single();
        Assert.Equal("B-1", linea["COMPROBANTE"]);
        Assert.Equal(1m, linea["LINEA"]);
        Assert.Equal("180-9", Datos.Ejecutar("SELECT NUMCUENTA FROM IMPORTARDATOS WHERE CODOPERACION = @p0", codigo));

        Assert.True(orden.Eliminar(codigo, null, 1, 18));
        Assert.DoesNotContain(codigo, orden.DsRecorrerCodigo(18).Rows.Cast<DataRow>().Select(r => Convert.ToInt64(r["CODOPERACION"])));
        Assert.Equal(0, orden.DsRecorrerFilas(codigo).Rows.Count);
    }

    [Fact]
    public void ConsultasDeLasLineasImportadas()
    {
        var orden = new SentOTFennobex.Orden();
        long codigo = Importar(orden, "OP-19", Planilla(
            new[] { "12/03/2018", "C-7", "DEPOSITO", "10.000", "" },
            new[] { "12/03/2018", "C-5", "DEPOSITO", "20.000", "" },
            new[] { "13/03/2018", "C-7", "CHEQUE", "", "5.000" }));

        // The lines sorted by voucher keep the position they were imported in.
        Assert.Equal(new[] { "C-5 2", "C-7 1", "C-7 3" },
            orden.DsRecorrerFilas(codigo).Rows.Cast<DataRow>().Select(r => r["COMPROBANTE"] + " " + Convert.ToInt32(r["LINEA"])).OrderBy(s => s));

        // A voucher that comes twice in the same import.
        Assert.Equal(new[] { "C-7", "C-7" }, orden.DsRecorrerDetalleDuplicados(codigo).Rows.Cast<DataRow>().Select(r => r["COMPROBANTENRO"].ToString().Trim()));

        DataRow consulta = orden.DsRecorrerConsulta(" AND I.CODOPERACION = " + codigo + " AND ID.FECHA_MOV = '13/03/2018'", 18).Rows.Cast<DataRow>().Single();
        Assert.Equal("CHEQUE", consulta["TIPO_MOV"]);
        Assert.Equal(5000m, consulta["IMPORTED"]);
        Assert.Equal("BANCO DIECIOCHO", consulta["DESBANCO"]);
    }
}
