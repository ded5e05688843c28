/*
 * Builds report DataSets for voucher types, technicians, suppliers, a single purchase order and a
 * listing of work orders. Each method follows the same sequence on fields shared across the class:
 * clear the DataSet, build a SQL string, load the report layout with ReadXml, open the connection,
 * and read rows into the "Detalle" table. Each then adds rows to the "Cabecera" table for the
 * report header. The DataSet, command, reader, row and connection are all shared, so these methods
 * reuse one set of objects and must not run at the same time. On any exception the message is
 * shown in a MsgBox, the connection is closed in finally, and the possibly partial DataSet is
 * still returned.
 */
using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using BD;
using Funcion;
using System.Data;
using System.Data.SqlClient;

namespace TalnoTec
{
    public partial class Informes
    {
        /// <summary>
        /// Lists the company's voucher types with one 'X' column per module flag and the linked
        /// ledger account, in the order chosen by tipo.
        /// </summary>
        public DataSet infTipoComprobante( byte tipo) {
            // Clears rows left by the previous report, because the same DataSet instance is reused
            // by every method here.
            ds.Clear();
            sql = "";
            // The REPLICATE expression left-pads the code with zeros to five characters, so '42'
            // becomes '00042' and sorts after '00009'. A code longer than five characters gives a
            // negative count, REPLICATE returns NULL, and NUMERO is NULL. Each CASE only maps 1 to
            // 'X' and 0 to a blank, so any other value gives NULL. The LEFT OUTER JOIN keeps
            // voucher types that have no account, and ISNULL turns their missing account number
            // and name into a single space.
            sql = " SELECT REPLICATE('0',5-LEN(RTRIM(NUMTIPOCOMPRO)))+LTRIM(RTRIM(NUMTIPOCOMPRO)) AS NUMERO, " +
                  " RTRIM(TC.NUMTIPOCOMPRO) AS CODIGO, " +
                  " RTRIM(TC.DESCOMPROBANTE) AS DESCRIPCION, " +
                  " 'COMPRAS' = " +
                  " CASE " +
                  " WHEN TC.COMPRAS = 1 THEN 'X' " +
                  " WHEN TC.COMPRAS = 0 THEN ' ' " +
                  " END, " +
                  " 'VENTAS' = " +
                  " CASE " +
                  " WHEN TC.VENTAS = 1 THEN 'X' " +
                  " WHEN TC.VENTAS = 0 THEN ' ' " +
                  " END, " +
                  " 'COBROS' = " +
                  " CASE " +
                  " WHEN TC.COBROS = 1 THEN 'X' " +
                  " WHEN TC.COBROS = 0 THEN ' ' " +
                  " END, " +
                  " 'PAGOS' = " +
                  " CASE " +
                  " WHEN TC.PAGOS = 1 THEN 'X' " +
                  " WHEN TC.PAGOS = 0 THEN ' ' " +
                  " END, " +
                  " 'INVENTARIO' = " +
                  " CASE " +
                  " WHEN TC.INVENTARIO = 1 THEN 'X' " +
                  " WHEN TC.INVENTARIO = 0 THEN ' ' " +
                  " END, " +
                  " 'NCREDITO' = " +
                  " CASE " +
                  " WHEN TC.NCREDITO = 1 THEN 'X' " +
                  " WHEN TC.NCREDITO = 0 THEN ' ' " +
                  " END, " +
                  " 'NDEBITO' = " +
                  " CASE " +
                  " WHEN TC.NDEBITO = 1 THEN 'X' " +
                  " WHEN TC.NDEBITO = 0 THEN ' ' " +
                  " END, " +
                  " 'OTROS' = " +
                  " CASE " +
                  " WHEN TC.OTROS = 1 THEN 'X' " +
                  " WHEN TC.OTROS = 0 THEN ' ' " +
                  " END, " +
                  " ISNULL(RTRIM(PC.NUMPLANCUENTA),' ') AS CUENTA, " +
                  " ISNULL(RTRIM(PC.DESPLANCUENTA), ' ') AS DESCUENTA " +
                  " FROM TIPOCOMPROBANTE TC " +
                  " LEFT OUTER JOIN PLANCUENTAS PC ON PC.CODPLANCUENTA = TC.CODPLANCUENTA " +
                  " WHERE TC.CODEMPRESA = " + Conversions.ToString(empCodigo) + " " +
                  " ORDER BY ";
            // A tipo of 1 sorts numerically through the padded NUMERO column. Any other value
            // sorts CODIGO as text, where '10' comes before '9'.
            if (tipo == 1)
                sql = sql + " NUMERO";
            else
            {
                sql = sql + " CODIGO";
            }
            try
            {
                // Loads the XML at direccion into the freshly cleared DataSet; the "Detalle" and
                // "Cabecera" tables used below are expected to come from this file.
                ds.ReadXml(direccion);
                // Abrir receives the connection by reference, and the command is bound to it
                // afterwards, so the connection must be opened before it is assigned to cmd.
                ser.Abrir(ref sqlc);
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                dr = cmd.ExecuteReader();
                // Copies one reader row into one "Detalle" row. The target column numbers are not
                // contiguous, because the report layout fixes which CampoN holds which value.
                while (dr.Read())
                {
                    row = ds.Tables["Detalle"].NewRow();
                    row["Campo1"] = dr["CODIGO"];
                    row["Campo2"] = dr["DESCRIPCION"];
                    row["Campo3"] = dr["COMPRAS"];
                    row["Campo6"] = dr["VENTAS"];
                    row["Campo7"] = dr["COBROS"];
                    row["Campo8"] = dr["PAGOS"];
                    row["Campo9"] = dr["INVENTARIO"];
                    row["Campo10"] = dr["NCREDITO"];
                    row["Campo11"] = dr["NDEBITO"];
                    row["Campo12"] = dr["OTROS"];
                    row["Campo13"] = dr["CUENTA"];
                    row["Campo14"] = dr["DESCUENTA"];
                    ds.Tables["Detalle"].Rows.Add(row);
                }
                // Adds a single header row that carries only the company description. It is added
                // even when the query returned no detail rows.
                row = ds.Tables["Cabecera"].NewRow();
                row["Campo1"] = empDescripcion;
                ds.Tables["Cabecera"].Rows.Add(row);
            }
            catch (Exception d)
            {

                // Any failure in loading the XML, opening the connection or reading is shown to
                // the user and not rethrown, so callers get back whatever rows were filled before
                // the error.
                Interaction.MsgBox(d.ToString(), MsgBoxStyle.OkOnly, null);
            }
            finally
            {
                // Runs on both success and failure, so the connection opened by Abrir is released
                // even when ReadXml or the query throws.
                ser.Cerrar(ref sqlc);
            }
            return ds;
        }

        /// <summary>
        /// Lists the company's technicians with their code, name and reception flag, using the same
        /// sort choice as the voucher-type report.
        /// </summary>
        public DataSet infTecnico(byte tipo)
        {
            ds.Clear();
            sql = "";
            // The CASE has only a WHEN 0 branch, so 0 becomes 'No' and every other value, NULL
            // included, falls through to 'Si'. NUMERO uses the same five-character zero padding as
            // the other listings.
            sql = "SELECT REPLICATE('0',5-LEN(RTRIM(NUMTECNICO)))+LTRIM(RTRIM(NUMTECNICO)) AS NUMERO, " +
                  " RTRIM(NUMTECNICO) AS CODIGO, " +
                  " RTRIM(DESTECNICO) AS DESCRIPCION, " +
                  " CASE RECEPCION WHEN 0 THEN 'No' ELSE 'Si' END AS RECEPCION " +
                  " FROM OTTECNICO" +
                  " WHERE CODEMPRESA = " + Conversions.ToString(empCodigo) +
                  " ORDER BY ";
            
            // A tipo of 1 orders by the padded number; anything else orders by the raw code text.
            if (tipo == 1)
                sql = sql + " NUMERO";
            else
            {
                sql = sql + " CODIGO";
            }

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
                    row["Campo3"] = dr["RECEPCION"];
                    ds.Tables["Detalle"].Rows.Add(row);
                }
                row = ds.Tables["Cabecera"].NewRow();
                row["Campo1"] = empDescripcion;
                ds.Tables["Cabecera"].Rows.Add(row);
            }
            catch (Exception d)
            {
                Interaction.MsgBox(d.ToString(), MsgBoxStyle.OkOnly, null);
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
            return ds;
        }

        /// <summary>
        /// Prints one purchase order. Header fields are read from the first result row and each row
        /// supplies one line item.
        /// </summary>
        public DataSet ImpOrdenCompra(long codOrden)
        {
            ds.Clear();
            sql = "";
            // The comma joins in FROM act as inner joins, so a line whose product, unit or any
            // header lookup is missing is dropped. An order with no detail lines returns no rows
            // at all. TOTAL is computed per line, for example 3 units at cost 12.50 gives 37.50.
            // Lines come back in LINEANUMERO order, and style 103 formats the order date as
            // dd/mm/yyyy.
            sql = "SELECT RTRIM(O.NUMORDENCOMPRA) AS NUMORDENCOMPRA, " +
                  " RTRIM(O.PLAZOENTREGA) AS PLAZO, O.COTIZACION1 AS COTIZACION, " +
                  " RTRIM(TC.NUMTIPOCOMPRO) AS TIPOCOMPROBANTE, RTRIM(TC.DESCOMPROBANTE) AS DESCOMPROBANTE, " +
                  " RTRIM(S.NUMSUCURSAL) AS NUMSUCURSAL, RTRIM(S.DESSUCURSAL) AS DESSUCURSAL, " +
                  " RTRIM(M.NUMMONEDA) AS NUMMONEDA, RTRIM(M.DESMONEDA) AS DESMONEDA, " +
                  " RTRIM(T.NUMTRANSPORTE) AS NUMTRANSPORTE, RTRIM(T.DESTRANSPORTE) AS DESTRANSPORTE, " +
                  " RTRIM(P.NUMPROVEEDOR) AS NUMPROVEEDOR, (RTRIM(P.APELLIDO) + ', ' + RTRIM(P.NOMBRE)) AS PROVEEDOR, " +
                  " CONVERT(VARCHAR(10), O.FECHAORDEN, 103) AS FECHAORDEN, " +
                  " RTRIM(PR.CODIGOBARRA) AS CODIGOBARRA, RTRIM(PR.DESPRODUCTO) AS PRODUCTO, " +
                  " OD.CANTIDAD AS CANTIDAD, RTRIM(U.NUMMEDIDA) AS NUMMEDIDA, RTRIM(U.DESMEDIDA) AS DESMEDIDA, OD.COSTO AS COSTO, " +
                  " (OD.CANTIDAD * OD.COSTO) AS TOTAL " +
                  " FROM ORDENCOMPRA O, TIPOCOMPROBANTE TC, SUCURSAL S, MONEDA M, TIPOTRANSPORTE T, PROVEEDOR P, " +
                  " ORDENCOMPRADETALLE OD, PRODUCTOS PR, UNIDADMEDIDA U " +
                  " WHERE O.CODCOMPROBANTE = TC.CODCOMPROBANTE AND O.CODSUCURSAL = S.CODSUCURSAL " +
                  " AND O.CODMONEDA = M.CODMONEDA AND O.CODTRANSPORTE = T.CODTRANSPORTE " +
                  " AND O.CODPROVEEDOR = P.CODPROVEEDOR AND O.CODORDENCOMPRA = OD.CODORDENCOMPRA " +
                  " AND OD.CODPRODUCTO = PR.CODPRODUCTO AND PR.CODMEDIDA = U.CODMEDIDA " +
                  " AND O.CODORDENCOMPRA = " + Conversions.ToString(codOrden) +
                  " order by OD.LINEANUMERO " ;

            try
            {
                ds.ReadXml(direccion);
                ser.Abrir(ref sqlc);
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                dr = cmd.ExecuteReader();
                // Acts as a flag: header columns repeat on every joined row, so the header row is
                // written only from the first row, after which the flag is set to 1.
                int cabeceras = 0;
                try
                {
                    while (dr.Read())
                    {
                        // When the query returns no rows this block never runs, so "Cabecera"
                        // stays empty for an order with no lines.
                        if (cabeceras == 0)
                        {
                            row = ds.Tables["Cabecera"].NewRow();
                            row["Campo1"] = empDescripcion;
                            row["Campo2"] = dr["FECHAORDEN"];
                            row["Campo3"] = dr["NUMSUCURSAL"];
                            row["Campo4"] = dr["DESSUCURSAL"];
                            row["Campo5"] = dr["NUMPROVEEDOR"];
                            row["Campo6"] = dr["PROVEEDOR"];
                            row["Campo7"] = dr["PLAZO"];
                            row["Campo8"] = dr["NUMTRANSPORTE"];
                            row["Campo9"] = dr["DESTRANSPORTE"];
                            row["Campo10"] = dr["NUMMONEDA"];
                            row["Campo11"] = dr["DESMONEDA"];
                            row["Campo12"] = dr["TIPOCOMPROBANTE"];
                            row["Campo13"] = dr["DESCOMPROBANTE"];
                            row["Numero1"] = dr["NUMORDENCOMPRA"];
                            row["Numero2"] = dr["COTIZACION"];
                            ds.Tables["Cabecera"].Rows.Add(row);
                            cabeceras = 1;
                        }

                        // One "Detalle" row per order line, including the line on which the header
                        // was written.
                        row = ds.Tables["Detalle"].NewRow();
                        row["Campo1"] = dr["CODIGOBARRA"];
                        row["Campo2"] = dr["NUMMEDIDA"];
                        row["Campo3"] = dr["DESMEDIDA"];
                        row["Campo4"] = dr["PRODUCTO"];
                        row["Numero1"] = dr["CANTIDAD"];
                        row["Numero2"] = dr["COSTO"];
                        row["Numero3"] = dr["TOTAL"];
                        ds.Tables["Detalle"].Rows.Add(row);
               }
                }
                catch (Exception e)
                {
                    Interaction.MsgBox(e.ToString(), MsgBoxStyle.OkOnly);
                }
                finally
                {
                    // The inner finally closes the reader before the outer finally closes the
                    // connection, so the reader is released even when copying a row fails.
                    dr.Close();
                }
            }
            catch (Exception e)
            {
                Interaction.MsgBox(e.ToString(), MsgBoxStyle.OkOnly);
            }
            finally
            {
                // Closes the connection opened by Abrir whether or not the inner block threw.
                ser.Cerrar(ref sqlc);
            }
            return ds;
        }

        /// <summary>
        /// Lists every supplier of the company in padded-number order, with zone and ledger account
        /// where they exist.
        /// </summary>
        public DataSet infProveedor()
        {
            ds.Clear();
            sql = "";
            // The two LEFT OUTER JOINs keep suppliers that have no zone or no account. ISNULL
            // supplies blanks or 0 for those missing values, so the report fields are filled
            // instead of NULL. The supplier name is the trimmed surname, a space and the trimmed
            // first name.
            sql = "SELECT REPLICATE('0',5-LEN(RTRIM(P.NUMPROVEEDOR)))+LTRIM(RTRIM(P.NUMPROVEEDOR)) AS NUMERO, " +
                  " P.CODPROVEEDOR AS CODPROVEEDOR, RTRIM(P.NUMPROVEEDOR) AS NUMPROVEEDOR, " +
                  " RTRIM(RTRIM(P.APELLIDO)+ ' '+RTRIM(P.NOMBRE)) AS DESPROVEEDOR, RTRIM(P.NUMCEDULA) AS NUMCEDULA,  " +
                  " RTRIM(P.RUC) AS RUC, ISNULL(RTRIM(P.DIRECCION), ' ') AS DIRECCION,  " +
                  " RTRIM(P.TELEFONO) AS TELEFONO, RTRIM(P.CELULAR) AS CELULAR, RTRIM(P.FAX) AS FAX, " +
                  " ISNULL(RTRIM(P.EMAIL), ' ') AS EMAIL, ISNULL(RTRIM(P.WEB), ' ') AS WEB,  " +
                  " ISNULL(Z.CODZONA, 0) AS CODZONA, ISNULL(RTRIM(Z.NUMZONA), '') AS NUMZONA, ISNULL(RTRIM(Z.DESZONA), '') AS DESZONA,  " +
                  " ISNULL(PC.CODPLANCUENTA, 0) AS CODPLANCUENTA, ISNULL(RTRIM(PC.NUMPLANCUENTA), ' ') AS NUMPLANCUENTA, " +
                  " ISNULL(RTRIM(PC.DESPLANCUENTA), ' ') AS DESPLANCUENTA, RTRIM(P.OBSERVACION) AS OBSERVACION " +
                  " FROM PROVEEDOR P " +
                  " LEFT OUTER JOIN ZONA Z ON P.CODZONA = Z.CODZONA " +
                  " LEFT OUTER JOIN PLANCUENTAS PC ON P.CODPLANCUENTA = PC.CODPLANCUENTA " +
                  " WHERE P.CODEMPRESA = " + Conversions.ToString(empCodigo) + " ORDER BY NUMERO ";
            try
            {
                ds.ReadXml(direccion);
                ser.Abrir(ref sqlc);
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                dr = cmd.ExecuteReader();
                while (dr.Read())
                {
                    // DESZONA is the empty string when the supplier has no zone, because of the
                    // ISNULL in the query.
                    row = ds.Tables["Detalle"].NewRow();
                    row["Campo1"] = dr["NUMPROVEEDOR"];
                    row["Campo2"] = dr["DESPROVEEDOR"];
                    row["Campo3"] = dr["NUMCEDULA"];
                    row["Campo4"] = dr["RUC"];
                    row["Campo5"] = dr["DIRECCION"];
                    row["Campo6"] = dr["DESZONA"];
                    row["Campo7"] = dr["TELEFONO"];
                    row["Campo8"] = dr["CELULAR"];
                    row["Campo9"] = dr["FAX"];
                    row["Campo10"] = dr["EMAIL"];
                    row["Campo11"] = dr["WEB"];
                    row["Campo12"] = dr["NUMPLANCUENTA"];
                    row["Campo13"] = dr["DESPLANCUENTA"];
                    row["Campo14"] = dr["OBSERVACION"];
                    ds.Tables["Detalle"].Rows.Add(row);
                }
                row = ds.Tables["Cabecera"].NewRow();
                row["Campo1"] = empDescripcion;
                ds.Tables["Cabecera"].Rows.Add(row);
            }
            catch (Exception d)
            {
                Interaction.MsgBox(d.ToString(), MsgBoxStyle.OkOnly, null);
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
            return ds;
        }

        /// <summary>
        /// Lists work orders with one row per problem line, sorted by branch and then by movement
        /// or process date. The desde/hasta arguments are not used in the query; they are only
        /// copied into the header row for display, while the actual filtering comes from condicion.
        /// detalle and titulo are likewise passed through to the header unchanged.
        /// </summary>
        public DataSet infOrdenTrabajoFecha(string desdeSucursal, string hastaSucursal,
                                            string desdeComprobante, string hastaComprobante,
                                            string desdeNumero, string hastaNumero,
                                            string desdeCliente, string hastaCliente,
                                            string desdeTecnico, string hastaTecnico,
                                            string desdeFecha, string hastaFecha,
                                            byte tipo, byte detalle, string condicion, byte titulo)
        {
            ds.Clear();
            sql = "";
            // condicion is appended directly after the company filter, so a non-empty value has to
            // begin with a connective such as AND to form valid SQL. The INNER JOIN to
            // OTPROBLEMADETALLE repeats the order columns once per problem line and leaves out
            // orders that have no problem lines. GARANTIA is 'No' when ESTADO is 0 or NULL and
            // 'Si' otherwise.
            sql = " SELECT S.CODSUCURSAL, " +
                  " REPLICATE('0',5-LEN(RTRIM(S.NUMSUCURSAL)))+LTRIM(RTRIM(S.NUMSUCURSAL)) AS NUMSUCURSALORDEN, " +
                  " RTRIM(S.NUMSUCURSAL) AS NUMSUCURSAL, RTRIM(S.DESSUCURSAL) AS DESSUCURSAL, " +
                  " TC.CODCOMPROBANTE, " +
                  " REPLICATE('0',5-LEN(RTRIM(TC.NUMTIPOCOMPRO)))+LTRIM(RTRIM(TC.NUMTIPOCOMPRO)) AS NUMCOMPROBANTEORDEN, " +
                  " RTRIM(TC.NUMTIPOCOMPRO) AS NUMCOMPROBANTE, RTRIM(TC.DESCOMPROBANTE) AS DESCOMPROBANTE, " +
                  " OT.NUMOT, " +
                  " CONVERT(VARCHAR(10), OT.FECHAMOVIMIENTO, 103) AS FECMOVIMIENTO, " +
                  " CONVERT(VARCHAR(10), OT.FECHAPROCESO, 103) AS FECPROCESO, " +
                  " CL.CODCLIENTE, RTRIM(CL.NUMCLIENTE) AS NUMCLIENTE, LTRIM(RTRIM(CL.APELLIDO)+' '+RTRIM(CL.NOMBRE)) AS DESCLIENTE, " +
                  " T.CODTECNICO, RTRIM(T.NUMTECNICO) AS NUMTECNICO, RTRIM(T.DESTECNICO) AS DESTECNICO, " +
                  " OT.MARCA, OT.MODELO, OT.ESN, " +
                  " CASE ISNULL(ESTADO, 0) WHEN 0 THEN 'No' ELSE 'Si' END AS GARANTIA, " +
                  " RTRIM(OT.OBSERVACION) AS OBSERVACION, RTRIM(OTD.DESCRIPCION) AS DESCRIPCION, OTD.CODDETALLE AS LINEA " +
                  " FROM OTCABECERA OT INNER JOIN SUCURSAL S ON OT.CODSUCURSAL = S.CODSUCURSAL " +
                  " INNER JOIN TIPOCOMPROBANTE TC ON OT.CODCOMPROBANTE = TC.CODCOMPROBANTE " +
                  " INNER JOIN CLIENTES CL ON OT.CODCLIENTE = CL.CODCLIENTE " +
                  " INNER JOIN OTTECNICO T ON OT.CODTECNICO = T.CODTECNICO " +
                  " INNER JOIN OTPROBLEMADETALLE OTD ON OT.CODOT = OTD.CODOT " +
                  " WHERE OT.CODEMPRESA = " + Conversions.ToString(empCodigo) + " " + condicion +
                  " ORDER BY NUMSUCURSALORDEN, ";
            // tipo selects the date used after the branch in the sort: 0 means FECHAMOVIMIENTO and
            // any other value means FECHAPROCESO. Voucher type, order number and line then break
            // ties. The sort uses the datetime column and not the dd/mm/yyyy text, so dates order
            // chronologically.
            if (tipo == 0)
                sql = sql + "OT.FECHAMOVIMIENTO, NUMCOMPROBANTEORDEN, NUMOT, LINEA ";
            else
            {
                sql = sql + "OT.FECHAPROCESO, NUMCOMPROBANTEORDEN, NUMOT, LINEA ";
            }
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
                    row["Campo1"] = dr["NUMSUCURSAL"];
                    row["Campo2"] = dr["DESSUCURSAL"];
                    
                    // Shows the same date that drives the sort, so the printed date column matches
                    // the row order.
                    if(tipo==0)
                      row["Campo3"] = dr["FECMOVIMIENTO"];
                    else
                    {
                         row["Campo3"] = dr["FECPROCESO"];
                    }
                      
                    row["Campo4"] = dr["NUMCOMPROBANTE"];
                    row["Campo5"] = dr["DESCOMPROBANTE"];
                    row["Campo6"] = dr["NUMOT"];
                    row["Campo7"] = dr["NUMCLIENTE"];
                    row["Campo8"] = dr["DESCLIENTE"];
                    row["Campo9"] = dr["NUMTECNICO"];
                    row["Campo10"] = dr["DESTECNICO"];
                    row["Campo11"] = dr["OBSERVACION"];
                    row["Campo12"] = dr["DESCRIPCION"];
                    row["Campo13"] = dr["MARCA"];
                    row["Campo14"] = dr["MODELO"];
                    row["Campo15"] = dr["ESN"];
                    row["Campo16"] = dr["GARANTIA"];
                    row["Numero1"] = dr["LINEA"];

                    ds.Tables["Detalle"].Rows.Add(row);
                }
                // Header row for the work-order report: the filter bounds chosen by the caller,
                // the company, the date label and the titulo and detalle values that the report
                // layout reads.
                row = ds.Tables["Cabecera"].NewRow();
                row["Numero2"] = titulo;
                row["Campo1"] = empDescripcion;
                row["Campo2"] = desdeSucursal;
                row["Campo3"] = hastaSucursal;
                row["Campo4"] = desdeComprobante;
                row["Campo5"] = hastaComprobante;
                row["Campo6"] = desdeNumero;
                row["Campo7"] = hastaNumero;
                row["Campo8"] = desdeCliente;
                row["Campo9"] = hastaCliente;
                row["Campo10"] = desdeTecnico;
                row["Campo11"] = hastaTecnico;
                row["Campo12"] = desdeFecha;
                row["Campo13"] = hastaFecha;
                // Labels which date the listing used, following the same tipo rule as the ORDER BY
                // and the detail date column.
                if (tipo==0)
                  row["Campo14"] = "Movimiento";
                else
                {
                    row["Campo14"] = "Proceso";
                }
                // Stored as a number in the header so the report layout can read it. This method
                // does not change which rows are fetched based on detalle.
                row["Numero1"] = detalle;
                ds.Tables["Cabecera"].Rows.Add(row);
            }
            catch (Exception e)
            {
                // As in the other reports, the error is only displayed. The header row is not
                // added when the failure happens before it, so the caller may receive detail rows
                // without a header.
                Interaction.MsgBox(e.ToString(), MsgBoxStyle.OkOnly);
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
            return ds;
        }
    }
}
