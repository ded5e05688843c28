/*
 * Builds the data sets behind the audit, sales-configuration and monthly sales-quantity reports.
 * Each method follows the same sequence on shared class fields: clear ds, compose the query text
 * in sql, read the XML at direccion into ds, open sqlc through ser, copy each query row into the
 * Detalle table, then add one Cabecera row with the values shown in the report heading. Because
 * ds, sql, cmd, dr and row are class fields rather than locals, calls must not overlap. Errors go
 * to a message box, and ds is returned in whatever state it reached.
 */
using System;
using System.Data.SqlClient;
using System.Data;
using Microsoft.VisualBasic;

namespace TalnoTec
{
    public partial class Informes
    {
        // Auditorias

        public DataSet infTablasActPorFecha(string desdeUsuario, string hastaUsuario, string desdeFecha, string hastaFecha, string condiciones, byte titulo)
        {
            // Removes the rows of the previous report before the XML is read again, so detail and
            // header rows from an earlier call do not carry over into this one.
            ds.Clear();

            sql = "";
            // The CASE tests the flags in order, so a record with INSERTAR and MODIFICAR both 1
            // reads 'Registro creado', and one with none of the three flags set gets a NULL ABM.
            // Style 103 formats the date as dd/mm/yyyy and style 108 formats the time as hh:mi:ss.
            // condiciones is appended directly after the company filter, so it must be empty or
            // begin with a connective such as AND. The desde/hasta arguments never reach the query
            // and only fill the header.
            sql = " SELECT A.CODIGO AS NUMEROABM, E.NOMFANTASIA AS EMPRESA, A.TABLA AS ARCHIVO, " +
                  " A.NUMCODIGO AS CODIGO, A.DESCRIPCION AS DESCRIPCION, " +
                  " A.USUARIO, A.NIVEL, " +
                  " CASE " +
                  " WHEN A.INSERTAR = 1 THEN 'Registro creado' " +
                  " WHEN A.MODIFICAR = 1 THEN 'Registro modificado' " +
                  " WHEN A.ELIMINAR = 1 THEN 'Registro eliminado' " +
                  " END AS ABM, " +
                  " CONVERT(VARCHAR(10), A.FECHA, 103) AS FECHAABM, " +
                  " CONVERT(VARCHAR(10), A.FECHA, 108) AS HORAABM " +
                  " FROM AUDITORIATABLAS A INNER JOIN EMPRESA E ON A.EMPRESA = E.CODEMPRESA " +
                  " WHERE CODEMPRESA = " + empCodigo + " " + condiciones + 
                  " ORDER BY A.FECHA, A.USUARIO, ARCHIVO ";
           
            try
            {
                // ReadXml must leave ds with Detalle and Cabecera tables that have the NumeroN and
                // CampoN columns used below. If either table is missing, the lookup fails inside
                // this try and the error ends up in the message box.
                ds.ReadXml(direccion);
                // ser.Abrir receives sqlc by reference, and whatever it leaves there becomes the
                // command's connection. The same reference is handed to ser.Cerrar in the finally
                // block.
                ser.Abrir(ref sqlc);
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                dr = cmd.ExecuteReader();
                while (dr.Read())
                {
                    // The detail columns are generic: Numero1 takes the audit number, and Campo1
                    // to Campo8 take the record code, description, user, level, date, time, table
                    // and action text, in that order.
                    row = ds.Tables["Detalle"].NewRow();
                    row["Numero1"] = dr["NUMEROABM"];
                    row["Campo1"] = dr["CODIGO"];
                    row["Campo2"] = dr["DESCRIPCION"];
                    row["Campo3"] = dr["USUARIO"];
                    row["Campo4"] = dr["NIVEL"];
                    row["Campo5"] = dr["FECHAABM"];
                    row["Campo6"] = dr["HORAABM"];
                    row["Campo7"] = dr["ARCHIVO"];
                    row["Campo8"] = dr["ABM"];
                    ds.Tables["Detalle"].Rows.Add(row);
                }

                // A single header row is added after all detail rows. It carries titulo and the
                // user and date bounds exactly as the caller passed them.
                row = ds.Tables["Cabecera"].NewRow();
                row["Numero1"] = titulo;
                row["Campo1"] = empDescripcion;
                row["Campo2"] = desdeUsuario;
                row["Campo3"] = hastaUsuario;
                row["Campo4"] = desdeFecha;
                row["Campo5"] = hastaFecha;
                ds.Tables["Cabecera"].Rows.Add(row);

            }
            catch (Exception ex)
            {
                // The full exception text is shown and execution continues. The caller then
                // receives ds with the detail rows added before the failure, and possibly no
                // header row.
                Interaction.MsgBox(ex.ToString());
            }
            finally
            {
                // Runs after both success and failure, so sqlc is passed back to ser.Cerrar on
                // every call.
                ser.Cerrar(ref sqlc);
            }

            return ds;
        }

        /// <summary>
        /// Uses the same query and row mapping as infTablasActPorFecha; only the ORDER BY differs,
        /// sorting by table first, then date, then user.
        /// </summary>
        public DataSet infTablasActPorTabla(string desdeUsuario, string hastaUsuario, string desdeFecha, string hastaFecha, string condiciones, byte titulo)
        {
            ds.Clear();

            sql = "";
            sql = " SELECT A.CODIGO AS NUMEROABM, E.NOMFANTASIA AS EMPRESA, A.TABLA AS ARCHIVO, " +
                  " A.NUMCODIGO AS CODIGO, A.DESCRIPCION AS DESCRIPCION, " +
                  " A.USUARIO, A.NIVEL, " +
                  " CASE " +
                  " WHEN A.INSERTAR = 1 THEN 'Registro creado' " +
                  " WHEN A.MODIFICAR = 1 THEN 'Registro modificado' " +
                  " WHEN A.ELIMINAR = 1 THEN 'Registro eliminado' " +
                  " END AS ABM, " +
                  " CONVERT(VARCHAR(10), A.FECHA, 103) AS FECHAABM, " +
                  " CONVERT(VARCHAR(10), A.FECHA, 108) AS HORAABM " +
                  " FROM AUDITORIATABLAS A INNER JOIN EMPRESA E ON A.EMPRESA = E.CODEMPRESA " +
                  " WHERE CODEMPRESA = " + empCodigo + " " + condiciones +
                  " ORDER BY ARCHIVO, A.FECHA, A.USUARIO ";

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
                    row["Numero1"] = dr["NUMEROABM"];
                    row["Campo1"] = dr["CODIGO"];
                    row["Campo2"] = dr["DESCRIPCION"];
                    row["Campo3"] = dr["USUARIO"];
                    row["Campo4"] = dr["NIVEL"];
                    row["Campo5"] = dr["FECHAABM"];
                    row["Campo6"] = dr["HORAABM"];
                    row["Campo7"] = dr["ARCHIVO"];
                    row["Campo8"] = dr["ABM"];
                    ds.Tables["Detalle"].Rows.Add(row);
                }

                row = ds.Tables["Cabecera"].NewRow();
                row["Numero1"] = titulo;
                row["Campo1"] = empDescripcion;
                row["Campo2"] = desdeUsuario;
                row["Campo3"] = hastaUsuario;
                row["Campo4"] = desdeFecha;
                row["Campo5"] = hastaFecha;
                ds.Tables["Cabecera"].Rows.Add(row);

            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.ToString());
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }

            return ds;
        }

        /// <summary>
        /// Uses the same query and row mapping as infTablasActPorFecha, but sorts by user first,
        /// then date, then table.
        /// </summary>
        public DataSet infTablasActPorUsuario(string desdeUsuario, string hastaUsuario, string desdeFecha, string hastaFecha, string condiciones, byte titulo)
        {
            ds.Clear();

            sql = "";
            sql = " SELECT A.CODIGO AS NUMEROABM, E.NOMFANTASIA AS EMPRESA, A.TABLA AS ARCHIVO, " +
                  " A.NUMCODIGO AS CODIGO, A.DESCRIPCION AS DESCRIPCION, " +
                  " A.USUARIO, A.NIVEL, " +
                  " CASE " +
                  " WHEN A.INSERTAR = 1 THEN 'Registro creado' " +
                  " WHEN A.MODIFICAR = 1 THEN 'Registro modificado' " +
                  " WHEN A.ELIMINAR = 1 THEN 'Registro eliminado' " +
                  " END AS ABM, " +
                  " CONVERT(VARCHAR(10), A.FECHA, 103) AS FECHAABM, " +
                  " CONVERT(VARCHAR(10), A.FECHA, 108) AS HORAABM " +
                  " FROM AUDITORIATABLAS A INNER JOIN EMPRESA E ON A.EMPRESA = E.CODEMPRESA " +
                  " WHERE CODEMPRESA = " + empCodigo + " " + condiciones +
                  " ORDER BY A.USUARIO, A.FECHA, ARCHIVO ";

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
                    row["Numero1"] = dr["NUMEROABM"];
                    row["Campo1"] = dr["CODIGO"];
                    row["Campo2"] = dr["DESCRIPCION"];
                    row["Campo3"] = dr["USUARIO"];
                    row["Campo4"] = dr["NIVEL"];
                    row["Campo5"] = dr["FECHAABM"];
                    row["Campo6"] = dr["HORAABM"];
                    row["Campo7"] = dr["ARCHIVO"];
                    row["Campo8"] = dr["ABM"];
                    ds.Tables["Detalle"].Rows.Add(row);
                }

                row = ds.Tables["Cabecera"].NewRow();
                row["Numero1"] = titulo;
                row["Campo1"] = empDescripcion;
                row["Campo2"] = desdeUsuario;
                row["Campo3"] = hastaUsuario;
                row["Campo4"] = desdeFecha;
                row["Campo5"] = hastaFecha;
                ds.Tables["Cabecera"].Rows.Add(row);

            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.ToString());
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }

            return ds;
        }

        // Ventas
        public DataSet infVentasConfig()
        {
            // Lists the sales configuration for empCodigo. No filters are taken, and each
            // VENTASCONFIG row of the company becomes one detail row.
            ds.Clear();

            sql = "";
            // The CASE branches only cover 0 and 1 (and also 2 for MODIFICAPRECIO), so any other
            // stored value yields NULL. The LEFT JOIN keeps configurations with no matching
            // client: CODCLIENTE becomes 0, NUMCLIENTE becomes '', and DESCRIPCIONCLIENTE becomes
            // a single space from '' + ' ' + ''. Each LINEA subquery turns a code into a line
            // description, or NULL when no line matches.
            sql = " SELECT V.VENCIMIENTOFACTURA AS VENCIMIENTOFACTURA, " +
                " V.PORCIENTODESCUENTO AS PORCIENTODESCUENTO, " +
                " CASE " +
                " WHEN V.CONTROLLIMITE = 1 THEN 'Si' " +
                " WHEN V.CONTROLLIMITE = 0 THEN 'No' " +
                " END AS CONTROLLIMITE, " +
                " CASE " +
                " WHEN V.MODIFICAPRECIO = 1 THEN 'Solo Aumentar Precio' " +
                " WHEN V.MODIFICAPRECIO = 2 THEN 'Aumentar o disminuir precio' " +
                " WHEN V.MODIFICAPRECIO = 0 THEN ' ' " +
                " END AS MODIFICAPRECIO, " +
                " CASE " +
                " WHEN V.STOCKNEGATIVO = 1 THEN 'Si' " +
                " WHEN V.STOCKNEGATIVO = 0 THEN 'No' " +
                " END AS STOCKNEGATIVO, " +
                " (SELECT DESLINEA FROM LINEA L WHERE SIMCARD = L.CODLINEA) AS SIMCARD, " +
                " (SELECT DESLINEA FROM LINEA L WHERE TARJETAS = L.CODLINEA) AS TARJETAS, " +
                " (SELECT DESLINEA FROM LINEA L WHERE ESN = L.CODLINEA) AS ESN, " +
                " ISNULL(V.CLIENTE,0) AS CODCLIENTE, " +
                " RTRIM(ISNULL(C.NUMCLIENTE, '')) AS NUMCLIENTE, " +
                " RTRIM(ISNULL(C.NOMBRE, '')) + ' '+ RTRIM(ISNULL(C.APELLIDO,'')) AS DESCRIPCIONCLIENTE " +
                " FROM VENTASCONFIG V " +
                " LEFT OUTER JOIN CLIENTES C ON V.CLIENTE = C.CODCLIENTE " +
                " WHERE V.CODEMPRESA = " + empCodigo + " ";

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
                    // Numero1 and Numero2 take the two numeric settings, and Campo1 to Campo8 take
                    // the text ones. CODCLIENTE is selected by the query but not copied.
                    row["Numero1"] = dr["VENCIMIENTOFACTURA"];
                    row["Numero2"] = dr["PORCIENTODESCUENTO"];
                    row["Campo1"] = dr["CONTROLLIMITE"];
                    row["Campo2"] = dr["MODIFICAPRECIO"];
                    row["Campo3"] = dr["STOCKNEGATIVO"];
                    row["Campo4"] = dr["SIMCARD"];
                    row["Campo5"] = dr["TARJETAS"];
                    row["Campo6"] = dr["ESN"];
                    row["Campo7"] = dr["NUMCLIENTE"];
                    row["Campo8"] = dr["DESCRIPCIONCLIENTE"];
                    ds.Tables["Detalle"].Rows.Add(row);
                }

                // This header row carries only the company description.
                row = ds.Tables["Cabecera"].NewRow();
                row["Campo1"] = empDescripcion;
                ds.Tables["Cabecera"].Rows.Add(row);
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.ToString());
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }

            return ds;
        }

        // Estadisticos
        public DataSet infEstadisticoVentasCantidad(string desdesucursal, string hastasucursal, string familia, string desdefamilia, string hastafamilia, string linea, string desdelinea, string hastalinea, string rubro,
                                                    string desderubro, string hastarubro, string desdeproducto, string hastaproducto, string desdeFecha, string hastaFecha, int canDecimales, string condiciones, byte titulo, byte tipo)
        {
            // Produces one detail row per branch, family, line, rubro, product and calendar month,
            // counting only sales with ESTADO 0. The sucursal, familia, linea, rubro, producto and
            // fecha arguments only fill the header; all filtering comes from condiciones.
            ds.Clear();

            sql = "";
            // Each ORDEN column left-pads the trimmed number with zeros to 5 characters, or 25 for
            // the barcode. For example, NUMSUCURSAL '12' has LEN 2, so REPLICATE adds '000',
            // giving '00012'. A value longer than the width makes REPLICATE's count negative,
            // which returns NULL and makes the whole ORDEN column NULL. MAX only lets the number
            // and description columns be selected alongside the grouping. Grouping by MONTH alone
            // puts the same month of different years into one group.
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
                " SUM(VD.CANTIDADVENTA) AS CANTIDAD " +                
                " FROM VENTAS V INNER JOIN SUCURSAL S ON V.CODSUCURSAL = S.CODSUCURSAL " +
                " INNER JOIN VENTASDETALLE VD ON V.CODVENTA = VD.CODVENTA " +
                " INNER JOIN PRODUCTOS P ON VD.CODPRODUCTO = P.CODPRODUCTO " +
                " INNER JOIN FAMILIA F ON P.CODFAMILIA = F.CODFAMILIA " +
                " INNER JOIN LINEA L ON P.CODLINEA = L.CODLINEA " +
                " INNER JOIN RUBRO R ON P.CODRUBRO = R.CODRUBRO " +
                " WHERE V.ESTADO = 0 " + condiciones + 
                " GROUP BY V.CODSUCURSAL, P.CODFAMILIA, P.CODLINEA, P.CODRUBRO, P.CODPRODUCTO, MONTH(V.FECHAVENTA) ";

            // With tipo 0 the sort uses the raw text, so branch '10' comes before '9'. With any
            // other tipo it uses the padded columns, where '00009' precedes '00010'.
            if (tipo == 0)
                sql += " ORDER BY NUMSUCURSAL, NUMFAMILIA, NUMLINEA, NUMRUBRO, CODIGOBARRA, MESFECHAVENTA ";
            else
            {
                sql += " ORDER BY SUCURSALORDEN, FAMILIAORDEN, LINEAORDEN, RUBROORDEN, CODIGOBARRAORDEN, MESFECHAVENTA ";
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
                    row["Campo3"] = dr["NUMFAMILIA"];
                    row["Campo4"] = dr["DESFAMILIA"];
                    row["Campo5"] = dr["NUMLINEA"];
                    row["Campo6"] = dr["DESLINEA"];
                    row["Campo7"] = dr["NUMRUBRO"];
                    row["Campo8"] = dr["DESRUBRO"];
                    row["Campo9"] = dr["CODIGOBARRA"];
                    row["Campo10"] = dr["DESCRIPCION"];
                    // total restarts at zero for each reader row. Because the query groups by
                    // month, each row brings one month's CANTIDAD, so total ends up equal to that
                    // row's quantity.
                    decimal total = 0;
                    // Months 1 to 12 land in Numero1 to Numero12.
                    switch (Convert.ToInt32(dr["MESFECHAVENTA"]))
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

                    // The unset columns of a new row hold DBNull, which IsNumeric rejects. The
                    // months not filled above therefore become 0 rather than staying empty.
                    for (int i = 1; i <= 12; i++)
                        if (!Information.IsNumeric(row["Numero" + i]))
                            row["Numero" + i] = 0;

                    // Numero13 is total divided by twelve, rounded to canDecimales places using
                    // Math.Round's default to-even rule for midpoints. For example, CANTIDAD 25 in
                    // March with canDecimales 2 gives Numero3 = 25, Numero14 = 25, and Numero13 =
                    // 2.0833…, rounded to 2.08. A canDecimales value outside 0 to 28 throws, which
                    // lands in the catch below.
                    row["Numero13"] = Math.Round(total / 12, canDecimales);
                    row["Numero14"] = total;
                    ds.Tables["Detalle"].Rows.Add(row);
                }

                // In the header, Numero1 takes the title code, Campo1 the company, and Campo2 to
                // Campo4 the familia, linea and rubro arguments. Campo5 to Campo16 take the
                // sucursal, familia, linea, rubro, producto and date bounds as from/to pairs.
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
                // As in the other reports, the error is only displayed. Rows added before it
                // remain in ds and are returned.
                Interaction.MsgBox(ex.ToString());
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }

            return ds;
        }

    }
}
