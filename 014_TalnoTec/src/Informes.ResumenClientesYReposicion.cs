/*
 * Builds two report DataSets on shared fields of the class. Each method clears ds, reloads it from
 * the XML at direccion (which must hold "Detalle" and "Cabecera" tables), and runs its SQL on the
 * connection ser.Abrir opens. It adds one Detalle row per reader row and then one Cabecera row
 * with the filter labels, and closes the connection in finally. The first method totals sales per
 * branch, client, month and product across month columns; the second lists active products per
 * branch with stock gaps and costs in the report currency. ds, sql, cmd, dr, row and sqlc are
 * shared, so one call must finish before the next starts.
 */
using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Data.SqlClient;
using System.Data;
using BD;
using Funcion;

namespace TalnoTec
{
	public partial class Informes
	{
		/// <summary>
		/// condicion is pasted between "WHERE V.ESTADO = 0 " and "GROUP BY" with nothing added. It
		/// must be empty or start with an AND clause and end with whitespace, or the SQL runs
		/// together.
		/// </summary>
		public DataSet InfResumenComprasCliente(string moneda_descripcion, decimal cotizacion, int canDecimales, string sucursal_desde, string suc_descripcion_desde, string sucursal_hasta, string suc_descripcion_hasta, string cliente_desde, string cli_descripcion_desde, string cliente_hasta, string cli_descripcion_hasta, string moneda_desde, string mon_descripcion_desde, string moneda_hasta, string mon_descripcion_hasta, string fecha_desde, string fecha_hasta, bool resumen, byte titulo, byte tipo, string condicion)
		{
			ds.Clear();
			sql = "";
			// Groups by MONTH only, not year, so sales from the same month of different years fall
			// into one row. IMPORTE sums quantity × net price × the sale's COTIZACION1. FECHAVENTA
			// is only the latest date in each group.
			sql = "SELECT MAX(RTRIM(S.NUMSUCURSAL)) AS  NUMSUCURSAL, MAX(RTRIM(S.DESSUCURSAL)) AS DESSUCURSAL, CONVERT(VARCHAR(10), MAX(V.FECHAVENTA), 103) AS FECHAVENTA, MAX(MONTH(V.FECHAVENTA)) AS MESFECHAVENTA, MAX(RTRIM(M.NUMMONEDA)) AS NUMMONEDA, MAX(RTRIM(M.DESMONEDA)) AS DESMONEDA, MAX(RTRIM(CL.NUMCLIENTE)) AS NUMCLIENTE, MAX(RTRIM(CL.APELLIDO)+' '+RTRIM(CL.NOMBRE)) AS CLIENTE, MAX(RTRIM(P.CODIGOBARRA)) AS CODIGOBARRA, MAX(RTRIM(P.DESPRODUCTO)) AS DESPRODUCTO, SUM(VD.CANTIDADVENTA) AS CANTIDAD, SUM(VD.CANTIDADVENTA * VD.PRECIOVENTANETO * V.COTIZACION1) AS IMPORTE FROM VENTAS V INNER JOIN SUCURSAL S ON V.CODSUCURSAL = S.CODSUCURSAL INNER JOIN MONEDA M ON V.CODMONEDA = M.CODMONEDA INNER JOIN CLIENTES CL ON V.CODCLIENTE = CL.CODCLIENTE INNER JOIN VENTASDETALLE VD ON V.CODVENTA = VD.CODVENTA INNER JOIN PRODUCTOS P ON VD.CODPRODUCTO = P.CODPRODUCTO WHERE V.ESTADO = 0 " + condicion + "GROUP BY V.CODSUCURSAL, V.CODCLIENTE, MONTH(V.FECHAVENTA), P.CODPRODUCTO ORDER BY NUMSUCURSAL, NUMCLIENTE, MESFECHAVENTA, CODIGOBARRA";

			try
			{
				ds.ReadXml(direccion);

				//Abrir Conexion
				ser.Abrir(ref sqlc);
				cmd.Connection = sqlc;
				cmd.CommandText = sql;

				//Creacion de Registros
				dr = cmd.ExecuteReader();
				while (dr.Read())
				{
					row = ds.Tables["Detalle"].NewRow();
					row["Campo1"] = dr["NUMSUCURSAL"];
					row["Campo2"] = dr["DESSUCURSAL"];
					row["Campo3"] = dr["NUMCLIENTE"];
					row["Campo4"] = dr["CLIENTE"];
					row["Campo5"] = dr["CODIGOBARRA"];
					row["Campo6"] = dr["DESPRODUCTO"];

					// With resumen set, the second month column holds the converted amount instead
					// of units. For example, IMPORTE 1500, cotizacion 3 and canDecimales 2 give
					// 500.00 in both columns.
					decimal cantidad;
					if (resumen)
					{
						cantidad = Math.Round(Conversions.ToDecimal(dr["IMPORTE"]) / cotizacion, canDecimales);
					}
					else
					{
						cantidad = Conversions.ToDecimal(dr["CANTIDAD"]);
					}

					// Month m puts the amount in Numero m and cantidad in Numero m+12; March fills
					// Numero3 and Numero15. A cotizacion of 0 throws here and ends the loop
					// through the catch.
					switch (Conversions.ToInteger(dr["MESFECHAVENTA"]))
					{
						case 1: row["Numero1"] = Math.Round(Conversions.ToDecimal(dr["IMPORTE"]) / cotizacion, canDecimales);
							row["Numero13"] = cantidad;
							break;
						case 2: row["Numero2"] = Math.Round(Conversions.ToDecimal(dr["IMPORTE"]) / cotizacion, canDecimales);
							row["Numero14"] = cantidad;
							break;
						case 3: row["Numero3"] = Math.Round(Conversions.ToDecimal(dr["IMPORTE"]) / cotizacion, canDecimales);
							row["Numero15"] = cantidad;
							break;
						case 4: row["Numero4"] = Math.Round(Conversions.ToDecimal(dr["IMPORTE"]) / cotizacion, canDecimales);
							row["Numero16"] = cantidad;
							break;
						case 5: row["Numero5"] = Math.Round(Conversions.ToDecimal(dr["IMPORTE"]) / cotizacion, canDecimales);
							row["Numero17"] = cantidad;
							break;
						case 6: row["Numero6"] = Math.Round(Conversions.ToDecimal(dr["IMPORTE"]) / cotizacion, canDecimales);
							row["Numero18"] = cantidad;
							break;
						case 7: row["Numero7"] = Math.Round(Conversions.ToDecimal(dr["IMPORTE"]) / cotizacion, canDecimales);
							row["Numero19"] = cantidad;
							break;
						case 8: row["Numero8"] = Math.Round(Conversions.ToDecimal(dr["IMPORTE"]) / cotizacion, canDecimales);
							row["Numero20"] = cantidad;
							break;
						case 9: row["Numero9"] = Math.Round(Conversions.ToDecimal(dr["IMPORTE"]) / cotizacion, canDecimales);
							row["Numero21"] = cantidad;
							break;
						case 10: row["Numero10"] = Math.Round(Conversions.ToDecimal(dr["IMPORTE"]) / cotizacion, canDecimales);
							row["Numero22"] = cantidad;
							break;
						case 11: row["Numero11"] = Math.Round(Conversions.ToDecimal(dr["IMPORTE"]) / cotizacion, canDecimales);
							row["Numero23"] = cantidad;
							break;
						case 12: row["Numero12"] = Math.Round(Conversions.ToDecimal(dr["IMPORTE"]) / cotizacion, canDecimales);
							row["Numero24"] = cantidad;
							break;
					}

					// Each Detalle row carries one month only, so the other 22 Numero columns are
					// still empty. They are set to 0 so the report's totals get numbers rather
					// than DBNull.
					for (int i = 1; i <= 24; i++)
					{
						if (!Information.IsNumeric(row["Numero" + Conversions.ToString(i)])) row["Numero" + Conversions.ToString(i)] = 0;
					}

					ds.Tables["Detalle"].Rows.Add(row);
				}

				// A single header row per run, echoing the range filters and the currency label
				// for the report title.
				row = ds.Tables["Cabecera"].NewRow();
				row["Numero1"] = titulo;
				row["Campo1"] = empDescripcion;
				row["Campo2"] = sucursal_desde;
				row["Campo16"] = suc_descripcion_desde;
				row["Campo3"] = sucursal_hasta;
				row["Campo17"] = suc_descripcion_hasta;
				row["Campo4"] = cliente_desde;
				row["Campo18"] = cli_descripcion_desde;
				row["Campo5"] = cliente_hasta;
				row["Campo19"] = cli_descripcion_hasta;
				row["Campo8"] = moneda_desde;
				row["Campo22"] = mon_descripcion_desde;
				row["Campo9"] = moneda_hasta;
				row["Campo23"] = mon_descripcion_hasta;
				row["Campo14"] = fecha_desde;
				row["Campo15"] = fecha_hasta;
				row["Campo35"] = moneda_descripcion;
				
				ds.Tables["Cabecera"].Rows.Add(row);
			}
			catch(Exception ex)
			{
				// The error is only shown; ds is still returned, with whatever rows were added
				// before the failure.
				Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly);
			}
			finally
			{
				// Runs whether the query worked or not, so the shared sqlc is closed before the
				// next report opens it.
				ser.Cerrar(ref sqlc);
			}
			return ds;
		}


		/// <summary>
		/// condiciones is appended after the company filter and before the ORDER BY, so it must be
		/// empty or begin with an AND clause. titulo goes to the header, and tipo selects the sort
		/// order.
		/// </summary>
		public DataSet InfReposicionStock(string HastaFecha, string DesdeSucursal, string HastaSucursal, string DesdeFamilia, string HastaFamilia, string DesdeLinea, string HastaLinea, string DesdeRubro, string HastaRubro, string DesdeProducto, string HastaProducto, string MonedaInforme, string CotizacionMonedaInf, long codMoneda, int canDecimales, string DesSuc1, string DesSuc2, string DesFami1, string DesFami2, string DesLin1, string DesLin2, string DesRub1, string DesRub2, string DesProd1, string DesProd2, string PRODUCTO1, string PRODUCTO2, string PRODUCTO3, string condiciones, byte titulo, byte tipo)
		{
			ds.Clear();

			sql = "";
			// The ORDER columns left-pad codes with zeros so text sorts like numbers: "7" becomes
			// "00007" and sorts before "00012". A code longer than the pad width makes REPLICATE
			// return NULL for that column. FALTA and SOBRA are clamped at 0: maximum 50 with stock
			// 38 gives FALTA 12 and SOBRA 0, while stock 60 gives FALTA 0 and SOBRA 10. COTIZACION
			// is the sale rate of the product's currency on the latest date up to @HASTAFECHA, or
			// 0 if none exists. COMPRA is the last purchase date in that branch as dd/mm/yyyy, or
			// '' if the product was never bought there.
			sql = " DECLARE @HASTAFECHA AS DATETIME "
				+ " SET @HASTAFECHA = CAST(@FECHAHASTA AS DATETIME) "
				+ " SELECT REPLICATE('0',5-LEN(RTRIM(S.NUMSUCURSAL)))+LTRIM(RTRIM(S.NUMSUCURSAL)) AS SUCURSALORDEN, "
				+ " RTRIM(S.NUMSUCURSAL) AS NUMSUCURSAL, RTRIM(S.DESSUCURSAL) AS DESSUCURSAL, "
				+ " REPLICATE('0',5-LEN(RTRIM(F.NUMFAMILIA)))+LTRIM(RTRIM(F.NUMFAMILIA)) AS FAMILIAORDEN, "
				+ " RTRIM(F.NUMFAMILIA) AS NUMFAMILIA, RTRIM(F.DESFAMILIA) AS DESFAMILIA, "
				+ " REPLICATE('0',5-LEN(RTRIM(L.NUMLINEA)))+LTRIM(RTRIM(L.NUMLINEA)) AS LINEAORDEN, "
				+ " RTRIM(L.NUMLINEA) AS NUMLINEA, RTRIM(L.DESLINEA) AS DESLINEA, "
				+ " REPLICATE('0',5-LEN(RTRIM(R.NUMRUBRO)))+LTRIM(RTRIM(R.NUMRUBRO)) AS RUBROORDEN, "
				+ " RTRIM(R.NUMRUBRO) AS NUMRUBRO, RTRIM(R.DESRUBRO) AS DESRUBRO, "
				+ " REPLICATE('0',25-LEN(RTRIM(P.CODIGOBARRA)))+LTRIM(RTRIM(P.CODIGOBARRA)) AS CODIGOBARRAORDEN, "
				+ " RTRIM(P.CODIGOBARRA) AS CODIGOBARRA, RTRIM(P.DESPRODUCTO) AS DESPRODUCTO, "
				+ " PS.CANTIDAD AS ACTUAL, P.STOCKMINIMO AS MINIMO, P.STOCKMAXIMO AS MAXIMO, "
				+ " CASE "
				+ " WHEN (P.STOCKMAXIMO - PS.CANTIDAD) > 0 THEN (P.STOCKMAXIMO - PS.CANTIDAD) "
				+ " ELSE 0 END AS FALTA, "
				+ " CASE "
				+ " WHEN (P.STOCKMAXIMO - PS.CANTIDAD) < 0 THEN (PS.CANTIDAD - P.STOCKMAXIMO) "
				+ " ELSE 0 END AS SOBRA, "
				+ " P.CODMONEDA, P.ULTIMOCOSTO, "
				+ " /*COTIZACION*/ "
				+ " ISNULL((SELECT CT.FACTORVENTA FROM COTIZACION CT INNER JOIN MONEDA MO ON CT.CODMONEDA = MO.CODMONEDA "
				+ " WHERE CT.FECHAMOVIMIENTO = (SELECT MAX(COTI.FECHAMOVIMIENTO) AS MAXIMO "
				+ " FROM COTIZACION COTI INNER JOIN "
				+ " MONEDA MON ON COTI.CODMONEDA = MON.CODMONEDA "
				+ " WHERE MON.CODMONEDA = MO.CODMONEDA "
				+ " AND COTI.FECHAMOVIMIENTO <= @HASTAFECHA) "
				+ " AND MO.CODMONEDA = P.CODMONEDA "
				+ " AND CT.CODEMPRESA = " + Conversions.ToString(empCodigo) + "), 0) AS COTIZACION, "
				+ " /*COTIZACION*/ "
				+ " ISNULL((SELECT CONVERT(VARCHAR(10), MAX(C.FECHACOMPRA), 103) FROM COMPRAS C INNER JOIN COMPRASDETALLE CD ON C.CODCOMPRA = CD.CODCOMPRA "
				+ " WHERE C.CODSUCURSAL = S.CODSUCURSAL "
				+ " AND CD.CODPRODUCTO = P.CODPRODUCTO),'') AS COMPRA "
				+ " FROM PRODUCTOSUCURSAL PS INNER JOIN SUCURSAL S ON S.CODSUCURSAL = PS.CODSUCURSAL "
				+ " INNER JOIN PRODUCTOS P ON P.CODPRODUCTO = PS.CODPRODUCTO "
				+ " INNER JOIN FAMILIA F ON F.CODFAMILIA = P.CODFAMILIA "
				+ " INNER JOIN LINEA L ON L.CODLINEA = P.CODLINEA "
				+ " INNER JOIN RUBRO R ON R.CODRUBRO = P.CODRUBRO "
				+ " WHERE P.PRODUCTOACTIVO = 1 AND P.CODEMPRESA = " + Conversions.ToString(empCodigo) + " " + condiciones;

			// tipo 0 sorts on the raw trimmed text, so "10" comes before "9". Any other value uses
			// the zero-padded columns.
			if (tipo == 0) sql += " ORDER BY NUMSUCURSAL, NUMFAMILIA, NUMLINEA, NUMRUBRO, CODIGOBARRA ";
			else
			{
				sql += " ORDER BY SUCURSALORDEN, FAMILIAORDEN, LINEAORDEN, RUBROORDEN, CODIGOBARRAORDEN ";
			}

			try
			{
				ds.ReadXml(direccion);

				//Abrir Conexion
				ser.Abrir(ref sqlc);
				cmd.Connection = sqlc;
				cmd.CommandText = sql;
				// cmd is shared, so leftover parameters are cleared first. A null HastaFecha is
				// sent as an empty string because AddWithValue needs a value.
				cmd.Parameters.Clear();
				cmd.Parameters.AddWithValue("@FECHAHASTA", HastaFecha ?? "");

				//Creacion de Registros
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
					row["Campo10"] = dr["DESPRODUCTO"];
					row["Campo11"] = dr["COMPRA"];
					row["Numero1"] = dr["ACTUAL"];
					row["Numero2"] = dr["MINIMO"];
					row["Numero3"] = dr["MAXIMO"];
					row["Numero4"] = dr["FALTA"];
					row["Numero5"] = dr["SOBRA"];

					// Cost is used as stored when the product's currency is the report currency.
					// Otherwise it is converted as cost × product rate ÷ report rate. With
					// ULTIMOCOSTO 10, COTIZACION 40, CotizacionMonedaInf "20" and FALTA 12,
					// Numero6 is 20 and Numero7 is 240. A product with no rate found gets
					// COTIZACION 0, so both values come out 0.
					if (codMoneda == Conversions.ToLong(dr["CODMONEDA"]))
					{
						row["Numero6"] = dr["ULTIMOCOSTO"];
						row["Numero7"] = Math.Round(Conversions.ToDecimal(dr["FALTA"]) * Conversions.ToDecimal(dr["ULTIMOCOSTO"]), canDecimales);
					}
					else
					{
						row["Numero6"] = Math.Round(Conversions.ToDouble(Conversions.ToDecimal(dr["ULTIMOCOSTO"]) * Conversions.ToDecimal(dr["COTIZACION"])) / Conversions.ToDouble(CotizacionMonedaInf), canDecimales);
						row["Numero7"] = Math.Round(Conversions.ToDouble(Conversions.ToDecimal(dr["FALTA"]) * Conversions.ToDecimal(dr["ULTIMOCOSTO"]) * Conversions.ToDecimal(dr["COTIZACION"])) / Conversions.ToDouble(CotizacionMonedaInf), canDecimales);
					}
					ds.Tables["Detalle"].Rows.Add(row);
				}

				// The header takes the description labels, the cut-off date and the three PRODUCTO
				// values as passed, without checking them.
				row = ds.Tables["Cabecera"].NewRow();
				row["Numero1"] = titulo;
				row["Campo1"] = empDescripcion;
				row["Campo2"] = DesSuc1;
				row["Campo3"] = DesSuc2;
				row["Campo4"] = DesFami1;
				row["Campo5"] = DesFami2;
				row["Campo6"] = DesLin1;
				row["Campo7"] = DesLin2;
				row["Campo8"] = DesRub1;
				row["Campo9"] = DesRub2;
				row["Campo10"] = HastaFecha;
				row["Campo11"] = DesProd1;
				row["Campo12"] = DesProd2;
				row["Campo13"] = MonedaInforme;
				row["Campo14"] = PRODUCTO1;
				row["Campo15"] = PRODUCTO2;
				row["Campo16"] = PRODUCTO3;
				ds.Tables["Cabecera"].Rows.Add(row);
			}
			catch (Exception ex)
			{
				// As in the sales report, the exception is displayed and the partly filled ds is
				// returned.
				Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly);
			}
			finally
			{
				// Closes sqlc on every path so the shared connection is not left open.
				ser.Cerrar(ref sqlc);
			}
			return ds;
		}
	}
}
