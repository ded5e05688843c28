Imports System.Data.SqlClient

''' <summary>
''' The control reports of the purchase and withholding deductions (screen
''' GeneracionCtaCteProveedores2): the purchases of the suppliers who are employees
''' (EMPLEADO.CODPROVEEDOR). condicion filters with the aliases SS (the employee's branch), D, DI
''' and PR (the supplier). Amounts are in the currency asked for: the main currency's amount
''' (at the purchase's COTIZACION1) divided by that currency's rate.
''' </summary>
Partial Public Class Informes

    ''' <summary>The valid purchases of the period with their supplier and the employee he is.</summary>
    Private Const ComprasDelPeriodo As String =
        " FROM COMPRAS C " &
        " INNER JOIN PROVEEDOR PR ON PR.CODPROVEEDOR = C.CODPROVEEDOR " &
        " INNER JOIN EMPLEADO E ON E.CODPROVEEDOR = C.CODPROVEEDOR AND E.CODEMPRESA = C.CODEMPRESA " &
        " INNER JOIN SUCURSAL SS ON E.CODSUCURSAL = SS.CODSUCURSAL " &
        " LEFT OUTER JOIN DEPARTAMENTOEMPRESA D ON E.CODDEPARTAMENTO = D.CODDEPARTAMENTO " &
        " LEFT OUTER JOIN DIVISIONEMPRESA DI ON E.CODDIVISION = DI.CODDIVISION " &
        " WHERE C.ESTADO IS NULL AND C.FECHACOMPRA BETWEEN CAST(@DESDE AS DATETIME) AND CAST(@HASTA AS DATETIME) "

    Private Const DatosCompra As String =
        " RTRIM(SS.NUMSUCURSAL) AS NUMSUCURSAL, RTRIM(SS.DESSUCURSAL) AS DESSUCURSAL, " &
        " RTRIM(PR.NUMPROVEEDOR) AS NUMPROVEEDOR, LTRIM(RTRIM(PR.APELLIDO) + ' ' + RTRIM(PR.NOMBRE)) AS PROVEEDOR, " &
        " RTRIM(E.NUMEMPLEADO) AS NUMEMPLEADO, LTRIM(RTRIM(E.APELLIDO) + ', ' + RTRIM(E.NOMBRE)) AS EMPLEADO, " &
        " RTRIM(C.NUMCOMPRA) AS NUMCOMPRA, CONVERT(VARCHAR(10), C.FECHACOMPRA, 103) AS FECHACOMPRA, " &
        " @DESDE AS FECHADESDE, @HASTA AS FECHAHASTA, " &
        " (SELECT MAX(RTRIM(M.DESMONEDA)) FROM MONEDA M WHERE M.CODMONEDA = @CODMONEDA) AS MONEDA, "

    Private Function InformeDeCompras(ByVal consulta As String, ByVal fecha1 As String, ByVal fecha2 As String,
                                      ByVal codMoneda As Long, ByVal cotizacion As Decimal, ByVal canDecimales As Integer,
                                      ByVal extras As Dictionary(Of String, Object)) As DataSet
        Dim ds As New DataSet("INFORME")
        Dim dtDetalle As New DataTable("Detalle")
        ds.Tables.Add(dtDetalle)
        Try
            ser.Abrir(sqlc)
            cmd.Connection = sqlc
            cmd.CommandText = consulta
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@DESDE", If(fecha1, ""))
            cmd.Parameters.AddWithValue("@HASTA", If(fecha2, ""))
            cmd.Parameters.AddWithValue("@CODMONEDA", codMoneda)
            cmd.Parameters.AddWithValue("@COTIZACION", If(cotizacion = 0, 1D, cotizacion))
            cmd.Parameters.AddWithValue("@CANDECIMALES", canDecimales)
            For Each extra As KeyValuePair(Of String, Object) In extras
                cmd.Parameters.AddWithValue(extra.Key, extra.Value)
            Next
            da = New SqlDataAdapter(cmd)
            da.Fill(dtDetalle)
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            cmd.Parameters.Clear()
            ser.Cerrar(sqlc)
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' The purchase invoices of fecha1..fecha2: each with its VAT, its total, what its forms of
    ''' payment hold (FORMAPAGO) and whether the payroll has taken it (GENERADO 1) and its
    ''' withholding (RETENCION). sucursalDesde and sucursalHasta are the branch range's names, for
    ''' the heading.
    ''' </summary>
    Public Function InfControlFacturasProveedores(ByVal sucursalDesde As String, ByVal sucursalHasta As String,
                                                  ByVal fecha1 As String, ByVal fecha2 As String, ByVal condicion As String,
                                                  ByVal codMoneda As Long, ByVal cotizacion As Decimal) As DataSet
        sql = " SELECT " & DatosCompra & " @SUCURSALDESDE AS SUCURSALDESDE, @SUCURSALHASTA AS SUCURSALHASTA, " &
            " ISNULL(C.TOTALIVA, 0) * ISNULL(C.COTIZACION1, 1) / @COTIZACION AS TOTALIVA, " &
            " ISNULL(C.TOTALCOMPRA, 0) * ISNULL(C.COTIZACION1, 1) / @COTIZACION AS TOTALCOMPRA, " &
            " ISNULL((SELECT SUM(FP.IMPORTE) FROM COMPRASFORMAPAGO FP WHERE FP.CODCOMPRA = C.CODCOMPRA), 0) * ISNULL(C.COTIZACION1, 1) / @COTIZACION AS FORMAPAGO, " &
            " CASE WHEN EXISTS (SELECT 1 FROM COMPRASRRHH R WHERE R.CODCOMPRA = C.CODCOMPRA AND R.CODMOVI IS NOT NULL) THEN 1 ELSE 0 END AS GENERADO, " &
            " ISNULL((SELECT SUM(R.IMPORTERETENCION) FROM COMPRASRRHH R WHERE R.CODCOMPRA = C.CODCOMPRA), 0) / @COTIZACION AS RETENCION " &
            ComprasDelPeriodo & condicion &
            " ORDER BY NUMSUCURSAL, PROVEEDOR, C.FECHACOMPRA, NUMCOMPRA "
        Dim extras As New Dictionary(Of String, Object)
        extras.Add("@SUCURSALDESDE", If(sucursalDesde, ""))
        extras.Add("@SUCURSALHASTA", If(sucursalHasta, ""))
        Return InformeDeCompras(sql, fecha1, fecha2, codMoneda, cotizacion, 2, extras)
    End Function

    ''' <summary>
    ''' The purchase invoices of fecha1..fecha2 that have no form of payment yet, which the
    ''' deduction leaves out, with their total rounded to canDecimales.
    ''' </summary>
    Public Function infControlCargaComprasSinFormaPago(ByVal fecha1 As String, ByVal fecha2 As String, ByVal codMoneda As Long,
                                                       ByVal cotizacion As Decimal, ByVal canDecimales As Integer,
                                                       ByVal condicion As String) As DataSet
        sql = " SELECT " & DatosCompra &
            " ROUND(ISNULL(C.TOTALCOMPRA, 0) * ISNULL(C.COTIZACION1, 1) / @COTIZACION, @CANDECIMALES) AS TOTALCOMPRA " &
            ComprasDelPeriodo & " AND NOT EXISTS (SELECT 1 FROM COMPRASFORMAPAGO FP WHERE FP.CODCOMPRA = C.CODCOMPRA) " & condicion &
            " ORDER BY NUMSUCURSAL, PROVEEDOR, C.FECHACOMPRA, NUMCOMPRA "
        Return InformeDeCompras(sql, fecha1, fecha2, codMoneda, cotizacion, canDecimales, New Dictionary(Of String, Object))
    End Function

End Class
