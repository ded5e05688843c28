/*
 * Reads and maintains fixed payroll concepts (CONCEPTOSFIJOS rows) grouped by movement type, lists
 * a company's movement types, and checks whether a date range overlaps an employee's salary
 * periods. Every method goes through one connection and one command owned by the instance: it
 * calls ser.Abrir on the connection, sets the command's connection, text and parameters, runs it,
 * and calls ser.Cerrar in a finally block. The list methods fill and return DataTables that the
 * instance keeps between calls. Insertar, Modificar and Eliminar each begin a named ReadCommitted
 * transaction, write the row, record an audit entry through auditoria on the same command, and
 * then commit. On any exception they roll back through Deshacer and return false.
 */
using BD;
using Funcion;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using VelneLin;
using System;
using System.Data;
using System.Data.SqlClient;
using System.Management;

namespace SentConceptoFijo
{
    public class ConceptosFijos
    {
        /// <summary>
        /// Each instance owns the command, connection and the two result tables that later calls
        /// reuse, so the list methods return the same DataTable objects every time.
        /// </summary>
        public ConceptosFijos()
        {
            this.funcion = new Funcion.Funcion();
            this.auditoria = new Auditoria();
            this.ser = new ABD();
            this.dtCodigo = new DataTable("CODIGO");
            this.dtDescripcion = new DataTable("DESCRIPCION");
            this.cmd = new SqlCommand();
            this.sqlc = new SqlConnection();
        }

        /// <summary>
        /// Asks WMI for network adapters that have IP enabled. It returns the MacAddress of the
        /// first one that reports a non-null value, or an empty string when none does.
        /// </summary>
        private static string GetMacAddress()
        {
            string requestUri = "SELECT * FROM Win32_NetworkAdapterConfiguration where IPEnabled = true";
            try
            {
                foreach (ManagementObject instance in new ManagementObjectSearcher(requestUri).Get())
                {
                    string stringValue = Conversions.ToString(instance["MacAddress"]);
                    if (stringValue != null)
                        return stringValue;
                }
            }
            finally
            {
            }
            return "";
        }

        /// <summary>
        /// Lists the movement types of company codigo as CODTIPOMOV, NUMTIPOMOV and DESTIPOMOV.
        /// ISNULL turns missing values into 0 or '', so callers never see DBNull in these columns.
        /// </summary>
        public DataTable DsRecorrerCodigo(long codigo)
        {
            // Refilling clears the shared table. A caller that kept the table from an earlier call
            // sees its rows replaced.
            this.dtCodigo.Rows.Clear();
            this.ser.Abrir(ref this.sqlc);
            this.sql = "";
            this.sql = "SELECT ISNULL(T.CODTIPOMOV,0) AS CODTIPOMOV, ISNULL(T.NUMTIPOMOV,'') AS NUMTIPOMOV, ISNULL(LTRIM(RTRIM(T.DESTIPOMOV)),'')  AS DESTIPOMOV FROM TIPOMOVIMIENTOSUELDO T  WHERE T.CODEMPRESA = " + Conversions.ToString(codigo) + " ";
            try
            {
                this.cmd.Connection = this.sqlc;
                this.cmd.CommandText = this.sql;
                this.da = new SqlDataAdapter(this.cmd);
                this.da.Fill(this.dtCodigo);
            }
            catch (Exception ex)
            {
                // The error is dropped without a message. The caller gets the cleared table, plus
                // any rows Fill added before it failed.
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
            finally
            {
                this.ser.Cerrar(ref this.sqlc);
            }
            return this.dtCodigo;
        }

        /// <summary>
        /// Lists the fixed concepts of movement type codigo, joined to EMPLEADO for the employee
        /// number and an "APELLIDO NOMBRE" display name.
        /// </summary>
        public DataTable DsRecorrerConceptosFijos(long codigo)
        {
            this.dtDescripcion.Rows.Clear();
            this.ser.Abrir(ref this.sqlc);
            this.sql = "";
            // Style 103 turns the dates into dd/mm/yyyy text, and an open-ended FECHAHASTA comes
            // back as ''. Rows with TIPOCONCEPTO 1 sort before rows with 0, then by employee name.
            this.sql = "SELECT CF.CODCONCEPTOFIJO AS CODIGO, CF.IMPORTE,   CONVERT(VARCHAR(10), CF.FECHADESDE, 103) AS FECHADESDE,   ISNULL(CONVERT(VARCHAR(10), CF.FECHAHASTA, 103), '') AS FECHAHASTA, CF.TIPOCONCEPTO,  ISNULL(CF.OBSERVACION,'') AS OBSERVACION,  ISNULL(CF.TIPO,0) AS TIPO,  CF.CODEMPLEADO AS CODEMPLEADO, E.NUMEMPLEADO AS NUMEMPLEADO,  LTRIM(RTRIM(E.APELLIDO)) + ' ' + LTRIM(RTRIM(E.NOMBRE)) AS EMPLEADO   FROM CONCEPTOSFIJOS CF  INNER JOIN EMPLEADO E ON CF.CODEMPLEADO = E.CODEMPLEADO   WHERE CODTIPOMOV = " + Conversions.ToString(codigo) + "  ORDER BY TIPOCONCEPTO DESC, EMPLEADO";
            try
            {
                this.cmd.Connection = this.sqlc;
                this.cmd.CommandText = this.sql;
                this.da = new SqlDataAdapter(this.cmd);
                this.da.Fill(this.dtDescripcion);
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                // Unlike DsRecorrerCodigo, a failure here is shown to the user. The table is still
                // returned, holding whatever Fill had added.
                Interaction.MsgBox(ex.ToString());
                ProjectData.ClearProjectError();
            }
            finally
            {
                this.ser.Cerrar(ref this.sqlc);
            }
            return this.dtDescripcion;
        }

        /// <summary>
        /// Returns true when employee codigo of company codempresa has a SALARIO period that
        /// touches the range desde–hasta. It also returns true when the check fails, so callers see
        /// an error the same way as a conflict.
        /// </summary>
        public bool validarfechaingresada(long codigo, string desde, string hasta, long codempresa)
        {
            bool flag = false;
            this.ser.Abrir(ref this.sqlc);
            this.myTrans = this.sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "VerificarSalarios");
            this.cmd.Connection = this.sqlc;
            this.cmd.Transaction = this.myTrans;
            try
            {
                // The five OR branches cover a range inside a period, either end inside a period,
                // and a period starting or ending inside the range. Example: a period from 01/01
                // to 31/12 with desde 15/06 and hasta 20/06 matches the first branch, so the
                // method returns true.
                this.sql = " SELECT FECHAVIGENCIADESDE, FECHAVIGENCIAHASTA  FROM SALARIO  WHERE(CODEMPLEADO = " + Conversions.ToString(codigo) + ")  AND ((@desde >= FECHAVIGENCIADESDE AND  @hasta <= FECHAVIGENCIAHASTA)  OR(@desde BETWEEN FECHAVIGENCIADESDE AND FECHAVIGENCIAHASTA) /* FECHAINICIO*/  OR(@hasta BETWEEN FECHAVIGENCIADESDE AND FECHAVIGENCIAHASTA)/* FECHAFIN*/  OR(FECHAVIGENCIADESDE BETWEEN @desde AND @hasta)  OR(FECHAVIGENCIAHASTA BETWEEN @desde AND @hasta))  AND CODEMPRESA = " + Conversions.ToString(codempresa) + " ";
                this.cmd.CommandText = this.sql;
                this.cmd.Parameters.Clear();
                this.cmd.Parameters.Add("@desde", SqlDbType.VarChar).Value = desde ?? "";
                this.cmd.Parameters.Add("@hasta", SqlDbType.VarChar).Value = hasta ?? "";
                this.cmd.ExecuteNonQuery();
                this.dr = this.cmd.ExecuteReader();
                // Only the presence of a matching row matters. The selected dates themselves are
                // never read.
                if (this.dr.HasRows)
                {
                    flag = true;
                }
                else
                {
                    flag = false;
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                flag = true;
                Interaction.MsgBox(ex.ToString());
                ProjectData.ClearProjectError();
            }
            finally
            {
                this.ser.Cerrar(ref this.sqlc);
            }
            return flag;
        }

        /// <summary>
        /// Replaces the amount Importe with ImporteActual on every fixed concept of movement type
        /// codigo that currently holds Importe. It returns true once the transaction commits.
        /// </summary>
        public bool ActualizarImporte(long codigo, string Importe, string ImporteActual)
        {
            bool flag;
            this.ser.Abrir(ref this.sqlc);
            this.myTrans = this.sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarImportes");
            this.cmd.Connection = this.sqlc;
            this.cmd.Transaction = this.myTrans;
            try
            {
                // Both amounts arrive with "." as the thousands separator and "," as the decimal
                // separator. Example: "1.234,56" becomes "1234,56" after the first Replace, then
                // "1234.56". Removing the dots before swapping the comma is what keeps the two
                // separators from being confused.
                Importe = Importe.Replace(".", "");
                Importe = Importe.Replace(",", ".");
                ImporteActual = ImporteActual.Replace(".", "");
                ImporteActual = ImporteActual.Replace(",", ".");
                this.sql = "";
                this.sql = "UPDATE CONCEPTOSFIJOS SET IMPORTE = @importeActual, FECGRA = GETDATE() WHERE CODTIPOMOV = " + Conversions.ToString(codigo) + " AND IMPORTE = @importe";
                this.cmd.CommandText = this.sql;
                this.cmd.Parameters.Clear();
                this.cmd.Parameters.Add("@importeActual", SqlDbType.VarChar).Value = ImporteActual;
                this.cmd.Parameters.Add("@importe", SqlDbType.VarChar).Value = Importe;
                this.cmd.ExecuteNonQuery();
                this.myTrans.Commit();
                flag = true;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Interaction.MsgBox(ex.ToString());
                try
                {
                    // The rollback name must match the one given to BeginTransaction above. A
                    // failed rollback is ignored, and the method still returns false.
                    this.myTrans.Rollback("InsertarImportes");
                }
                catch (Exception ex2)
                {
                    ProjectData.SetProjectError(ex2);
                    ProjectData.ClearProjectError();
                }
                flag = false;
                ProjectData.ClearProjectError();
            }
            finally
            {
                this.ser.Cerrar(ref this.sqlc);
            }
            return flag;
        }



        /// <summary>
        /// Adds a fixed concept of movement type codigo for employee codEmpleado: validity from
        /// desde (dd/MM/yyyy) to hasta (empty: open-ended), the amount, the note, whether it is in
        /// force (tipoConcepto) and its kind (tipo 0 or 1). The new CODCONCEPTOFIJO is MAX + 1.
        /// </summary>
        public bool Insertar(long codigo, long codEmpleado, string desde, string hasta, string importe, string observacion,
            bool tipoConcepto, int tipo, long codUsuario, long codEmpresa)
        {
            this.ser.Abrir(ref this.sqlc);
            this.myTrans = this.sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarConceptoFijo");
            this.cmd.Connection = this.sqlc;
            this.cmd.Transaction = this.myTrans;
            try
            {
                // The new code is the highest existing CODCONCEPTOFIJO plus one, computed inside
                // the same statement. Example: an empty table gives 1, and a maximum of 41 gives
                // 42.
                this.sql = "DECLARE @CODIGO AS NUMERIC(18) SET @CODIGO = (SELECT ISNULL(MAX(CODCONCEPTOFIJO), 0) + 1 FROM CONCEPTOSFIJOS) " +
                           "INSERT INTO CONCEPTOSFIJOS(CODCONCEPTOFIJO, CODTIPOMOV, CODEMPLEADO, FECHADESDE, FECHAHASTA, IMPORTE, OBSERVACION, " +
                           "TIPOCONCEPTO, TIPO, CODEMPRESA, FECGRA) VALUES (@CODIGO, @CODTIPOMOV, @CODEMPLEADO, @FECHADESDE, @FECHAHASTA, @IMPORTE, " +
                           "@OBSERVACION, @TIPOCONCEPTO, @TIPO, @CODEMPRESA, GETDATE())";
                this.cmd.CommandText = this.sql;
                this.cmd.Parameters.Clear();
                this.cmd.Parameters.AddWithValue("@CODTIPOMOV", codigo);
                // CODTIPOMOV is added here, and Parametros adds the other values the INSERT names,
                // including CODEMPRESA.
                this.Parametros(codEmpleado, desde, hasta, importe, observacion, tipoConcepto, tipo, codEmpresa);
                this.cmd.ExecuteNonQuery();
                // The parameters are cleared before the command is handed to the audit call, so it
                // starts with an empty parameter list.
                this.cmd.Parameters.Clear();
                // Insertar, Modificar and Eliminar pass 1,0,0, 0,1,0 and 0,0,1 respectively as the
                // three numeric audit arguments. If the audit call throws, the catch rolls back
                // the inserted row as well.
                this.auditoria.InsertarTabla("CONCEPTOSFIJOS", "EMPLEADO " + this.funcion.Descripcion_Tabla("DOCUMENTOIDENTIDAD", "EMPLEADO", "CODEMPLEADO", Conversions.ToString(codEmpleado), codEmpresa) + " - Concepto Fijo -",
                    "Tipo de movimiento " + Conversions.ToString(codigo) + ", importe " + importe + " desde " + desde + " hasta " + hasta, 1, 0, 0, codUsuario, codEmpresa, this.cmd);
                // Commit comes after the audit entry, so the row and its audit record succeed or
                // fail together inside this transaction.
                this.myTrans.Commit();
                return true;
            }
            catch (Exception)
            {
                this.Deshacer("InsertarConceptoFijo");
                return false;
            }
            finally
            {
                this.ser.Cerrar(ref this.sqlc);
            }
        }

        /// <summary>Rewrites the fixed concept codConceptoFijo of movement type codigo with the values given, as Insertar takes them.</summary>
        public bool Modificar(long codigo, long codConceptoFijo, long codEmpleado, string desde, string hasta, string importe, string observacion,
            bool tipoConcepto, int tipo, long codUsuario, long codEmpresa)
        {
            this.ser.Abrir(ref this.sqlc);
            this.myTrans = this.sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarConceptoFijo");
            this.cmd.Connection = this.sqlc;
            this.cmd.Transaction = this.myTrans;
            try
            {
                // The WHERE clause also requires CODEMPRESA to match. If no row matches, nothing
                // changes, yet the audit entry is still written and the method returns true,
                // because the affected-row count is not checked.
                this.sql = "UPDATE CONCEPTOSFIJOS SET CODEMPLEADO = @CODEMPLEADO, FECHADESDE = @FECHADESDE, FECHAHASTA = @FECHAHASTA, IMPORTE = @IMPORTE, " +
                           "OBSERVACION = @OBSERVACION, TIPOCONCEPTO = @TIPOCONCEPTO, TIPO = @TIPO, FECGRA = GETDATE() " +
                           "WHERE CODCONCEPTOFIJO = @CODCONCEPTOFIJO AND CODTIPOMOV = @CODTIPOMOV AND CODEMPRESA = @CODEMPRESA";
                this.cmd.CommandText = this.sql;
                this.cmd.Parameters.Clear();
                this.cmd.Parameters.AddWithValue("@CODTIPOMOV", codigo);
                this.cmd.Parameters.AddWithValue("@CODCONCEPTOFIJO", codConceptoFijo);
                this.Parametros(codEmpleado, desde, hasta, importe, observacion, tipoConcepto, tipo, codEmpresa);
                this.cmd.ExecuteNonQuery();
                this.cmd.Parameters.Clear();
                // The audit text uses the same description as Insertar. Only the 0,1,0 flags
                // distinguish it.
                this.auditoria.InsertarTabla("CONCEPTOSFIJOS", "EMPLEADO " + this.funcion.Descripcion_Tabla("DOCUMENTOIDENTIDAD", "EMPLEADO", "CODEMPLEADO", Conversions.ToString(codEmpleado), codEmpresa) + " - Concepto Fijo -",
                    "Tipo de movimiento " + Conversions.ToString(codigo) + ", importe " + importe + " desde " + desde + " hasta " + hasta, 0, 1, 0, codUsuario, codEmpresa, this.cmd);
                this.myTrans.Commit();
                return true;
            }
            catch (Exception)
            {
                this.Deshacer("ModificarConceptoFijo");
                return false;
            }
            finally
            {
                this.ser.Cerrar(ref this.sqlc);
            }
        }

        /// <summary>
        /// Deletes from movement type codigo the fixed concept codConceptoFijo (modo 1), or all of
        /// its fixed concepts (modo 0). The dates and amount only go into the audit entry.
        /// </summary>
        public bool Eliminar(long codigo, long codConceptoFijo, string desde, string hasta, string importe, int modo, long codUsuario, long codEmpresa)
        {
            this.ser.Abrir(ref this.sqlc);
            this.myTrans = this.sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarConceptoFijo");
            this.cmd.Connection = this.sqlc;
            this.cmd.Transaction = this.myTrans;
            try
            {
                this.sql = "DELETE FROM CONCEPTOSFIJOS WHERE CODTIPOMOV = @CODTIPOMOV AND CODEMPRESA = @CODEMPRESA";
                // Only modo 0 deletes every fixed concept of the movement type. Any other value, 1
                // or otherwise, narrows the delete to codConceptoFijo.
                if (modo != 0)
                    this.sql += " AND CODCONCEPTOFIJO = @CODCONCEPTOFIJO";
                this.cmd.CommandText = this.sql;
                this.cmd.Parameters.Clear();
                this.cmd.Parameters.AddWithValue("@CODTIPOMOV", codigo);
                this.cmd.Parameters.AddWithValue("@CODEMPRESA", codEmpresa);
                // This parameter is added in both modes. With modo 0 the SQL text never references
                // it.
                this.cmd.Parameters.AddWithValue("@CODCONCEPTOFIJO", codConceptoFijo);
                this.cmd.ExecuteNonQuery();
                this.cmd.Parameters.Clear();
                // The audit detail names either all concepts or the single code with its amount
                // and start date. hasta is not included.
                this.auditoria.InsertarTabla("CONCEPTOSFIJOS", "TIPO DE MOVIMIENTO " + Conversions.ToString(codigo) + " - Concepto Fijo -",
                    (modo == 0 ? "Todos los conceptos fijos" : "Concepto fijo " + Conversions.ToString(codConceptoFijo) + ", importe " + importe + " desde " + desde), 0, 0, 1, codUsuario, codEmpresa, this.cmd);
                this.myTrans.Commit();
                return true;
            }
            catch (Exception)
            {
                this.Deshacer("EliminarConceptoFijo");
                return false;
            }
            finally
            {
                this.ser.Cerrar(ref this.sqlc);
            }
        }

        /// <summary>The values that Insertar and Modificar write, as parameters of the shared command.</summary>
        private void Parametros(long codEmpleado, string desde, string hasta, string importe, string observacion, bool tipoConcepto, int tipo, long codEmpresa)
        {
            this.cmd.Parameters.AddWithValue("@CODEMPLEADO", codEmpleado);
            this.cmd.Parameters.AddWithValue("@FECHADESDE", desde ?? "");
            // An empty or null hasta is stored as NULL, which the list query shows as '' and which
            // means an open-ended concept.
            this.cmd.Parameters.AddWithValue("@FECHAHASTA", string.IsNullOrEmpty(hasta) ? (object)DBNull.Value : hasta);
            // An empty amount is written as 0. A non-numeric amount makes ToDecimal throw, so the
            // caller rolls back and returns false.
            this.cmd.Parameters.AddWithValue("@IMPORTE", string.IsNullOrEmpty(importe) ? 0m : Conversions.ToDecimal(importe));
            this.cmd.Parameters.AddWithValue("@OBSERVACION", observacion ?? "");
            // The flag is stored as 1 or 0. That is why DsRecorrerConceptosFijos can sort
            // TIPOCONCEPTO DESC to put true first.
            this.cmd.Parameters.AddWithValue("@TIPOCONCEPTO", tipoConcepto ? 1 : 0);
            this.cmd.Parameters.AddWithValue("@TIPO", tipo);
            this.cmd.Parameters.AddWithValue("@CODEMPRESA", codEmpresa);
        }

        /// <summary>Undoes the named transaction; a failed rollback leaves the answer false all the same.</summary>
        private void Deshacer(string nombre)
        {
            try
            {
                // The name must equal the one passed to BeginTransaction. Each caller passes its
                // own matching name.
                this.myTrans.Rollback(nombre);
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
        }

        private Funcion.Funcion funcion;

        private Auditoria auditoria;

        private ABD ser;

        /// <summary>
        /// Every public method reassigns this connection and the command below it, including
        /// Connection, Transaction, CommandText and Parameters. Calls on one instance must
        /// therefore not overlap.
        /// </summary>
        private SqlConnection sqlc;

        private SqlCommand cmd;

        /// <summary>
        /// Holds the transaction begun by the latest write call. Deshacer rolls back whichever
        /// transaction is stored here.
        /// </summary>
        private SqlTransaction myTrans;

        private string sql;

        private DataTable dtCodigo;

        private DataTable dtDescripcion;

        private SqlDataReader dr;

        private SqlDataAdapter da;
    }
}
