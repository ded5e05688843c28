/*
 * Reads branch (SUCURSAL) and zone rows from SQL Server into DataTables, keyed by a company or
 * branch code. Every query method follows one path: empty or create the target table, pass the
 * shared connection to ser.Abrir, build the SQL text, point the shared command at it, fill through
 * a new SqlDataAdapter, and call ser.Cerrar in finally. The connection, command, adapter and sql
 * string are instance fields reused by every method, so concurrent calls on one instance would
 * overwrite each other's command text. Errors are caught and cleared, so callers get an empty or
 * partial table instead of an exception.
 */
using BD;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Data;
using System.Data.SqlClient;
using System.Management;
 namespace SentSucursal
{

	public partial class Sucursal
	{

		private Funcion.Funcion funcion;
		private VelneLin.Auditoria auditoria;
		private ABD ser;
		private SqlConnection sqlc;
		private SqlCommand cmd;
		private SqlTransaction myTrans;
		private string sql;
		/// <summary>
		/// These three tables, and dtPatronal, are reused fields: each call clears and refills the
		/// same object, so a table a caller got earlier changes on the next call.
		/// </summary>
		private DataTable dtCodigo;
		private DataTable dtDescripcion;
		private DataTable dtZona;
		private DataTable dtPatronal;
		private SqlDataReader dr;
		private SqlDataAdapter da;
		/// <summary>
		/// sqlc starts without a connection string and is handed by ref to ser.Abrir before each
		/// query.
		/// </summary>
		public Sucursal()
		{
			funcion = new Funcion.Funcion();
			auditoria = new VelneLin.Auditoria();
			ser = new ABD();
			dtCodigo = new DataTable("CODIGO");
			dtDescripcion = new DataTable("DESCRIPCION");
			dtZona = new DataTable("ZONA");
			dtPatronal = new DataTable("PATRONAL");
			cmd = new SqlCommand();
			sqlc = new SqlConnection();
		}

		/// <summary>
		/// Queries WMI for IP-enabled adapters and returns the MacAddress of the first one where it
		/// is not null; with no such adapter it returns an empty string.
		/// </summary>
		private static string GetMacAddress()
		{
			string wmiQuery = "SELECT * FROM Win32_NetworkAdapterConfiguration where IPEnabled = true";
			ManagementObjectCollection.ManagementObjectEnumerator enu = null;
			try
			{
				ManagementObjectSearcher searcher = new ManagementObjectSearcher(wmiQuery);
				ManagementObjectCollection moc = searcher.Get();
				enu = moc.GetEnumerator();
				while (enu.MoveNext())
				{
					ManagementObject adapter = (ManagementObject)enu.Current;
					string macAddress = Conversions.ToString(adapter["MacAddress"]);
					if (macAddress != null)
					{
						return macAddress;
					}
				}
			}
			finally
			{
				// Runs even on the early return, so the WMI enumerator is always disposed.
				if (enu != null)
				{
					((IDisposable)enu).Dispose();
				}
			}
			return "";
		}

		public DataTable DsRecorrerCodigo(long codigo)
		{
			// Only rows are cleared; the columns from the first Fill remain and later fills add
			// rows to them.
			dtCodigo.Rows.Clear();
			ser.Abrir(ref sqlc);
			sql = "";
			sql = "SELECT CODSUCURSAL FROM SUCURSAL WHERE CODEMPRESA = " + Conversions.ToString(codigo) + "";

			try
			{
				cmd.Connection = sqlc;
				cmd.CommandText = sql;
				da = new SqlDataAdapter(cmd);
				da.Fill(dtCodigo);
			}
			catch (Exception ex)
			{
				// The error is recorded and then cleared with no message, so a failed query
				// returns the table with no rows.
				ProjectData.SetProjectError(ex);
				ProjectData.ClearProjectError();
			}
			finally
			{
				ser.Cerrar(ref sqlc);
			}
			return dtCodigo;
		}

		public DataTable DsRecorrerDescripcion(long codigo)
		{
			dtDescripcion.Rows.Clear();
			ser.Abrir(ref sqlc);
			sql = "";
			// ISNULL turns null columns into 0 or an empty string, and the LEFT OUTER JOIN keeps a
			// branch with no zone, giving DESZONA as ''.
			sql = "SELECT RTRIM(S.NUMSUCURSAL) AS NUMSUCURSAL, RTRIM(S.DESSUCURSAL) AS DESSUCURSAL, ISNULL(S.CODZONA,0) AS CODZONA, ISNULL(RTRIM(Z.DESZONA),'') AS DESZONA, ISNULL(S.CODLOCALIDAD,0) AS CODLOCALIDAD, ISNULL(RTRIM(S.DIRECCION),'') AS DIRECCION, ISNULL(RTRIM(S.TELEFONO),'') AS TELEFONO, ISNULL(RTRIM(S.NUMPATRONAL),'') AS PATRONAL, ISNULL(RTRIM(S.NUMPATRONALIPS),'') AS PATRONALIPS, ISNULL(S.TIPO,0)  AS TIPO, ISNULL(S.CODDISTRITO,0) AS CODDISTRITO, ISNULL(RTRIM(S.CODIGOACTIVIDAD),'') AS CODIGOACTIVIDAD, ISNULL(RTRIM(S.CODIGODPTO),'') AS CODIGODPTO FROM SUCURSAL S LEFT OUTER JOIN ZONA Z ON S.CODZONA = Z.CODZONA WHERE S.CODSUCURSAL = " + Conversions.ToString(codigo) + "";
			try
			{
				cmd.Connection = sqlc;
				cmd.CommandText = sql;
				da = new SqlDataAdapter(cmd);
				da.Fill(dtDescripcion);
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				// Unlike DsRecorrerCodigo, this method shows the full exception text in a message
				// box before clearing it.
				Interaction.MsgBox(ex.ToString());
				ProjectData.ClearProjectError();
			}
			finally
			{
				ser.Cerrar(ref sqlc);
			}
			return dtDescripcion;
		}

		public DataTable Zona(long codEmpresa, int tipo = 0)
		{
			dtZona.Rows.Clear();
			ser.Abrir(ref sqlc);
			sql = "";
			// With tipo 0 the description is the zone, country, department and city names joined
			// by " / "; the inner joins drop any zone whose city, department or country row is
			// missing.
			if (tipo == 0)
				sql = "SELECT (RTRIM(Z.DESZONA)+' / '+RTRIM(P.DESPAIS)+' / '+RTRIM(D.DESDEPARTAMENTO)+' / '+RTRIM(C.DESCIUDAD)) AS DESCRIPCION, Z.CODZONA AS CODIGO FROM ZONA Z INNER JOIN CIUDAD C ON Z.CODCIUDAD = C.CODCIUDAD INNER JOIN DEPARTAMENTO D ON C.CODDEPARTAMENTO = D.CODDEPARTAMENTO " + "INNER JOIN PAIS P ON D.CODPAIS = P.CODPAIS " + "LEFT OUTER JOIN SUCURSAL SP ON SP.CODSUCURSAL = CODSUCURSALPERTENECE " + "WHERE Z.CODEMPRESA = " + Conversions.ToString(codEmpresa) + " " + "ORDER BY Z.DESZONA";
			else
			{
				// Any other tipo returns only trimmed zone names, sorted by name.
				sql = "SELECT RTRIM(Z.DESZONA) AS DESCRIPCION, Z.CODZONA AS CODIGO FROM ZONA Z WHERE Z.CODEMPRESA = " + Conversions.ToString(codEmpresa) + " ORDER BY DESCRIPCION";
			}

			try
			{
				cmd.Connection = sqlc;
				cmd.CommandText = sql;
				da = new SqlDataAdapter(cmd);
				da.Fill(dtZona);
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				ProjectData.ClearProjectError();
			}
			finally
			{
				ser.Cerrar(ref sqlc);
			}
			return dtZona;
		}

		public DataTable Zona1(long codEmpresa)
		{
			// Uses a new local table, so unlike Zona the result is not changed by later calls.
			DataTable dt = new DataTable();
			dt.Rows.Clear();
			ser.Abrir(ref sqlc);
			sql = "";
			sql = "SELECT RTRIM(Z.DESZONA) AS DESCRIPCION, Z.CODZONA AS CODIGO FROM ZONA Z WHERE Z.CODEMPRESA = " + Conversions.ToString(codEmpresa) + " ORDER BY DESCRIPCION";
			try
			{
				cmd.Connection = sqlc;
				cmd.CommandText = sql;
				da = new SqlDataAdapter(cmd);
				da.Fill(dt);
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				ProjectData.ClearProjectError();
			}
			finally
			{
				ser.Cerrar(ref sqlc);
			}
			return dt;
		}

		public DataTable Zona2(long codEmpresa)
		{
			DataTable dt = new DataTable();
			dt.Rows.Clear();
			ser.Abrir(ref sqlc);
			sql = "";
			// Same query as Zona1 and Zona with a nonzero tipo.
			sql = "SELECT RTRIM(Z.DESZONA) AS DESCRIPCION, Z.CODZONA AS CODIGO FROM ZONA Z WHERE Z.CODEMPRESA = " + Conversions.ToString(codEmpresa) + " ORDER BY DESCRIPCION";
			try
			{
				cmd.Connection = sqlc;
				cmd.CommandText = sql;
				da = new SqlDataAdapter(cmd);
				da.Fill(dt);
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				ProjectData.ClearProjectError();
			}
			finally
			{
				ser.Cerrar(ref sqlc);
			}
			return dt;
		}

		public DataTable NumPatronalIps(long Codempresa, string Numero)
		{
			dtPatronal.Rows.Clear();
			ser.Abrir(ref sqlc);
			// The company code is put into the text, while the patronal number goes in as the
			// @NUMERO parameter.
			sql = "SELECT DISTINCT(CODSUCURSAL) AS CODSUCURSAL FROM SUCURSAL WHERE CODEMPRESA =  " + Conversions.ToString(Codempresa) + " AND NUMPATRONALIPS = @NUMERO ORDER BY CODSUCURSAL ";
			try
			{
				cmd.Connection = sqlc;
				cmd.CommandText = sql;
				cmd.Parameters.Clear();
				// A null Numero is sent as an empty string, which matches only rows whose
				// NUMPATRONALIPS is exactly ''.
				cmd.Parameters.AddWithValue("@NUMERO", Numero ?? "");
				da = new SqlDataAdapter(cmd);
				da.Fill(dtPatronal);
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Interaction.MsgBox(ex.ToString());
				ProjectData.ClearProjectError();
			}
			finally
			{
				// Clearing here keeps @NUMERO off the shared command, which the other methods
				// reuse without clearing parameters.
				cmd.Parameters.Clear();
				ser.Cerrar(ref sqlc);
			}
			return dtPatronal;
		}
	}
}
