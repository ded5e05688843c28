using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Data;
using System.Data.SqlClient;
using System.Management;
using System.Net.Security;
using System.Runtime.CompilerServices;
using BD;
using Funcion;
using VelneLin;

namespace SentHorario
{
    public class Horario
    {
        private Funcion.Funcion funcion;
        private VelneLin.Auditoria auditoria;
        private BD.ABD ser;
        private SqlConnection sqlc;
        private SqlCommand cmd;
        private SqlTransaction myTrans;

        private string sql;

        private DataTable dtCodigo;
        private DataTable dtDescripcion;
        private DataTable dtHorario;
        private SqlDataReader dr;
        private SqlDataAdapter da;

        public Horario()
        {
            funcion = new Funcion.Funcion();
            auditoria = new Auditoria();
            ser = new BD.ABD();
            this.dtCodigo = new DataTable("CODIGO");
            this.dtDescripcion = new DataTable("DESCRIPCION");
            this.dtHorario = new DataTable("HORARIO");
            cmd = new SqlCommand();
            sqlc = new SqlConnection();
        }

        /// <summary>
        /// Returns the MAC address of the first IP-enabled adapter that reports one, or an empty
        /// string when none does.
        /// </summary>
        private static string GetMacAddress()
        {
            string query = "SELECT * FROM Win32_NetworkAdapterConfiguration where IPEnabled = true";
            ManagementObjectSearcher managementObjectSearcher = new ManagementObjectSearcher(query);
            using (ManagementObjectCollection.ManagementObjectEnumerator enumerator = managementObjectSearcher.Get().GetEnumerator())
            {
                while (enumerator.MoveNext())
                {
                    ManagementObject managementObject = (ManagementObject)enumerator.Current;
                    string result = Conversions.ToString(managementObject["MacAddress"]);
                    if (result != null)
                    {
                        return result;
                    }
                }
            }
            return "";
        }
        public DataTable DsRecorrerCodigo(long codigo)
        {
            dtCodigo.Rows.Clear();
            ser.Abrir(ref sqlc);
            sql = "";
            // ORDER BY converts NUMEMPLEADO to NUMERIC so numbers sort by value (2 before 10), not
            // as text ("10" before "2"); any non-numeric NUMEMPLEADO makes the query fail.
            sql = "SELECT CODEMPLEADO, NUMEMPLEADO, LTRIM(APELLIDO +' '+ NOMBRE) AS EMPLEADO FROM EMPLEADO WHERE CODEMPRESA = " + Conversions.ToString(codigo) + " ORDER BY CONVERT(NUMERIC,NUMEMPLEADO) ";
            try
            {
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                da = new SqlDataAdapter(cmd);
                da.Fill(dtCodigo);
            }
            catch (Exception exception1)
            {
                ProjectData.SetProjectError(exception1);
                Exception exception = exception1;
                ProjectData.ClearProjectError();
            }
            finally
            {
                // Runs whether or not the fill succeeded, so the connection opened above is always
                // handed back to Cerrar.
                ser.Cerrar(ref sqlc);
            }
            return dtCodigo;
        }
        public DataTable DsRecorrerHorario(long codigo)
        {
            // Clearing rows first means each call replaces the previous result; the same DataTable
            // instance is returned every time, so a caller holding an earlier result sees it
            // overwritten.
            dtHorario.Rows.Clear();
            ser.Abrir(ref sqlc);
            sql = "";
            // Style 103 formats dates as dd/mm/yyyy and style 108 formats times as hh:mm:ss;
            // ISNULL turns missing values into empty strings, and missing hours or absence type
            // into 0.
            sql = " SELECT H.CODHORARIO AS CODIGO,  ISNULL(CONVERT(VARCHAR,H.FECHADESDE,103),'') AS FECHADESDE,  ISNULL(CONVERT(VARCHAR,H.FECHAHASTA,103),'') AS FECHAHASTA,  H.ENTRADAAM , ISNULL(CONVERT(VARCHAR, H.ENTRADAAM, 108),'') AS ENTRADASAM,  H.SALIDAAM, ISNULL(CONVERT(VARCHAR, H.SALIDAAM, 108),'') AS SALIDASAM,  H.ENTRADAPM, ISNULL(CONVERT(VARCHAR, H.ENTRADAPM, 108),'') AS ENTRADASPM,  H.SALIDAPM, ISNULL(CONVERT(VARCHAR, H.SALIDAPM, 108),'') AS SALIDASPM,  ISNULL(H.HORASLABORALES,0) AS HORAS, ISNULL(H.TIPOAUSENCIA,0) AS TIPOAUSENCIA   FROM HORARIO H INNER JOIN EMPLEADO E ON E.CODEMPLEADO = H.CODEMPLEADO  WHERE H.CODEMPLEADO = " + Conversions.ToString(codigo) + "";
            try
            {
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                da = new SqlDataAdapter(cmd);
                da.Fill(dtHorario);
            }
            catch (Exception exception1)
            {
                ProjectData.SetProjectError(exception1);
                Exception exception = exception1;
                Interaction.MsgBox(exception.ToString(), MsgBoxStyle.OkOnly, null);
                ProjectData.ClearProjectError();
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
            return dtHorario;
        }
    }
}
