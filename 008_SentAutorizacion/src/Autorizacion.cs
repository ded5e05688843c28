/*
 * Reads overtime authorization data from SQL Server into DataTables that live as instance fields.
 * Each public lookup clears its table and passes the shared connection to ser.Abrir. It then
 * points the one shared SqlCommand at a parameterized SELECT, fills the table through a new
 * SqlDataAdapter, and calls ser.Cerrar in finally. Each lookup returns the same table object on
 * every call, and the next call to that lookup empties it again. Because of this shared state,
 * calls on one instance should not overlap. GetMacAddress separately asks WMI for a network
 * adapter's MAC address.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Data;
using System.Data.SqlClient;
using System.Management;

namespace SentAutorizacion
{
    public class Autorizacion
    {
        private Funcion.Funcion funcion;
        private VelneLin.Auditoria auditoria;
        private BD.ABD ser;
        private SqlConnection sqlc;
        /// <summary>
        /// A single command object serves all three lookups, so each lookup resets its connection,
        /// text and parameters before running.
        /// </summary>
        private SqlCommand cmd;
        private SqlTransaction myTrans;
        private string sql;
        /// <summary>
        /// These tables are created once in the constructor and reused, never replaced.
        /// </summary>
        private DataTable dtCodigo;
        private DataTable dtAutorizacion;
        private DataTable dtDetalle;
        private SqlDataReader dr;
        private SqlDataAdapter da;
        private int i;
        private int ii;
        private string desde;
        private string hasta;
        private string opcion;
        private DataTable dttipo;
        private DataTable dtconcepto;

        public Autorizacion()
        {
            funcion = new Funcion.Funcion();
            auditoria = new VelneLin.Auditoria();
            ser = new BD.ABD();
            dtCodigo = new DataTable("CODIGO");
            dtAutorizacion = new DataTable("AUTORIZACION");
            dtDetalle = new DataTable("DETALLE");
            cmd = new SqlCommand();
            sqlc = new SqlConnection();
        }

        /// <summary>
        /// Walks the IP-enabled adapters and returns the first MacAddress that is not null, or an
        /// empty string when none qualifies.
        /// </summary>
        private static string GetMacAddress()
        {
            string searchQuery = "SELECT * FROM Win32_NetworkAdapterConfiguration where IPEnabled = true";
            var searchProcedure = new ManagementObjectSearcher(searchQuery);
            foreach (ManagementObject item in searchProcedure.Get())
            {
                string mac = Conversions.ToString(item["MacAddress"]);
                if (mac != null)
                    return mac;
            }

            return "";
        }

        /// <summary>
        /// Fills dtCodigo with the CODAUTORIZACION values whose CODEMPRESA equals codigo.
        /// </summary>
        public DataTable DsRecorrerCodigo(long codigo)
        {
            dtCodigo.Rows.Clear();
            ser.Abrir(ref sqlc);
            da = new SqlDataAdapter();
            sql = "";
            sql = "SELECT CODAUTORIZACION FROM AUTORIZACIONHSEXTRAS WHERE CODEMPRESA = @codigo ";
            try
            {
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                cmd.Parameters.Clear();
                // The parameter is typed from the long argument, so it is sent as a bigint.
                cmd.Parameters.AddWithValue("@codigo", codigo);
                da = new SqlDataAdapter(cmd);
                da.Fill(dtCodigo);
            }
            catch (Exception ex)
            {
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }

            return dtCodigo;
        }

        /// <summary>
        /// Returns the header rows for one authorization code, joined to EMPLEADO for the
        /// authorized person's number and name.
        /// </summary>
        public DataTable DsRecorrerAutorizacion(long codigo)
        {
            dtAutorizacion.Rows.Clear();
            ser.Abrir(ref sqlc);
            sql = "";
            // Style 103 formats dates as dd/mm/yyyy. TIPO is reported as 0 when null, but the CASE
            // reads the raw column, so a null TIPO or any value other than 0 or 1 gives a null
            // DESCRIPCION. For example, TIPO 1 gives EXTRAS NOCTURNAS.
            sql = "SELECT A.NUMAUTORIZACION, A.CODEMPLEADO AS CODEMPLEADO,   E.NUMEMPLEADO AS NUMAUTORIZADO, RTRIM(E.APELLIDO + ' ' + E.NOMBRE) AS AUTORIZADO,  CONVERT(VARCHAR(10), A.FECHADESDE, 103) AS FECHADESDE,  CONVERT(VARCHAR(10), A.FECHAHASTA, 103) AS FECHAHASTA,  ISNULL(A.TIPO,0) AS TIPO,  CASE (A.TIPO)  WHEN 0 THEN 'EXTRAS NORMAL'  WHEN 1 THEN 'EXTRAS NOCTURNAS'  END AS DESCRIPCION  FROM AUTORIZACIONHSEXTRAS A   INNER JOIN EMPLEADO E ON A.CODEMPLEADO = E.CODEMPLEADO  WHERE A.CODAUTORIZACION = @codigo ";
            try
            {
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                cmd.Parameters.Clear();
                cmd.Parameters.AddWithValue("@codigo", codigo);
                da = new SqlDataAdapter(cmd);
                da.Fill(dtAutorizacion);
            }
            catch (Exception ex)
            {
                // The full exception text is shown to the user, and the method still returns the
                // table.
                Interaction.MsgBox(ex.ToString(), Constants.vbOKOnly);
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }

            return dtAutorizacion;
        }

        /// <summary>
        /// Returns the employee detail rows of one authorization code, with each person's start and
        /// end hour.
        /// </summary>
        public DataTable DsRecorrerDetalle(long codigo)
        {
            dtDetalle.Rows.Clear();
            ser.Abrir(ref sqlc);
            sql = "";
            // Style 108 formats the times as hh:mi:ss, and a null time becomes an empty string
            // instead of DBNull.
            sql = " SELECT A.CODAUTORIZACIONDETALLE,  A.CODEMPLEADO, E.NUMEMPLEADO, LTRIM(E.APELLIDO +' '+ E.NOMBRE) AS EMPLEADO,  ISNULL(CONVERT(VARCHAR(10), A.DESDEHORA, 108), '') AS DESDEHORA,  ISNULL(CONVERT(VARCHAR(10), A.HASTAHORA, 108), '') AS HASTAHORA  FROM AUTORIZACIONHSEXTRASDETALLE A INNER JOIN EMPLEADO E ON E.CODEMPLEADO = A.CODEMPLEADO  WHERE A.CODAUTORIZACION = @codigo ";
            try
            {
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                cmd.Parameters.Clear();
                cmd.Parameters.AddWithValue("@codigo", codigo);
                da = new SqlDataAdapter(cmd);
                da.Fill(dtDetalle);
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.ToString(), Constants.vbOKOnly);
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }

            // A caller that keeps this reference will see it cleared by the next DsRecorrerDetalle
            // call.
            return dtDetalle;
        }
    }
}
