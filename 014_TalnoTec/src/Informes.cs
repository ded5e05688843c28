/*
 * Builds report datasets: each public method clears the shared DataSet and loads the DsInforme.xsd
 * schema that the constructor located. It then runs one SELECT filtered by empCodigo and copies
 * each result row into the generic Campo/Numero columns of the Detalle table. One Cabecera row
 * follows, carrying empDescripcion and, depending on the method, filter labels or a title. Callers
 * must set empCodigo and empDescripcion first, because both are read from fields. Errors are shown
 * in a message box instead of thrown, and every method returns the same DataSet instance, so a
 * later call clears data an earlier caller may still hold.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using Microsoft.VisualBasic;

namespace TalnoTec
{
    public partial class Informes
    {
        Funcion.Funcion funcion;
        Funcion.Sistema sistema;
        /// <summary>
        /// Every query is bracketed by ser.Abrir and ser.Cerrar, both taking sqlc by ref, so these
        /// calls may set or replace the connection object the command uses.
        /// </summary>
        BD.ABD ser;
        SqlConnection sqlc, sqlc1;
        SqlCommand cmd, cmd1;
        SqlTransaction myTrans;
        string sql;
        /// <summary>
        /// One instance is shared by all report methods and returned to callers; each call empties
        /// it with Clear before refilling it.
        /// </summary>
        DataSet ds;
        SqlDataReader dr, drDias;
        SqlDataAdapter da;
        DataRow row;
        /// <summary>
        /// Full path of the report schema file, computed once in the constructor and read again by
        /// every report method.
        /// </summary>
        string direccion;
        /// <summary>
        /// Concatenated directly into each WHERE or JOIN clause, so it must hold the wanted company
        /// code before any report method runs.
        /// </summary>
        public long empCodigo;
        /// <summary>
        /// Copied into Cabecera.Campo1 by every report method as the header's company name.
        /// </summary>
        public string empDescripcion;

        /// <summary>
        /// Prepares the helper objects and the shared DataSet, then resolves where DsInforme.xsd
        /// lives relative to the application path.
        /// </summary>
        public Informes()
		{
            funcion = new Funcion.Funcion();
            sistema = new Funcion.Sistema();
            ser = new BD.ABD();
            cmd = new SqlCommand();
            sqlc = new SqlConnection();
            cmd1 = new SqlCommand();
            sqlc1 = new SqlConnection();
            ds = new DataSet("INFORME");
            try
            {
                // The path is taken from sistema.AppPath(false); a path shorter than three
                // characters makes the Substring below throw, and the empty finally lets that
                // exception leave the constructor.
                direccion = sistema.AppPath(false);
                // When the path ends in bin, four characters are removed to drop the separator as
                // well, e.g. C:\App\bin becomes C:\App before the file name is appended.
                String carpeta = direccion.Substring(direccion.Length - 3, 3);
                if (carpeta == "bin") direccion = direccion.Substring(0, direccion.Length - 4);
                direccion += @"\DsInforme.xsd";
            }
            finally
            {
            }
		}

        /// <summary>
        /// Lists every product of the company with its family, line, rubro, provider, currency,
        /// VAT, color and size. FAMILIA, LINEA, RUBRO, COLOR, TALLE and tipo are used only as
        /// header values in Cabecera, not as query filters.
        /// </summary>
        public DataSet infListadoProducto(string FAMILIA, string LINEA, string RUBRO, string COLOR, string TALLE, int tipo)
        {
            // Clear drops the rows of the previous report but keeps the tables, so the rows added
            // below are the only ones in the result.
            ds.Clear();
            sql = "";
            // The REPLICATE padding makes text codes sort numerically, e.g. family 7 becomes 00007
            // and sorts before 00012, and barcodes are padded to 25. The inner joins drop products
            // lacking a family, line, rubro, provider, currency or VAT, while color and size are
            // left joins and come back NULL when missing. Style 103 formats the entry date as
            // dd/mm/yyyy, and PRODUCTOACTIVO values other than 1, including NULL, show as No.
            sql = "SELECT " +
                "REPLICATE('0',5-LEN(RTRIM(F.NUMFAMILIA)))+LTRIM(RTRIM(F.NUMFAMILIA)) AS NUMEROF, " +
                "RTRIM(F.NUMFAMILIA) AS NUMFAMILIA, " +
                "RTRIM(F.DESFAMILIA) AS DESFAMILIA, " +
                "REPLICATE('0',5-LEN(RTRIM(L.NUMLINEA)))+LTRIM(RTRIM(L.NUMLINEA)) AS NUMEROL, " +
                "RTRIM(L.NUMLINEA) AS NUMLINEA, " +
                "RTRIM(L.DESLINEA) AS DESLINEA, " +
                "REPLICATE('0',5-LEN(RTRIM(R.NUMRUBRO)))+LTRIM(RTRIM(R.NUMRUBRO)) AS NUMEROR, " +
                "RTRIM(R.NUMRUBRO) AS NUMRUBRO, " +
                "RTRIM(R.DESRUBRO) AS DESRUBRO, " +
                "REPLICATE('0',25-LEN(RTRIM(P.CODIGOBARRA)))+LTRIM(RTRIM(P.CODIGOBARRA)) AS NUMEROP, " +
                "RTRIM(P.CODIGOBARRA) AS CODIGO, " +
                "RTRIM(P.DESPRODUCTO) AS DESCRIPCION, " +
                " CASE P.PRODUCTOACTIVO WHEN 1 THEN 'Si' ELSE 'No' END AS ACTIVO, " +
                "CONVERT(VARCHAR(10), P.FECHAINGRESO, 103) AS INGRESO, " +
                "RTRIM(P.CODIGOORIGINAL) AS ORIGINAL, " +
                "LTRIM(RTRIM(PRO.APELLIDO)+' '+RTRIM(PRO.NOMBRE)) AS PROVEEDOR, " +
                "RTRIM(M.NUMMONEDA) AS MONEDA, " +
                "P.ULTIMOCOSTO, " +
                "I.PORCENTAJEIVA AS IVA, " +
                "RTRIM(C.DESCOLOR) AS COLOR, " +
                "RTRIM(T.DESTALLE) AS TALLE " +
                "FROM PRODUCTOS P " +
                "INNER JOIN FAMILIA F ON P.CODFAMILIA = F.CODFAMILIA " +
                "INNER JOIN LINEA L ON P.CODLINEA = L.CODLINEA " +
                "INNER JOIN RUBRO R ON P.CODRUBRO = R.CODRUBRO " +
                "INNER JOIN PROVEEDOR PRO ON P.CODPROVEEDOR = PRO.CODPROVEEDOR " +
                "INNER JOIN MONEDA M ON P.CODMONEDA = M.CODMONEDA " +
                "INNER JOIN IVA I ON P.CODIVA = I.CODIVA " +
                "LEFT OUTER JOIN COLOR C ON P.NUMCOLOR = C.NUMCOLOR AND P.COL_CODEMPRESA = C.CODEMPRESA " +
                "LEFT OUTER JOIN TALLE T ON P.NUMTALLE = T.NUMTALLE AND P.TAL_CODEMPRESA = T.CODEMPRESA "+
                "WHERE P.CODEMPRESA = " + empCodigo +
                " ORDER BY NUMEROF, NUMEROL, NUMEROP";

            try
            {
                // Reading the schema file gives the DataSet its Detalle and Cabecera tables with
                // the Campo and Numero columns that the assignments below rely on.
                ds.ReadXml(direccion);
                ser.Abrir(ref sqlc);
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                // The reader is kept in the shared dr field; it is read to the end before the
                // header row is built.
                dr = cmd.ExecuteReader();
                while (dr.Read())
                {
                    // Each product becomes one Detalle row: the text columns go into Campo1 to
                    // Campo15, and cost and VAT go into the numeric Numero1 and Numero2.
                    row = ds.Tables["Detalle"].NewRow();
                    row["Campo1"] = dr["CODIGO"];
                    row["Campo2"] = dr["DESCRIPCION"];
                    row["Campo3"] = dr["NUMFAMILIA"];
                    row["Campo4"] = dr["DESFAMILIA"];
                    row["Campo5"] = dr["NUMLINEA"];
                    row["Campo6"] = dr["DESLINEA"];
                    row["Campo7"] = dr["NUMRUBRO"];
                    row["Campo8"] = dr["DESRUBRO"];
                    row["Campo9"] = dr["ACTIVO"];
                    row["Campo10"] = dr["ORIGINAL"];
                    row["Campo11"] = dr["INGRESO"];
                    row["Campo12"] = dr["PROVEEDOR"];
                    row["Campo13"] = dr["MONEDA"];
                    row["Campo14"] = dr["COLOR"];
                    row["Campo15"] = dr["TALLE"];
                    row["Numero1"] = dr["ULTIMOCOSTO"];
                    row["Numero2"] = dr["IVA"];
                    ds.Tables["Detalle"].Rows.Add(row);
                }
                // Exactly one header row is added after all detail rows, holding the company name
                // plus the filter labels and tipo as passed by the caller.
                row = ds.Tables["Cabecera"].NewRow();
                row["Campo1"] = empDescripcion;
                row["Campo2"] = FAMILIA;
                row["Campo3"] = LINEA;
                row["Campo4"] = RUBRO;
                row["Campo5"] = COLOR;
                row["Campo6"] = TALLE;
                row["Numero1"] = tipo;
                ds.Tables["Cabecera"].Rows.Add(row);
            }
            catch (Exception ex)
            {
                // Any failure, whether reading the schema, opening the connection, running the
                // query or mapping a column, is only shown to the user; the method still returns
                // ds, possibly with part of the rows.
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);
            }
            finally
            {
                // Runs on success and on failure alike, so the connection is handed back to
                // ser.Cerrar even when the query threw.
                ser.Cerrar(ref sqlc);
            }
            // The returned object is the shared field, not a copy, so the next report call on this
            // instance clears it.
            return ds;
        }

        /// <summary>
        /// Lists the company's currencies with symbol and the decimals and default flags rendered
        /// as text. The CASE expressions have no ELSE, so values other than 0 or 1 come back NULL.
        /// </summary>
        public DataSet infMoneda(byte tipo)
        {
            ds.Clear();
            sql = "";
            sql = "SELECT " +
                "REPLICATE('0',5-LEN(RTRIM(NUMMONEDA)))+LTRIM(RTRIM(NUMMONEDA)) AS NUMERO, " +
                "RTRIM(NUMMONEDA) AS CODIGO, " +
                "RTRIM(DESMONEDA) AS DESCRIPCION, " +
                "RTRIM(SIMBOLO) AS SIMBOLO, " +
                "CASE DECIMALES WHEN 0 THEN 'NO' WHEN 1 THEN 'SI' END AS DECIMALES, " +
                "CASE PRIORIDAD WHEN 0 THEN 'NO' WHEN 1 THEN 'SI' END AS PREDETERMINADO " +
                "FROM MONEDA " +
                "WHERE CODEMPRESA = " + empCodigo + " ORDER BY ";
            // tipo 1 orders by the zero-padded number and any other value by the raw code, e.g.
            // codes 2 and 10 sort 00002, 00010 in the first case but 10, 2 as text in the second.
            if (tipo == 1) sql = sql + " NUMERO"; else { sql = sql + " CODIGO"; }
            try
			{
				ds.ReadXml(direccion);
				ser.Abrir(ref sqlc);
				cmd.Connection = sqlc;
				cmd.CommandText = sql;
				dr = cmd.ExecuteReader();
				while (dr.Read())
				{
					row = ds.Tables["Detalle"].NewRow();
					row["Campo1"] = dr["CODIGO"];
                    row["Campo2"] = dr["DESCRIPCION"];
                    row["Campo3"] = dr["SIMBOLO"];
                    row["Campo4"] = dr["DECIMALES"];
                    row["Campo5"] = dr["PREDETERMINADO"];
					ds.Tables["Detalle"].Rows.Add(row);
				}
				// The currency header carries only the company name.
				row = ds.Tables["Cabecera"].NewRow();
                row["Campo1"] = empDescripcion;
				ds.Tables["Cabecera"].Rows.Add(row);
			}
            catch (Exception ex)
			{                
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);
			}
            finally
			{
				ser.Cerrar(ref sqlc);
			}
			return ds;
        }

        /// <summary>
        /// Lists exchange rates per currency and date. desdeMoneda, hastaMoneda, desdeFecha and
        /// hastaFecha only label the header, while the actual filtering comes from condicion.
        /// </summary>
        public DataSet InfRangoMonedaCotizacion(string desdeMoneda, string hastaMoneda, string desdeFecha, string hastaFecha, string condicion)
        {
            ds.Clear();
            sql = "";
            // The company filter sits in the JOIN's ON clause. condicion is inserted verbatim
            // between the join and ORDER BY, so it must start with WHERE or AND and end with a
            // space or be empty. Sorting uses the real FECHAMOVIMIENTO rather than the dd/mm/yyyy
            // text, which would order by day first.
            sql = "SELECT " +
                "REPLICATE('0',5-LEN(RTRIM(M.NUMMONEDA)))+LTRIM(RTRIM(M.NUMMONEDA)) AS NUMERO, " +
                "RTRIM(M.NUMMONEDA)AS CODIGO, " +
                "RTRIM(M.DESMONEDA) AS DESCRIPCION, " +
                "C.FACTORCOBRO AS COMPRA, " +
                "C.FACTORVENTA AS VENTA, " +
                "CONVERT(VARCHAR (10), C.FECHAMOVIMIENTO, 103) AS FECHA " +
                "FROM MONEDA M " +
                "INNER JOIN COTIZACION C ON C.CODMONEDA = M.CODMONEDA AND C.CODEMPRESA = " + empCodigo + " " +
                condicion +
                "ORDER BY NUMERO, C.FECHAMOVIMIENTO";

            try
            {
                ds.ReadXml(direccion);
                ser.Abrir(ref sqlc);
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                dr = cmd.ExecuteReader();
                while (dr.Read())
                {
                    // Currency code, name and formatted date fill Campo1 to Campo3, and the buy
                    // and sell factors fill the numeric Numero1 and Numero2.
                    row = ds.Tables["Detalle"].NewRow();
                    row["Campo1"] = dr["CODIGO"];
                    row["Campo2"] = dr["DESCRIPCION"];
                    row["Campo3"] = dr["FECHA"];
                    row["Numero1"] = dr["COMPRA"];
                    row["Numero2"] = dr["VENTA"];
                    ds.Tables["Detalle"].Rows.Add(row);
                }
                // The header repeats the range bounds as given by the caller, so the printed range
                // matches the call only if condicion uses the same values.
                row = ds.Tables["Cabecera"].NewRow();
                row["Campo1"] = empDescripcion;
                row["Campo2"] = desdeMoneda;
                row["Campo3"] = hastaMoneda;
                row["Campo4"] = desdeFecha;
                row["Campo5"] = hastaFecha;
                ds.Tables["Cabecera"].Rows.Add(row);
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
            return ds;
        }
        
        /// <summary>
        /// Lists product states with code and description only; tipo picks the sort the same way as
        /// in infMoneda.
        /// </summary>
        public DataSet infEstadoProducto(byte tipo)
		{
			ds.Clear();
			sql = "";
			sql = "SELECT " +
                "REPLICATE('0',5-LEN(RTRIM(NUMESTADOPRODUCTO)))+LTRIM(RTRIM(NUMESTADOPRODUCTO)) AS NUMERO, " +
				"RTRIM(NUMESTADOPRODUCTO) AS CODIGO, " +
				"RTRIM(DESESTADOPRODUCTO) AS DESCRIPCION " +
				"FROM ESTADOPRODUCTO " +
				"WHERE CODEMPRESA = " + empCodigo + " ORDER BY ";
			if (tipo == 1) sql = sql + " NUMERO"; else { sql = sql + " CODIGO"; }
			try
			{
				ds.ReadXml(direccion);
				ser.Abrir(ref sqlc);
				cmd.Connection = sqlc;
				cmd.CommandText = sql;
				// Detalle receives just Campo1 and Campo2 here, and the header gets only the
				// company name.
				dr = cmd.ExecuteReader();
				while (dr.Read())
				{
					row = ds.Tables["Detalle"].NewRow();
					row["Campo1"] = dr["CODIGO"];
					row["Campo2"] = dr["DESCRIPCION"];
					ds.Tables["Detalle"].Rows.Add(row);
				}
				row = ds.Tables["Cabecera"].NewRow();
				row["Campo1"] = empDescripcion;
				ds.Tables["Cabecera"].Rows.Add(row);
			}
			catch (Exception ex)
			{
				Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);
			}
			finally
			{
				ser.Cerrar(ref sqlc);
			}
			return ds;
        }

        /// <summary>
        /// Lists units of measure with the same two-column layout and tipo ordering as the
        /// product-state report.
        /// </summary>
        public DataSet infUnidadMedida(byte tipo)
        {
            ds.Clear();
            sql = "";
            sql = "SELECT " +
                "REPLICATE('0',5-LEN(RTRIM(NUMMEDIDA)))+LTRIM(RTRIM(NUMMEDIDA)) AS NUMERO, " +
                "RTRIM(NUMMEDIDA) AS CODIGO, " +
                "RTRIM(DESMEDIDA) AS DESCRIPCION " +
                "FROM UNIDADMEDIDA " +
                "WHERE CODEMPRESA = " + empCodigo + " ORDER BY ";
            if (tipo == 1) sql = sql + " NUMERO"; else { sql = sql + " CODIGO"; }
            try
            {
                ds.ReadXml(direccion);
                ser.Abrir(ref sqlc);
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                // An empty UNIDADMEDIDA result for the company still yields one Cabecera row and
                // an empty Detalle table.
                dr = cmd.ExecuteReader();
                while (dr.Read())
                {
                    row = ds.Tables["Detalle"].NewRow();
                    row["Campo1"] = dr["CODIGO"];
                    row["Campo2"] = dr["DESCRIPCION"];
                    ds.Tables["Detalle"].Rows.Add(row);
                }
                row = ds.Tables["Cabecera"].NewRow();
                row["Campo1"] = empDescripcion;
                ds.Tables["Cabecera"].Rows.Add(row);
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
            return ds;
        }

        /// <summary>
        /// Lists families; TITULO builds the header title by appending s, e.g. Familia gives
        /// Listado de Familias, and the default empty TITULO gives Listado de s.
        /// </summary>
        public DataSet infFamilia(byte tipo, string TITULO="")
        {
            ds.Clear();
            sql = "";
            sql = "SELECT " +
                "REPLICATE('0',5-LEN(RTRIM(NUMFAMILIA)))+LTRIM(RTRIM(NUMFAMILIA)) AS NUMERO, " +
                "RTRIM(NUMFAMILIA) AS CODIGO, " +
                "RTRIM(DESFAMILIA) AS DESCRIPCION " +
                "FROM FAMILIA " +
                "WHERE CODEMPRESA = " + empCodigo + " ORDER BY ";
            if (tipo == 1) sql = sql + " NUMERO"; else { sql = sql + " CODIGO"; }
            try
            {
                ds.ReadXml(direccion);
                ser.Abrir(ref sqlc);
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                dr = cmd.ExecuteReader();
                while (dr.Read())
                {
                    row = ds.Tables["Detalle"].NewRow();
                    row["Campo1"] = dr["CODIGO"];
                    row["Campo2"] = dr["DESCRIPCION"];
                    ds.Tables["Detalle"].Rows.Add(row);
                }
                row = ds.Tables["Cabecera"].NewRow();
                row["Campo1"] = empDescripcion;
                // The title is stored in Cabecera.Campo2, next to the company name in Campo1.
                row["Campo2"] = "Listado de " + TITULO + "s";
                ds.Tables["Cabecera"].Rows.Add(row);
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
            return ds;
        }

        /// <summary>
        /// Lists rubros with the same layout and ordering as infFamilia.
        /// </summary>
        public DataSet infRubro(byte tipo, string TITULO = "")
        {
            ds.Clear();
            sql = "";
            sql = "SELECT " +
                "REPLICATE('0',5-LEN(RTRIM(NUMRUBRO)))+LTRIM(RTRIM(NUMRUBRO)) AS NUMERO, " +
                "RTRIM(NUMRUBRO) AS CODIGO, " +
                "RTRIM(DESRUBRO) AS DESCRIPCION " +
                "FROM RUBRO " +
                "WHERE CODEMPRESA = " + empCodigo + " ORDER BY ";
            if (tipo == 1) sql = sql + " NUMERO"; else { sql = sql + " CODIGO"; }
            try
            {
                ds.ReadXml(direccion);
                ser.Abrir(ref sqlc);
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                dr = cmd.ExecuteReader();
                while (dr.Read())
                {
                    row = ds.Tables["Detalle"].NewRow();
                    row["Campo1"] = dr["CODIGO"];
                    row["Campo2"] = dr["DESCRIPCION"];
                    ds.Tables["Detalle"].Rows.Add(row);
                }
                row = ds.Tables["Cabecera"].NewRow();
                row["Campo1"] = empDescripcion;
                // Unlike infFamilia, this title starts with a leading space, e.g. Rubro gives "
                // Listado de Rubros".
                row["Campo2"] = " Listado de " + TITULO + "s";
                ds.Tables["Cabecera"].Rows.Add(row);
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
            return ds;
        }

        /// <summary>
        /// Lists product lines; nombre_listado is copied as-is into the header instead of being
        /// built from a suffix.
        /// </summary>
        public DataSet infLinea(byte tipo, string nombre_listado)
        {
            ds.Clear();
            sql = "";
            sql = "SELECT " +
                "REPLICATE('0',5-LEN(RTRIM(NUMLINEA)))+LTRIM(RTRIM(NUMLINEA)) AS NUMERO, " +
                "RTRIM(NUMLINEA) AS CODIGO, " +
                "RTRIM(DESLINEA) AS DESCRIPCION " +
                "FROM LINEA " +
                "WHERE CODEMPRESA = " + empCodigo + " ORDER BY ";
            if (tipo == 1) sql = sql + " NUMERO"; else { sql = sql + " CODIGO"; }
            try
            {
                ds.ReadXml(direccion);
                ser.Abrir(ref sqlc);
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                dr = cmd.ExecuteReader();
                while (dr.Read())
                {
                    row = ds.Tables["Detalle"].NewRow();
                    row["Campo1"] = dr["CODIGO"];
                    row["Campo2"] = dr["DESCRIPCION"];
                    ds.Tables["Detalle"].Rows.Add(row);
                }
                row = ds.Tables["Cabecera"].NewRow();
                row["Campo1"] = empDescripcion;
                // The caller-supplied title goes straight into Cabecera.Campo2 with no formatting.
                row["Campo2"] = nombre_listado;
                ds.Tables["Cabecera"].Rows.Add(row);
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
            return ds;
        }

        /// <summary>
        /// Lists salespeople with contact data, user, branches and supervisor. nombre_listado is
        /// not written into the header, which holds only the company name.
        /// </summary>
        public DataSet infVendedor(byte tipo, string nombre_listado)
        {
            ds.Clear();
            sql = "";
            // All related tables are left joins, so a salesperson without a type, branch, user or
            // supervisor is still listed, and ISNULL turns those missing names into empty strings.
            // DESTIPOVENDEDOR and NUMSUPERVISOR are selected but not copied into Detalle below.
            sql =" SELECT "+
            " REPLICATE('0',5-LEN(RTRIM(V.NUMVENDEDOR)))+LTRIM(RTRIM(V.NUMVENDEDOR)) AS NUMERO, "+
            " RTRIM(V.NUMVENDEDOR) AS CODIGO, "+
            " RTRIM(V.DESVENDEDOR) AS DESCRIPCION, "+
            " RTRIM(V.DIRECCION)AS DIRECCION, "+
            " RTRIM(V.TELEFONO)AS TELEFONO, "+
            " RTRIM(V.CELULAR)AS CELULAR, "+
            " RTRIM(T.DESTIPOVENDEDOR) AS DESTIPOVENDEDOR, "+
            " ISNULL(RTRIM(S.DESSUCURSAL),'') AS DESSUCURSALPERTENECE, "+
            " ISNULL(RTRIM(SU.DESSUCURSAL),'') AS DESSUCURSALPRODUCTO, "+
            " ISNULL(RTRIM(U.DESUSUARIO),'') AS DESUSUARIO, "+
            " ISNULL(RTRIM(SV.NUMSUPERVISOR),'')  AS NUMSUPERVISOR, "+
            " ISNULL(RTRIM(SV.DESCRIPCION),'') AS DESSUPERVISOR "+
            " FROM VENDEDOR V "+
            " LEFT OUTER JOIN TIPOVENDEDOR T ON V.CODTIPOVENDEDOR = T.CODTIPOVENDEDOR "+
            " LEFT OUTER JOIN SUCURSAL S ON V.CODSUCURSALPERTENECE = S.CODSUCURSAL "+
            " LEFT OUTER JOIN SUCURSAL SU ON  V.CODSUCURSALPRODUCTO = SU.CODSUCURSAL "+
            " LEFT OUTER JOIN "+
            " USUARIO U ON "+
            " V.USUARIO = U.CODUSUARIO "+
            " LEFT OUTER JOIN SUPERVISORVENTA SV ON SV.CODSUPERVISOR = V.CODSUPERVISOR "+
            " WHERE V.CODEMPRESA =  " + empCodigo + "  ORDER BY ";
            if (tipo == 1) sql = sql + " NUMERO"; else { sql = sql + " CODIGO"; }
            try
            {
                ds.ReadXml(direccion);
                ser.Abrir(ref sqlc);
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                dr = cmd.ExecuteReader();
                while (dr.Read())
                {
                    row = ds.Tables["Detalle"].NewRow();
                    // Campo1 to Campo9 receive code, name, address, phone, mobile, user, owning
                    // branch, product branch and supervisor name in that order.
                    row["Campo1"] = dr["CODIGO"];
                    row["Campo2"] = dr["DESCRIPCION"];
                    row["Campo3"] = dr["DIRECCION"];
                    row["Campo4"] = dr["TELEFONO"];
                    row["Campo5"] = dr["CELULAR"];
                    row["Campo6"] = dr["DESUSUARIO"];
                    row["Campo7"] = dr["DESSUCURSALPERTENECE"];
                    row["Campo8"] = dr["DESSUCURSALPRODUCTO"];
                    row["Campo9"] = dr["DESSUPERVISOR"];
                    ds.Tables["Detalle"].Rows.Add(row);
                }
                // The salesperson header carries only the company name.
                row = ds.Tables["Cabecera"].NewRow();
                row["Campo1"] = empDescripcion;
                ds.Tables["Cabecera"].Rows.Add(row);
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
            return ds;
        }

        /// <summary>
        /// Lists product discounts; the percentage is aliased DESCRIPCION so it fills Campo2 like a
        /// text description would in the other list reports.
        /// </summary>
        public DataSet infDescuentoProducto(byte tipo)
        {
            ds.Clear();
            sql = "";
            sql = "SELECT " +
                "REPLICATE('0',5-LEN(RTRIM(NUMDESCUENTO)))+LTRIM(RTRIM(NUMDESCUENTO)) AS NUMERO, " +
                "RTRIM(NUMDESCUENTO) AS CODIGO, " +
                "PORCENTAJEDESCUENTO AS DESCRIPCION " +
                "FROM DESCUENTOPRODUCTO " +
                "WHERE CODEMPRESA = " + empCodigo + " ORDER BY ";
            // tipo 1 sorts by padded discount number, any other value by the raw code text.
            if (tipo == 1) sql = sql + " NUMERO"; else { sql = sql + " CODIGO"; }
            try
            {
                ds.ReadXml(direccion);
                ser.Abrir(ref sqlc);
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                dr = cmd.ExecuteReader();
                while (dr.Read())
                {
                    row = ds.Tables["Detalle"].NewRow();
                    row["Campo1"] = dr["CODIGO"];
                    // The numeric percentage is stored in the Campo2 column of the Detalle table.
                    row["Campo2"] = dr["DESCRIPCION"];
                    ds.Tables["Detalle"].Rows.Add(row);
                }
                // The discount header carries only the company name, with no title or filter
                // values.
                row = ds.Tables["Cabecera"].NewRow();
                row["Campo1"] = empDescripcion;
                ds.Tables["Cabecera"].Rows.Add(row);
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
            return ds;
        }
    }
}
