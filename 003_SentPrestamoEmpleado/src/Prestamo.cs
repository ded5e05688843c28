/*
 * Reads and writes employee loans in SQL Server: a header per loan, its instalments, and the forms
 * in which it was paid out, with cheques recorded in DEBITOS. One Prestamo instance holds a single
 * connection, command and set of tables that every method reuses, so calls on one instance must
 * not overlap. Each method opens the connection through ser.Abrir and hands it to ser.Cerrar in
 * its finally block. Read methods fill and return a DataTable, while write methods run in a named
 * transaction and either commit and return true or roll back and return false. Instalments saved
 * by Insertar are later listed by DsRecorrerDetalle, settled by ActualizarSaldo and given new due
 * dates by ActualizarVencimiento.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using Microsoft.VisualBasic;
using System.Management;

namespace SentPrestamoEmpleado
{
    public class Prestamo
    {
        Funcion.Funcion funcion;
        /// <summary>
        /// Insertar and Eliminar pass it the shared command while their transaction is still open,
        /// just before they commit.
        /// </summary>
        VelneLin.Auditoria auditoria;
        BD.ABD ser;

        /// <summary>
        /// All methods share one connection, command and transaction. Each method points the
        /// command at the connection again before running SQL, and the write methods also attach
        /// their new transaction.
        /// </summary>
        SqlConnection sqlc;
        SqlCommand cmd;
        SqlTransaction myTrans;

        /// <summary>
        /// Holds only the SQL text of the latest call; each method overwrites it before building
        /// its query.
        /// </summary>
        string sql;
        DataTable dtCodigo;
        DataTable dtDescripcion;
        /// <summary>
        /// The same instance is filled and returned by DsRecorrerPago, DsRecorrerDetalle and
        /// DsConsultarDetalle. A later call to any of them clears the rows and columns of a table a
        /// caller may still hold.
        /// </summary>
        DataTable dtDetalle;
        DataTable dtFormaPAgo;
        SqlDataReader dr;
        SqlDataAdapter da;

        /// <summary>
        /// These loop counters are fields, not locals: Insertar uses i for instalments and ii for
        /// payment forms, and ActualizarVencimiento uses i for its rows.
        /// </summary>
        int i, ii;
        decimal importe;
        int formapago;

        /// <summary>
        /// The tables are created once here and then cleared and refilled by the read methods, so
        /// each call returns the same DataTable object for its kind of query.
        /// </summary>
        public Prestamo()
        {
            funcion = new Funcion.Funcion();
            auditoria = new VelneLin.Auditoria();
            ser = new BD.ABD();
            dtCodigo = new DataTable("CODIGO");
            dtDescripcion = new DataTable("DESCRIPCION");
            dtDetalle = new DataTable("DETALLE");
            dtFormaPAgo = new DataTable("FORMAPAGO");
            cmd = new SqlCommand();
            sqlc = new SqlConnection();
        }

        /// <summary>
        /// Returns, in one column, the CODPRESTAMO of every loan whose CODEMPRESA equals the
        /// argument. Rows from the previous call are cleared first, so a company with no loans gets
        /// a table with no rows.
        /// </summary>
        public DataTable DsRecorrerCodigo(long codigo)
        {
            dtCodigo.Rows.Clear();
            ser.Abrir(ref sqlc);

            da = new SqlDataAdapter();
            sql = "";
            sql = "SELECT CODPRESTAMO FROM PRESTAMOEMPLEADO WHERE CODEMPRESA = " + codigo + " ";

            try
            {
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                da = new SqlDataAdapter(cmd);
                da.Fill(dtCodigo);
            }
            catch (Exception ex)
            {
                
            }
            finally
            {
                // Runs whether Fill succeeded or not, so the shared connection goes back to
                // ser.Cerrar before the table is returned.
                ser.Cerrar(ref sqlc);
            }
            return dtCodigo;
        }
        private static string GetMacAddress()
        {
            string wmiQuery = "SELECT * FROM Win32_NetworkAdapterConfiguration where IPEnabled = true";
            ManagementObjectSearcher searcher = new ManagementObjectSearcher(wmiQuery);
            foreach (ManagementObject mo in searcher.Get())
            {
                string MACAddress = Convert.ToString(mo["MacAddress"]);
                if (MACAddress != null)
                    return MACAddress;
            }
            return "";
        }
        /// <summary>
        /// Returns the header of loan codigo: branch, employee as surname then name, currency, both
        /// rates, instalment count, period, capital, interest and total, with the loan and first
        /// due dates as dd/mm/yyyy text (style 103). The inner joins drop the loan if its employee,
        /// currency or branch row is missing. The movement type is a left join, so a loan without
        /// one shows 0 and empty text.
        /// </summary>
        public DataTable DsRecorrerDescripcion(long codigo)
        {
            // Only rows are cleared, not columns: the query never changes, so the schema from the
            // first Fill fits every later one.
            dtDescripcion.Rows.Clear();
            ser.Abrir(ref sqlc);
            sql = "";
            sql = " SELECT S.CODSUCURSAL, RTRIM(S.NUMSUCURSAL) AS NUMSUCURSAL, RTRIM(S.DESSUCURSAL) AS DESSUCURSAL, " +
                  " P.CODPRESTAMO AS CODPRESTAMO, P.NUMPRESTAMO AS NUMPRESTAMO, " +
                  " CONVERT(VARCHAR(10), P.FECHAPRESTAMO, 103) AS FECHAPRESTAMO, " +
                  " E.CODEMPLEADO AS CODEMPLEADO, RTRIM(E.NUMEMPLEADO) AS NUMEMPLEADO, " +
                  " RTRIM(E.APELLIDO) + ' ' + RTRIM(E.NOMBRE) AS EMPLEADO, " +
                  " P.CODMONEDA AS CODMONEDA, RTRIM(M.NUMMONEDA) AS NUMMONEDA,RTRIM(M.DESMONEDA) AS DESMONEDA, " +
                  " P.COTIZACION1 AS COTIZACION1, P.COTIZACION2 AS COTIZACION2, " +
                  " P.CANTIDADCUOTAS AS CANTIDADCUOTAS, ISNULL(P.PERIODO, 0) AS PERIODO,  " +
                  " P.CAPITAL AS CAPITAL, P.PORINTERES AS PORINTERES, P.INTERES AS INTERES, (P.TOTALPRESTAMO) AS TOTAL, " +
                  " CONVERT(VARCHAR(10),P.PRIMERVENCIMIENTO,103) AS PRIMERVENCIMIENTO, " +
                  " ISNULL(P.CODTIPOMOV,0) AS CODTIPOMOV, ISNULL(RTRIM(TM.NUMTIPOMOV),'') AS NUMTIPOMOV, " +
                  " ISNULL(RTRIM(TM.DESTIPOMOV),'') AS DESTIPOMOV " +
                  " FROM PRESTAMOEMPLEADO P " +
                  " INNER JOIN EMPLEADO E ON P.CODEMPLEADO = E.CODEMPLEADO " +
                  " LEFT OUTER JOIN TIPOMOVIMIENTOSUELDO TM ON P.CODTIPOMOV = TM.CODTIPOMOV " +
                  " INNER JOIN MONEDA M ON P.CODMONEDA = M.CODMONEDA " +
                  " INNER JOIN SUCURSAL S ON P.CODSUCURSAL = S.CODSUCURSAL " +
                  " WHERE P.CODPRESTAMO = " + codigo + "";
            try
            {
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                da = new SqlDataAdapter(cmd);
                da.Fill(dtDescripcion);
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }

            return dtDescripcion;
        }
        /// <summary>
        /// Returns the payment forms of loan codigo with their currency, branch, payment type and
        /// bank names. The cheque data (number, due date, payee and both rates) comes from the
        /// DEBITOS row matched by bank and cheque number. Insertar writes that row only for forms
        /// with a cheque, so for other forms these columns are empty text or 0. A form whose
        /// currency, branch or payment type has no matching row is left out by the inner joins.
        /// </summary>
        public DataTable DsRecorrerPago(long codigo)
        {
            // Columns are cleared too, because dtDetalle is shared with the instalment queries and
            // Fill would otherwise add these columns beside theirs.
            dtDetalle.Rows.Clear();
            dtDetalle.Columns.Clear();
            ser.Abrir(ref sqlc);
            sql = "";
            // The first expression has no alias, so the adapter names that column Column1 rather
            // than CODPAGO.
            sql = "SELECT ISNULL(PP.CODPAGO,0), " +
                  " ISNULL(PP.CODTIPOPAGO,0) AS CODTIPOPAGO, " +
                  " ISNULL(PP.CODUSUARIO,0)AS CODUSUARIO, ISNULL(PP.CODEMPRESA,0) AS CODEMPRESA, " +
                  " ISNULL(PP.IMPORTE,0) AS IMPORTE, " +
                  " ISNULL(D.COTIZACION1,0) AS COTIZACION1, ISNULL(D.COTIZACION2,0) AS COTIZACION2, " +
                  " ISNULL(PP.CODMONEDA,0) AS CODMONEDA, " +
                  " ISNULl(M.NUMMONEDA,'') AS NUMMONEDA, ISNULL(M.DESMONEDA,'') AS DESMONEDA, " +
                  " ISNULL(S.NUMSUCURSAL,'') AS NUMSUCURSAL, ISNULL(S.DESSUCURSAL,'') AS DESSUCURSAL, " +
                  " ISNULL(CAST(TP.NUMTIPOPAGO AS VARCHAR(40)),'')  AS NUMTIPOPAGO, " +
                  " ISNULL(TP.DESTIPOPAGO,'') AS TIPOPAGO, " +
                  " ISNULL(B.CODBANCO,0) AS CODBANCO, " +
                  " ISNULL(B.NUMBANCO,'') AS NUMBANCO, " +
                  " ISNULL(B.DESBANCO,'') AS DESBANCO, " +
                  " ISNULL(CAST(D.NUMBOLETA AS VARCHAR),'') AS NUMEROCHEQUE, " +
                  " ISNULL(CAST(CB.NUMCUENTA AS VARCHAR),'') AS NUMCUENTA, " +
                  " ISNULL(CONVERT(VARCHAR(10),D.FECHAVENCIMIENTO,103),'') AS VENCIMIENTO, " +
                  " ISNULL(D.NOMBREBENE,'') AS BENEFICIARIO " +
                  " FROM PRESTAMOFORMAPAGO PP INNER JOIN MONEDA M ON PP.CODMONEDA = M.CODMONEDA " +
                  " INNER JOIN SUCURSAL S ON PP.CODSUCURSAL = S.CODSUCURSAL " +
                  " INNER JOIN TIPOPAGO TP ON PP.CODTIPOPAGO = TP.CODTIPOPAGO " +
                  " LEFT OUTER JOIN BANCO B ON PP.CODBANCO = B.CODBANCO " +
                  " LEFT OUTER JOIN DEBITOS D ON PP.CODBANCO = D.CODBANCO AND PP.NUMEROCHEQUE = D.NUMBOLETA " +
                  " LEFT OUTER JOIN CUENTABANCARIA CB ON B.CODBANCO = CB.CODBANCO AND PP.NUMCUENTA = CB.NUMCUENTA " +
                  " WHERE PP.CODPRESTAMO = " + codigo + " ";
            try
            {
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                da = new SqlDataAdapter(cmd);
                da.Fill(dtDetalle);

            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }

            return dtDetalle;
        }
        /// <summary>
        /// Settles one instalment of loan codigo by setting its balance to 0, which removes it from
        /// what DsConsultarDetalle returns. A numerocuota that matches no instalment, or is null
        /// (sent as NULL, which equals nothing), updates no row, yet the method still commits and
        /// returns true.
        /// </summary>
        public bool ActualizarSaldo(long codigo, string numerocuota)
        {
            ser.Abrir(ref sqlc);
            // Rollback below uses this same name. BeginTransaction needs sqlc to be open when
            // ser.Abrir returns.
            myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ActualizarPrestamo");
            cmd.Connection = sqlc;
            cmd.Transaction = myTrans;

            try
            {
                sql = "";
                sql += "UPDATE PRESTAMOEMPLEADODETALLE SET SALDOCUOTA = 0 " +
                       " WHERE CODPRESTAMO = " + codigo + " " +
                       " AND NUMEROCUOTA = @NUMEROCUOTA ";
                cmd.Parameters.Clear();
                // A null string is sent as DBNull.Value, since a parameter whose value is null
                // counts as not supplied.
                cmd.Parameters.AddWithValue("@NUMEROCUOTA", (object)numerocuota ?? DBNull.Value);
                cmd.CommandText = sql;
                cmd.ExecuteNonQuery();
                myTrans.Commit();
                return true;
            }
            catch (Exception ex)
            {
                // If the rollback itself fails while the transaction is still tied to its
                // connection, the method returns false with no message. In every other case,
                // including a successful rollback, the original error is shown and false is
                // returned.
                try
                {
                    myTrans.Rollback("ActualizarPrestamo");
                }
                catch (Exception ex2)
                {
                    if (myTrans.Connection != null)
                    {
                        return false;
                    }
                }
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);
                return false;
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
        }
        /// <summary>
        /// Returns every instalment of loan codigo ordered by number: LIN (the instalment number),
        /// VENCIMIENTO as dd/mm/yyyy text, CUOTA and SALDO, with missing amounts shown as 0.
        /// ActualizarVencimiento reads these same LIN and VENCIMIENTO columns from the rows it is
        /// given.
        /// </summary>
        public DataTable DsRecorrerDetalle(long codigo)
        {
            dtDetalle.Rows.Clear();
            dtDetalle.Columns.Clear();
            ser.Abrir(ref sqlc);
            sql = "";
            sql = " SELECT PD.NUMEROCUOTA AS LIN, " +
                  " CONVERT(VARCHAR(10), PD.FECHAVCTO,103) AS VENCIMIENTO, " +
                  " ISNULL(PD.IMPORTECUOTA,0) AS CUOTA, ISNULL(PD.SALDOCUOTA,0) AS SALDO " +
                  " FROM PRESTAMOEMPLEADODETALLE PD " +
                  " WHERE PD.CODPRESTAMO = " + codigo + " " +
                  " ORDER BY LIN";
            try
            {
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                da = new SqlDataAdapter(cmd);
                da.Fill(dtDetalle);
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);
                
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }

            return dtDetalle;
        }
        /// <summary>
        /// Sets the due date of each instalment in dtDetalle (this parameter, not the field of the
        /// same name) from its LIN and VENCIMIENTO columns, as one batch in one transaction.
        /// VENCIMIENTO is sent with whatever type the row holds and the server converts it, so text
        /// must be in a form the server's date settings read.
        /// </summary>
        public bool ActualizarVencimiento(long codigo, DataTable dtDetalle)
        {
            ser.Abrir(ref sqlc);
            myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ActualizarVencimiento");
            cmd.Connection = sqlc;
            cmd.Transaction = myTrans;

            try
            {
                sql = "";
                cmd.Parameters.Clear();
                // For two rows the batch reads UPDATE … FECHAVCTO = @VENCIMIENTO0 … NUMEROCUOTA =
                // @LIN0 UPDATE … @VENCIMIENTO1 … @LIN1, one numbered pair of parameters per row.
                // At two parameters per row, SQL Server's limit of 2100 per request is passed
                // above 1050 rows.
                for (i = 0; i <= dtDetalle.Rows.Count - 1; i++)
                {
                    sql += "UPDATE PRESTAMOEMPLEADODETALLE SET FECHAVCTO = @VENCIMIENTO" + i + " " +
                        " WHERE CODPRESTAMO = " + codigo + " " +
                        " AND NUMEROCUOTA = @LIN" + i + " ";
                    cmd.Parameters.AddWithValue("@VENCIMIENTO" + i, dtDetalle.Rows[i]["VENCIMIENTO"]);
                    cmd.Parameters.AddWithValue("@LIN" + i, dtDetalle.Rows[i]["LIN"]);
                }

                // With no rows the command text stays empty and ExecuteNonQuery throws, so the
                // method rolls back, shows the error and returns false.
                cmd.CommandText = sql;
                cmd.ExecuteNonQuery();
                myTrans.Commit();
                return true;
            }
            catch (Exception ex)
            {
                try
                {
                    // Rollback is handled the same way as in ActualizarSaldo.
                    myTrans.Rollback("ActualizarVencimiento");
                }
                catch (Exception ex2)
                {
                    if (myTrans.Connection != null)
                    {
                        return false;
                    }
                }
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);
                return false;
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
        }
        /// <summary>
        /// Returns only the instalments of loan codigo whose balance is above 0, ordered by number;
        /// a NULL balance is left out too. Unlike DsRecorrerDetalle, the balance column keeps the
        /// name SALDOCUOTA and NULL amounts are not turned into 0.
        /// </summary>
        public DataTable DsConsultarDetalle(long codigo)
        {
            dtDetalle.Rows.Clear();
            dtDetalle.Columns.Clear();
            ser.Abrir(ref sqlc);
            sql = "";
            sql = " SELECT PD.NUMEROCUOTA AS LIN, " +
                  " CONVERT(VARCHAR(10), PD.FECHAVCTO,103) AS VENCIMIENTO, " +
                  " PD.IMPORTECUOTA AS CUOTA, " +
                  " PD.SALDOCUOTA " +
                  " FROM PRESTAMOEMPLEADODETALLE PD " +
                  " WHERE PD.CODPRESTAMO = " + codigo + " " +
                  " AND PD.SALDOCUOTA > 0 " +
                  " ORDER BY LIN";
            try
            {
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                da = new SqlDataAdapter(cmd);
                da.Fill(dtDetalle);
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);

            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }

            return dtDetalle;
        }
        /// <summary>
        /// Saves a new loan of company codEmpresa with its instalments (rows with LIN, VENCIMIENTO
        /// as dd/mm/yyyy text and CUOTA; each starts with its whole amount as balance) and the
        /// forms in which it is paid out (rows with CODTIPOPAGO, CODMONEDA, COTIZACION1,
        /// COTIZACION2, IMPORTE, CODBANCO, NUMCUENTA, NUMEROCHEQUE, VENCIMIENTO, BENEFICIARIO). A
        /// form with a cheque number also records the cheque in DEBITOS, where DsRecorrerPago
        /// reads its due date and payee. The loan code and number are the next free ones; all of
        /// it is one transaction.
        /// </summary>
        public bool Insertar(long codEmpleado, long codTipoMov, string fechaPrestamo, long codMoneda, decimal cotizacion1, decimal cotizacion2,
                             decimal capital, int cantidadCuotas, string primerVencimiento, int periodo, decimal porInteres, decimal interes,
                             decimal total, DataTable dtCuotas, DataTable dtFormaPago, long codSucursal, long codUsuario, long codEmpresa)
        {
            ser.Abrir(ref sqlc);
            // The numbering reads, every insert and the audit call all run on cmd within this
            // transaction, so a failure at any step rolls back the rows written so far.
            myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarPrestamo");
            cmd.Connection = sqlc;
            cmd.Transaction = myTrans;
            try
            {
                cmd.Parameters.Clear();
                // CODPRESTAMO is numbered across all companies and NUMPRESTAMO within codEmpresa.
                // With codes up to 57 in the table and numbers 1 to 12 for this company, the loan
                // gets code 58 and number 13. An empty table gives 1 for both through ISNULL.
                cmd.CommandText = "SELECT ISNULL(MAX(CODPRESTAMO),0) + 1 FROM PRESTAMOEMPLEADO";
                long codigo = Convert.ToInt64(cmd.ExecuteScalar());
                cmd.CommandText = "SELECT ISNULL(MAX(NUMPRESTAMO),0) + 1 FROM PRESTAMOEMPLEADO WHERE CODEMPRESA = @CODEMPRESA";
                cmd.Parameters.AddWithValue("@CODEMPRESA", codEmpresa);
                long numero = Convert.ToInt64(cmd.ExecuteScalar());

                sql = "INSERT INTO PRESTAMOEMPLEADO(CODPRESTAMO, NUMPRESTAMO, CODEMPLEADO, CODEMPRESA, CODSUCURSAL, CODTIPOMOV, FECHAPRESTAMO, " +
                      " CODMONEDA, COTIZACION1, COTIZACION2, CAPITAL, CANTIDADCUOTAS, PRIMERVENCIMIENTO, PERIODO, PORINTERES, INTERES, TOTALPRESTAMO) " +
                      " VALUES (@CODPRESTAMO, @NUMPRESTAMO, @CODEMPLEADO, @CODEMPRESA, @CODSUCURSAL, @CODTIPOMOV, CAST(@FECHAPRESTAMO AS DATETIME), " +
                      " @CODMONEDA, @COTIZACION1, @COTIZACION2, @CAPITAL, @CANTIDADCUOTAS, CAST(@PRIMERVENCIMIENTO AS DATETIME), @PERIODO, @PORINTERES, @INTERES, @TOTAL)";
                cmd.CommandText = sql;
                // Parameters are cleared because @CODEMPRESA from the numbering query is added
                // again below.
                cmd.Parameters.Clear();
                cmd.Parameters.AddWithValue("@CODPRESTAMO", codigo);
                cmd.Parameters.AddWithValue("@NUMPRESTAMO", numero);
                cmd.Parameters.AddWithValue("@CODEMPLEADO", codEmpleado);
                cmd.Parameters.AddWithValue("@CODEMPRESA", codEmpresa);
                cmd.Parameters.AddWithValue("@CODSUCURSAL", codSucursal);
                cmd.Parameters.AddWithValue("@CODTIPOMOV", codTipoMov);
                // Both dates are sent as text and cast by the server, so which part is read as the
                // day and which as the month depends on its date settings. A null string is sent
                // as empty text, not NULL.
                cmd.Parameters.AddWithValue("@FECHAPRESTAMO", fechaPrestamo ?? string.Empty);
                cmd.Parameters.AddWithValue("@CODMONEDA", codMoneda);
                cmd.Parameters.AddWithValue("@COTIZACION1", cotizacion1);
                cmd.Parameters.AddWithValue("@COTIZACION2", cotizacion2);
                cmd.Parameters.AddWithValue("@CAPITAL", capital);
                cmd.Parameters.AddWithValue("@CANTIDADCUOTAS", cantidadCuotas);
                cmd.Parameters.AddWithValue("@PRIMERVENCIMIENTO", primerVencimiento ?? string.Empty);
                cmd.Parameters.AddWithValue("@PERIODO", periodo);
                cmd.Parameters.AddWithValue("@PORINTERES", porInteres);
                cmd.Parameters.AddWithValue("@INTERES", interes);
                cmd.Parameters.AddWithValue("@TOTAL", total);
                cmd.ExecuteNonQuery();

                // From each instalment row, LIN is stored as both LIN and NUMEROCUOTA, and CUOTA
                // as both the amount and the opening balance. ActualizarSaldo later sets that
                // balance to 0.
                for (i = 0; i <= dtCuotas.Rows.Count - 1; i++)
                {
                    cmd.CommandText = "INSERT INTO PRESTAMOEMPLEADODETALLE(CODPRESTAMO, LIN, NUMEROCUOTA, FECHAVCTO, IMPORTECUOTA, SALDOCUOTA) " +
                                      " VALUES (@CODPRESTAMO, @LIN, @LIN, CAST(@VENCIMIENTO AS DATETIME), @CUOTA, @CUOTA)";
                    cmd.Parameters.Clear();
                    cmd.Parameters.AddWithValue("@CODPRESTAMO", codigo);
                    cmd.Parameters.AddWithValue("@LIN", Convert.ToInt64(dtCuotas.Rows[i]["LIN"]));
                    cmd.Parameters.AddWithValue("@VENCIMIENTO", Convert.ToString(dtCuotas.Rows[i]["VENCIMIENTO"]));
                    cmd.Parameters.AddWithValue("@CUOTA", Convert.ToDecimal(dtCuotas.Rows[i]["CUOTA"]));
                    cmd.ExecuteNonQuery();
                }

                for (ii = 0; ii <= dtFormaPago.Rows.Count - 1; ii++)
                {
                    DataRow pago = dtFormaPago.Rows[ii];
                    // Deleted rows are skipped before any field is read, since reading a deleted
                    // DataRow's values throws; every other row is saved.
                    if (pago.RowState == DataRowState.Deleted) continue;
                    // Convert.ToString gives empty text for DBNull, so a missing cheque number is
                    // handled the same as an empty one.
                    string cheque = Convert.ToString(pago["NUMEROCHEQUE"]).Trim();
                    cmd.CommandText = "INSERT INTO PRESTAMOFORMAPAGO(CODPRESTAMO, CODPAGO, CODTIPOPAGO, CODMONEDA, IMPORTE, CODBANCO, NUMCUENTA, NUMEROCHEQUE, " +
                                      " CODSUCURSAL, CODUSUARIO, CODEMPRESA) " +
                                      " VALUES (@CODPRESTAMO, @CODPAGO, @CODTIPOPAGO, @CODMONEDA, @IMPORTE, @CODBANCO, @NUMCUENTA, @NUMEROCHEQUE, " +
                                      " @CODSUCURSAL, @CODUSUARIO, @CODEMPRESA)";
                    cmd.Parameters.Clear();
                    cmd.Parameters.AddWithValue("@CODPRESTAMO", codigo);
                    // CODPAGO follows the row's position, deleted rows included: if the second of
                    // three rows is deleted, the saved forms get 1 and 3.
                    cmd.Parameters.AddWithValue("@CODPAGO", ii + 1);
                    cmd.Parameters.AddWithValue("@CODTIPOPAGO", Convert.ToInt64(pago["CODTIPOPAGO"]));
                    cmd.Parameters.AddWithValue("@CODMONEDA", Convert.ToInt64(pago["CODMONEDA"]));
                    cmd.Parameters.AddWithValue("@IMPORTE", Convert.ToDecimal(pago["IMPORTE"]));
                    // Conversion.Val reads the leading number of the value's text, so text with no
                    // leading number is stored as bank 0.
                    cmd.Parameters.AddWithValue("@CODBANCO", Convert.ToInt64(Conversion.Val(pago["CODBANCO"])));
                    cmd.Parameters.AddWithValue("@NUMCUENTA", Convert.ToString(pago["NUMCUENTA"]));
                    // A payment without a cheque keeps no cheque number (NULL), so it joins no row of DEBITOS.
                    cmd.Parameters.AddWithValue("@NUMEROCHEQUE", cheque != "" ? (object)cheque : DBNull.Value);
                    cmd.Parameters.AddWithValue("@CODSUCURSAL", codSucursal);
                    cmd.Parameters.AddWithValue("@CODUSUARIO", codUsuario);
                    cmd.Parameters.AddWithValue("@CODEMPRESA", codEmpresa);
                    cmd.ExecuteNonQuery();
                    // Only a form with a cheque number adds a DEBITOS row. It carries the bank,
                    // account, amount, both rates, due date and payee from the same form row.
                    if (cheque != "")
                    {
                        // The subquery in the same statement computes CODDEBITO. With debits up to
                        // 300 this cheque gets 301, and the next cheque in this loop then sees 301
                        // and gets 302.
                        cmd.CommandText = "INSERT INTO DEBITOS(CODDEBITO, CODBANCO, NUMBOLETA, NUMCUENTA, IMPORTE, COTIZACION1, COTIZACION2, " +
                                          " FECHAVENCIMIENTO, NOMBREBENE, ANULADO, CODEMPRESA) " +
                                          " VALUES ((SELECT ISNULL(MAX(CODDEBITO),0) + 1 FROM DEBITOS), @CODBANCO, @NUMBOLETA, @NUMCUENTA, @IMPORTE, " +
                                          " @COTIZACION1, @COTIZACION2, CAST(@VENCIMIENTO AS DATETIME), @BENEFICIARIO, 0, @CODEMPRESA)";
                        cmd.Parameters.Clear();
                        cmd.Parameters.AddWithValue("@CODBANCO", Convert.ToInt64(Conversion.Val(pago["CODBANCO"])));
                        // Here the cheque is stored as the number Val reads from its text;
                        // PRESTAMOFORMAPAGO keeps it as the trimmed text.
                        cmd.Parameters.AddWithValue("@NUMBOLETA", Convert.ToInt64(Conversion.Val(cheque)));
                        cmd.Parameters.AddWithValue("@NUMCUENTA", Convert.ToString(pago["NUMCUENTA"]));
                        cmd.Parameters.AddWithValue("@IMPORTE", Convert.ToDecimal(pago["IMPORTE"]));
                        cmd.Parameters.AddWithValue("@COTIZACION1", Convert.ToDecimal(pago["COTIZACION1"]));
                        cmd.Parameters.AddWithValue("@COTIZACION2", Convert.ToDecimal(pago["COTIZACION2"]));
                        cmd.Parameters.AddWithValue("@VENCIMIENTO", Convert.ToString(pago["VENCIMIENTO"]));
                        cmd.Parameters.AddWithValue("@BENEFICIARIO", Convert.ToString(pago["BENEFICIARIO"]));
                        cmd.Parameters.AddWithValue("@CODEMPRESA", codEmpresa);
                        cmd.ExecuteNonQuery();
                    }
                }

                // The audit entry is keyed by the company-level number, not the code. It receives
                // cmd while the transaction is still open, and the commit comes after it.
                auditoria.InsertarTabla("PRESTAMOEMPLEADO", numero.ToString(), "Préstamo del empleado " + codEmpleado + " por " + total, 1, 0, 0, codUsuario, codEmpresa, cmd);
                myTrans.Commit();
                return true;
            }
            catch (Exception ex)
            {
                try
                {
                    // Rollback is handled the same way as in ActualizarSaldo.
                    myTrans.Rollback("InsertarPrestamo");
                }
                catch (Exception ex2)
                {
                    if (myTrans.Connection != null)
                    {
                        return false;
                    }
                }
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);
                return false;
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
        }

        /// <summary>
        /// Deletes loan codigo with its instalments, its payment forms and the cheques they issued,
        /// in one transaction.
        /// </summary>
        public bool Eliminar(long codigo, string numero, long codUsuario, long codEmpresa)
        {
            ser.Abrir(ref sqlc);
            myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarPrestamo");
            cmd.Connection = sqlc;
            cmd.Transaction = myTrans;
            try
            {
                cmd.Parameters.Clear();
                cmd.Parameters.AddWithValue("@CODPRESTAMO", codigo);
                // DEBITOS is cleared first because its rows are found through this loan's payment
                // forms by bank and cheque number; once PRESTAMOFORMAPAGO is emptied they could no
                // longer be matched. Forms with no cheque number match no debit.
                cmd.CommandText = "DELETE FROM DEBITOS WHERE EXISTS (SELECT 1 FROM PRESTAMOFORMAPAGO PP WHERE PP.CODPRESTAMO = @CODPRESTAMO " +
                                  " AND PP.CODBANCO = DEBITOS.CODBANCO AND PP.NUMEROCHEQUE = DEBITOS.NUMBOLETA)";
                cmd.ExecuteNonQuery();
                // Forms and instalments are removed before the header row they belong to.
                cmd.CommandText = "DELETE FROM PRESTAMOFORMAPAGO WHERE CODPRESTAMO = @CODPRESTAMO";
                cmd.ExecuteNonQuery();
                cmd.CommandText = "DELETE FROM PRESTAMOEMPLEADODETALLE WHERE CODPRESTAMO = @CODPRESTAMO";
                cmd.ExecuteNonQuery();
                cmd.CommandText = "DELETE FROM PRESTAMOEMPLEADO WHERE CODPRESTAMO = @CODPRESTAMO";
                cmd.ExecuteNonQuery();
                // numero is used only for this audit entry; every delete keys on codigo alone.
                auditoria.InsertarTabla("PRESTAMOEMPLEADO", numero, "Préstamo eliminado", 0, 0, 1, codUsuario, codEmpresa, cmd);
                myTrans.Commit();
                return true;
            }
            catch (Exception ex)
            {
                try
                {
                    // Rollback is handled the same way as in ActualizarSaldo.
                    myTrans.Rollback("EliminarPrestamo");
                }
                catch (Exception ex2)
                {
                    if (myTrans.Connection != null)
                    {
                        return false;
                    }
                }
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);
                return false;
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
        }
    }
}
