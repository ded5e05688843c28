/*
 * Stores, changes, deletes and lists monthly hour totals for employees in the HORATOTALMES table,
 * and lists the employees of a company. Each write method opens the shared connection through
 * ser.Abrir, starts a named ReadCommitted transaction and runs its SQL. It then passes the same
 * command to auditoria.InsertarTabla, so the audit record is written on that connection and
 * transaction, before committing or rolling back. The connection, command, transaction and result
 * tables are instance fields shared by every method, so one instance must not run two calls at
 * once. Errors inside the try blocks come back as false or as an empty or partial table instead of
 * being thrown.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using Microsoft.VisualBasic;
namespace SentHoraTotalMes
{
	public class HoraTotalMes
	{
		//Declarando Variables
		private Funcion.Funcion funcion = new Funcion.Funcion();
		private VelneLin.Auditoria auditoria = new VelneLin.Auditoria();
		private BD.ABD ser = new BD.ABD();
		/// <summary>
		/// Opened at the start of each public method and closed in its finally block through
		/// ser.Cerrar.
		/// </summary>
		private SqlConnection sqlc = new SqlConnection();
		private SqlCommand cmd = new SqlCommand();
		private SqlTransaction myTrans;
		private string sql;
		/// <summary>
		/// Each listing method clears and refills the same DataTable object, so a table returned
		/// earlier changes on the next call.
		/// </summary>
		private DataTable dtCodigo = new DataTable("CODIGO");
		private DataTable dtDescripcion = new DataTable("DESCRIPCION");
		private DataTable dtHorario = new DataTable("TOTALHORAMES");
		private SqlDataReader dr;
		private SqlDataAdapter da;

		/// <summary>
		/// Turns null, an empty string or the literal text "NULL" into DBNull.Value, so the column
		/// is written as SQL NULL. Any other string is passed unchanged for SQL Server to convert,
		/// for example "7.5" into a numeric column.
		/// </summary>
		private static object ValorNumerico(string valor)
		{
			if (valor == null || valor == "" || valor == "NULL")
				return DBNull.Value;
			return valor;
		}

		public bool Insertar(long codigo, string fechadesde, long coddepartamento, long CODDIVISION, string CODSUCURSAL, long codUsuario, long codEmpresa, string mes, string año, string TOTALHORAMES, string TOTALdiaMES, string totalsal)
		{
			ser.Abrir(ref sqlc);
			// The transaction name must match the one given to Rollback in the catch block below.
			myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarTotalHoraMes");
			cmd.Connection = sqlc;
			cmd.Transaction = myTrans;

			// Only the hour total gets this: "7,5" becomes "7.5" so it converts as a number. A
			// null value throws here, before the try, while the transaction is already open.
			TOTALHORAMES = TOTALHORAMES.Replace(",",".");

            // Turning empty input into "NULL" means ValorNumerico stores SQL NULL for it.
            if (TOTALHORAMES == "")
                TOTALHORAMES = "NULL";

            if (TOTALdiaMES == "")
                TOTALdiaMES = "NULL";

            if (totalsal == "")
                totalsal = "NULL";

            bool functionReturnValue = false;
			try
			{
				sql = "";
                // The new key is MAX(CODHORATOTALMES) + 1, computed in the same batch as the
                // INSERT, so an empty table gives 1 and a maximum of 41 gives 42. The numeric
                // codes are joined into the SQL text, while the string values travel as
                // parameters.
                sql = "DECLARE @CODIGO AS NUMERIC(18) " +
                      "SET @CODIGO = (SELECT ISNULL(MAX(CODHORATOTALMES), 0) + 1 FROM HORATOTALMES) " +
                      "INSERT INTO HORATOTALMES(CODHORATOTALMES, CODEMPLEADO, MES,ANHIO,TOTALHORAMES,TOTALDIAMES, CODDEPARTAMENTO, CODDIVISION,CODSUSCURSAL,TOTALSALARIO,CODUSUARIO,CODEMPRESA, FECGRA) VALUES(@CODIGO, " + codigo + ", @MES, @ANHIO ,  @TOTALHORAMES , @TOTALDIAMES , " + coddepartamento + ", " + CODDIVISION + ", @CODSUCURSAL, @TOTALSALARIO, " + codUsuario + " , " + codEmpresa  + ", GETDATE()) ";
                cmd.CommandText = sql;
				// The command object is shared, so parameters left from an earlier call must be
				// removed before adding these names again.
				cmd.Parameters.Clear();
				cmd.Parameters.AddWithValue("@MES", (object)mes ?? DBNull.Value);
				cmd.Parameters.AddWithValue("@ANHIO", (object)año ?? DBNull.Value);
				cmd.Parameters.AddWithValue("@TOTALHORAMES", ValorNumerico(TOTALHORAMES));
				cmd.Parameters.AddWithValue("@TOTALDIAMES", ValorNumerico(TOTALdiaMES));
				cmd.Parameters.AddWithValue("@CODSUCURSAL", ValorNumerico(CODSUCURSAL));
				cmd.Parameters.AddWithValue("@TOTALSALARIO", ValorNumerico(totalsal));
				cmd.ExecuteNonQuery();
				// Cleared before the audit call, which reuses this command and therefore the same
				// connection and transaction.
				cmd.Parameters.Clear();
				// The three flag arguments are 1, 0, 0 here, 0, 1, 0 in Modificar and 0, 0, 1 in
				// Eliminar.
				auditoria.InsertarTabla("HORATOTALMES", "EMPLEADO " + funcion.Descripcion_Tabla("DOCUMENTOIDENTIDAD", "EMPLEADO", "CODEMPLEADO", codigo.ToString(), codEmpresa) + " - Total de Hora del mes -", "Fecha = " + fechadesde + " es el total hora del mes del empleado codigo" + codigo + " de la division codigo = " + CODDIVISION  + " departamento codigo = " + coddepartamento + " de la sucursal codigo " + CODSUCURSAL + " guardado por el usuario codigo " + codUsuario, 1, 0, 0, codUsuario, codEmpresa, cmd);
				myTrans.Commit();
				functionReturnValue = true;
			}
			catch (Exception e)
			{
				try
				{
					myTrans.Rollback("InsertarTotalHoraMes");
				}
				catch (Exception ex)
				{
					// Both paths return false whether or not the rollback itself failed.
					if (myTrans.Connection != null)
					{
						return false;
					}
				}
				return false;
			}
			finally
			{
				ser.Cerrar(ref sqlc);
			}

			return functionReturnValue;
		}
		public bool Modificar(long codHoraTotalMes, string fechadesde, long coddepartamento, long CODDIVISION, string CODSUCURSAL, long codUsuario, long codEmpresa, string mes, string año, string TOTALHORAMES, string TOTALdiaMES,string TOTALSAL)
		{
			ser.Abrir(ref sqlc);
			myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarTotalHoraMes");
			cmd.Connection = sqlc;
			cmd.Transaction = myTrans;
            TOTALHORAMES = TOTALHORAMES.Replace(",", "."); 
            if (TOTALHORAMES == "")
                TOTALHORAMES = "NULL";

            if (TOTALdiaMES == "")
                TOTALdiaMES = "NULL";

            if (TOTALSAL == "")
                TOTALSAL = "NULL";

            bool functionReturnValue = false;
			try
			{
				sql = "";
				sql = "UPDATE HORATOTALMES ";
				// Only the row with the given CODHORATOTALMES key changes. CODEMPLEADO and
				// CODEMPRESA keep their stored values.
				sql = sql + " SET MES = @MES, ANHIO = @ANHIO, TOTALHORAMES = @TOTALHORAMES, TOTALDIAMES = @TOTALDIAMES, CODDEPARTAMENTO = " + coddepartamento + ", CODDIVISION = " + CODDIVISION + ", CODSUSCURSAL = @CODSUCURSAL, TOTALSALARIO = @TOTALSALARIO, CODUSUARIO = " + codUsuario + ", FECGRA = GETDATE() WHERE CODHORATOTALMES = " + codHoraTotalMes;
				cmd.CommandText = sql;
				cmd.Parameters.Clear();
				cmd.Parameters.AddWithValue("@MES", (object)mes ?? DBNull.Value);
				cmd.Parameters.AddWithValue("@ANHIO", (object)año ?? DBNull.Value);
				cmd.Parameters.AddWithValue("@TOTALHORAMES", ValorNumerico(TOTALHORAMES));
				cmd.Parameters.AddWithValue("@TOTALDIAMES", ValorNumerico(TOTALdiaMES));
				cmd.Parameters.AddWithValue("@CODSUCURSAL", ValorNumerico(CODSUCURSAL));
				cmd.Parameters.AddWithValue("@TOTALSALARIO", ValorNumerico(TOTALSAL));
				cmd.ExecuteNonQuery();
				cmd.Parameters.Clear();
				auditoria.InsertarTabla("HORATOTALMES", "EMPLEADO " + funcion.Descripcion_Tabla("DOCUMENTOIDENTIDAD", "EMPLEADO", "CODEMPLEADO", codHoraTotalMes.ToString(), codEmpresa) + " - Total de Hora del mes -", "Fecha = " + fechadesde + " es el total hora del mes del empleado codigo" + codHoraTotalMes + " de la division codigo = " + CODDIVISION  + " departamento codigo = " + coddepartamento + " de la sucursal codigo " + CODSUCURSAL + " guardado por el usuario codigo " + codUsuario, 0, 1, 0, codUsuario, codEmpresa, cmd);
				myTrans.Commit();
				functionReturnValue = true;
			}
			catch (Exception e)
			{
				try
				{
					myTrans.Rollback("ModificarTotalHoraMes");
				}
				catch (Exception ex)
				{
					if (myTrans.Connection != null)
					{
						return false;
					}
				}
				// Unlike Insertar and Eliminar, this method shows the full exception text to the
				// user before returning false.
				Interaction.MsgBox(e.ToString());
				return false;
			}
			finally
			{
				ser.Cerrar(ref sqlc);
			}

			return functionReturnValue;
		}
		/// <summary>
		/// If codHoraTotalMes is 0, every row of employee codigo is deleted. Otherwise codHoraTotalMes is
		/// used as the CODHORATOTALMES key of a single row.
		/// </summary>
		public bool Eliminar(long codigo, long codHoraTotalMes, long coddepartamento, long CODDIVISION, string CODSUCURSAL, long codUsuario, long codEmpresa)
		{
			ser.Abrir(ref sqlc);
			myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarTotalHoraMes");
			cmd.Connection = sqlc;
			cmd.Transaction = myTrans;
			bool functionReturnValue = false;
			try
			{
				// In both branches the audit record is written before the DELETE runs. Both happen
				// in one transaction, so a failed delete also rolls back the audit record.
				if (codHoraTotalMes == 0)
				{
					sql = "";
					sql = "DELETE FROM HORATOTALMES WHERE CODEMPLEADO = " + codigo + " ";
							auditoria.InsertarTabla("Total Hora Mes", "EMPLEADO " + funcion.Descripcion_Tabla("DOCUMENTOIDENTIDAD", "EMPLEADO", "CODEMPLEADO", codigo.ToString(), codEmpresa) + " - Total Hora Mes ", "", 0, 0, 1, codUsuario, codEmpresa, cmd);
				}
				else
				{
					sql = "";
					sql = "DELETE FROM HORATOTALMES WHERE CODHORATOTALMES = " + codHoraTotalMes + " ";
					auditoria.InsertarTabla("HORATOTALMES", "EMPLEADO " + funcion.Descripcion_Tabla("DOCUMENTOIDENTIDAD", "EMPLEADO", "CODEMPLEADO", codigo.ToString(), codEmpresa) + " - Total de Hora del mes -", "Fecha = " + codHoraTotalMes + " es el total hora del mes del empleado codigo" + codigo + " de la division codigo = " + CODDIVISION  + " departamento codigo = " + coddepartamento + " de la sucursal codigo " + CODSUCURSAL + " guardado por el usuario codigo " + codUsuario, 0, 0, 1, codUsuario, codEmpresa, cmd);
				}
				// No parameters are set here, so the whole statement comes from the text built
				// above.
				cmd.CommandText = sql;
				cmd.ExecuteNonQuery();
				myTrans.Commit();
				functionReturnValue = true;
			}
			catch (Exception e)
			{
				try
				{
					myTrans.Rollback("EliminarTotalHoraMes");
				}
				catch (Exception ex)
				{
					if (myTrans.Connection != null)
					{
						return false;
					}
				}
				return false;
			}
			finally
			{
				ser.Cerrar(ref sqlc);
			}

			return functionReturnValue;
		}
		/// <summary>
		/// Only employees with CODTIPOSALARIO = 3 are listed.
		/// </summary>
		public DataTable DsRecorrerCodigo(long codEmpresa)
		{
			// Clearing first stops rows from the previous call from piling up in the shared table.
			dtCodigo.Rows.Clear();//LIMPIANDO TABLA
			ser.Abrir(ref sqlc);
			sql = "";
			// Converting NUMEMPLEADO to a number sorts "9" before "10". A value that cannot be
			// converted makes the query fail.
			sql = "SELECT CODEMPLEADO, NUMEMPLEADO, LTRIM(APELLIDO +' '+ NOMBRE) AS EMPLEADO FROM EMPLEADO WHERE CODEMPRESA = " + codEmpresa + " AND CODTIPOSALARIO = 3 ORDER BY CONVERT(NUMERIC,NUMEMPLEADO) ";
			try
			{
				cmd.Connection = sqlc;
				cmd.CommandText = sql;
				da = new SqlDataAdapter(cmd);
				// Any error is swallowed by the empty catch, and the caller gets whatever Fill
				// loaded, usually no rows.
				da.Fill(dtCodigo);
			}
			catch (Exception e)
			{
			}
			finally
			{
				ser.Cerrar(ref sqlc);
			}
			return dtCodigo;
		}
		
		public DataTable DsRecorrerTotalHoraMes(long codigo)
		{
            dtHorario.Rows.Clear();
			ser.Abrir(ref sqlc);
			sql = "";
            // ISNULL shows missing totals as 0. The INNER JOIN leaves out rows whose CODEMPLEADO
            // has no match in EMPLEADO, and the salary column is inside a SQL comment, so it is
            // not returned.
            sql =    " SELECT CODHORATOTALMES AS CODIGO,  MES as MES ,  ANHIO as ANHIO,  ISNULL(H.TOTALHORAMES,0) AS CANTIDAD,   ISNULL(H.TOTALDIAMES,0) as TOTALDIAMES /* ,ISNULL(H.TOTALSALARIO,0) as TOTALsal*/ FROM HORATOTALMES H   INNER JOIN EMPLEADO E ON E.CODEMPLEADO = H.CODEMPLEADO   WHERE H.CODEMPLEADO = " + codigo + "";
			try
			{
				cmd.Connection = sqlc;
				cmd.CommandText = sql;
				da = new SqlDataAdapter(cmd);
				da.Fill(dtHorario);
			}
			catch (Exception e)
			{
                        // The error is shown to the user and the cleared, possibly partly filled
                        // table is still returned.
                        Interaction.MsgBox(e.ToString());
            }
			finally
			{
				ser.Cerrar(ref sqlc);
			}
			return dtHorario;
		}

    }
}
