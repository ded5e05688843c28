/*
 * Reads salary movement types, with their accounts, detail entries and concepts, from SQL Server
 * for a given company or movement code. Each loader opens the shared connection through ABD and
 * points the one reused SqlCommand at a query that has the numeric argument concatenated in. It
 * then fills a DataTable field that it clears first, and closes the connection in finally. Because
 * the tables are fields, repeated calls to a loader return the same DataTable instance and
 * overwrite what an earlier caller received. DrCargarDetalle instead returns a live reader, and
 * the caller closes it.
 */
using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Data;
using System.Data.SqlClient;
using System.Management;
//USO PROPIO
using Funcion;
using VelneLin;
using BD;


namespace SentTipoMovimiento
{
    public class TipoMovimiento
    {
        Funcion.Funcion funcion;
        Auditoria auditoria;
        ABD ser;
        SqlConnection sqlc;
        SqlCommand cmd ;
        SqlTransaction myTrans;
        String sql;
        DataTable dtCodigo;
        DataTable dtDescripcion;
        DataTable dtTipo;
        DataTable dtConcepto;
        SqlDataReader dr;
        SqlDataAdapter da;

        int SalarioMin, SalarioBas, TotalSal, Ningun;

        public TipoMovimiento()
        {
            funcion = new Funcion.Funcion();
            auditoria = new Auditoria();
            dtTipo = new DataTable();
            dtConcepto = new DataTable();
            ser = new ABD();
            // These names become the TableName of the tables the loaders return; they replace the
            // unnamed tables created just above.
            dtCodigo = new DataTable("CODIGO");
            dtDescripcion = new DataTable("DESCRIPCION");
            dtTipo = new DataTable("TIPO");
            dtConcepto = new DataTable("CONCEPTO");
            cmd = new SqlCommand();
            sqlc = new SqlConnection();
        }
        /// <summary>
        /// Asks WMI for IP-enabled network adapters and returns the MacAddress of the first one
        /// that reports a non-null value, or an empty string if none does.
        /// </summary>
        private static string GetMacAddress()
        {
            string consulta = "SELECT * FROM Win32_NetworkAdapterConfiguration where IPEnabled = true";
            ManagementObjectSearcher searcher = new ManagementObjectSearcher(consulta);

            ManagementObjectCollection adapters = searcher.Get();

            foreach (ManagementObject adapter in adapters)
            {
                string mac = Conversions.ToString(adapter["MacAddress"]);

                if (mac != null)
                    return mac;
            }

            return "";
        }
        /// <summary>
        /// Returns code, number and description of every movement type of the company; ISNULL
        /// reports a missing code as 0.
        /// </summary>
        public DataTable DsRecorrerCodigo(long codigo_empresa)
        {
            // Clearing first keeps repeated calls from appending to earlier rows; on failure the
            // caller still gets this table rather than null.
            dtCodigo.Rows.Clear();
            ser.Abrir(ref sqlc);
            da = new SqlDataAdapter();
            sql = "";

            sql = "SELECT ISNULL(CODTIPOMOV,0) AS CODIGO, NUMTIPOMOV, DESTIPOMOV FROM TIPOMOVIMIENTOSUELDO "
                + "WHERE CODEMPRESA = " + Conversions.ToString(codigo_empresa) + "";

            try
            {
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                da = new SqlDataAdapter(cmd);
                da.Fill(dtCodigo);
            }
            catch (Exception ex)
            {
                // Errors are shown to the user and swallowed, so the caller cannot tell an empty
                // result from a failed query.
                Interaction.MsgBox(ex.ToString());
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
            return dtCodigo;
        }
        /// <summary>
        /// Returns one movement type by its key. PLANCUENTAS is joined twice, once for the posting
        /// account and once for the provision account. LEFT joins keep the row when an account is
        /// absent, e.g. a null CUENTAPROVISION yields CODPROVISION 0 and empty NUMPROVISION and
        /// DESPROVISION.
        /// </summary>
        public DataTable DsRecorrerDescripcion(long codigo)
        {
            dtDescripcion.Rows.Clear();
            ser.Abrir(ref sqlc);
            da = new SqlDataAdapter();
            sql = "";
            sql = "SELECT ISNULL(TM.CODPLANCUENTAS,0) AS CODPLANCUENTAS, ISNULL(RTRIM(PL.NUMPLANCUENTA),'') AS NUMPLANCUENTA, ISNULL(RTRIM(PL.DESPLANCUENTA),'') AS DESPLANCUENTA, " +
            "ISNULL(TM.CUENTAPROVISION,0) AS CODPROVISION, ISNULL(RTRIM(CP.NUMPLANCUENTA),'') AS NUMPROVISION, ISNULL(RTRIM(CP.DESPLANCUENTA),'') AS DESPROVISION, " +
                "RTRIM(TM.NUMTIPOMOV) AS NUMTIPOMOV, RTRIM(TM.DESTIPOMOV) AS DESTIPOMOV, TM.SUMARESTA AS SUMARESTA, TM.ENRECIBO AS ENRECIBO, TM.LIBROS AS ENLIBRO, " +
                "ISNULL(TM.IMPORTE,0) AS IMPORTE, ISNULL(TM.PORCENTAJE,0) AS PORCENTAJE, TM.SALARIOMINIMO AS SALARIOMINIMO,  TM.SALARIOBASICO AS SALARIOBASICO, TM.TOTALSALARIO AS TOTALSALARIO,TM.NINGUNO AS NINGUNO " +
                "FROM TIPOMOVIMIENTOSUELDO TM LEFT OUTER JOIN PLANCUENTAS PL ON TM.CODPLANCUENTAS = PL.CODPLANCUENTA  " +
                "LEFT OUTER JOIN PLANCUENTAS CP ON TM.CUENTAPROVISION = CP.CODPLANCUENTA WHERE TM.CODTIPOMOV =" + Conversions.ToString(codigo) + " ";
            try
            {
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                da = new SqlDataAdapter(cmd);
                da.Fill(dtDescripcion);
            }
            catch (Exception e1)
            {
                Interaction.MsgBox(e1.ToString());
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
            return dtDescripcion;
        }

        /// <summary>
        /// Lists the detail entries of a movement type. Each CODTIPOMOVDET under the given
        /// CODTIPOMOV is looked up again in TIPOMOVIMIENTOSUELDO for its number and description.
        /// This is an inner join, so a detail row without a matching type is dropped.
        /// </summary>
        public DataTable DtCargarTipo(long codigo)
        {

            dtTipo.Rows.Clear();
            ser.Abrir(ref sqlc);
            sql = "SELECT TMD.CODTIPOMOVDET AS CODIGO, RTRIM(TM.NUMTIPOMOV) AS NUMERO, RTRIM(TM.DESTIPOMOV) AS DESCRIPCION FROM TIPOMOVIMIENTOSUELDO "
                + "TM, TIPOMOVIMIENTOSUELDODETALLE TMD WHERE TM.CODTIPOMOV=TMD.CODTIPOMOVDET AND TMD.CODTIPOMOV = " + Conversions.ToString(codigo) + "";
            try
            {
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                da = new SqlDataAdapter(cmd);
                da.Fill(dtTipo);
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(""+ex);
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
            return dtTipo;
        }
        /// <summary>
        /// Returns concepts matching both the detail and the header code. The description appends
        /// the operation in parentheses, e.g. 'BONO' with operation 'SUMA' gives 'BONO (SUMA)'.
        /// Under SQL Server's default null concatenation, a null OPERACION makes the whole
        /// DESCRIPCION null.
        /// </summary>
        public DataTable DtCargarConcepto(long codigoDetalle, long codigoCabecera)
        {
            dtConcepto.Rows.Clear();
            ser.Abrir(ref sqlc);
            sql = "SELECT TMC.CODTIPOMOV AS CODIGO, RTRIM(TM.NUMTIPOMOV) AS NUMERO, RTRIM(TM.DESTIPOMOV) +' ('+ RTRIM(OPERACION) + ')'  AS DESCRIPCION FROM TIPOMOVIMIENTOSUELDO TM, CONCEPTOTIPOMOVIMIENTOS "
                            + "TMC WHERE TM.CODTIPOMOV = TMC.CODTIPOMOV AND TMC.CODTIPOMOVDET = " + Conversions.ToString(codigoDetalle) + " AND TMC.CODTIPOMOVCABECERA = " + Conversions.ToString(codigoCabecera) + "";
            try
            {
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                da = new SqlDataAdapter(cmd);
                da.Fill(dtConcepto);
            }
            catch (Exception e1)
            {
                Interaction.MsgBox(e1.ToString());
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
            return dtConcepto;
        }
        /// <summary>
        /// Unlike the other loaders, the connection is left open because the returned reader still
        /// needs it; closing the reader closes the connection.
        /// </summary>
        public SqlDataReader DrCargarDetalle(long codigo)
        {
            ser.Abrir(ref sqlc);
            sql = "";
            // This is the same query as DtCargarTipo, so the reader yields the same CODIGO, NUMERO
            // and DESCRIPCION columns.
            sql = "SELECT TMD.CODTIPOMOVDET AS CODIGO, RTRIM(TM.NUMTIPOMOV) AS NUMERO, RTRIM(TM.DESTIPOMOV) AS DESCRIPCION FROM TIPOMOVIMIENTOSUELDO "
                            + "TM, TIPOMOVIMIENTOSUELDODETALLE TMD WHERE TM.CODTIPOMOV=TMD.CODTIPOMOVDET AND TMD.CODTIPOMOV =" + Conversions.ToString(codigo) + " ";
            try
            {
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                dr = cmd.ExecuteReader(CommandBehavior.CloseConnection);
            }
            catch (Exception e1)
            {
                // On failure null is returned and the connection is closed.
                Interaction.MsgBox(e1.ToString());
                dr = null;
                ser.Cerrar(ref sqlc);
            }
            finally
            {
            }
            // Callers must test for null before reading.
            return dr;
        }

    }

}
