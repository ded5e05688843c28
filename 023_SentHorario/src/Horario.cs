/*
 * Reads and edits employee work schedules (HORARIO rows) in SQL Server. DsRecorrerCodigo lists a
 * company's employees and DsRecorrerHorario lists one employee's schedule lines. Each fills and
 * returns a table that the instance keeps and clears on the next call. Insertar, Modificar and
 * Eliminar open the connection through ser, start a named ReadCommitted transaction and run one
 * parameterised statement on the shared cmd. They then write an audit entry through that same
 * command and commit, or roll back through Deshacer and return false. The connection, command, SQL
 * text and transaction are fields reused by every call, so calls on one instance must not overlap.
 */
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
        /// <summary>
        /// Passed by ref to ser.Abrir and ser.Cerrar, which may replace it, so each method binds
        /// cmd to whatever it holds after Abrir.
        /// </summary>
        private SqlConnection sqlc;
        private SqlCommand cmd;
        /// <summary>
        /// Set by each write method and read by Deshacer, which therefore acts on the transaction
        /// of the call in progress.
        /// </summary>
        private SqlTransaction myTrans;

        private string sql;

        /// <summary>
        /// The same table instances are handed back to callers on every call, so a caller still
        /// holding one sees its rows cleared by the next query.
        /// </summary>
        private DataTable dtCodigo;
        private DataTable dtDescripcion;
        private DataTable dtHorario;
        private SqlDataReader dr;
        private SqlDataAdapter da;

        /// <summary>
        /// The command and connection created here start empty; the connection gets its state from
        /// ser.Abrir before each use.
        /// </summary>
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
        /// <summary>
        /// Errors go to a message box instead of being thrown, and the table is returned anyway, so
        /// a failed query gives an empty or partial table rather than an exception.
        /// </summary>
        public DataTable DsRecorrerCodigo(long codigo)
        {
            dtCodigo.Rows.Clear();
            // Abrir runs before the try, so an error while opening reaches the caller.
            ser.Abrir(ref sqlc);
            sql = "";
            // The numeric CONVERT sorts '9' before '10'. LTRIM drops the leading space when
            // APELLIDO is empty: '' + ' ' + 'Ana' gives 'Ana'.
            sql = "SELECT CODEMPLEADO, NUMEMPLEADO, LTRIM(APELLIDO +' '+ NOMBRE) AS EMPLEADO FROM EMPLEADO WHERE CODEMPRESA = " + Conversions.ToString(codigo) + " ORDER BY CONVERT(NUMERIC,NUMEMPLEADO) ";
            try
            {
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                da = new SqlDataAdapter(cmd);
                da.Fill(dtCodigo);
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);
                ProjectData.ClearProjectError();
            }
            finally
            {
                // Runs after the message box too, so the connection is handed back to Cerrar on
                // every path through the try.
                ser.Cerrar(ref sqlc);
            }
            return dtCodigo;
        }
        /// <summary>
        /// The inner join drops schedule lines whose employee row no longer exists.
        /// </summary>
        public DataTable DsRecorrerHorario(long codigo)
        {
            dtHorario.Rows.Clear();
            ser.Abrir(ref sqlc);
            sql = "";
            // Dates come back as dd/mm/yyyy text (style 103) and times as hh:mi:ss text (style
            // 108), next to the raw time columns. NULLs become '' or 0, so an open-ended
            // FECHAHASTA reads as ''. For example, ENTRADAAM at 08:30 gives ENTRADASAM '08:30:00'.
            sql = " SELECT H.CODHORARIO AS CODIGO,  ISNULL(CONVERT(VARCHAR,H.FECHADESDE,103),'') AS FECHADESDE,  ISNULL(CONVERT(VARCHAR,H.FECHAHASTA,103),'') AS FECHAHASTA,  H.ENTRADAAM , ISNULL(CONVERT(VARCHAR, H.ENTRADAAM, 108),'') AS ENTRADASAM,  H.SALIDAAM, ISNULL(CONVERT(VARCHAR, H.SALIDAAM, 108),'') AS SALIDASAM,  H.ENTRADAPM, ISNULL(CONVERT(VARCHAR, H.ENTRADAPM, 108),'') AS ENTRADASPM,  H.SALIDAPM, ISNULL(CONVERT(VARCHAR, H.SALIDAPM, 108),'') AS SALIDASPM,  ISNULL(H.HORASLABORALES,0) AS HORAS, ISNULL(H.TIPOAUSENCIA,0) AS TIPOAUSENCIA   FROM HORARIO H INNER JOIN EMPLEADO E ON E.CODEMPLEADO = H.CODEMPLEADO  WHERE H.CODEMPLEADO = " + Conversions.ToString(codigo) + "";
            try
            {
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                da = new SqlDataAdapter(cmd);
                da.Fill(dtHorario);
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);
                ProjectData.ClearProjectError();
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
            return dtHorario;
        }

        /// <summary>
        /// Adds a schedule line for employee codigo: validity from fechadesde (dd/MM/yyyy) to
        /// fechahasta (empty: open-ended), the four clock times (their time of day is kept), the
        /// daily hours and whether the line marks an absence. The new CODHORARIO is MAX + 1.
        /// </summary>
        public bool Insertar(long codigo, string fechadesde, string fechahasta, DateTime entradaAM, DateTime salidaAM,
            DateTime entradaPM, DateTime salidaPM, string horas, bool tipoAusencia, long codUsuario, long codEmpresa)
        {
            // Abrir and BeginTransaction sit outside the try, so an error in either reaches the
            // caller instead of returning false.
            ser.Abrir(ref sqlc);
            myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarHorario");
            cmd.Connection = sqlc;
            // SqlClient refuses to run a command on a connection with a pending transaction unless
            // the command carries that transaction.
            cmd.Transaction = myTrans;
            try
            {
                // The key is computed in the same batch as the insert: an empty table gives 1, and
                // a current maximum of 41 gives 42.
                sql = "DECLARE @CODIGO AS NUMERIC(18) SET @CODIGO = (SELECT ISNULL(MAX(CODHORARIO), 0) + 1 FROM HORARIO) " +
                      "INSERT INTO HORARIO(CODHORARIO, CODEMPLEADO, FECHADESDE, FECHAHASTA, ENTRADAAM, SALIDAAM, ENTRADAPM, SALIDAPM, " +
                      "HORASLABORALES, TIPOAUSENCIA, CODUSUARIO, CODEMPRESA, FECGRA) VALUES (@CODIGO, @CODEMPLEADO, @FECHADESDE, @FECHAHASTA, " +
                      "@ENTRADAAM, @SALIDAAM, @ENTRADAPM, @SALIDAPM, @HORAS, @TIPO, @CODUSUARIO, @CODEMPRESA, GETDATE())";
                cmd.CommandText = sql;
                // Drops any parameters left on the shared command by an earlier call.
                cmd.Parameters.Clear();
                cmd.Parameters.AddWithValue("@CODEMPLEADO", codigo);
                Parametros(fechadesde, fechahasta, entradaAM, salidaAM, entradaPM, salidaPM, horas, tipoAusencia, codUsuario, codEmpresa);
                cmd.ExecuteNonQuery();
                // Cleared so the audit call gets the command still bound to the open transaction
                // but without this statement's parameters.
                cmd.Parameters.Clear();
                // The audit runs inside the try, so if it throws, the catch rolls back the insert
                // too. The three numeric flags are 1,0,0 here, 0,1,0 in Modificar and 0,0,1 in
                // Eliminar. An empty fechahasta prints as "hasta :" with nothing between.
                auditoria.InsertarTabla("HORARIO", "EMPLEADO " + funcion.Descripcion_Tabla("DOCUMENTOIDENTIDAD", "EMPLEADO", "CODEMPLEADO", Conversions.ToString(codigo), codEmpresa) + " - Horario -",
                    "Desde " + fechadesde + " hasta " + fechahasta + ": " + entradaAM.ToString("HH:mm") + "-" + salidaAM.ToString("HH:mm") + " " + entradaPM.ToString("HH:mm") + "-" + salidaPM.ToString("HH:mm"),
                    1, 0, 0, codUsuario, codEmpresa, cmd);
                // Only a Commit that completes leads to true; any earlier exception takes the
                // rollback path.
                myTrans.Commit();
                return true;
            }
            catch (Exception)
            {
                Deshacer("InsertarHorario");
                return false;
            }
            finally
            {
                // Also runs after a rollback, so the connection goes back to Cerrar whether the
                // call succeeded or not.
                ser.Cerrar(ref sqlc);
            }
        }

        /// <summary>Rewrites the schedule line codigo (CODHORARIO) with the values given, as Insertar takes them.</summary>
        public bool Modificar(long codigo, string fechadesde, string fechahasta, DateTime entradaAM, DateTime salidaAM,
            DateTime entradaPM, DateTime salidaPM, string horas, bool tipoAusencia, long codUsuario, long codEmpresa)
        {
            ser.Abrir(ref sqlc);
            myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarHorario");
            cmd.Connection = sqlc;
            cmd.Transaction = myTrans;
            try
            {
                sql = "UPDATE HORARIO SET FECHADESDE = @FECHADESDE, FECHAHASTA = @FECHAHASTA, ENTRADAAM = @ENTRADAAM, SALIDAAM = @SALIDAAM, " +
                      "ENTRADAPM = @ENTRADAPM, SALIDAPM = @SALIDAPM, HORASLABORALES = @HORAS, TIPOAUSENCIA = @TIPO, CODUSUARIO = @CODUSUARIO, " +
                      "FECGRA = GETDATE() WHERE CODHORARIO = @CODHORARIO AND CODEMPRESA = @CODEMPRESA";
                cmd.CommandText = sql;
                cmd.Parameters.Clear();
                cmd.Parameters.AddWithValue("@CODHORARIO", codigo);
                Parametros(fechadesde, fechahasta, entradaAM, salidaAM, entradaPM, salidaPM, horas, tipoAusencia, codUsuario, codEmpresa);
                // The affected-row count is ignored, so a codigo that matches nothing still
                // audits, commits and returns true.
                cmd.ExecuteNonQuery();
                cmd.Parameters.Clear();
                // The audit names the line by its number rather than by the employee's document.
                auditoria.InsertarTabla("HORARIO", "HORARIO " + Conversions.ToString(codigo),
                    "Desde " + fechadesde + " hasta " + fechahasta + ": " + entradaAM.ToString("HH:mm") + "-" + salidaAM.ToString("HH:mm") + " " + entradaPM.ToString("HH:mm") + "-" + salidaPM.ToString("HH:mm"),
                    0, 1, 0, codUsuario, codEmpresa, cmd);
                myTrans.Commit();
                return true;
            }
            catch (Exception)
            {
                Deshacer("ModificarHorario");
                return false;
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
        }

        /// <summary>
        /// Deletes the schedule line codHorario of employee codigo; the times and hours only go
        /// into the audit entry.
        /// </summary>
        public bool Eliminar(long codigo, long codHorario, DateTime entradaAM, DateTime salidaAM, DateTime entradaPM, DateTime salidaPM,
            string horas, long codUsuario, long codEmpresa)
        {
            ser.Abrir(ref sqlc);
            myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarHorario");
            cmd.Connection = sqlc;
            cmd.Transaction = myTrans;
            try
            {
                // Both keys must match, so a codHorario belonging to another employee is not
                // deleted. As in Modificar, no match still returns true.
                sql = "DELETE FROM HORARIO WHERE CODEMPLEADO = @CODEMPLEADO AND CODHORARIO = @CODHORARIO";
                cmd.CommandText = sql;
                cmd.Parameters.Clear();
                cmd.Parameters.AddWithValue("@CODEMPLEADO", codigo);
                cmd.Parameters.AddWithValue("@CODHORARIO", codHorario);
                cmd.ExecuteNonQuery();
                cmd.Parameters.Clear();
                // Built from the caller's values because the row is already gone. horas is copied
                // as text, so '8' gives '(8 horas)'.
                auditoria.InsertarTabla("HORARIO", "EMPLEADO " + funcion.Descripcion_Tabla("DOCUMENTOIDENTIDAD", "EMPLEADO", "CODEMPLEADO", Conversions.ToString(codigo), codEmpresa) + " - Horario -",
                    entradaAM.ToString("HH:mm") + "-" + salidaAM.ToString("HH:mm") + " " + entradaPM.ToString("HH:mm") + "-" + salidaPM.ToString("HH:mm") + " (" + horas + " horas)",
                    0, 0, 1, codUsuario, codEmpresa, cmd);
                myTrans.Commit();
                return true;
            }
            catch (Exception)
            {
                Deshacer("EliminarHorario");
                return false;
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
        }

        /// <summary>The values that Insertar and Modificar write, as parameters of the shared command.</summary>
        private void Parametros(string fechadesde, string fechahasta, DateTime entradaAM, DateTime salidaAM, DateTime entradaPM,
            DateTime salidaPM, string horas, bool tipoAusencia, long codUsuario, long codEmpresa)
        {
            // A null fechadesde is sent as '' because a parameter whose value is null is not sent
            // at all and the statement would fail.
            cmd.Parameters.AddWithValue("@FECHADESDE", fechadesde ?? "");
            // Null or empty stores NULL, which DsRecorrerHorario reads back as ''.
            cmd.Parameters.AddWithValue("@FECHAHASTA", string.IsNullOrEmpty(fechahasta) ? (object)DBNull.Value : fechahasta);
            cmd.Parameters.AddWithValue("@ENTRADAAM", entradaAM);
            cmd.Parameters.AddWithValue("@SALIDAAM", salidaAM);
            cmd.Parameters.AddWithValue("@ENTRADAPM", entradaPM);
            cmd.Parameters.AddWithValue("@SALIDAPM", salidaPM);
            // Conversions.ToDecimal parses under the current culture; '' or null gives 0, and text
            // such as 'x' throws, which the caller's catch turns into a rollback and false.
            cmd.Parameters.AddWithValue("@HORAS", string.IsNullOrEmpty(horas) ? 0m : Conversions.ToDecimal(horas));
            // Stored as 1 or 0, matching the 0 that ISNULL(TIPOAUSENCIA,0) supplies when reading.
            cmd.Parameters.AddWithValue("@TIPO", tipoAusencia ? 1 : 0);
            cmd.Parameters.AddWithValue("@CODUSUARIO", codUsuario);
            cmd.Parameters.AddWithValue("@CODEMPRESA", codEmpresa);
        }

        /// <summary>Undoes the named transaction; a failed rollback leaves the answer false all the same.</summary>
        private void Deshacer(string nombre)
        {
            try
            {
                // The name is the one given to BeginTransaction, so the whole transaction is
                // rolled back rather than a savepoint.
                myTrans.Rollback(nombre);
            }
            catch (Exception)
            {
            }
        }
    }
}
