/*
 * Reads payroll settlement data from SQL Server for final-settlement processing: settlement codes
 * per company, a settlement's header and detail lines, salary amounts valid on a date, and salary
 * movements in a date range. Every query method follows the same pattern: open the shared
 * connection through ser, point the shared command at it, run one SQL text, close the connection
 * in finally, and return a value or a table. All methods share one SqlCommand, one SqlConnection
 * and a few DataTables held in fields, so calls must not overlap on the same instance. Query
 * errors are caught inside each method, and a default value or a partly filled table is returned.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Management;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;


namespace SentLiquidacionFinal
{
    public partial class LiquidacionFinal
    {
        Funcion.Funcion funcion;
        VelneLin.Auditoria auditoria;
        BD.ABD ser;
        /// <summary>
        /// Connection and command shared by all query methods; each method re-targets cmd at sqlc
        /// and replaces CommandText before running.
        /// </summary>
        SqlConnection sqlc;
        SqlCommand cmd;
        SqlTransaction myTrans;
        string sql;
        /// <summary>
        /// These tables are created once and returned by reference, so a later call to the same
        /// method clears the rows a caller may still be holding.
        /// </summary>
        DataTable dtCodigo, dtMovimiento, dtDetalle, dtPrestamo, dtFinal;
        SqlDataReader dr;
        SqlDataAdapter da;
        int i, ii;
        string dias, horas, importe;
        decimal total;
        DataTable dttipo, dtconcepto;

        /// <summary>
        /// Asks WMI for IP-enabled network adapters and returns the MacAddress of the first one
        /// whose value is not null; returns an empty string when no adapter qualifies.
        /// </summary>
        private static string GetMacAddress()
        {
            string query = "SELECT * FROM Win32_NetworkAdapterConfiguration where IPEnabled = true";
            using (ManagementObjectSearcher adapterQuery = new ManagementObjectSearcher(query))
            {
                using (ManagementObjectCollection adapterConfigurations = adapterQuery.Get())
                {
                    foreach (ManagementObject adapterConfiguration in adapterConfigurations)
                    {
                        string macAddress = Conversions.ToString(adapterConfiguration["MacAddress"]);
                        if (macAddress != null)
                        {
                            return macAddress;
                        }
                    }

                    return "";
                }
            }
        }

        /// <summary>
        /// Builds the helper objects and the named result tables up front, so the query methods
        /// only clear and refill them.
        /// </summary>
        public LiquidacionFinal()
        {
            funcion = new Funcion.Funcion();
            auditoria = new VelneLin.Auditoria();
            ser = new BD.ABD();
            dtCodigo = new DataTable("CODIGO");
            dtMovimiento = new DataTable("MOVIMIENTO");
            dtDetalle = new DataTable("DETALLE");
            dtFinal = new DataTable("FINAL");
            dtPrestamo = new DataTable("PRESTAMO");
            cmd = new SqlCommand();
            sqlc = new SqlConnection();
        }

        /// <summary>
        /// Returns the CODLIQUIDACION of every settlement row for the company code; unlike the
        /// other methods, a query error is swallowed without a message box, and the table may then
        /// be empty.
        /// </summary>
        public DataTable DsRecorrerCodigo(long codigo)
        {
            // Fill appends rows, so clearing first keeps rows from an earlier call out of this
            // result.
            dtCodigo.Rows.Clear();
            ser.Abrir(ref sqlc);
            da = new SqlDataAdapter();
            sql = "";
            sql = "SELECT CODLIQUIDACION AS CODLIQUIDACION FROM LIQUIDACIONSUELDO " + " WHERE CODEMPRESA = " + Conversions.ToString(codigo) + " ";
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
                ProjectData.ClearProjectError();
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
            return dtCodigo;
        }

        /// <summary>
        /// Loads one settlement's header joined to employee, branch, department, position and
        /// currency; because every join is INNER, a settlement missing any of those links yields no
        /// row.
        /// </summary>
        public DataTable DsRecorrerMovimiento(long codigo)
        {
            dtMovimiento.Rows.Clear();
            ser.Abrir(ref sqlc);
            sql = "";
            // Dates come back as dd/mm/yyyy text (style 103), and NULL columns become '' or 0, so
            // callers can read every column without DBNull checks.
            sql = " SELECT ISNULL(L.CODEMPLEADO,0) AS CODEMPLEADO, ISNULL(E.CODLIQUIDACION,0) AS CODLIQUIDACION, " + " ISNULL(RTRIM(E.NUMEMPLEADO ),'') AS NUMEMPLEADO, " + " ISNULL(RTRIM(E.APELLIDO),'') + ' ' + ISNULL(RTRIM(E.NOMBRE),'') AS EMPLEADO, " + " ISNULL(RTRIM(SS.DESSUCURSAL),'') AS DESSUCURSAL, ISNULL(RTRIM(DE.DESDEPARTAMENTO),'') AS DESDEPARTAMENTO, ISNULL(RTRIM(C.DESCARGO),'') AS DESCARGO, " + " ISNULL(CONVERT(VARCHAR(10),L.FECHAINGRESO,103),'') AS FECHAINGRESO, " + " ISNULL(CONVERT(VARCHAR(10),L.FECHASALIDA,103),'') AS FECHASALIDA, " + " ISNULL(CONVERT(VARCHAR(10),L.FECHALIQUIDACION,103),'') AS FECHALIQUIDACION, " + " ISNULL(L.ANTIGUEDAD,0) AS ANTIGUEDAD, ISNULL(L.PROMEDIO,0) AS PROMEDIO, " + " ISNULL(RTRIM(L.FUNCION),'') AS FUNCION, ISNULL(RTRIM(L.MOTIVOSALIDA),'') AS MOTIVOSALIDA, " + " ISNULL(RTRIM(L.OBS1),'') AS OBS1, ISNULL(RTRIM(L.OBS2),'') AS OBS2, ISNULL(RTRIM(L.OBS3),'') AS OBS3, " + " ISNULL(RTRIM(L.PREPARO),'') AS PREPARO, ISNULL(RTRIM(L.REVISO),'') AS REVISO, " + " ISNULL(RTRIM(L.CODMONEDA),'') AS CODMONEDA, ISNULL(RTRIM(M.NUMMONEDA),'') AS NUMMONEDA, ISNULL(RTRIM(M.DESMONEDA),'') AS DESMONEDA, " + " ISNULL(RTRIM(L.COTIZACION1),'') AS COTIZACION1, ISNULL(RTRIM(L.COTIZACION2),'') AS COTIZACION2 " + " FROM LIQUIDACIONSUELDO L " + " INNER JOIN EMPLEADO E ON L.CODEMPLEADO = E.CODEMPLEADO " + " INNER JOIN SUCURSAL SS ON E.CODSUCURSAL = SS.CODSUCURSAL " + " INNER JOIN DEPARTAMENTOEMPRESA " + " DE ON E.CODDEPARTAMENTO " + " = DE.CODDEPARTAMENTO " + " INNER JOIN CARGO C ON E.CODCARGO = C.CODCARGO " + " INNER JOIN MONEDA M ON L.CODMONEDA = M.CODMONEDA " + " WHERE L.CODLIQUIDACION = " + Conversions.ToString(codigo) + " ";
            try
            {
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                da = new SqlDataAdapter(cmd);
                da.Fill(dtMovimiento);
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
            return dtMovimiento;
        }

        /// <summary>
        /// Loads the detail lines of one settlement with each line's movement-type data; TIPO is
        /// the type's SUMARESTA, and rows are ordered by it descending.
        /// </summary>
        public DataTable DsRecorrerDetalle(long codigo)
        {
            dtDetalle.Rows.Clear();
            ser.Abrir(ref sqlc);
            sql = "";
            sql = " SELECT LD.CODLIQUIDACIONDETALLE, " + " ISNULL(LTRIM(RTRIM(LD.DESCRIPCION)),'') AS DESCRIPCION, " + " ISNULL(TM.SUMARESTA,0) AS TIPO, " + " ISNULL(LD.CODTIPOMOV,0) AS CODTIPOMOV, " + " ISNULL(RTRIM(TM.NUMTIPOMOV),'') AS NUMTIPOMOV, " + " ISNULL(CONVERT(VARCHAR(10), LD.FECHADESDE, 103), '') AS FECHADESDE, " + " ISNULL(CONVERT(VARCHAR(10), LD.FECHAHASTA, 103), '') AS FECHAHASTA, " + " ISNULL(LD.DIAS,0) AS DIAS, ISNULL(LD.IMPORTEDIARIO,0) AS IMPORTEDIARIO, " + " ISNULL(LD.IMPONIBLE,0) AS IMPONIBLE, ISNULL(LD.IMPORTE,0) AS IMPORTE " + " FROM LIQUIDACIONSUELDODETALLE LD " + " INNER JOIN LIQUIDACIONSUELDO LS ON LD.CODLIQUIDACION = LS.CODLIQUIDACION " + " INNER JOIN TIPOMOVIMIENTOSUELDO TM ON LD.CODTIPOMOV = TM.CODTIPOMOV " + " WHERE LS.CODLIQUIDACION = " + Conversions.ToString(codigo) + " " + " ORDER BY TIPO DESC ";
            try
            {
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                da = new SqlDataAdapter(cmd);
                da.Fill(dtDetalle);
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
            return dtDetalle;
        }

        /// <summary>
        /// Returns the salary amount that applies to a movement type for an employee on a given
        /// date, or 0 when nothing matches or the query fails.
        /// </summary>
        public decimal RecuperaImporte(long empleado, long movimiento, string fecha)
        {
            ser.Abrir(ref sqlc);
            sql = "";
            // The type's flags are tested in order (minimum, basic, total, none), so the first
            // flag set wins. Minimum and basic both read the single TIPOSALARIO = 1 salary; total
            // sums every salary valid on the date. A NULL FECHAVIGENCIAHASTA counts as still
            // valid. Example: valid rows of 1000 (type 1) and 200 (another type) give 1000 for
            // basic and 1200 for total. An unknown CODTIPOMOV leaves @TIPO NULL, which falls to
            // ELSE 0.
            sql = " /*DEFINICION DE TIPO " + " 0 = MINIMO " + " 1 = BASICO " + " 2 = TOTAL " + " 3 = NINGUNO */ " + " DECLARE @TIPO AS NUMERIC(9), " + " @CODEMPLEADO AS NUMERIC(18), " + " @CODTIPOMOV AS NUMERIC(18), " + " @FECHAMOV AS DATETIME " + " SET @CODEMPLEADO = " + Conversions.ToString(empleado) + " " + " SET @CODTIPOMOV = " + Conversions.ToString(movimiento) + " " + " SET @FECHAMOV = CAST(@FECHA AS DATETIME) " + " SET @TIPO = (SELECT CASE " + " WHEN SALARIOMINIMO = 1 THEN " + " 0 " + " WHEN SALARIOBASICO = 1 THEN " + " 1 " + " WHEN TOTALSALARIO = 1 THEN " + " 2 " + " WHEN NINGUNO = 1 THEN 3 " + " ELSE 3 END " + " FROM TIPOMOVIMIENTOSUELDO WHERE CODTIPOMOV = @CODTIPOMOV) " + " SELECT ISNULL((CASE @TIPO " + " WHEN 0 THEN (SELECT ISNULL(IMPORTE, 0) FROM SALARIO " + " WHERE CODEMPLEADO = @CODEMPLEADO " + " AND TIPOSALARIO = 1 " + " AND @FECHAMOV >= FECHAVIGENCIADESDE " + " AND @FECHAMOV <= ISNULL(FECHAVIGENCIAHASTA, @FECHAMOV)) " + " WHEN 1 THEN (SELECT ISNULL(IMPORTE, 0) FROM SALARIO " + " WHERE CODEMPLEADO = @CODEMPLEADO " + " AND TIPOSALARIO = 1 " + " AND @FECHAMOV >= FECHAVIGENCIADESDE " + " AND @FECHAMOV <= ISNULL(FECHAVIGENCIAHASTA, @FECHAMOV)) " + " WHEN 2 THEN (SELECT ISNULL(SUM(IMPORTE), 0) FROM SALARIO " + " WHERE CODEMPLEADO = @CODEMPLEADO " + " AND @FECHAMOV >= FECHAVIGENCIADESDE " + " AND @FECHAMOV <= ISNULL(FECHAVIGENCIAHASTA, @FECHAMOV)) " + " ELSE 0 " + " END), 0)AS IMPORTE";
            decimal value = default(decimal);
            try
            {
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                cmd.Parameters.Clear();
                // The date is sent as text and converted by CAST on the server, so it is read
                // under the session's date format; null is sent as an empty string.
                cmd.Parameters.Add("@FECHA", SqlDbType.VarChar).Value = fecha ?? string.Empty;
                dr = cmd.ExecuteReader();
                // HasRows guards the Read; the outer ISNULL makes the single result row non-NULL,
                // so ToDecimal does not receive DBNull.
                if (dr.HasRows)
                {
                    dr.Read();
                    value = Conversions.ToDecimal(dr["IMPORTE"]);
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);
                // On failure, such as a basic or minimum lookup matching more than one salary row,
                // the result is reset to 0 after the message.
                value = default(decimal);
                ProjectData.ClearProjectError();
            }
            finally
            {
                // The reader is closed before the connection so the shared command can run another
                // reader on the next call.
                if (dr != null)
                {
                    dr.Close();
                }
                ser.Cerrar(ref sqlc);
            }
            return value;
        }

        /// <summary>
        /// Returns each movement-detail line for the employee within the company whose movement
        /// date falls between Inicio and Fin inclusive, with the movement type's SUMARESTA, code
        /// and description.
        /// </summary>
        public DataTable CargarMovimientos(long CodEmpresa, long Empleado, string Inicio, string Fin)
        {
            dtFinal.Rows.Clear();
            ser.Abrir(ref sqlc);
            sql = "";
            sql = " SELECT M.CODMOVI, M.CODTIPOMOV, MD.IMPORTE, " + " TM.SUMARESTA AS SUMARESTA, " + " ISNULL(RTRIM(TM.NUMTIPOMOV),'') AS NUMMOVIMIENTO, ISNULL(RTRIM(TM.DESTIPOMOV),'') AS DESTIPOMOV " + " FROM MOVISUELDO M " + " INNER JOIN MOVISUELDODETALLE MD ON M.CODMOVI = MD.CODMOVI " + " INNER JOIN TIPOMOVIMIENTOSUELDO TM ON M.CODTIPOMOV = TM.CODTIPOMOV " + " WHERE M.CODEMPRESA = " + Conversions.ToString(CodEmpresa) + " AND MD.CODEMPLEADO = " + Conversions.ToString(Empleado) + " " + " AND M.FECHAMOVI BETWEEN CAST(@INICIO AS DATETIME) AND CAST(@FIN AS DATETIME) " + " ORDER BY SUMARESTA DESC ";
            try
            {
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                // The shared command may still carry parameters from an earlier call, so they are
                // cleared before @INICIO and @FIN are added.
                cmd.Parameters.Clear();
                cmd.Parameters.Add("@INICIO", SqlDbType.VarChar).Value = Inicio ?? string.Empty;
                cmd.Parameters.Add("@FIN", SqlDbType.VarChar).Value = Fin ?? string.Empty;
                // A fresh adapter wraps the shared command so the fill uses the parameters set
                // just above.
                da = new SqlDataAdapter(cmd);
                da.Fill(dtFinal);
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
            return dtFinal;
        }

        /// <summary>
        /// Returns the CODMOVI of the first movement of the given type for the employee and company
        /// in the inclusive date range, taking rows in descending SUMARESTA order; returns 0 when
        /// none is found or the query fails.
        /// </summary>
        public long RetornaCodMovimiento(long CodEmpresa, long Empleado, string Inicio, string Fin, long CodTipoMov)
        {
            ser.Abrir(ref sqlc);
            sql = "";
            sql = " SELECT M.CODMOVI AS CODMOVI FROM MOVISUELDO M " + " INNER JOIN MOVISUELDODETALLE MD ON M.CODMOVI = MD.CODMOVI " + " INNER JOIN TIPOMOVIMIENTOSUELDO TM ON M.CODTIPOMOV = TM.CODTIPOMOV " + " WHERE M.CODEMPRESA = " + Conversions.ToString(CodEmpresa) + " AND MD.CODEMPLEADO = " + Conversions.ToString(Empleado) + " " + " AND M.FECHAMOVI BETWEEN CAST(@INICIO AS DATETIME) AND CAST(@FIN AS DATETIME) " + " AND M.CODTIPOMOV = " + Conversions.ToString(CodTipoMov) + " " + " ORDER BY SUMARESTA DESC ";
            long value = 0L;
            try
            {
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                cmd.Parameters.Clear();
                cmd.Parameters.Add("@INICIO", SqlDbType.VarChar).Value = Inicio ?? string.Empty;
                cmd.Parameters.Add("@FIN", SqlDbType.VarChar).Value = Fin ?? string.Empty;
                dr = cmd.ExecuteReader();
                // Only the first row is read; any further matching movements are ignored.
                if (dr.HasRows)
                {
                    dr.Read();
                    value = Conversions.ToLong(dr["CODMOVI"]);
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);
                // Any exception, including a date string the server cannot cast, ends with a
                // message box and a return value of 0.
                value = 0L;
                ProjectData.ClearProjectError();
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
            return value;
        }
    }
}
