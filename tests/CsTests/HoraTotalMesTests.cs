using System;
using System.Data;
using System.Linq;
using Xunit;

// SentHoraTotalMes.HoraTotalMes: the monthly total hours of the employees paid by the hour
// (CODTIPOSALARIO 3), written with their audit rows and read back through the SQL Server stand-in.
public class HoraTotalMesTests : IDisposable
{
    readonly Dialogos dialogos = new Dialogos();
    public void Dispose() => dialogos.Dispose();

    static void Empleado(int codigo, int tipoSalario)
    {
        Datos.Ejecutar("INSERT INTO EMPLEADO(CODEMPLEADO, NUMEMPLEADO, NOMBRE, APELLIDO, DOCUMENTOIDENTIDAD, CODEMPRESA, CODSUCURSAL, CODTIPOSALARIO) " +
                       "VALUES (@p0, @p1, 'LUIS', 'ORTIZ', @p1, 18, 1, @p2)", codigo, codigo.ToString(), tipoSalario);
    }

    [Fact]
    public void HorasDelMesSeGuardanSeModificanYSeEliminan()
    {
        Empleado(18200, 3);
        Empleado(18201, 1);
        var horas = new SentHoraTotalMes.HoraTotalMes();

        var codigos = horas.DsRecorrerCodigo(18).Rows.Cast<DataRow>().Select(r => Convert.ToInt32(r["CODEMPLEADO"])).ToList();
        Assert.Contains(18200, codigos);
        Assert.DoesNotContain(18201, codigos);

        Assert.True(horas.Insertar(18200, "01/03/2018", 0, 0, "1", 1, 18, "3", "2018", "160", "20", ""));
        Assert.True(horas.Insertar(18200, "01/04/2018", 0, 0, "1", 1, 18, "4", "2018", "150", "19", ""));
        var filas = horas.DsRecorrerTotalHoraMes(18200).Rows.Cast<DataRow>().OrderBy(r => Convert.ToInt32(r["MES"])).ToList();
        Assert.Equal(new[] { 160m, 150m }, filas.Select(r => Convert.ToDecimal(r["CANTIDAD"])));
        Assert.Equal(20m, filas[0]["TOTALDIAMES"]);
        long marzo = Convert.ToInt64(filas[0]["CODIGO"]), abril = Convert.ToInt64(filas[1]["CODIGO"]);

        // The hours come with a decimal comma.
        Assert.True(horas.Modificar(marzo, "01/03/2018", 0, 0, "1", 1, 18, "3", "2018", "157,5", "21", "1500000"));
        DataRow marzoLeido = horas.DsRecorrerTotalHoraMes(18200).Rows.Cast<DataRow>().Single(r => Convert.ToInt64(r["CODIGO"]) == marzo);
        Assert.Equal(157.5m, marzoLeido["CANTIDAD"]);
        Assert.Equal(21m, marzoLeido["TOTALDIAMES"]);

        Assert.True(horas.Eliminar(18200, abril, 0, 0, "1", 1, 18));
        Assert.Equal(new[] { marzo }, horas.DsRecorrerTotalHoraMes(18200).Rows.Cast<DataRow>().Select(r => Convert.ToInt64(r["CODIGO"])));
        Assert.Equal(4, Convert.ToInt32(Datos.Ejecutar("SELECT COUNT(*) FROM AUDITORIATABLAS WHERE EMPRESA = 18 AND TABLA = 'HORATOTALMES'")));

        // Without a row key, every month of the employee goes.
        Assert.True(horas.Insertar(18200, "01/05/2018", 0, 0, "1", 1, 18, "5", "2018", "170", "22", ""));
        Assert.True(horas.Eliminar(18200, 0, 0, 0, "1", 1, 18));
        Assert.Equal(0, horas.DsRecorrerTotalHoraMes(18200).Rows.Count);

        // The month's salary total is saved with its hours.
        Assert.True(horas.Insertar(18200, "01/06/2018", 0, 0, "1", 1, 18, "6", "2018", "168", "22", "1400000"));
        Assert.Equal(1400000m, Datos.Ejecutar("SELECT TOTALSALARIO FROM HORATOTALMES WHERE CODEMPLEADO = 18200 AND MES = 6"));
    }
}
