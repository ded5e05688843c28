using System;
using System.Data.SqlClient;
using System.Data;
using System.IO;

namespace PririVan
{
    public class Empresa
    {
        /// <summary>
        /// Source of open connections; each public method calls Abrir on it before doing any work.
        /// </summary>
        private BD.ABD ser;
        /// <summary>
        /// Helper used by Insertar to work out the key of a new row.
        /// </summary>
        private Funcion.Funcion sentFuncion;
        private string sql;
        private SqlCommand cmd;
        private DataSet ds;
        private SqlDataReader dr;
        private SqlDataAdapter da;
        private SqlConnection cnn;
        private FileStream file;
        /// <summary>
        /// Holds the raw bytes of the image file that Modificar reads before writing them to
        /// IMAGEN.
        /// </summary>
        private byte[] datos;
        public Empresa()
        {
            ser = new BD.ABD();
            sentFuncion = new Funcion.Funcion();
        }

        /// <summary>
        /// Returns the key used for the new row, or 0 if any step inside the try block throws.
        /// </summary>
        public int Insertar(int codEmpresa,
         string usugra,
         string nomfantasia,
         string nomcontribuyente,
         string ruccontribuyente,
         string nomrepresentante,
         string rucrepresentante,
         string desempresa,
         string direccion,
         string telefono,
         string email,
          string numregpatronal,
          int retentor,
          string Localidad,
          string Numregistro)
        {
            cnn = new SqlConnection();
            cnn = ser.Abrir();
            // The codEmpresa argument is always replaced here by the value MaximoMas1 computes for
            // CODEMPRESA in EMPRESA on this connection. Because this call runs before the try
            // block, an exception from it is not turned into a return of 0.
            codEmpresa = (int)sentFuncion.MaximoMas1("CODEMPRESA", "EMPRESA", cnn);
            try
            {
                // A value of "0" for Localidad or Numregistro is swapped for the text "NULL"
                // before binding. Other values pass through unchanged.
                if (Localidad == "0") Localidad = "NULL";
                if (Numregistro == "0") Numregistro = "NULL";
                sql = "";
                sql = "INSERT INTO Empresa(" +
               "CODEMPRESA, USUGRA, NOMFANTASIA, NOMCONTRIBUYENTE, RUCCONTRIBUYENTE, NOMREPRESENTANTE, RUCREPRESENTANTE, " +
                " DESEMPRESA, DIRECCION, TELEFONO, EMAIL, NUMREGPATRONAL, RETENTOR, LOCALIDAD, NUMREGISTRO, FECGRA" +
               ")" +
               " VALUES (@CODEMPRESA, @USUGRA, @NOMFANTASIA, " +
               " @NOMCONTRIBUYENTE, @RUCCONTRIBUYENTE, @NOMREPRESENTANTE, @RUCREPRESENTANTE, @DESEMPRESA, @DIRECCION, @TELEFONO, @EMAIL, @NUMREGPATRONAL, @RETENTOR, @LOCALIDAD, @NUMREGISTRO, GETDATE())";
                cmd = new SqlCommand(sql, cnn);
                cmd.Parameters.AddWithValue("@CODEMPRESA", codEmpresa);
                cmd.Parameters.AddWithValue("@USUGRA", usugra);
                cmd.Parameters.AddWithValue("@NOMFANTASIA", nomfantasia ?? "");
                // Appending a space means these four values are never null: a null argument
                // becomes " ", and "ABC" becomes "ABC ". DsRecorrerDescripcion uses RTRIM to strip
                // the trailing space on the way back.
                cmd.Parameters.AddWithValue("@NOMCONTRIBUYENTE", nomcontribuyente + " ");
                cmd.Parameters.AddWithValue("@RUCCONTRIBUYENTE", ruccontribuyente + " ");
                cmd.Parameters.AddWithValue("@NOMREPRESENTANTE", nomrepresentante + " ");
                cmd.Parameters.AddWithValue("@RUCREPRESENTANTE", rucrepresentante + " ");
                cmd.Parameters.AddWithValue("@DESEMPRESA", desempresa ?? "");
                cmd.Parameters.AddWithValue("@DIRECCION", direccion ?? "");
                cmd.Parameters.AddWithValue("@TELEFONO", telefono ?? "");
                cmd.Parameters.AddWithValue("@EMAIL", email ?? "");
                cmd.Parameters.AddWithValue("@NUMREGPATRONAL", numregpatronal ?? "");
                // RETENTOR is bound as text, so 1 is sent as "1".
                cmd.Parameters.AddWithValue("@RETENTOR", retentor.ToString());
                cmd.Parameters.AddWithValue("@LOCALIDAD", Localidad ?? "");
                cmd.Parameters.AddWithValue("@NUMREGISTRO", Numregistro ?? "");
                cmd.ExecuteNonQuery();    
                return codEmpresa;
            }
            catch (Exception ex)
            {
                return 0;
            }
            finally
            {
                cnn.Close();
            }
        }
        

        #region ELIMINAR
        /// <summary>
        /// The key comes in as text and is trimmed before binding, so " 12 " matches row 12.
        /// Returns true whenever the DELETE runs without throwing, even if no row matched.
        /// </summary>
        public bool Eliminar(string valor_de_la_clave_primaria)
        {
            cnn = ser.Abrir();
            sql = "";

            try
            {
                sql = "DELETE FROM EMPRESA WHERE codempresa = @CODEMPRESA";
                cmd = new SqlCommand(sql, cnn);
                cmd.Parameters.AddWithValue("@CODEMPRESA", valor_de_la_clave_primaria.Trim());
                cmd.ExecuteNonQuery();
            }
            catch (Exception ex)
            {
                return false;
            }
            finally
            {
                cnn.Close();
            }
            return true;
        }
        #endregion

        #region MODIFICAR
        /// <summary>
        /// Has the same parameters as Insertar plus an image path, but the key comes from the
        /// caller and usugra is an int. Returns false after showing the exception text in a message
        /// box.
        /// </summary>
        public bool Modificar(int codEmpresa,
        int usugra,
        string nomfantasia,
        string nomcontribuyente,
        string ruccontribuyente,
        string nomrepresentante,
        string rucrepresentante,
        string desempresa,
        string direccion,
        string telefono,
        string email,
         string numregpatronal,
         int retentor,
         string Localidad,
         string Numregistro,
        string Direccionimagen
            )
        {
            cnn = new SqlConnection();
            cnn = ser.Abrir();

            try
            {
                // Applies the same "0" to "NULL" substitution and the same null handling as
                // Insertar, so both methods store values in the same form.
                if (Localidad == "0") Localidad = "NULL";
                if (Numregistro == "0") Numregistro = "NULL";
                sql = "";
                // This first UPDATE always clears IMAGEN. If no image path is given, the stored
                // image is removed.
                sql = "UPDATE Empresa SET " +
              " USUGRA = @USUGRA, " +
              " NOMFANTASIA = @NOMFANTASIA, " +
              " NOMCONTRIBUYENTE = @NOMCONTRIBUYENTE, " +
               " RUCCONTRIBUYENTE = @RUCCONTRIBUYENTE, " +
               " NOMREPRESENTANTE = @NOMREPRESENTANTE, " +
               " RUCREPRESENTANTE = @RUCREPRESENTANTE, " +
              " DESEMPRESA = @DESEMPRESA, " +
              " DIRECCION = @DIRECCION, " +
              " TELEFONO = @TELEFONO, " +
              " EMAIL = @EMAIL, " +
              " NUMREGPATRONAL = @NUMREGPATRONAL, " +
              " RETENTOR = @RETENTOR, " +
              " LOCALIDAD = @LOCALIDAD, " +
              " NUMREGISTRO = @NUMREGISTRO, " +
              " FECGRA = GETDATE(), " +
               " IMAGEN = NULL "+
               " WHERE CODEMPRESA = @CODEMPRESA\r\n";
                cmd = new SqlCommand(sql, cnn);
                cmd.Parameters.AddWithValue("@USUGRA", usugra.ToString());
                cmd.Parameters.AddWithValue("@NOMFANTASIA", nomfantasia ?? "");
                cmd.Parameters.AddWithValue("@NOMCONTRIBUYENTE", nomcontribuyente + " ");
                cmd.Parameters.AddWithValue("@RUCCONTRIBUYENTE", ruccontribuyente + " ");
                cmd.Parameters.AddWithValue("@NOMREPRESENTANTE", nomrepresentante + " ");
                cmd.Parameters.AddWithValue("@RUCREPRESENTANTE", rucrepresentante + " ");
                cmd.Parameters.AddWithValue("@DESEMPRESA", desempresa ?? "");
                cmd.Parameters.AddWithValue("@DIRECCION", direccion ?? "");
                cmd.Parameters.AddWithValue("@TELEFONO", telefono ?? "");
                cmd.Parameters.AddWithValue("@EMAIL", email ?? "");
                cmd.Parameters.AddWithValue("@NUMREGPATRONAL", numregpatronal ?? "");
                cmd.Parameters.AddWithValue("@RETENTOR", retentor.ToString());
                cmd.Parameters.AddWithValue("@LOCALIDAD", Localidad ?? "");
                cmd.Parameters.AddWithValue("@NUMREGISTRO", Numregistro ?? "");
                // Added last, but SQL Server matches parameters by name, so their order does not
                // matter.
                cmd.Parameters.AddWithValue("@CODEMPRESA", codEmpresa.ToString());
                cmd.ExecuteNonQuery();


                // Aqui se guardará la imagen de la direccion de la union que se encontrará en la cadena imagen
                if (!Direccionimagen.Equals(""))
                {
                    file = new FileStream(Direccionimagen, FileMode.Open, FileAccess.Read);
                    // The buffer is sized to the whole file, and the file is read in a single
                    // call.
                    datos = new byte[(int)file.Length];
                    file.Read(datos, 0, (int)file.Length);
                    sql = "";
                    sql = "UPDATE EMPRESA SET IMAGEN = @IMAGEN WHERE CODEMPRESA = @CODEMPRESA\r\n";
                    // The command object is reused, so @CODEMPRESA and the other parameters are
                    // still bound. Only @IMAGEN has to be added for the second statement.
                    cmd.CommandText = sql;
                    cmd.Parameters.Add("@IMAGEN", SqlDbType.Image);
                    cmd.Parameters["@IMAGEN"].Value = datos;
                    cmd.ExecuteNonQuery();
                    file.Close();

                }
                // Fin Guardar iamgen

            }
            catch (Exception error)
            {
                Microsoft.VisualBasic.Interaction.MsgBox(error.ToString(), Microsoft.VisualBasic.MsgBoxStyle.OkOnly, null);
                return false;
            }
            finally
            {
                cnn.Close();
            }
            return true;
        }
        #endregion

        #region BUSCAR CLAVE PRIMARIA O UNICO
        /// <summary>
        /// Fills a DataSet with a single column that lists every CODEMPRESA in the table. No
        /// ordering is requested.
        /// </summary>
        public DataSet DsRecorrerCodigo()
        {
            cnn = new SqlConnection();
            cnn = ser.Abrir();
            da = new SqlDataAdapter();

            da = new SqlDataAdapter("SELECT CODEMPRESA FROM EMPRESA", cnn);
            ds = new DataSet();

            da.Fill(ds);
            cnn.Close();

            return ds;
        }
        #endregion

        #region BUSCAR DESCRIPCION
        
        /// <summary>
        /// Returns the full row for one company, trimming trailing spaces from the text columns.
        /// The key is a long, so it is concatenated into the SQL as a number. An unknown key yields
        /// a table with no rows.
        /// </summary>
        public DataSet DsRecorrerDescripcion(long codigo_de_busqueda)
        {
            cnn = new SqlConnection();
            cnn = ser.Abrir();
            da = new SqlDataAdapter();

            da = new SqlDataAdapter("SELECT USUGRA, RTRIM(NOMFANTASIA) as NOMFANTASIA, RTRIM(NOMCONTRIBUYENTE) AS NOMCONTRIBUYENTE, " +
                " RTRIM(RUCCONTRIBUYENTE) AS RUCCONTRIBUYENTE, RTRIM(NOMREPRESENTANTE) AS NOMREPRESENTANTE, RTRIM(RUCREPRESENTANTE) AS RUCREPRESENTANTE, "+
                " RTRIM(DESEMPRESA) AS DESEMPRESA, RTRIM(DIRECCION) AS DIRECCION, RTRIM(TELEFONO) AS TELEFONO, RTRIM(EMAIL) AS EMAIL, RTRIM(NUMREGPATRONAL) AS NUMREGPATRONAL, "+
                " RETENTOR, RTRIM(LOCALIDAD) AS LOCALIDAD, RTRIM(NUMREGISTRO) AS NUMREGISTRO, FECGRA, ISNULL(IMAGEN,'') AS IMAGEN FROM EMPRESA WHERE CODEMPRESA = " + codigo_de_busqueda + "", cnn);
            ds = new DataSet();

            da.Fill(ds);
            cnn.Close();

            return ds;
        }
        /// <summary>
        /// Builds a new BD.ABD before opening the connection, replacing the one set in the
        /// constructor. Returns Codigo/Descripcion pairs ordered by name.
        /// </summary>
        public SqlDataReader TodosLasEmpresas()
        {
            ser = new BD.ABD();
            cnn = ser.Abrir();
            sql = "";

            sql = "SELECT CODEMPRESA AS Codigo, rtrim(NOMFANTASIA) AS Descripcion FROM EMPRESA ORDER BY NOMFANTASIA";

            try
            {
                cmd = new SqlCommand(sql, cnn);
                // CloseConnection ties the connection's lifetime to the reader, so the caller must
                // close or dispose the returned reader to release the connection.
                dr = cmd.ExecuteReader(CommandBehavior.CloseConnection);
                return dr;
            }
            finally
            {
            }
        }  
        
#endregion

    }

}
