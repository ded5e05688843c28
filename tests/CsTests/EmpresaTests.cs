using System.Data;
using System.Linq;
using Xunit;

// PririVan.Empresa: the companies, which the login lists, through the SQL Server stand-in.
public class EmpresaTests
{
    [Fact]
    public void EmpresaSeGuardaSeModificaSeListaYSeElimina()
    {
        var empresa = new PririVan.Empresa();
        int codigo = empresa.Insertar(0, "1", "SUCURSAL ESTE", "CONTRIBUYENTE", "800-1", "REPRESENTANTE", "900-2",
            "EMPRESA ESTE", "AV. ESPAÑA 100", "021 600", "este@empresa.com.py", "PAT-1", 0, "0", "R-9");
        Assert.True(codigo > 1);
        Assert.True(empresa.Modificar(codigo, 1, "SUCURSAL OESTE", "CONTRIBUYENTE", "800-1", "REPRESENTANTE", "900-2",
            "EMPRESA OESTE", "AV. ESPAÑA 100", "021 600", "este@empresa.com.py", "PAT-1", 0, "ASUNCION", "R-9", ""));
        DataRow fila = empresa.DsRecorrerDescripcion(codigo).Tables[0].Rows[0];
        Assert.Equal("SUCURSAL OESTE", fila["NOMFANTASIA"]);
        Assert.Equal("ASUNCION", fila["LOCALIDAD"]);

        var lista = new DataTable();
        using (var dr = empresa.TodosLasEmpresas()) lista.Load(dr);
        Assert.Contains(lista.Rows.Cast<DataRow>(), r => r["Descripcion"].ToString() == "SUCURSAL OESTE");

        Assert.True(empresa.Eliminar(codigo.ToString()));
        Assert.Equal(0, empresa.DsRecorrerDescripcion(codigo).Tables[0].Rows.Count);
    }
}
