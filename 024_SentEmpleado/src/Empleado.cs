/*
 * Reads employee data from a SQL Server database into DataTables that the caller gets back. Every
 * query method follows the same path: clear the rows of a DataTable kept as a field, open the
 * shared connection through the ABD helper, build the SQL by concatenating the numeric key into
 * the text, fill the table through the one shared SqlCommand, and close the connection in a
 * finally block. The returned table is the field itself, not a copy. DsRecorrerCodigo and
 * NumeroIdentificado share dtCodigo, and DsEmpleadosReloj and TipoPago share dtEmpleado, so
 * calling one of a pair clears the rows the other returned earlier.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Management;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace SentEmpleado
{
    public class Empleado
    {

        #region VARIABLES

        private Funcion.Funcion funcion;
        private VelneLin.Auditoria auditoria;
        private BD.ABD ser;

        /// <summary>
        /// One connection and one command serve every query method. Concurrent calls on the same
        /// instance would overwrite each other's CommandText and connection state.
        /// </summary>
        private SqlConnection sqlc;
        private SqlCommand cmd;
        private SqlTransaction myTrans;
        private string sql;

        private DataTable dtCodigo;
        private DataTable dtDescripcion;
        private DataTable dtHijo;
        private DataTable dtEmpleado;
        private DataTable dtPatronal;

        private SqlDataReader dr;
        private SqlDataAdapter da;

        private System.IO.FileStream file;
        private Byte[] datos;

        private int i;
        #endregion

        #region FUNCIONES
        /// <summary>
        /// Creates each DataTable once, with a fixed name. Later methods only clear rows, so
        /// columns added by an earlier Fill stay on the table across calls.
        /// </summary>
        public Empleado()
        {
            funcion = new Funcion.Funcion();
            auditoria = new VelneLin.Auditoria();
            ser = new BD.ABD();
            dtCodigo = new System.Data.DataTable("CODIGO");
            dtDescripcion = new System.Data.DataTable("DESCRIPCION");
            dtHijo = new System.Data.DataTable("HIJO");
            dtEmpleado = new System.Data.DataTable("EMPLEADO");
            dtPatronal = new System.Data.DataTable("PATRONAL");
            cmd = new SqlCommand();
            sqlc = new SqlConnection();
        }
        #endregion
        #region FUNCIONES PUBLICAS

        /// <summary>
        /// Compares dato with two values using VB object equality, with the text-compare flag off.
        /// If either value matches, dato is replaced by the string " null ", spaces included.
        /// Otherwise dato is left as it is.
        /// </summary>
        private void setNullIf(ref object dato, object comparisonData,object comparisonData2)
        {
            if (Conversions.ToBoolean(Operators.OrObject(Operators.CompareObjectEqual(dato, comparisonData, false), 
                Operators.CompareObjectEqual(dato, comparisonData2, false))))
            {
                dato = " null ";
            }
        }

        /// <summary>
        /// Single-value form of the overload above. It replaces dato with " null " only when it
        /// equals comparisonData under VB object equality.
        /// </summary>
        private void setNullIf(ref object dato,object comparisonData)
        {
            if (Operators.ConditionalCompareObjectEqual(dato, comparisonData, false))
            {
                dato = " null ";
            }
        }

        /// <summary>
        /// Runs a WMI query over network adapters that have IP enabled. It returns the MacAddress
        /// of the first adapter, in WMI enumeration order, whose value is not null. If no adapter
        /// qualifies, it returns an empty string.
        /// </summary>
        private static string GetMacAddress()
        {
            const string qry = "SELECT * FROM Win32_NetworkAdapterConfiguration where IPEnabled = true";
            ManagementObjectSearcher searcher = new ManagementObjectSearcher(qry);
            foreach (ManagementObject item in searcher.Get())
            {
                string mac = Conversions.ToString(item["MacAddress"]);
                // Conversions.ToString passes null through, so adapters with no MacAddress
                // property value are skipped here.
                if (mac != null) return mac;
            }
            return "";
        }

        /// <summary>
        /// Returns one CODEMPLEADO row for each employee whose CODEMPRESA equals codigo.
        /// </summary>
        public DataTable DsRecorrerCodigo(long codigo)
        {
            dtCodigo.Rows.Clear();

            // Abrir is called outside the try block. An exception it throws reaches the caller,
            // and the finally block that calls Cerrar does not run.
            ser.Abrir(ref sqlc);
            da = new SqlDataAdapter();
            sql = "";
            sql = "SELECT CODEMPLEADO FROM EMPLEADO WHERE CODEMPRESA = " + codigo ?? "";

            try
            {
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                da = new SqlDataAdapter(cmd);
                da.Fill(dtCodigo);
            }
            catch (Exception ex)
            {
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }

            return dtCodigo;
        }

        /// <summary>
        /// Loads the full record of one employee, looked up by CODEMPLEADO, with each coded
        /// attribute joined to its number and description.
        /// </summary>
        public DataTable DsRecorrerDescripcion(long codigo)
        {
            dtDescripcion.Rows.Clear();
            ser.Abrir(ref sqlc);
            sql = "";
            // The INNER JOINs mean an employee lacking a matching civil status, nationality, sex,
            // study level, profession, department, cargo, category, salary type or liquidation
            // type yields no row at all. The LEFT JOINs instead return 0 or '' through ISNULL.
            // Dates use style 103, dd/mm/yyyy, and a missing date becomes ''. NROCUENTAITAU
            // defaults to '0' rather than ''. DESCIUDADDE joins three names with " \ ", so city A,
            // district B and department C give "A \ B \ C". DESTIPOSALARIO appends the IMPORTE
            // amount after a space.
            sql = "SELECT E.CODEMPLEADO  AS CODEMPLEADO, NUMEMPLEADO, ISNULL(E.EMAIL, '') EMAIL, ISNULL(E.APELLIDO, '') AS APELLIDO, ISNULL(E.NOMBRE, '') AS NOMBRE, "
+ "ISNULL(E.FOTO, '') AS FOTO, ISNULL(E.OBSERVACION, '') AS OBSERVACION,ISNULL(LTRIM(RTRIM(E.NROIDENTIFICADOR)),'') AS NROIDENTIFICADOR, "
+ "ISNULL(E.LEGAJO, '') AS LEGAJO, ISNULL(RTRIM(E.NROCUENTA), '') AS NROCUENTA, "
+ "ISNULL(E.DOCUMENTOIDENTIDAD, '') AS DNI, ISNULL(E.TELEFONO, '') AS TELEFONO, "
+ "ISNULL(E.CELULAR, '') AS CELULAR, EC.CODCIVIL, RTRIM(EC.NUMCIVIL) AS NUMCIVIL, RTRIM(EC.DESCIVIL) AS DESCIVIL, "
+ "N.CODNACIONALIDAD, N.NUMNACIONALIDAD, N.DESNACIONALIDAD, "
+ "S.CODSEXO, S.NUMSEXO, S.DESSEXO, NE.CODNIVEL, NE.NUMNIVEL, NE.DESNIVEL, "
+ "P.CODPROFESION, P.NUMPROFESION, P.DESPROFESION, ISNULL(CONVERT(VARCHAR(10), E.FECHANACIMIENTO, 103), '') AS FECHANACIMIENTO, "
+ "ISNULL(CONVERT(VARCHAR(10), E.FECHAINGRESO, 103), '') AS FECHAINGRESO, ISNULL(CONVERT(VARCHAR(10), E.FECHASALIDA, 103), '') AS FECHASALIDA, "
+ "ISNULL(CONVERT(VARCHAR(10), E.FECHAINGRESOIPS, 103), '') AS FECHAINGRESOIPS, "
+ "ISNULL(CONVERT(VARCHAR(10), E.FECHACUENTA, 103), '') AS FECHACUENTA, "
+ "D.CODDEPARTAMENTO, D.NUMDEPARTAMENTO, D.DESDEPARTAMENTO, "
+ "DI.CODDIVISION, DI.NUMDIVISION, DI.DESDIVISION, "
+ "C.CODCARGO, C.NUMCARGO, C.DESCARGO, ISNULL(RTRIM(E.RUC),'') AS RUC, "
+ "CA.CODCATEGORIA, CA.NUMCATEGORIA, CA.DESCATEGORIA, "
+ "SS.CODSUCURSAL, SS.NUMSUCURSAL, SS.DESSUCURSAL,LTRIM(RTRIM(SS.NUMPATRONAL)) AS NROPATRONAL,"
+ "T.CODTIPOSALARIO, T.NUMTIPOSALARIO, (T.DESTIPOSALARIO +' '+ CAST(T.IMPORTE AS VARCHAR)) AS DESTIPOSALARIO, "
+ "TL.CODLIQUIDACION, TL.NUMLIQUIDACION, TL.DESLIQUIDACION, "
+ "ISNULL(E.NUMEROIPS, '') AS NUMEROIPS, ISNULL(E.BONIFICACION, 0) AS BONIFICACION, "
+ "ISNULL(CL.CODCLIENTE, 0) AS CODCLIENTE, ISNULL(RTRIM(CL.NUMCLIENTE), '') AS NUMCLIENTE, "
+ "ISNULL(LTRIM(RTRIM(CL.APELLIDO)+' '+RTRIM(CL.NOMBRE)), '') AS CLIENTE, "
+ "ISNULL(PR.CODPROVEEDOR, 0) AS CODPROVEEDOR, ISNULL(RTRIM(PR.NUMPROVEEDOR), '') AS NUMPROVEEDOR, "
+ "ISNULL(LTRIM(RTRIM(PR.APELLIDO)+' '+RTRIM(PR.NOMBRE)), '') AS PROVEEDOR, "
+ "ISNULL(CO.CODCOBRADOR, 0) AS CODCOBRADOR, ISNULL(RTRIM(CO.NUMCOBRADOR), '') AS NUMCOBRADOR, "
+ "ISNULL(RTRIM(CO.DESCOBRADOR), '') AS DESCOBRADOR, "
+ "ISNULL(VE.CODVENDEDOR, 0) AS CODVENDEDOR, ISNULL(RTRIM(VE.NUMVENDEDOR), '') AS NUMVENDEDOR, "
+ "ISNULL(RTRIM(VE.DESVENDEDOR), '') AS DESVENDEDOR, E.DIRECCION, E.CANTIDADHIJOS, "
+ "ISNULL(TC.CODTIPOCUENTA, 0) AS CODTIPOCUENTA, ISNULL(RTRIM(TC.NUMTIPOCUENTA), '') AS NUMTIPOCUENTA, "
+ "ISNULL(RTRIM(TC.DESTIPOCUENTA), '') AS DESTIPOCUENTA, "
+ "ISNULL(E.CODTIPOPAGO,0) AS CODTIPOPAGO, ISNULL(RTRIM(TP.NUMTIPOPAGO),'') AS NUMTIPOPAGO, "
+ "ISNULL(RTRIM(TP.DESTIPOPAGO),'') AS DESTIPOPAGO, "
+ "ISNULL(RTRIM(E.BARRIO),'') AS BARRIO,  "
+ "ISNULL(E.CODCIUDAD,0) AS CODCIUDAD, ISNULL(RTRIM(CU.NUMCIUDAD),'') AS NUMCIUDAD, "
+ "ISNULL(RTRIM(CU.DESCIUDAD),'') AS DESCIUDAD, ISNULL(RTRIM(E.NROCUENTAFAMILIAR), '') AS NROCUENTAFAMILIAR, "
+ "ISNULL(E.EXAMENADMISIONAL,0) AS EXAMENADMISIONAL,ISNULL(RTRIM(E.NROCUENTAITAU), '0') AS NROCUENTAITAU,  "
+ " ISNULL(E.CODTIPODEPAGO, 0) CODTIPODEPAGO, ISNULL(E.CODTIPOEMPLEADO, 0) CODTIPOEMPLEADO, "
+ "ISNULL(TDP.DESTIPOPAGO, '') DESTIPODEPAGO, ISNULL(TDE.DESTIPOEMPLEADO, '') DESTIPOEMPLEADO, "
+ " ISNULL(CDE.CODCIUDADDE, 0) AS CIUDADDE, ISNULL(CDE.DESCIUDADDE, '') + ' \\ ' + ISNULL(CDE.DESDISTRITO, '') + ' \\ ' + ISNULL(CDE.DESDEPARTAMENTO, '') AS DESCIUDADDE "
+ "FROM EMPLEADO E INNER JOIN ESTADOCIVIL EC ON EC.CODCIVIL = E.CODCIVIL "
+ "INNER JOIN NACIONALIDAD N ON N.CODNACIONALIDAD = E.CODNACIONALIDAD "
+ "INNER JOIN SEXO S ON S.CODSEXO = E.CODSEXO "
+ "INNER JOIN NIVELESTUDIOS NE ON NE.CODNIVEL = E.CODNIVEL "
+ "INNER JOIN PROFESION P ON P.CODPROFESION = E.CODPROFESION "
+ "INNER JOIN DEPARTAMENTOEMPRESA D ON D.CODDEPARTAMENTO = E.CODDEPARTAMENTO "
+ "LEFT OUTER JOIN DIVISIONEMPRESA DI ON DI.CODDIVISION = E.CODDIVISION "
+ "INNER JOIN CARGO C ON C.CODCARGO = E.CODCARGO "
+ "INNER JOIN CATEGORIA CA ON CA.CODCATEGORIA = E.CODCATEGORIA "
+ "INNER JOIN TIPOSALARIO T ON T.CODTIPOSALARIO = E.CODTIPOSALARIO "
+ "INNER JOIN TIPOLIQUIDACION TL ON TL.CODLIQUIDACION = E.CODLIQUIDACION "
+ "LEFT OUTER JOIN CLIENTES CL ON CL.CODCLIENTE = E.CODCLIENTE "
+ "LEFT OUTER JOIN COBRADOR CO ON CO.CODCOBRADOR = E.CODCOBRADOR "
+ "LEFT OUTER JOIN VENDEDOR VE ON VE.CODVENDEDOR = E.CODVENDEDOR "
+ "LEFT OUTER JOIN SUCURSAL SS ON E.CODSUCURSAL = SS.CODSUCURSAL "
+ "LEFT OUTER JOIN TIPOCUENTA TC ON E.CODTIPOCUENTA = TC.CODTIPOCUENTA "
+ "LEFT OUTER JOIN TIPOPAGO TP ON E.CODTIPOPAGO = TP.CODTIPOPAGO "
+ "LEFT OUTER JOIN PROVEEDOR PR ON E.CODPROVEEDOR = PR.CODPROVEEDOR "
+ "LEFT OUTER JOIN CIUDAD CU ON E.CODCIUDAD = CU.CODCIUDAD "
+ "LEFT OUTER JOIN CIUDADDE CDE ON E.CODCIUDADDE = CDE.CODCIUDADDE "
+ "Left OUTER JOIN TiposDePago_RRHH TDP On E.CODTIPODEPAGO = TDP.CODTIPODEPAGO "
+ "Left OUTER JOIN TiposDeEmpleado TDE On E.CODTIPOEMPLEADO = TDE.CODTIPOEMPLEADO "
+ "WHERE CODEMPLEADO = " + codigo ?? "";

            try
            {
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                da = new SqlDataAdapter(cmd);
                da.Fill(dtDescripcion);
            }
            catch (Exception ex)
            {
                // Unlike DsRecorrerCodigo, errors here are shown to the user in a message box. The
                // method then still returns the table.
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }

            return dtDescripcion;
        }
        /// <summary>
        /// Returns each child of employee codigo from HIJOS, with the sex description aliased as
        /// SEXO. An employee with no children gives an empty table.
        /// </summary>
        public DataTable DsRecorrerHijos(long codigo)
        {

            dtHijo.Rows.Clear();

            ser.Abrir(ref sqlc);
            sql = "";
            sql = "SELECT NOMBRE, S.CODSEXO, S.DESSEXO AS SEXO, FECHANACIMIENTO FROM HIJOS H INNER JOIN SEXO S ON S.CODSEXO = H.CODSEXO WHERE CODEMPLEADO = " + codigo ?? "";

            try
            {
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                da = new SqlDataAdapter(cmd);
                da.Fill(dtHijo);
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }

            return dtHijo;
        }
        /// <summary>
        /// Shapes every employee of company codEmpresa into a fixed column layout. USERID and
        /// BADGENUMBER both hold CODEMPLEADO. Text fields are right-trimmed and cut to a maximum
        /// length: 20 characters for the phone and identity fields, 2 for GENDER, 40 for STREET.
        /// For example, a sex description "MASCULINO" becomes "MA". TITLE, CITY, STATE and ZIP are
        /// always empty strings. Dates are dd/mm/yyyy and stay NULL when missing.
        /// </summary>
        public DataTable DsEmpleadosReloj(long codEmpresa)
        {
            dtEmpleado.Rows.Clear();

            ser.Abrir(ref sqlc);
            sql = "";
            sql = " SELECT E.CODEMPLEADO AS USERID, "
             + " E.CODEMPLEADO AS BADGENUMBER, "
             + " SUBSTRING(RTRIM(E.DOCUMENTOIDENTIDAD), 1, 20) AS SSN, "
             + " SUBSTRING(RTRIM(E.NOMBRE), 1, 20) AS 'NAME', "
             + " SUBSTRING(RTRIM(S.DESSEXO), 1, 2) AS GENDER, "
             + " '' AS TITLE, "
             + " SUBSTRING(RTRIM(E.CELULAR), 1, 20) AS PAGER, "
             + " CONVERT(VARCHAR, E.FECHANACIMIENTO, 103) AS BIRTHDAY, "
             + " CONVERT(VARCHAR, E.FECHAINGRESO, 103) AS HIREDDAY, "
             + " SUBSTRING(RTRIM(E.DIRECCION), 1, 40) AS STREET, "
             + " '' AS CITY, "
             + " '' AS STATE, "
             + " '' AS ZIP, "
             + " SUBSTRING(RTRIM(E.TELEFONO), 1, 20) AS OPHONE, "
             + " SUBSTRING(RTRIM(E.CELULAR), 1, 20) AS FPHONE "
             + " FROM EMPLEADO E INNER JOIN SEXO S ON E.CODSEXO = S.CODSEXO "
             + "WHERE E.CODEMPRESA = " + codEmpresa;


            try
            {
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                da = new SqlDataAdapter(cmd);
                da.Fill(dtEmpleado);
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }

            return dtEmpleado;
        }
        public DataTable TipoPago(long codEmpresa)
        {
            // This clears dtEmpleado, the same table DsEmpleadosReloj returns. Any table reference
            // obtained from that method loses its rows here.
            dtEmpleado.Rows.Clear();
            ser.Abrir(ref sqlc);
            sql = "";
            sql = " SELECT 0 AS CODIGO, 'TODOS' AS DESCRIPCION "
                + " UNION ALL "
                + "  SELECT E.CODTIPOPAGO AS CODIGO, TP.DESTIPOPAGO AS DESCRIPCION "
                + " FROM EMPLEADO E "
                + " INNER JOIN TIPOPAGO TP ON TP.CODTIPOPAGO = E.CODTIPOPAGO "
                + " WHERE E.CODEMPRESA = " + codEmpresa + " ";
            try
            {
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                da = new SqlDataAdapter(cmd);
                da.Fill(dtEmpleado);
            }
            catch (Exception ex)
            {
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }

            return dtEmpleado;
        }

        /// <summary>
        /// Lists the distinct employer numbers (NUMPATRONAL) of the company's branches. Each number
        /// comes with the highest CODSUCURSAL that carries it, so branches 3 and 7 sharing one
        /// number give a single row with CODSUCURSAL 7. Branches whose NUMPATRONAL has zero LEN,
        /// which includes values made only of spaces, are excluded.
        /// </summary>
        public DataTable SucursalPatronal(long codEmpresa, int tipo = 0)
        {
            dtPatronal.Rows.Clear();
            ser.Abrir(ref sqlc);
            sql = "";
            // With tipo 0, a blank row with ORDEN 0 is prepended, and ORDER BY ORDEN keeps it
            // first above the real rows, which all have ORDEN 1. Any other tipo value returns only
            // the real rows.
            if (tipo == 0)
                sql = " SELECT '' AS NUMPATRONAL, 0 AS CODSUCURSAL, 0 AS ORDEN " +
                      " UNION ALL  "
                    + "SELECT DISTINCT ISNULL(LTRIM(RTRIM(NUMPATRONAL)),'') AS NUMPATRONAL, MAX(CODSUCURSAL) AS CODSUCURSAL, 1 AS ORDEN "
                    + " FROM SUCURSAL "
                    + " WHERE CODEMPRESA = " + codEmpresa + " AND (Len(NUMPATRONAL) > 0) GROUP BY NUMPATRONAL ORDER BY ORDEN ";
            else
            {
                sql = " SELECT DISTINCT ISNULL(LTRIM(RTRIM(NUMPATRONAL)),'') AS NUMPATRONAL, MAX(CODSUCURSAL) AS CODSUCURSAL, 1 AS ORDEN "
                    + " FROM SUCURSAL "
                    + " WHERE CODEMPRESA = " + codEmpresa + " AND (Len(NUMPATRONAL) > 0) GROUP BY NUMPATRONAL ORDER BY ORDEN ";
            }
            try
            {
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                da = new SqlDataAdapter(cmd);
                da.Fill(dtPatronal);
            }
            catch (Exception ex)
            {
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
            return dtPatronal;
        }

        /// <summary>
        /// Returns a single row with MAXIMO set to the largest NROIDENTIFICADOR among employees of
        /// company codigo and branch codSucursal. When no employee matches, MAX still produces one
        /// row, with MAXIMO NULL.
        /// </summary>
        public DataTable NumeroIdentificado(long codigo, long codSucursal)
        {
            // This shares dtCodigo with DsRecorrerCodigo. Its rows are cleared here, and MAXIMO is
            // added to the table's columns next to any CODEMPLEADO column left by earlier fills.
            dtCodigo.Rows.Clear();

            ser.Abrir(ref sqlc);
            da = new SqlDataAdapter();
            sql = "";
            sql = "SELECT MAX(NROIDENTIFICADOR) AS MAXIMO FROM EMPLEADO WHERE CODEMPRESA=" + codigo + "" +
                " AND CODSUCURSAL= " + codSucursal ?? "";
            try
            {
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                da = new SqlDataAdapter(cmd);
                da.Fill(dtCodigo);
            }
            catch (Exception ex)
            {
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }

            return dtCodigo;
        }


        #endregion


    }
}
