/*
 * Builds two report datasets from SQL Server data: an audit listing of movement changes grouped by
 * user, and a listing of stock transfers between branches with each line valued in a chosen report
 * currency. Both methods share the class's ds, sql, cmd, dr, row and sqlc fields and follow the
 * same sequence. They clear ds, build a query scoped to empCodigo plus caller-supplied conditions,
 * and load the table layout from the XML file at direccion. They then open the connection, copy
 * each result row into the "Detalle" table, add one "Cabecera" row with the filter values, and
 * close the connection in finally.
 */
using System;
using System.Data;
using BD;

namespace TalnoTec
{

    public partial class Informes
    {
        #region "MOVIMIENTOS POR USUARIO"

        /// <summary>
        /// condiciones is pasted into the WHERE clause after the company filter, so it must be
        /// empty or start with a connector such as AND. The range arguments only go to the header
        /// row; they do not filter the query.
        /// </summary>
        public DataSet infMovimientosActPorUsuario(string desdeUsuario, string hastaUsuario, string desdeFecha, string hastaFecha, string condiciones, byte titulo)
        {
            // ds is a shared field, so this clears rows left by any earlier report before the XML
            // layout is loaded again.
            ds.Clear();
            sql = "";
            // The CASE has no ELSE, so an audit row with none of the three flags gives a null ABM,
            // and the first set flag wins. Style 103 formats the date as dd/mm/yyyy and style 108
            // as hh:mi:ss. ORDENFECHA keeps the full datetime so rows sort by time within each
            // user, not by the text date.
            sql = " SELECT A.CODIGO AS NUMEROABM, E.NOMFANTASIA AS EMPRESA, A.MOVIMIENTO AS MOVIMIENTO" +
            ",  A.SUCURSAL AS SUCURSAL, A.COMPROBANTE AS COMPROBANTE" +
            ",  A.IMPORTE" +
            ",  A.NUMERO AS NUMERO, A.MONEDA AS MONEDA, A.COTIZACION1, A.COTIZACION2" +
            ",  A.FECHAMOVIMIENTO, A.FECHAPROCESO" +
            "," + "A.DETALLE AS LINEASDETALLE" +
            ",  A.USUARIO, A.NIVEL" +
            ",  CASE " +
            "  WHEN A.INSERTAR = 1 THEN 'Registro creado'" +
            "  WHEN A.MODIFICAR = 1 THEN 'Registro modificado'" +
            "  WHEN A.ELIMINAR = 1 THEN 'Registro eliminado'" +
            "  END AS ABM" +
            ",  CONVERT(DATETIME, A.FECHA) AS ORDENFECHA" +
            ",  CONVERT(VARCHAR(10), A.FECHA, 103) AS FECHAABM" +
            ",  CONVERT(VARCHAR(10), A.FECHA, 108) AS HORAABM" +
            "  FROM AUDITORIAMOVIMIENTOS A" +
            "  INNER JOIN EMPRESA E ON A.EMPRESA = E.CODEMPRESA" +
             " WHERE E.CODEMPRESA = " + Microsoft.VisualBasic.CompilerServices.Conversions.ToString(empCodigo) + " " + condiciones +
            " ORDER BY " +
            "  A.USUARIO, ORDENFECHA, MOVIMIENTO ";

            try
            {
                ds.ReadXml(direccion);  //Leemos la estructura del dataset desde el archivo xml
                ser.Abrir(ref sqlc);    //Conectamos con el servidor de base de datos

                cmd.Connection = sqlc;
                cmd.CommandText = sql;   // comando SQL que trae datos
                dr = cmd.ExecuteReader();   //Leemos el comando 

                // Each result row becomes one detail row; Campo columns take the audit fields in
                // query order, and only the audit code goes into the numeric column Numero1.
                while (dr.Read())
                {
                    row = ds.Tables["Detalle"].NewRow();

                    row["Numero1"] = dr["NUMEROABM"];
                    row["Campo1"] = dr["SUCURSAL"]; //sucursal
                    row["Campo2"] = dr["COMPROBANTE"]; //comprobante
                    row["Campo3"] = dr["USUARIO"]; 
                    row["Campo4"] = dr["NIVEL"];
                    row["Campo5"] = dr["FECHAABM"];
                    row["Campo6"] = dr["HORAABM"];
                    row["Campo7"] = dr["MOVIMIENTO"];
                    row["Campo8"] = dr["ABM"];
                    row["Campo9"] = dr["MONEDA"]; //mone
                    row["Campo10"] = dr["FECHAMOVIMIENTO"];
                    row["Campo11"] = dr["FECHAPROCESO"];
                    row["Campo12"] = dr["LINEASDETALLE"];
                    row["Campo13"] = dr["NUMERO"];
                    row["Campo14"] = dr["IMPORTE"];
                    row["Campo15"] = dr["COTIZACION1"];
                    row["Campo16"] = dr["COTIZACION2"];
                    ds.Tables["Detalle"].Rows.Add(row);
                }

                // Exactly one header row is added, after the loop, so an empty result still yields
                // a report with a title and filter values.
                row = ds.Tables["Cabecera"].NewRow();
                row["Numero1"] = titulo;
                row["Campo1"] = empDescripcion;
                row["Campo2"] = desdeUsuario;
                row["Campo3"] = hastaUsuario;
                row["Campo4"] = desdeFecha;
                row["Campo5"] = hastaFecha;
                ds.Tables["Cabecera"].Rows.Add(row);
            }
            catch (Exception e)
            {
                // Any failure is shown in a message box and not rethrown, so the caller receives
                // ds with whatever detail rows were added before the error.
                Microsoft.VisualBasic.Interaction.MsgBox(e.ToString());
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
            // The same ds instance is returned on every call, so a later report call clears what
            // an earlier caller received.
            return ds;
        }
        #endregion

        #region "Informe Movimiento de Transferencias"

        /// <summary>
        /// codMoneda and cotizacion describe the report currency. canDecimales sets the rounding
        /// both in SQL and in the converted amount. The description parameters are only copied to
        /// the header.
        /// </summary>
        public DataSet InfMovimientoTransferencias(long codMoneda, string moneda_informe, string cotizacion, int canDecimales, string sucursal_desde_origen, string suc_descripcion_desde_origen, string sucursal_hasta_origen, string suc_descripcion_hasta_origen, string sucursal_desde_destino, string suc_descripcion_desde_destino, string sucursal_hasta_destino, string suc_descripcion_hasta_destino, string producto_desde, string producto_descripcion_desde, string producto_hasta, string producto_descripcion_hasta, string fecha_desde, string fecha_hasta, string condiciones, byte titulo)
        {
            ds.Clear();
            sql = "";

            // condiciones is followed directly by ORDER BY with no separating space, so any
            // non-empty value must end with a space. TOTALTRANSFERENCIA is quantity times last
            // cost rounded in SQL; for example, 3 units at 12.345 with 2 decimals gives 37.04.
            sql = "SELECT RTRIM(SO.NUMSUCURSAL) AS NUMSUCURSALORIGEN, RTRIM(SO.DESSUCURSAL) AS SUCURSALORIGEN " +
                  ", RTRIM(SD.NUMSUCURSAL) AS NUMSUCURSALDESTINO, RTRIM(SD.DESSUCURSAL) AS SUCURSALDESTINO " +
                  ", CONVERT(VARCHAR(10),T.FECHATRANSFERENCIA,103) AS FECHATRANSFERENCIA " +
                  ", RTRIM(TC.NUMTIPOCOMPRO) AS NUMCOMPROBANTE, RTRIM(TC.DESCOMPROBANTE) AS TIPOCOMPROBANTE" +
                  ", RTRIM (T.NUMTRANSFERENCIA) AS NUMERO, M.CODMONEDA,  RTRIM(M.NUMMONEDA) AS NUMMONEDA, RTRIM(M.DESMONEDA) AS MONEDA" +
                  ", T.COTIZACION1 AS COTIZACION" +
                  ", RTRIM(P.CODIGOBARRA) AS CODIGO, RTRIM(P.DESPRODUCTO) AS DESCRIPCION " +
                  ", TD.CANTIDADTRANFERENCIA AS CANTIDAD, TD.COSTOULTIMO AS COSTOULTIMO, ROUND(TD.CANTIDADTRANFERENCIA * TD.COSTOULTIMO, " + Microsoft.VisualBasic.CompilerServices.Conversions.ToString(canDecimales) + ") AS TOTALTRANSFERENCIA " +
                  " FROM TRANFERENCIA T INNER JOIN SUCURSAL SO ON T.CODSUCURSAL = SO.CODSUCURSAL" +
                  " INNER JOIN SUCURSAL SD ON T.SUCURSALDESTINO = SD.CODSUCURSAL" +
                  " INNER JOIN TIPOCOMPROBANTE TC ON T.CODCOMPROBANTE = TC.CODCOMPROBANTE" +
                  " INNER JOIN MONEDA M ON T.CODMONEDA = M.CODMONEDA" +
                  " INNER JOIN TRANSFERENCIASDETALLE TD ON T.CODTRANSFERENCIA = TD.CODTRANSFERENCIA" +
                  " INNER JOIN PRODUCTOS P ON TD.CODPRODUCTO = P.CODPRODUCTO" +
                   " WHERE T.CODEMPRESA = " + Microsoft.VisualBasic.CompilerServices.Conversions.ToString(empCodigo) + " " + condiciones +
                    "ORDER BY NUMSUCURSALORIGEN, NUMSUCURSALDESTINO, P.CODIGOBARRA, M.NUMMONEDA, NUMCOMPROBANTE, NUMERO ";

            try
            {
                ds.ReadXml(direccion);  //Leemos la estructura del dataset desde el archivo xml
                ser.Abrir(ref sqlc);    //Conectamos con el servidor de base de datos

                cmd.Connection = sqlc;
                cmd.CommandText = sql;   // comando SQL que trae datos
                dr = cmd.ExecuteReader();   //Leemos el comando 

                while (dr.Read())
                {
                    row = ds.Tables["Detalle"].NewRow();
                    
                    // The detail column numbers do not follow query order. Branch descriptions go
                    // to Campo15 and Campo16, destination number to Campo14, and amounts to the
                    // Numero columns, matching the layout read from direccion.
                    row["Campo1"] = dr["NUMSUCURSALORIGEN"];
                    row["Campo15"] = dr["SUCURSALORIGEN"];
                    row["Campo14"] = dr["NUMSUCURSALDESTINO"];
                    row["Campo16"] = dr["SUCURSALDESTINO"];
                    row["Campo2"] = dr["FECHATRANSFERENCIA"];
                    row["Campo3"] = dr["NUMCOMPROBANTE"];
                    row["Campo4"] = dr["NUMERO"];
                    row["Campo6"] = dr["MONEDA"];
                    row["Campo9"] = dr["NUMMONEDA"];
                    row["Numero4"] = dr["COTIZACION"];
                    row["Campo7"] = dr["CODIGO"];
                    row["Campo8"] = dr["DESCRIPCION"];
                    row["Numero5"] = dr["CANTIDAD"];
                    row["Numero6"] = dr["COSTOULTIMO"];
                    row["Numero7"] = dr["TOTALTRANSFERENCIA"];
                    // Numero8 holds the line total in the report currency. When the transfer is
                    // already in codMoneda the total is copied as is, with no conversion.
                    if (Microsoft.VisualBasic.CompilerServices.Operators.ConditionalCompareObjectEqual(codMoneda, dr["CODMONEDA"], false))
                    {
                        row["Numero8"] = dr["TOTALTRANSFERENCIA"];
                    }
                    else
                    {
                        // Otherwise the total is multiplied by the transfer's own rate and divided
                        // by the report rate, then rounded. For example, total 100 at rate 40 with
                        // report rate "20" and 2 decimals gives 200.00. The string cotizacion is
                        // converted to a number by the VB runtime.
                        row["Numero8"] = Math.Round(Microsoft.VisualBasic.CompilerServices.Conversions.ToDouble(Microsoft.VisualBasic.CompilerServices.Operators.DivideObject(Microsoft.VisualBasic.CompilerServices.Operators.MultiplyObject(dr["TOTALTRANSFERENCIA"], dr["COTIZACION"]), cotizacion)), canDecimales);
                    }
                    ds.Tables["Detalle"].Rows.Add(row);
                }
                // The header reuses column names such as Campo14 and Campo15 for dates here,
                // unlike their meaning in detail rows, so the two tables must be read separately.
                row = ds.Tables["Cabecera"].NewRow();
                row["Numero1"] = titulo;
                row["Campo1"] = empDescripcion;
                row["Campo2"] = sucursal_desde_origen;
                row["Campo16"] = suc_descripcion_desde_origen;
                row["Campo3"] = sucursal_hasta_origen;
                row["Campo10"] = sucursal_desde_destino;
                row["Campo11"] = suc_descripcion_desde_destino;
                row["Campo12"] = sucursal_hasta_destino;
                row["Campo17"] = suc_descripcion_hasta_origen;
                row["campo13"] = suc_descripcion_hasta_destino;
                row["Campo4"] = producto_desde;
                row["Campo18"] = producto_descripcion_desde;
                row["Campo5"] = producto_hasta;
                row["Campo19"] = producto_descripcion_hasta;
                row["Campo14"] = fecha_desde;
                row["Campo15"] = fecha_hasta;
                // The report currency name and rate are stored as shown to the user, so the
                // printed rate is the same text used in the division above.
                row["Campo28"] = moneda_informe;
                row["Campo29"] = cotizacion;
                ds.Tables["Cabecera"].Rows.Add(row);
            }
            catch (Exception e)
            {
                Microsoft.VisualBasic.Interaction.MsgBox(e.ToString());
            }
            finally
            {
                // The connection is closed even after an error, but ds is still returned, possibly
                // holding only part of the rows.
                ser.Cerrar(ref sqlc);
            }
            return ds;
        }
        #endregion
    }
}
