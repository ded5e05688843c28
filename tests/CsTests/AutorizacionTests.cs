using System;
using System.Data;
using System.Linq;
using Xunit;

// SentAutorizacion.Autorizacion: the overtime authorizations of a company, one authorization's
// header and its employees' hours, read through the SQL Server stand-in.
public class AutorizacionTests : IDisposable
{
    readonly Dialogos dialogos = new Dialogos();
    public void Dispose() => dialogos.Dispose();

    [Fact]
    public void AutorizacionDeHorasExtrasSeLeeConSuDetalle()
    {
        Datos.Ejecutar("INSERT INTO EMPLEADO(CODEMPLEADO, NUMEMPLEADO, NOMBRE, APELLIDO, CODEMPRESA) VALUES (18100, '18100', 'ANA', 'BENITEZ', 18)");
        Datos.Ejecutar("INSERT INTO AUTORIZACIONHSEXTRAS(CODAUTORIZACION, NUMAUTORIZACION, CODEMPLEADO, FECHADESDE, FECHAHASTA, TIPO, CODEMPRESA) " +
                       "VALUES (18100, '18-1', 18100, @p0, @p1, 1, 18)", new DateTime(2018, 3, 5), new DateTime(2018, 3, 9));
        Datos.Ejecutar("INSERT INTO AUTORIZACIONHSEXTRASDETALLE(CODAUTORIZACIONDETALLE, CODAUTORIZACION, CODEMPLEADO, DESDEHORA, HASTAHORA, CODEMPRESA) " +
                       "VALUES (1, 18100, 18100, @p0, @p1, 18)", new DateTime(2018, 3, 5, 18, 30, 0), new DateTime(2018, 3, 5, 21, 0, 0));
        var autorizacion = new SentAutorizacion.Autorizacion();

        Assert.Contains(autorizacion.DsRecorrerCodigo(18).Rows.Cast<DataRow>(), r => Convert.ToInt32(r["CODAUTORIZACION"]) == 18100);

        DataRow cabecera = autorizacion.DsRecorrerAutorizacion(18100).Rows[0];
        Assert.Equal("BENITEZ ANA", cabecera["AUTORIZADO"]);
        Assert.Equal("05/03/2018", cabecera["FECHADESDE"]);
        Assert.Equal("09/03/2018", cabecera["FECHAHASTA"]);
        Assert.Equal("EXTRAS NOCTURNAS", cabecera["DESCRIPCION"]);

        DataRow detalle = autorizacion.DsRecorrerDetalle(18100).Rows.Cast<DataRow>().Single();
        Assert.Equal("18:30:00", detalle["DESDEHORA"]);
        Assert.Equal("21:00:00", detalle["HASTAHORA"]);
    }
}
