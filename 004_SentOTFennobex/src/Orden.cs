/*
 * Stores and reads back imported bank movements. Importar reads a worksheet from an Excel workbook
 * into a DataTable. Insertar saves that data as one IMPORTARDATOS header plus one
 * IMPORTARDATOSDETALLE row per line, all in one transaction. Modificar rewrites the header and
 * replaces every line, and Eliminar removes both. The DsRecorrer methods read the data back. Every
 * database method shares the sqlc connection, the cmd command and the sql text fields: it opens
 * with ser.Abrir and closes with ser.Cerrar in finally, so calls on one instance must not overlap.
 * Returned tables are fields that each call clears and refills, so a result the caller still holds
 * changes on the next call.
 */
using System;
using System.Windows.Forms;
using System.Data;
using System.Data.OleDb;
using Microsoft.VisualBasic;

namespace SentOTFennobex
{
    public class Orden
    {
        /// <summary>
        /// Used by Insertar to derive the next CODOPERACION.
        /// </summary>
        Funcion.Funcion funcion;
        VelneLin.Auditoria auditoria;
        BD.ABD ser;
        /// <summary>
        /// One connection, command and transaction shared by every method. Each method sets
        /// cmd.Connection again after ser.Abrir before running anything.
        /// </summary>
        System.Data.SqlClient.SqlConnection sqlc;
        System.Data.SqlClient.SqlCommand cmd;
        System.Data.SqlClient.SqlTransaction myTrans;
        string sql;
        /// <summary>
        /// Result tables handed back to callers. DsRecorrerDescripcion and DsRecorrerFilas both
        /// refill dtCarga. Only rows are cleared between fills, so the table keeps columns from
        /// earlier queries, and after both have run it holds the columns of both.
        /// </summary>
        DataTable dtCodigo, dtDescripcion, dtCarga, dt, dtaux, dtCierre,dtConsulta;
        System.Data.SqlClient.SqlDataReader dr;
        System.Data.SqlClient.SqlDataAdapter da;
        string NomCliente, NroCuenta, Estado, FechaReclamo,Telefono,observacion,NroContrato,IPCliente,
            NroOrden,Direccion,Vlan,Ciudad,codTiposerv,codsegmento,codPlanCliente,Codcelda,NroCliente,codTipoReclamo,Contacto;
        DateTime fechaContacto,fecha_mov;
        string segmento,PLANCLIENTE,TipoReclamo,CELDA;
        /// <summary>
        /// Per-row buffers for the Insertar and Modificar loops. Because they are fields, they
        /// still hold the last row's values after a call, and i holds the loop's final count.
        /// </summary>
        string tipo_mov, comprobantenro,importeC,importeD;
       int i;

        /// <summary>
        /// Creates the helpers and the named result tables. dt and dtConsulta are created lazily by
        /// their readers instead.
        /// </summary>
        public Orden()
        {
            funcion = new Funcion.Funcion();
            auditoria = new VelneLin.Auditoria();
            ser = new BD.ABD();
            dtCodigo = new DataTable("CODIGO");
            dtDescripcion = new DataTable("DESCRIPCION");
            dtCarga = new DataTable("CARGA");
            dtaux = new DataTable("DESCRIPCION");
            cmd = new System.Data.SqlClient.SqlCommand();
            sqlc = new System.Data.SqlClient.SqlConnection();
           
            cmd = new System.Data.SqlClient.SqlCommand();
            sqlc = new System.Data.SqlClient.SqlConnection();
        }

        /// <summary>
        /// Saves one import as a header and its numbered lines, returning true only if the
        /// transaction commits. The new code comes from funcion.Maximo plus one. For example, if
        /// Maximo returns 41, the header and every line get 42. Any failure, such as a missing
        /// column or an unparsable date, rolls everything back, so no header is left without its
        /// lines.
        /// </summary>
        public bool Insertar(long codEmpresa, long codUsuario, long codbanco, string numcuenta, string numoperacion, DataTable dtDetalle)
        {
            bool est;

            long codoperacion = funcion.Maximo("CODOPERACION", "IMPORTARDATOS") + 1;
            ser.Abrir(ref sqlc);
           // The transaction is named so the Rollback below can refer to it by the same name.
           myTrans = sqlc.BeginTransaction(System.Data.IsolationLevel.ReadCommitted, "InsertarImportarDatos");
           cmd.Connection = sqlc;
            // SqlClient refuses to run a command on a connection with a pending local transaction
            // unless the command is enlisted in it, so this must be set before the first
            // ExecuteNonQuery.
            cmd.Transaction = myTrans;
            try
            {
                sql = "";
                sql = "INSERT INTO IMPORTARDATOS(CODOPERACION,CODBANCO,NUMCUENTA,NUMOPERACION, FECGRA, CODUSUARIO, codempresa ) " +
                        " VALUES ( " + codoperacion + "," + codbanco + ", @NUMCUENTA, @NUMOPERACION,  GETDATE () ," + codUsuario + ", " + codEmpresa + " )";
                cmd.CommandText = sql;
                // cmd is shared, so parameters left by an earlier call would otherwise still be
                // attached. A null account or operation number is stored as an empty string.
                cmd.Parameters.Clear();
                cmd.Parameters.AddWithValue("@NUMCUENTA", numcuenta ?? "");
                cmd.Parameters.AddWithValue("@NUMOPERACION", numoperacion ?? "");
                cmd.ExecuteNonQuery();
                
                // Each row of dtDetalle must have the columns fecha_mov, comprobante, tipo_mov,
                // importeC and importeD. An empty table stores a header with no lines.
                for (i = 0; i <= dtDetalle.Rows.Count - 1; i++)
                {
                  
                    // A DBNull or unparsable date throws here, which sends control to the
                    // rollback.
                    fecha_mov = Convert.ToDateTime(dtDetalle.Rows[i]["fecha_mov"]);
                    comprobantenro = Convert.ToString(dtDetalle.Rows[i]["comprobante"]);
                    // Only trailing spaces are removed; leading spaces are kept.
                    tipo_mov = Convert.ToString(dtDetalle.Rows[i]["tipo_mov"]).TrimEnd(' ');
                    importeC = Convert.ToString(dtDetalle.Rows[i]["importeC"]);
                    // Turns a comma-decimal amount into dot-decimal text. For example, "1.234,56"
                    // loses its thousands dots to become "1234,56", then its comma becomes a dot,
                    // giving "1234.56".
                    importeC = importeC.Replace(".", "");
                    importeC = importeC.Replace(",", ".");

                    importeD = Convert.ToString(dtDetalle.Rows[i]["importeD"]);
                    importeD = importeD.Replace(".", "");
                    importeD = importeD.Replace(",", ".");
                    // A DBNull cell converts to an empty string, so blank amounts are stored as
                    // "0" instead of an empty value.
                    if (importeC == "") importeC = Convert.ToString(0);
                    if (importeD == "") importeD = Convert.ToString(0);                  
                    sql = "";
                    // LINEANUMERO is i + 1, so lines are numbered from 1 in the order of the
                    // source table.
                    sql = " INSERT INTO IMPORTARDATOSDETALLE(CODOPERACION,FECHA_MOV,COMPROBANTENRO,TIPO_MOV, " +
                    "     IMPORTEC,IMPORTED,LINEANUMERO) " +
                    "     VALUES(" + codoperacion + ",@FECHA_MOV,@COMPROBANTENRO,@TIPO_MOV , " +
                    "@IMPORTEC ,@IMPORTED," + (i + 1) + " )";

                    cmd.CommandText = sql;
                    // Parameters are rebuilt for each row because the same five names are added
                    // again on every pass.
                    cmd.Parameters.Clear();
                    cmd.Parameters.AddWithValue("@FECHA_MOV", fecha_mov);
                    cmd.Parameters.AddWithValue("@COMPROBANTENRO", comprobantenro);
                    cmd.Parameters.AddWithValue("@TIPO_MOV", tipo_mov);
                    cmd.Parameters.AddWithValue("@IMPORTEC", importeC);
                    cmd.Parameters.AddWithValue("@IMPORTED", importeD);
                    cmd.ExecuteNonQuery();
                    
                } 
                // Commit happens only after the header and every line have been written.
                myTrans.Commit();
                est = true;
            }
            catch (Exception ex)
            {
                // If the rollback itself fails, the original exception is no longer shown: the
                // second error is shown only when the transaction still has a connection. Every
                // path through this catch returns false, and finally still runs on the early
                // return.
                try
                {
                    myTrans.Rollback("InsertarImportarDatos");
                    MessageBox.Show(ex.ToString(), "", MessageBoxButtons.OK);
                }
                catch (Exception ex2)
                {

                    if (myTrans.Connection != null)
                    {
                        MessageBox.Show(ex2.ToString(), "", MessageBoxButtons.OK);
                        est = false;
                        return est;
                    }
                }
                est = false;
            }
            finally
            {
                // Runs on success, on failure and on the early return alike, so the connection is
                // always handed back to ser.Cerrar.
                cmd.Parameters.Clear();
                ser.Cerrar(ref sqlc);             
            }

            return est;
        }

        /// <summary>
        /// Replaces an existing import's header fields and all of its lines in one transaction. The
        /// UPDATE sets account, user, company and timestamp, but not CODBANCO or NUMOPERACION.
        /// Lines are rebuilt from detalle under the same column and amount rules as Insertar.
        /// </summary>
        public bool Modificar(long codigo, string numcuenta ,long codUsuario, long codEmpresa, DataTable detalle)
        {
            ser.Abrir(ref sqlc);
            myTrans = sqlc.BeginTransaction(System.Data.IsolationLevel.ReadCommitted, "ModificarImportarDatos");
            cmd.Connection = sqlc;
            cmd.Transaction = myTrans;
            try
            {
                sql = "";
                sql = "UPDATE IMPORTARDATOS SET NUMCUENTA = @NUMCUENTA, CODUSUARIO = " + codUsuario + ", CODEMPRESA = " + codEmpresa + ", FECGRA = GETDATE() " +
                    "WHERE CODOPERACION = " + codigo + "";
                cmd.CommandText = sql;
                cmd.Parameters.Clear();
                cmd.Parameters.AddWithValue("@NUMCUENTA", numcuenta ?? "");
                cmd.ExecuteNonQuery();
                cmd.Parameters.Clear();
                sql = "";
                // Deleting every line and reinserting renumbers LINEANUMERO from 1. Lines removed
                // from detalle disappear, and lines changed in it are stored as new rows.
                sql = "DELETE FROM IMPORTARDATOSDETALLE WHERE CODOPERACION = " + codigo + "";
                cmd.CommandText = sql;
                cmd.ExecuteNonQuery();
                sql = "";
                for (i = 0; i <= detalle.Rows.Count - 1; i++)
                {
                    fecha_mov = Convert.ToDateTime(detalle.Rows[i]["fecha_mov"]);
                    comprobantenro = Convert.ToString(detalle.Rows[i]["comprobante"]);
                    tipo_mov = Convert.ToString(detalle.Rows[i]["tipo_mov"]).TrimEnd(' ');
                    importeC = Convert.ToString(detalle.Rows[i]["importeC"]);
                    importeC = importeC.Replace(".", "");
                    importeC = importeC.Replace(",", ".");

                    importeD = Convert.ToString(detalle.Rows[i]["importeD"]);
                    importeD = importeD.Replace(".", "");
                    importeD = importeD.Replace(",", ".");
                    if (importeC == "") importeC = Convert.ToString(0);
                    if (importeD == "") importeD = Convert.ToString(0);
                    sql = "";
                    sql = " INSERT INTO IMPORTARDATOSDETALLE(CODOPERACION,FECHA_MOV,COMPROBANTENRO,TIPO_MOV, " +
                    "     IMPORTEC,IMPORTED,LINEANUMERO) " +
                    "     VALUES(" + codigo + ",@FECHA_MOV,@COMPROBANTENRO,@TIPO_MOV , " +
                    "@IMPORTEC ,@IMPORTED," + (i + 1) + " )";

                    cmd.CommandText = sql;
                    cmd.Parameters.Clear();
                    cmd.Parameters.AddWithValue("@FECHA_MOV", fecha_mov);
                    cmd.Parameters.AddWithValue("@COMPROBANTENRO", comprobantenro);
                    cmd.Parameters.AddWithValue("@TIPO_MOV", tipo_mov);
                    cmd.Parameters.AddWithValue("@IMPORTEC", importeC);
                    cmd.Parameters.AddWithValue("@IMPORTED", importeD);
                    cmd.ExecuteNonQuery();

                }
                // On success control falls through finally to return true.
                myTrans.Commit();
            }
            catch (Exception ex)
            {
                // Same recovery as Insertar: the original error is shown only after a successful
                // rollback, and every path returns false.
                try
                {
                    myTrans.Rollback("ModificarImportarDatos");
                    MessageBox.Show(ex.ToString(), "", MessageBoxButtons.OK);
                }
                catch (Exception ex2)
                {

                    if (myTrans.Connection != null)
                    {
                        MessageBox.Show(ex2.ToString(), "", MessageBoxButtons.OK);
                        return false;
                    }
                }
                return false;
            }
            finally
            {
                cmd.Parameters.Clear();
                ser.Cerrar(ref sqlc);
            }

            return true;
          
        }

        /// <summary>
        /// Deletes the import's lines first and then its header, in one transaction, so the header
        /// is never removed while its lines remain. Failures return false without any message to
        /// the user.
        /// </summary>
        public bool Eliminar(long codigo,DataTable detalle,long codUsuario,long codEmpresa)
        {
                ser.Abrir(ref sqlc);
           myTrans = sqlc.BeginTransaction(System.Data.IsolationLevel.ReadCommitted, "EliminarImportarDatos");
            cmd.Connection = sqlc;
            cmd.Transaction = myTrans;
            try
            {
                
                sql = "";                    
                    sql = "DELETE FROM IMPORTARDATOSDETALLE WHERE CODOPERACION = " + codigo + " ";
                    cmd.CommandText = sql;
                    cmd.ExecuteNonQuery();
                sql = "";                
                sql = "DELETE FROM IMPORTARDATOS WHERE CODOPERACION = " + codigo + " ";
                cmd.CommandText = sql;
                cmd.ExecuteNonQuery();                

                myTrans.Commit();
            }
            catch (Exception ex)
            {
                try
                {
                    myTrans.Rollback("EliminarImportarDatos");
                }
                catch (Exception ex2)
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
            return true;
        }

        /// <summary>
        /// Returns the CODOPERACION of every import whose CODEMPRESA matches codigo. On failure no
        /// message is shown, so the table may come back empty.
        /// </summary>
        public DataTable DsRecorrerCodigo(long codigo)
        {
            dtCodigo.Rows.Clear();
            ser.Abrir(ref sqlc);
            da = new System.Data.SqlClient.SqlDataAdapter();
            sql = "";
            sql = "SELECT CODOPERACION FROM IMPORTARDATOS WHERE CODEMPRESA = " + codigo + " ";
            try
            {
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                da = new System.Data.SqlClient.SqlDataAdapter(cmd);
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

        /// <summary>
        /// Returns the import's bank number and name, account data and operation number. Because
        /// CUENTABANCARIA is joined on CODBANCO alone, there is one row per account registered for
        /// that bank. Errors are shown and the table is still returned.
        /// </summary>
        public DataTable DsRecorrerDescripcion(long codigo)
        {
            dtCarga.Rows.Clear();
            ser.Abrir(ref sqlc);
            sql = "";
            sql = " SELECT " +
            "  I.CODBANCO AS CODBANCO , " +
            "  RTRIM(B.NUMBANCO) AS NUMBANCO , " +
            "RTRIM(B.DESBANCO) AS DESBANCO,  " +
            "  C.NUMCUENTA AS NUMEROCUENTA,RTRIM(C.DESCRIPCION) AS DESCRIPCION , " +
            "I.NUMOPERACION AS NUMOPERACION " +
            "  FROM IMPORTARDATOS I " +
            "  INNER JOIN BANCO B ON B.CODBANCO = I.CODBANCO " +
            "  INNER JOIN CUENTABANCARIA C ON C.CODBANCO = B.CODBANCO  " +
            "  WHERE I.CODOPERACION = " + codigo + "";
            try
            {
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                da = new System.Data.SqlClient.SqlDataAdapter(cmd);
                da.Fill(dtCarga);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.ToString(), "", MessageBoxButtons.OK);
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
            return dtCarga;
        }

        /// <summary>
        /// Returns an import's lines with the same column names Insertar reads. DataTable column
        /// lookup ignores case when no exact match exists, so this table can be fed back to
        /// Modificar. FECHA_MOV comes back as dd/mm/yyyy text (style 103), which Convert.ToDateTime
        /// then parses under the current culture, and null amounts come back as 0.
        /// </summary>
        public DataTable DsRecorrerDetalle(long codigo)
        {
            // Created on the first call and reused afterwards, so every caller shares the same
            // instance.
            if (dt == null) dt = new DataTable();
            dt.Rows.Clear();
            ser.Abrir(ref sqlc);
            sql = "";
            sql = " SELECT CONVERT(VARCHAR(10),ID.FECHA_MOV,103) AS FECHA_MOV , RTRIM(ID.TIPO_MOV) AS TIPO_MOV, " +
                    "  ID.COMPROBANTENRO AS COMPROBANTE,ISNULL(ID.IMPORTEC,0) AS IMPORTEC ,ISNULL(ID.IMPORTED,0) AS IMPORTED " +
                    "  FROM IMPORTARDATOSDETALLE ID " +
                    "INNER JOIN IMPORTARDATOS I ON I.CODOPERACION = ID.CODOPERACION " +
                    "  WHERE ID.CODOPERACION = " + codigo + " ";
            try
            {
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                da = new System.Data.SqlClient.SqlDataAdapter(cmd);
                da.Fill(dt);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.ToString(), "", MessageBoxButtons.OK);
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
            return dt;
        }

        /// <summary>
        /// Returns every line whose COMPROBANTENRO occurs more than once within the same import,
        /// ordered so that repeats sit together. For example, lines with vouchers A, B, A yield
        /// both A lines. Lines with a null voucher never match, since COUNT skips nulls and the
        /// equality test is not true for them.
        /// </summary>
        public DataTable DsRecorrerDetalleDuplicados(long codigo)
        {
            dtaux.Rows.Clear();
            ser.Abrir(ref sqlc);
            sql = "";
            sql = " SELECT * FROM IMPORTARDATOSDETALLE af " +
                  " WHERE (SELECT COUNT(a.comprobantenro) FROM importardatosdetalle a " +
                  " where af.comprobantenro=a.comprobantenro and af.codoperacion=a.codoperacion ) > 1 " +
                  " AND af.codoperacion = " + codigo + " " +
                  " order by comprobantenro ";
            try
            {
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                da = new System.Data.SqlClient.SqlDataAdapter(cmd);
                da.Fill(dtaux);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.ToString(), "", MessageBoxButtons.OK);
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
            return dtaux;
        }

        /// <summary>
        /// The imported lines of one company with their import's bank data; condicion is appended
        /// to the WHERE as given (for example " AND ID.FECHA_MOV BETWEEN ...").
        /// </summary>
        public DataTable DsRecorrerConsulta(string condicion, long codEmpresa)
        {
            // Created lazily like dt and reused on later calls.
            if (dtConsulta == null) dtConsulta = new DataTable("CONSULTA");
            dtConsulta.Rows.Clear();
            ser.Abrir(ref sqlc);
            // Ordering by operation and then line number keeps each import's lines together in
            // load order. The inner join with BANCO drops imports whose bank row is missing.
            sql = " SELECT I.CODOPERACION AS CODOPERACION, I.NUMOPERACION AS NUMOPERACION, RTRIM(B.NUMBANCO) AS NUMBANCO, " +
                  " RTRIM(B.DESBANCO) AS DESBANCO, I.NUMCUENTA AS NUMEROCUENTA, CONVERT(VARCHAR(10),ID.FECHA_MOV,103) AS FECHA_MOV, " +
                  " RTRIM(ID.TIPO_MOV) AS TIPO_MOV, ID.COMPROBANTENRO AS COMPROBANTE, ISNULL(ID.IMPORTEC,0) AS IMPORTEC, " +
                  " ISNULL(ID.IMPORTED,0) AS IMPORTED, ID.LINEANUMERO AS LINEA " +
                  " FROM IMPORTARDATOS I INNER JOIN BANCO B ON B.CODBANCO = I.CODBANCO " +
                  " INNER JOIN IMPORTARDATOSDETALLE ID ON ID.CODOPERACION = I.CODOPERACION " +
                  " WHERE I.CODEMPRESA = @CODEMPRESA " + condicion + " ORDER BY I.CODOPERACION, ID.LINEANUMERO ";
            try
            {
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                cmd.Parameters.Clear();
                // The company is bound as a parameter, while condicion is spliced in as text. A
                // null condicion adds nothing, so every line of the company is returned.
                cmd.Parameters.AddWithValue("@CODEMPRESA", codEmpresa);
                da = new System.Data.SqlClient.SqlDataAdapter(cmd);
                da.Fill(dtConsulta);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.ToString(), "", MessageBoxButtons.OK);
            }
            finally
            {

                ser.Cerrar(ref sqlc);
            } 
            return dtConsulta;
        }

        /// <summary>
        /// Reads a whole worksheet. Returns null if the workbook file does not exist, and an empty
        /// table after a message if the read fails, so callers must handle both.
        /// </summary>
        public DataTable Importar(string Libro, string Hoja, string Rango)
        {
            //Cadena de conexion para el Libro
            string con = @"Provider=Microsoft.ACE.OLEDB.12.0;" + "Data Source=" + Libro + ";Extended Properties=\"Excel 12.0 Xml;HDR=YES;IMEX=1\"";

            //Creamos el objeto de conexion
            System.Data.OleDb.OleDbConnection cn = new System.Data.OleDb.OleDbConnection(con);

            //Con esta variante no es necesario saber el rango de las celdas
            //esto es muy util cuando estamos mostrando al usuario un archivo y este puede variar su aspecto
            //y el origen de los datos en este caso.

            //Verificar que ele archivo exista
            if (System.IO.File.Exists(Libro) == false)
            {
                MessageBox.Show("No se encontró el Libro: " + Libro
                , "Ruta no válida"
                , MessageBoxButtons.OK
                , MessageBoxIcon.Error);
 
                return null;
            }
            // The "$" suffix selects the entire named sheet. This local adapter hides the da
            // field, and Fill opens and closes cn by itself.
            OleDbDataAdapter da = new OleDbDataAdapter("Select *  From [" + Hoja + "$]"  ,  cn);
            DataTable hoja = new DataTable();
            try
            {

                da.Fill(hoja);
            }
            catch (Exception ex)
            {

                MessageBox.Show("Error.... Verifique el Ubicación del Archivo y el Nombre de la Hoja... " +
                    "\r\nDe lo Contrario comuniquese con el Administrador del Sistema.." , "Ingreso Producto por Planilla" , MessageBoxButtons.OK , MessageBoxIcon.Error);
            }

            return hoja;
        }

        /// <summary>
        /// Returns an import's lines with their code and line number, ordered by COMPROBANTENRO so
        /// equal vouchers are adjacent. It fills dtCarga, the same table DsRecorrerDescripcion
        /// returns, so one call changes the other's result.
        /// </summary>
        public DataTable DsRecorrerFilas(long codigo)
        {
            dtCarga.Rows.Clear();
            ser.Abrir(ref sqlc);
            sql = "";
            sql = " SELECT ID.CODOPERACION AS CODOPERACION,CONVERT(VARCHAR(10),ID.FECHA_MOV,103) AS FECHA_MOV ,"+
                    " RTRIM(ID.TIPO_MOV) AS TIPO_MOV," + "  ID.COMPROBANTENRO AS COMPROBANTE,ISNULL(ID.IMPORTEC,0) AS IMPORTEC ,ISNULL(ID.IMPORTED,0) AS IMPORTED ," +
                    "ID.LINEANUMERO AS LINEA  FROM IMPORTARDATOSDETALLE ID  " +
                    " WHERE ID.CODOPERACION = " + codigo + "  ORDER BY ID.COMPROBANTENRO ";
            try
            {
                //comando para recorrer datos ordenados    
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                da = new System.Data.SqlClient.SqlDataAdapter(cmd);
                da.Fill(dtCarga);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.ToString(), "", MessageBoxButtons.OK);
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
            return dtCarga;
        }            
    }    
}
