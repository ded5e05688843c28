using System;
using System.Data;
using System.Data.SqlClient;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;


namespace SentLiquidacionFinal
{
    /// <summary>
    /// Writes a final settlement: its header (LIQUIDACIONSUELDO), its lines
    /// (LIQUIDACIONSUELDODETALLE) and the payroll movements of its lines, so that the closing of
    /// the exit month (TIPOCIERRE 7) and the receipt read them. A line of the screen (dtDetalle)
    /// gives CODIGO (the concept), DESCRIPCION, FECHADESDE, FECHAHASTA, DIAS, DIARIO, IMPONIBLE,
    /// SUMA (income), RESTA (discount) and CODMOVI, the movement of its concept that the employee
    /// already has in the exit month (0 if none). The amounts come as the screen shows them.
    /// The salary line (concept sueldo) has no movement: the closing works the salary out itself.
    /// A line without a movement gets one, dated the exit day, whose employee line is marked
    /// with Marca; a line whose movement was generated elsewhere (loans, IPS...) keeps it as it
    /// is. Saving again first takes away the movements the settlement wrote, then writes those
    /// of its lines again.
    /// </summary>
    public partial class LiquidacionFinal
    {
        const string Marca = "LIQUIDACION FINAL";

        public bool Insertar(long codEmpleado, string fechaIngreso, string fechaSalida, string fechaLiquidacion, string antiguedad,
                             string promedio, string funcionEmpleado, string motivoSalida, string obs1, string obs2, string preparo,
                             string reviso, long codMoneda, string cotizacion1, string cotizacion2, string total, DataTable dtDetalle,
                             DataTable dtEliminar, long codUsuario, long codEmpresa, long sueldo)
        {
            return Grabar(0, codEmpleado, fechaIngreso, fechaSalida, fechaLiquidacion, antiguedad, promedio, funcionEmpleado, motivoSalida,
                          obs1, obs2, preparo, reviso, codMoneda, cotizacion1, cotizacion2, total, dtDetalle, dtEliminar, codUsuario,
                          codEmpresa, sueldo, "InsertarLiquidacionFinal");
        }

        public bool Modificar(long codLiquidacion, long codEmpleado, string fechaIngreso, string fechaSalida, string fechaLiquidacion,
                              string antiguedad, string promedio, string funcionEmpleado, string motivoSalida, string obs1, string obs2,
                              string preparo, string reviso, long codMoneda, string cotizacion1, string cotizacion2, string total,
                              DataTable dtDetalle, DataTable dtEliminar, long codUsuario, long codEmpresa, long sueldo)
        {
            return Grabar(codLiquidacion, codEmpleado, fechaIngreso, fechaSalida, fechaLiquidacion, antiguedad, promedio, funcionEmpleado,
                          motivoSalida, obs1, obs2, preparo, reviso, codMoneda, cotizacion1, cotizacion2, total, dtDetalle, dtEliminar,
                          codUsuario, codEmpresa, sueldo, "ModificarLiquidacionFinal");
        }

        /// <summary>
        /// Deletes the settlement, its lines and the movement lines that the settlement wrote for
        /// the lines in dtDetalle (a movement left without lines goes too).
        /// </summary>
        public bool Eliminar(long codLiquidacion, long codEmpleado, string fechaLiquidacion, string total, string codMoneda,
                             string cotizacion1, string cotizacion2, DataTable dtDetalle, long codUsuario, long codEmpresa)
        {
            ser.Abrir(ref sqlc);
            myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarLiquidacionFinal");
            cmd.Connection = sqlc;
            cmd.Transaction = myTrans;
            try
            {
                for (i = 0; i <= dtDetalle.Rows.Count - 1; i++)
                {
                    if (dtDetalle.Rows[i].RowState == DataRowState.Deleted) continue;
                    BorrarMovimiento(Numero(dtDetalle.Rows[i]["CODMOVI"]), codEmpleado);
                }
                cmd.Parameters.Clear();
                cmd.CommandText = "DELETE FROM LIQUIDACIONSUELDODETALLE WHERE CODLIQUIDACION = @CODLIQUIDACION " +
                                  " DELETE FROM LIQUIDACIONSUELDO WHERE CODLIQUIDACION = @CODLIQUIDACION ";
                cmd.Parameters.AddWithValue("@CODLIQUIDACION", codLiquidacion);
                cmd.ExecuteNonQuery();
                cmd.Parameters.Clear();
                auditoria.InsertarTabla("LiquidacionFinal", Conversions.ToString(codLiquidacion), Conversions.ToString(codEmpleado) + " " + fechaLiquidacion,
                                        0, 0, 1, codUsuario, codEmpresa, cmd);
                myTrans.Commit();
                return true;
            }
            catch (Exception ex)
            {
                try
                {
                    myTrans.Rollback("EliminarLiquidacionFinal");
                }
                catch (Exception)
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
                cmd.Parameters.Clear();
                ser.Cerrar(ref sqlc);
            }
        }

        private bool Grabar(long codLiquidacion, long codEmpleado, string fechaIngreso, string fechaSalida, string fechaLiquidacion,
                            string antiguedad, string promedio, string funcionEmpleado, string motivoSalida, string obs1, string obs2,
                            string preparo, string reviso, long codMoneda, string cotizacion1, string cotizacion2, string total,
                            DataTable dtDetalle, DataTable dtEliminar, long codUsuario, long codEmpresa, long sueldo, string nombre)
        {
            ser.Abrir(ref sqlc);
            myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, nombre);
            cmd.Connection = sqlc;
            cmd.Transaction = myTrans;
            try
            {
                cmd.Parameters.Clear();
                bool nueva = codLiquidacion == 0;
                if (nueva)
                {
                    cmd.CommandText = "SELECT ISNULL(MAX(CODLIQUIDACION), 0) + 1 FROM LIQUIDACIONSUELDO";
                    codLiquidacion = Convert.ToInt64(cmd.ExecuteScalar());
                    sql = "INSERT INTO LIQUIDACIONSUELDO(CODLIQUIDACION, CODEMPLEADO, CODEMPRESA, CODMONEDA, FECHALIQUIDACION, ANTIGUEDAD, " +
                          " COTIZACION1, COTIZACION2, FECHAINGRESO, FECHASALIDA, FUNCION, MOTIVOSALIDA, OBS1, OBS2, PREPARO, PROMEDIO, REVISO) " +
                          " VALUES(@CODLIQUIDACION, @CODEMPLEADO, @CODEMPRESA, @CODMONEDA, CAST(@FECHALIQUIDACION AS DATETIME), @ANTIGUEDAD, " +
                          " @COTIZACION1, @COTIZACION2, CAST(@FECHAINGRESO AS DATETIME), CAST(@FECHASALIDA AS DATETIME), @FUNCION, @MOTIVOSALIDA, " +
                          " @OBS1, @OBS2, @PREPARO, @PROMEDIO, @REVISO) ";
                }
                else
                {
                    sql = "UPDATE LIQUIDACIONSUELDO SET CODEMPLEADO = @CODEMPLEADO, CODMONEDA = @CODMONEDA, " +
                          " FECHALIQUIDACION = CAST(@FECHALIQUIDACION AS DATETIME), ANTIGUEDAD = @ANTIGUEDAD, COTIZACION1 = @COTIZACION1, " +
                          " COTIZACION2 = @COTIZACION2, FECHAINGRESO = CAST(@FECHAINGRESO AS DATETIME), FECHASALIDA = CAST(@FECHASALIDA AS DATETIME), " +
                          " FUNCION = @FUNCION, MOTIVOSALIDA = @MOTIVOSALIDA, OBS1 = @OBS1, OBS2 = @OBS2, PREPARO = @PREPARO, " +
                          " PROMEDIO = @PROMEDIO, REVISO = @REVISO WHERE CODLIQUIDACION = @CODLIQUIDACION " +
                          " DELETE FROM LIQUIDACIONSUELDODETALLE WHERE CODLIQUIDACION = @CODLIQUIDACION ";
                }
                cmd.CommandText = sql;
                cmd.Parameters.Clear();
                cmd.Parameters.AddWithValue("@CODLIQUIDACION", codLiquidacion);
                cmd.Parameters.AddWithValue("@CODEMPLEADO", codEmpleado);
                cmd.Parameters.AddWithValue("@CODEMPRESA", codEmpresa);
                cmd.Parameters.AddWithValue("@CODMONEDA", codMoneda);
                cmd.Parameters.AddWithValue("@FECHALIQUIDACION", fechaLiquidacion ?? string.Empty);
                cmd.Parameters.AddWithValue("@ANTIGUEDAD", antiguedad ?? string.Empty);
                cmd.Parameters.AddWithValue("@COTIZACION1", Numero(cotizacion1));
                cmd.Parameters.AddWithValue("@COTIZACION2", Numero(cotizacion2));
                cmd.Parameters.AddWithValue("@FECHAINGRESO", fechaIngreso ?? string.Empty);
                cmd.Parameters.AddWithValue("@FECHASALIDA", fechaSalida ?? string.Empty);
                cmd.Parameters.AddWithValue("@FUNCION", funcionEmpleado ?? string.Empty);
                cmd.Parameters.AddWithValue("@MOTIVOSALIDA", motivoSalida ?? string.Empty);
                cmd.Parameters.AddWithValue("@OBS1", obs1 ?? string.Empty);
                cmd.Parameters.AddWithValue("@OBS2", obs2 ?? string.Empty);
                cmd.Parameters.AddWithValue("@PREPARO", preparo ?? string.Empty);
                cmd.Parameters.AddWithValue("@PROMEDIO", Numero(promedio));
                cmd.Parameters.AddWithValue("@REVISO", reviso ?? string.Empty);
                cmd.ExecuteNonQuery();

                // The movements the settlement wrote before, of its lines and of those taken off.
                System.Collections.Generic.List<long> propios = new System.Collections.Generic.List<long>();
                foreach (DataTable tabla in new DataTable[] { dtDetalle, dtEliminar })
                {
                    if (tabla == null) continue;
                    foreach (DataRow fila in tabla.Rows)
                    {
                        if (fila.RowState == DataRowState.Deleted) continue;
                        long movimiento = Convert.ToInt64(Numero(fila["CODMOVI"]));
                        if (BorrarMovimiento(movimiento, codEmpleado)) propios.Add(movimiento);
                    }
                }

                int lin = 0;
                for (i = 0; i <= dtDetalle.Rows.Count - 1; i++)
                {
                    DataRow fila = dtDetalle.Rows[i];
                    if (fila.RowState == DataRowState.Deleted) continue;
                    lin++;
                    long concepto = Convert.ToInt64(Numero(fila["CODIGO"]));
                    decimal suma = Numero(fila["SUMA"]);
                    decimal importeLinea = suma != 0 ? suma : Numero(fila["RESTA"]);
                    string desde = Conversions.ToString(fila["FECHADESDE"]).Trim();
                    string hasta = Conversions.ToString(fila["FECHAHASTA"]).Trim();
                    cmd.Parameters.Clear();
                    cmd.CommandText = "INSERT INTO LIQUIDACIONSUELDODETALLE(CODTIPOMOV, CODLIQUIDACION, CODLIQUIDACIONDETALLE, DESCRIPCION, DIAS, " +
                                      " FECHADESDE, FECHAHASTA, IMPONIBLE, IMPORTE, IMPORTEDIARIO, CODEMPRESA, CODUSUARIO, FECGRA) " +
                                      " VALUES(@CODTIPOMOV, @CODLIQUIDACION, @LIN, @DESCRIPCION, @DIAS, CAST(NULLIF(@DESDE, '') AS DATETIME), " +
                                      " CAST(NULLIF(@HASTA, '') AS DATETIME), @IMPONIBLE, @IMPORTE, @DIARIO, @CODEMPRESA, @CODUSUARIO, GETDATE()) ";
                    cmd.Parameters.AddWithValue("@CODTIPOMOV", concepto);
                    cmd.Parameters.AddWithValue("@CODLIQUIDACION", codLiquidacion);
                    cmd.Parameters.AddWithValue("@LIN", lin);
                    cmd.Parameters.AddWithValue("@DESCRIPCION", Conversions.ToString(fila["DESCRIPCION"]));
                    cmd.Parameters.AddWithValue("@DIAS", Numero(fila["DIAS"]));
                    cmd.Parameters.AddWithValue("@DESDE", desde);
                    cmd.Parameters.AddWithValue("@HASTA", hasta);
                    cmd.Parameters.AddWithValue("@IMPONIBLE", Numero(fila["IMPONIBLE"]));
                    cmd.Parameters.AddWithValue("@IMPORTE", importeLinea);
                    cmd.Parameters.AddWithValue("@DIARIO", Numero(fila["DIARIO"]));
                    cmd.Parameters.AddWithValue("@CODEMPRESA", codEmpresa);
                    cmd.Parameters.AddWithValue("@CODUSUARIO", codUsuario);
                    cmd.ExecuteNonQuery();

                    if (concepto == sueldo) continue;
                    long codMovi = Convert.ToInt64(Numero(fila["CODMOVI"]));
                    if ((codMovi > 0 && !propios.Contains(codMovi)) || importeLinea == 0) continue;
                    cmd.Parameters.Clear();
                    cmd.CommandText = " DECLARE @CODIGO NUMERIC(18) " +
                        " SET @CODIGO = (SELECT ISNULL(MAX(CODMOVI), 0) + 1 FROM MOVISUELDO) " +
                        " INSERT INTO MOVISUELDO(CODMOVI, NUMMOVI, CODTIPOMOV, FECHAMOVI, CODMONEDA, COTIZACION1, COTIZACION2, TIPO, " +
                        " CODEMPRESA, CODSUCURSAL, CODUSUARIO, FECGRA, OBSERVACION) " +
                        " VALUES(@CODIGO, @CODIGO, @CODTIPOMOV, CAST(@FECHA AS DATETIME), @CODMONEDA, @COTIZACION1, @COTIZACION2, 1, " +
                        " @CODEMPRESA, (SELECT CODSUCURSAL FROM EMPLEADO WHERE CODEMPLEADO = @CODEMPLEADO), @CODUSUARIO, GETDATE(), @MARCA) " +
                        " INSERT INTO MOVISUELDODETALLE(CODMOVIDETALLE, CODMOVI, CODEMPLEADO, IMPORTE, HORAS, DIAS, FECHADESDE, FECHAHASTA, " +
                        " OBSERVACION, GENERADO, CODIVA, CODEMPRESA, FECGRA) " +
                        " VALUES(1, @CODIGO, @CODEMPLEADO, @IMPORTE, 0, @DIAS, CAST(NULLIF(@DESDE, '') AS DATETIME), " +
                        " CAST(NULLIF(@HASTA, '') AS DATETIME), @MARCA, 0, 1, @CODEMPRESA, GETDATE()) ";
                    cmd.Parameters.AddWithValue("@CODTIPOMOV", concepto);
                    cmd.Parameters.AddWithValue("@FECHA", fechaSalida ?? string.Empty);
                    cmd.Parameters.AddWithValue("@CODMONEDA", codMoneda);
                    cmd.Parameters.AddWithValue("@COTIZACION1", Numero(cotizacion1) == 0 ? 1 : Numero(cotizacion1));
                    cmd.Parameters.AddWithValue("@COTIZACION2", Numero(cotizacion2) == 0 ? 1 : Numero(cotizacion2));
                    cmd.Parameters.AddWithValue("@CODEMPRESA", codEmpresa);
                    cmd.Parameters.AddWithValue("@CODEMPLEADO", codEmpleado);
                    cmd.Parameters.AddWithValue("@CODUSUARIO", codUsuario);
                    cmd.Parameters.AddWithValue("@MARCA", Marca);
                    cmd.Parameters.AddWithValue("@IMPORTE", importeLinea);
                    cmd.Parameters.AddWithValue("@DIAS", Numero(fila["DIAS"]));
                    cmd.Parameters.AddWithValue("@DESDE", desde);
                    cmd.Parameters.AddWithValue("@HASTA", hasta);
                    cmd.ExecuteNonQuery();
                }
                cmd.Parameters.Clear();
                auditoria.InsertarTabla("LiquidacionFinal", Conversions.ToString(codLiquidacion), Conversions.ToString(codEmpleado) + " " + fechaLiquidacion,
                                        (byte)(nueva ? 1 : 0), (byte)(nueva ? 0 : 1), 0, codUsuario, codEmpresa, cmd);
                myTrans.Commit();
                return true;
            }
            catch (Exception ex)
            {
                try
                {
                    myTrans.Rollback(nombre);
                }
                catch (Exception)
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
                cmd.Parameters.Clear();
                ser.Cerrar(ref sqlc);
            }
        }

        /// <summary>
        /// Deletes the employee's line of the movement codMovi when the settlement wrote it, and
        /// the movement when no line is left; true when there was such a line.
        /// </summary>
        private bool BorrarMovimiento(decimal codMovi, long codEmpleado)
        {
            if (codMovi <= 0) return false;
            cmd.Parameters.Clear();
            cmd.CommandText = "DELETE FROM MOVISUELDODETALLE WHERE CODMOVI = @CODMOVI AND CODEMPLEADO = @CODEMPLEADO AND OBSERVACION = @MARCA";
            cmd.Parameters.AddWithValue("@CODMOVI", codMovi);
            cmd.Parameters.AddWithValue("@CODEMPLEADO", codEmpleado);
            cmd.Parameters.AddWithValue("@MARCA", Marca);
            if (cmd.ExecuteNonQuery() <= 0) return false;
            cmd.CommandText = "IF NOT EXISTS (SELECT CODMOVI FROM MOVISUELDODETALLE WHERE CODMOVI = @CODMOVI) " +
                              " DELETE FROM MOVISUELDO WHERE CODMOVI = @CODMOVI ";
            cmd.ExecuteNonQuery();
            return true;
        }

        /// <summary>
        /// An amount as the screen shows it ("1.500.000", "7.300,50": the culture's grouping and
        /// decimal sign) or a number; 0 when empty.
        /// </summary>
        private static decimal Numero(object valor)
        {
            if (valor == null || valor is DBNull) return 0;
            string texto = Conversions.ToString(valor).Trim();
            if (texto == "" || !Information.IsNumeric(texto)) return 0;
            return Conversions.ToDecimal(texto);
        }
    }
}
