 /*
  * Builds two month-by-month statistical reports, one of sales amounts and one of purchase
  * quantities, by running a grouped SQL query and copying each result row into the Detalle table
  * of a DataSet whose tables are loaded from XML, then adding one Cabecera row that echoes the
  * filter values. Both methods work on instance fields (ds, sql, cmd, dr, row, sqlc) instead of
  * locals, so every call clears and refills the same DataSet and returns that same object; a later
  * call empties rows a caller may still hold. Each method runs in the same order: clear, build
  * SQL, load the XML, open the connection, read rows, write the header, and close the connection
  * in finally. Errors inside the try are shown in a message box and not rethrown, so the caller
  * still gets the DataSet back, possibly only partly filled.
  */
 using System;
using System.Data;
using System.Data.SqlClient;
using System.Windows;
using System.Resources;

using BD;
using Funcion;

namespace TalnoTec
{
    public partial class Informes
    {    
        #region Estadisticos Ventas a Precio de Venta
        /// <summary>
        /// Sums sales amounts per branch, family, line, rubro, product and calendar month for sales
        /// whose ESTADO is 0. Each sum is divided by cotizacion and placed in one of twelve month
        /// columns. tipoImporte 0 picks the net amount and any other value picks the gross one.
        /// tipo chooses the sort order. condiciones is pasted verbatim after the ESTADO test, so it
        /// must be empty or start with its own SQL connector such as AND.
        /// </summary>
        public DataSet infEstadisticoVentasImporte(String desdesucursal, String hastasucursal,
            String familia, String desdefamilia, String hastafamilia,
            String linea, String desdelinea, String hastalinea,
            String rubro, String desderubro, String hastarubro,
            String desdeproducto, String hastaproducto,
            String desdeFecha, String hastaFecha,
            String moneda, String cotizacion, int canDecimales, String condiciones, byte titulo, byte tipo, byte tipoImporte)
        {
            // Empties every table of the shared DataSet so that rows from an earlier report do not
            // carry over into this one.
            ds.Clear();
            sql = "";
            // Each ...ORDEN column left-pads the trimmed code with zeros to five characters (25
            // for the barcode), so '12' becomes '00012' and text order matches numeric order. A
            // code longer than the width makes the REPLICATE count negative, which yields NULL and
            // so a NULL sort key. The MAX calls only let non-grouped columns appear; within a
            // group they hold a single value. Amounts multiply quantity by unit price by the
            // sale's COTIZACION1, so 3 units at 10 with COTIZACION1 2 add 60.
            sql = " SELECT REPLICATE('0',5-LEN(MAX(RTRIM(S.NUMSUCURSAL))))+LTRIM(MAX(RTRIM(S.NUMSUCURSAL))) AS SUCURSALORDEN, " +
                            " MAX(RTRIM(S.NUMSUCURSAL)) AS NUMSUCURSAL, MAX(RTRIM(S.DESSUCURSAL)) AS DESSUCURSAL, " +
                            " REPLICATE('0',5-LEN(MAX(RTRIM(F.NUMFAMILIA))))+LTRIM(MAX(RTRIM(F.NUMFAMILIA))) AS FAMILIAORDEN, " +
                            " MAX(RTRIM(F.NUMFAMILIA)) AS NUMFAMILIA, MAX(RTRIM(F.DESFAMILIA)) AS DESFAMILIA, " +
                            " REPLICATE('0',5-LEN(MAX(RTRIM(L.NUMLINEA))))+LTRIM(MAX(RTRIM(L.NUMLINEA))) AS LINEAORDEN, " +
                            " MAX(RTRIM(L.NUMLINEA)) AS NUMLINEA, MAX(RTRIM(L.DESLINEA)) AS DESLINEA, " +
                            " REPLICATE('0',5-LEN(MAX(RTRIM(R.NUMRUBRO))))+LTRIM(MAX(RTRIM(R.NUMRUBRO))) AS RUBROORDEN, " +
                            " MAX(RTRIM(R.NUMRUBRO)) AS NUMRUBRO, MAX(RTRIM(R.DESRUBRO)) AS DESRUBRO, " +
                            " REPLICATE('0',25-LEN(MAX(RTRIM(P.CODIGOBARRA))))+LTRIM(MAX(RTRIM(P.CODIGOBARRA))) AS CODIGOBARRAORDEN, " +
                            " MAX(RTRIM(P.CODIGOBARRA)) AS CODIGOBARRA, MAX(RTRIM(P.DESPRODUCTO))AS DESCRIPCION, " +
                            " MAX(MONTH(V.FECHAVENTA)) AS MESFECHAVENTA, " +
                            " SUM(VD.CANTIDADVENTA * VD.PRECIOVENTANETO * V.COTIZACION1) AS IMPORTENETO, " +
                            " SUM(VD.CANTIDADVENTA * VD.PRECIOVENTABRUTO * V.COTIZACION1) AS IMPORTEBRUTO " +
                            " FROM VENTAS V INNER JOIN SUCURSAL S ON V.CODSUCURSAL = S.CODSUCURSAL " +
                            " INNER JOIN VENTASDETALLE VD ON V.CODVENTA = VD.CODVENTA " +
                            " INNER JOIN PRODUCTOS P ON VD.CODPRODUCTO = P.CODPRODUCTO " +
                            " INNER JOIN FAMILIA F ON P.CODFAMILIA = F.CODFAMILIA " +
                            " INNER JOIN LINEA L ON P.CODLINEA = L.CODLINEA " +
                            " INNER JOIN RUBRO R ON P.CODRUBRO = R.CODRUBRO " +
                            " WHERE V.ESTADO = 0 " + condiciones + " " +
                            " GROUP BY V.CODSUCURSAL, P.CODFAMILIA, P.CODLINEA, P.CODRUBRO, P.CODPRODUCTO, MONTH(V.FECHAVENTA) ";
            // tipo 0 sorts by the raw codes as text, where '10' comes before '2'. Any other value
            // sorts by the padded keys, where '00002' comes before '00010'. The month is the last
            // key, which keeps each product's months in order.
            if (tipo == 0) sql += " ORDER BY NUMSUCURSAL, NUMFAMILIA, NUMLINEA, NUMRUBRO, CODIGOBARRA, MESFECHAVENTA ";
            else sql += " ORDER BY SUCURSALORDEN, FAMILIAORDEN, LINEAORDEN, RUBROORDEN, CODIGOBARRAORDEN, MESFECHAVENTA ";
            try
            {
                // The Detalle and Cabecera tables used below are expected to come from this XML.
                // If either name is absent, the Tables indexer returns null, NewRow throws, and
                // the catch below handles it.
                ds.ReadXml(direccion);
                // The connection is opened after the SQL is built. Cerrar in finally runs even if
                // the XML load or this call fails.
                ser.Abrir(ref sqlc);                
                cmd.Connection=sqlc;
                cmd.CommandText = sql;
                // Each reader row is one product in one month, so a product sold in three
                // different months produces three Detalle rows, each with only one month filled.
                dr = cmd.ExecuteReader();
                while (dr.Read())
                {
                    row = ds.Tables["Detalle"].NewRow();
                    row["Campo1"] = dr["NUMSUCURSAL"];
                    row["Campo2"] = dr["DESSUCURSAL"];
                    row["Campo3"] = dr["NUMFAMILIA"];
                    row["Campo4"] = dr["DESFAMILIA"];
                    row["Campo5"] = dr["NUMLINEA"];
                    row["Campo6"] = dr["DESLINEA"];
                    row["Campo7"] = dr["NUMRUBRO"];
                    row["Campo8"] = dr["DESRUBRO"];
                    row["Campo9"] = dr["CODIGOBARRA"];
                    row["Campo10"] = dr["DESCRIPCION"];

                    // total restarts for each row. Because a row carries a single month, total
                    // ends up equal to that month's converted amount.
                    Decimal total = 0;
                    Decimal importe = 0;
                    // tipoImporte 0 reads the net sum and any other value reads the gross sum,
                    // matching the Neto/Bruto label written in the header.
                    if (tipoImporte==0) importe=Convert.ToDecimal(dr["IMPORTENETO"]); else importe=Convert.ToDecimal(dr["IMPORTEBRUTO"]);
                    // The month number selects which of Numero1 to Numero12 receives the amount. A
                    // NULL sale date would give a NULL month, and Convert.ToInt32 would throw on
                    // it.
                    switch (Convert.ToInt32(dr["MESFECHAVENTA"]))
                    {
                        case 1:
                            // Example: importe 1500 with cotizacion "3" and canDecimales 2 gives
                            // 500. cotizacion is parsed with the current culture. A zero
                            // cotizacion makes the quotient infinite, and the decimal conversion
                            // for total then throws OverflowException.
                            row["Numero1"] = Math.Round(Convert.ToDouble(importe) / Convert.ToDouble(cotizacion),canDecimales);
                            // The value is rounded before it is added, so total matches the figure
                            // shown in the month column.
                            total = total + Convert.ToDecimal(Math.Round(Convert.ToDouble(importe) / Convert.ToDouble(cotizacion), canDecimales));
                            break;
                        case 2:
                            row["Numero2"] = Math.Round(Convert.ToDouble(importe) / Convert.ToDouble(cotizacion), canDecimales);
                            total = total + Convert.ToDecimal(Math.Round(Convert.ToDouble(importe) / Convert.ToDouble(cotizacion), canDecimales));
                            break;
                        case 3:
                            row["Numero3"] = Math.Round(Convert.ToDouble(importe) / Convert.ToDouble(cotizacion), canDecimales);
                            total = total + Convert.ToDecimal(Math.Round(Convert.ToDouble(importe) / Convert.ToDouble(cotizacion), canDecimales));
                            break;
                        case 4:
                            row["Numero4"] = Math.Round(Convert.ToDouble(importe) / Convert.ToDouble(cotizacion), canDecimales);
                            total = total + Convert.ToDecimal(Math.Round(Convert.ToDouble(importe) / Convert.ToDouble(cotizacion), canDecimales));
                            break;
                        case 5:
                            row["Numero5"] = Math.Round(Convert.ToDouble(importe) / Convert.ToDouble(cotizacion), canDecimales);
                            total = total + Convert.ToDecimal(Math.Round(Convert.ToDouble(importe) / Convert.ToDouble(cotizacion), canDecimales));
                            break;
                        case 6:
                            row["Numero6"] = Math.Round(Convert.ToDouble(importe) / Convert.ToDouble(cotizacion), canDecimales);
                            total = total + Convert.ToDecimal(Math.Round(Convert.ToDouble(importe) / Convert.ToDouble(cotizacion), canDecimales));
                            break;
                        case 7:
                            row["Numero7"] = Math.Round(Convert.ToDouble(importe) / Convert.ToDouble(cotizacion), canDecimales);
                            total = total + Convert.ToDecimal(Math.Round(Convert.ToDouble(importe) / Convert.ToDouble(cotizacion), canDecimales));
                            break;
                        case 8:
                            row["Numero8"] = Math.Round(Convert.ToDouble(importe) / Convert.ToDouble(cotizacion), canDecimales);
                            total = total + Convert.ToDecimal(Math.Round(Convert.ToDouble(importe) / Convert.ToDouble(cotizacion), canDecimales));
                            break;
                        case 9:
                            row["Numero9"] = Math.Round(Convert.ToDouble(importe) / Convert.ToDouble(cotizacion), canDecimales);
                            total = total + Convert.ToDecimal(Math.Round(Convert.ToDouble(importe) / Convert.ToDouble(cotizacion), canDecimales));
                            break;
                        case 10:
                            row["Numero10"] = Math.Round(Convert.ToDouble(importe) / Convert.ToDouble(cotizacion), canDecimales);
                            total = total + Convert.ToDecimal(Math.Round(Convert.ToDouble(importe) / Convert.ToDouble(cotizacion), canDecimales));
                            break;
                        case 11:
                            row["Numero11"] = Math.Round(Convert.ToDouble(importe) / Convert.ToDouble(cotizacion), canDecimales);
                            total = total + Convert.ToDecimal(Math.Round(Convert.ToDouble(importe) / Convert.ToDouble(cotizacion), canDecimales));
                            break;
                        case 12:
                            row["Numero12"] = Math.Round(Convert.ToDouble(importe) / Convert.ToDouble(cotizacion), canDecimales);
                            total = total + Convert.ToDecimal(Math.Round(Convert.ToDouble(importe) / Convert.ToDouble(cotizacion), canDecimales));
                            break;
                    }

                    // Month cells not set above are still DBNull, which IsNumeric rejects, so they
                    // become 0. Only the selected month keeps its amount.
                    for (int i = 1; i <= 12; i++)
                    {
                        if (!Microsoft.VisualBasic.Information.IsNumeric(row["Numero" + Convert.ToString(i)])) row["Numero" + Convert.ToString(i)] = 0;
                    }                    
                    // Numero13 is the twelve-month average and Numero14 is the row total. For
                    // example, 500 / 12 = 41.666... rounds to 41.67 with canDecimales 2.
                    row["Numero13"] = Math.Round(total / 12, canDecimales);
                    row["Numero14"] = total;
                    ds.Tables["Detalle"].Rows.Add(row);            
                }
                // One header row is added, after all detail rows. If an exception occurs while
                // reading, it is never added. It carries the title code, the company description
                // and each filter value exactly as passed in.
                row = ds.Tables["Cabecera"].NewRow();
                row["Numero1"] = titulo;
                row["Campo1"] = empDescripcion;
                row["Campo2"] = familia;
                row["Campo3"] = linea;
                row["Campo4"] = rubro;
                row["Campo5"] = desdesucursal;
                row["Campo6"] = hastasucursal;
                row["Campo7"] = desdefamilia;
                row["Campo8"] = hastafamilia;
                row["Campo9"] = desdelinea;
                row["Campo10"] = hastalinea;
                row["Campo11"] = desderubro;
                row["Campo12"] = hastarubro;
                row["Campo13"] = desdeproducto;
                row["Campo14"] = hastaproducto;
                row["Campo15"] = desdeFecha;
                row["Campo16"] = hastaFecha;
                row["Campo17"] = moneda;
                row["Campo18"] = cotizacion;
                // The leading space in the label is part of the stored text.
                if (tipoImporte == 0) row["Campo19"] = " Neto";
                else row["Campo19"] = " Bruto";
                ds.Tables["Cabecera"].Rows.Add(row);
            }
            catch (Exception ex)
            {
                // Shows the full exception text and swallows the exception. Execution continues to
                // finally and then returns ds.
                Microsoft.VisualBasic.Interaction.MsgBox(ex.ToString(), Microsoft.VisualBasic.MsgBoxStyle.OkOnly, null);
            }
            finally
            {
                // Closes the connection on both the success path and the error path.
                ser.Cerrar(ref sqlc);
            }
            // Returns the shared field itself, not a copy, so the next report call on this
            // instance clears it.
            return ds;
        }

        /// <summary>
        /// Same layout as the sales report but with purchase quantities. It sums CANTIDADCOMPRA for
        /// purchases whose ESTADO is NULL and applies no currency conversion, so canDecimales
        /// rounds only the monthly average. condiciones is appended verbatim after the ESTADO test,
        /// as in the sales report.
        /// </summary>
        public DataSet infEstadisticoComprasCantidad(String desdesucursal, String hastasucursal,
            String familia, String desdefamilia, String hastafamilia,
            String linea, String desdelinea, String hastalinea,
            String rubro, String desderubro, String hastarubro,
            String desdeproducto, String hastaproducto,
            String desdeFecha, String hastaFecha,
            int canDecimales, String condiciones, byte titulo, byte tipo)
        {
            ds.Clear();
            sql = "";
            // Uses the same zero-padded sort keys and the same MAX-over-group pattern as the sales
            // query. MESFECHACOMPRA and CANTIDAD take the place of the month and amount columns.
            sql = " SELECT REPLICATE('0',5-LEN(MAX(RTRIM(S.NUMSUCURSAL))))+LTRIM(MAX(RTRIM(S.NUMSUCURSAL))) AS SUCURSALORDEN, " +
                            " MAX(RTRIM(S.NUMSUCURSAL)) AS NUMSUCURSAL, MAX(RTRIM(S.DESSUCURSAL)) AS DESSUCURSAL, " +
                            " REPLICATE('0',5-LEN(MAX(RTRIM(F.NUMFAMILIA))))+LTRIM(MAX(RTRIM(F.NUMFAMILIA))) AS FAMILIAORDEN, " +
                            " MAX(RTRIM(F.NUMFAMILIA)) AS NUMFAMILIA, MAX(RTRIM(F.DESFAMILIA)) AS DESFAMILIA, " +
                            " REPLICATE('0',5-LEN(MAX(RTRIM(L.NUMLINEA))))+LTRIM(MAX(RTRIM(L.NUMLINEA))) AS LINEAORDEN, " +
                            " MAX(RTRIM(L.NUMLINEA)) AS NUMLINEA, MAX(RTRIM(L.DESLINEA)) AS DESLINEA, " +
                            " REPLICATE('0',5-LEN(MAX(RTRIM(R.NUMRUBRO))))+LTRIM(MAX(RTRIM(R.NUMRUBRO))) AS RUBROORDEN, " +
                            " MAX(RTRIM(R.NUMRUBRO)) AS NUMRUBRO, MAX(RTRIM(R.DESRUBRO)) AS DESRUBRO, " +
                            " REPLICATE('0',25-LEN(MAX(RTRIM(P.CODIGOBARRA))))+LTRIM(MAX(RTRIM(P.CODIGOBARRA))) AS CODIGOBARRAORDEN, " +
                            " MAX(RTRIM(P.CODIGOBARRA)) AS CODIGOBARRA, MAX(RTRIM(P.DESPRODUCTO))AS DESCRIPCION, " +
                            " MAX(MONTH(C.FECHACOMPRA)) AS MESFECHACOMPRA, " +
                            " SUM(CD.CANTIDADCOMPRA) AS CANTIDAD " +
                            " FROM COMPRAS C INNER JOIN SUCURSAL S ON C.CODSUCURSAL = S.CODSUCURSAL " +
                            " INNER JOIN COMPRASDETALLE CD ON C.CODCOMPRA = CD.CODCOMPRA " +
                            " INNER JOIN PRODUCTOS P ON CD.CODPRODUCTO = P.CODPRODUCTO " +
                            " INNER JOIN FAMILIA F ON P.CODFAMILIA = F.CODFAMILIA " +
                            " INNER JOIN LINEA L ON P.CODLINEA = L.CODLINEA " +
                            " INNER JOIN RUBRO R ON P.CODRUBRO = R.CODRUBRO " +
                            " WHERE C.ESTADO IS NULL " + condiciones + " " +
                            " GROUP BY C.CODSUCURSAL, P.CODFAMILIA, P.CODLINEA, P.CODRUBRO, P.CODPRODUCTO, MONTH(C.FECHACOMPRA) ";
            // tipo 0 sorts raw codes as text and any other value sorts the padded keys. The
            // purchase month is the last key.
            if (tipo == 0) sql += " ORDER BY NUMSUCURSAL, NUMFAMILIA, NUMLINEA, NUMRUBRO, CODIGOBARRA, MESFECHACOMPRA ";
            else sql += " ORDER BY SUCURSALORDEN, FAMILIAORDEN, LINEAORDEN, RUBROORDEN, CODIGOBARRAORDEN, MESFECHACOMPRA ";
            try
            {
                // Loads the Detalle and Cabecera tables used below. A missing table leads to a
                // null reference that the catch handles.
                ds.ReadXml(direccion);
                ser.Abrir(ref sqlc);
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                dr = cmd.ExecuteReader();
                // One reader row per product and month, so each Detalle row has exactly one month
                // filled by the switch below.
                while (dr.Read())
                {
                    row = ds.Tables["Detalle"].NewRow();
                    row["Campo1"] = dr["NUMSUCURSAL"];
                    row["Campo2"] = dr["DESSUCURSAL"];
                    row["Campo3"] = dr["NUMFAMILIA"];
                    row["Campo4"] = dr["DESFAMILIA"];
                    row["Campo5"] = dr["NUMLINEA"];
                    row["Campo6"] = dr["DESLINEA"];
                    row["Campo7"] = dr["NUMRUBRO"];
                    row["Campo8"] = dr["DESRUBRO"];
                    row["Campo9"] = dr["CODIGOBARRA"];
                    row["Campo10"] = dr["DESCRIPCION"];

                    Decimal total = 0;
                    // The quantity is copied into the month cell as the database returns it, while
                    // total converts it to decimal. A NULL month would make Convert.ToInt32 throw.
                    switch (Convert.ToInt32(dr["MESFECHACOMPRA"]))
                    {
                        case 1:
                            row["Numero1"] = dr["CANTIDAD"];
                            total = total + Convert.ToDecimal(dr["CANTIDAD"]);
                            break;
                        case 2:
                            row["Numero2"] = dr["CANTIDAD"];
                            total = total + Convert.ToDecimal(dr["CANTIDAD"]);
                            break;
                        case 3:
                            row["Numero3"] = dr["CANTIDAD"];
                            total = total + Convert.ToDecimal(dr["CANTIDAD"]);
                            break;
                        case 4:
                            row["Numero4"] = dr["CANTIDAD"];
                            total = total + Convert.ToDecimal(dr["CANTIDAD"]);
                            break;
                        case 5:
                            row["Numero5"] = dr["CANTIDAD"];
                            total = total + Convert.ToDecimal(dr["CANTIDAD"]);
                            break;
                        case 6:
                            row["Numero6"] = dr["CANTIDAD"];
                            total = total + Convert.ToDecimal(dr["CANTIDAD"]);
                            break;
                        case 7:
                            row["Numero7"] = dr["CANTIDAD"];
                            total = total + Convert.ToDecimal(dr["CANTIDAD"]);
                            break;
                        case 8:
                            row["Numero8"] = dr["CANTIDAD"];
                            total = total + Convert.ToDecimal(dr["CANTIDAD"]);
                            break;
                        case 9:
                            row["Numero9"] = dr["CANTIDAD"];
                            total = total + Convert.ToDecimal(dr["CANTIDAD"]);
                            break;
                        case 10:
                            row["Numero10"] = dr["CANTIDAD"];
                            total = total + Convert.ToDecimal(dr["CANTIDAD"]);
                            break;
                        case 11:
                            row["Numero11"] = dr["CANTIDAD"];
                            total = total + Convert.ToDecimal(dr["CANTIDAD"]);
                            break;
                        case 12:
                            row["Numero12"] = dr["CANTIDAD"];
                            total = total + Convert.ToDecimal(dr["CANTIDAD"]);
                            break;
                    }

                    // Sets the eleven month cells left as DBNull to 0, so the report shows zeros
                    // instead of blanks.
                    for (int i = 1; i <= 12; i++)
                    {
                        if (!Microsoft.VisualBasic.Information.IsNumeric(row["Numero" + Convert.ToString(i)])) row["Numero" + Convert.ToString(i)] = 0;
                    }
                    // Example: 30 units bought in March give Numero3 = 30, other months 0,
                    // Numero13 = 2.5 and Numero14 = 30.
                    row["Numero13"] = Math.Round(total / 12, canDecimales);
                    row["Numero14"] = total;
                    ds.Tables["Detalle"].Rows.Add(row);
                }
                // The header matches the sales header without the currency, cotizacion and
                // Neto/Bruto fields, since quantities are not converted.
                row = ds.Tables["Cabecera"].NewRow();
                row["Numero1"] = titulo;
                row["Campo1"] = empDescripcion;
                row["Campo2"] = familia;
                row["Campo3"] = linea;
                row["Campo4"] = rubro;
                row["Campo5"] = desdesucursal;
                row["Campo6"] = hastasucursal;
                row["Campo7"] = desdefamilia;
                row["Campo8"] = hastafamilia;
                row["Campo9"] = desdelinea;
                row["Campo10"] = hastalinea;
                row["Campo11"] = desderubro;
                row["Campo12"] = hastarubro;
                row["Campo13"] = desdeproducto;
                row["Campo14"] = hastaproducto;
                row["Campo15"] = desdeFecha;
                row["Campo16"] = hastaFecha;
                ds.Tables["Cabecera"].Rows.Add(row);
            }
            catch (Exception ex)
            {
                // The exception is only displayed. The partly filled DataSet is still returned
                // below.
                Microsoft.VisualBasic.Interaction.MsgBox(ex.ToString(), Microsoft.VisualBasic.MsgBoxStyle.OkOnly, null);
            }
            finally
            {
                // Always releases the connection opened by Abrir, including after an error.
                ser.Cerrar(ref sqlc);
            }
            // Returns the shared DataSet instance, which the next report call on this object
            // clears.
            return ds;
        }
        #endregion
    }   
}
