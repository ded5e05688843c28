Imports System.Data.SqlClient
Imports System.Windows.Forms

Partial Public Class Generacion

#Region "FACTURAS COMPRAS Y RETENCIONES"
    ' The employees who are also suppliers (EMPLEADO.CODPROVEEDOR) have their purchase invoices
    ' (COMPRAS, valid: ESTADO NULL) and the withholdings made on them (PAGORETENCION) deducted in
    ' the payroll. What each movement took is kept in COMPRASRRHH, one row per purchase: CODMOVI and
    ' IMPORTECOMPRA for the purchase, CODMOVIRETEN, CODRETEN and IMPORTERETENCION for its
    ' withholding. The condition may also use the alias PR (the supplier, PROVEEDOR).

    ''' <summary>The employees with the purchases of their supplier record.</summary>
    Private Const DeCompras As String = DeEmpleados &
        " INNER JOIN COMPRAS C ON C.CODPROVEEDOR = E.CODPROVEEDOR " &
        " INNER JOIN PROVEEDOR PR ON PR.CODPROVEEDOR = C.CODPROVEEDOR "

    ''' <summary>
    ''' The branch group asked for: 0 the central branches (SUCURSAL.TIPO 0), 1 those of the
    ''' interior, 2 all of them.
    ''' </summary>
    Private Function Grupo(ByVal tipo As Integer) As String
        If tipo = 0 OrElse tipo = 1 Then Return " AND SS.TIPO = " & tipo & " "
        Return ""
    End Function

    ''' <summary>
    ''' Purchase invoices (screen GeneracionCtaCteProveedores2): every valid purchase dated
    ''' fechadesde..fechahasta of a supplier who is an employee, that has its forms of payment
    ''' (COMPRASFORMAPAGO) and was not taken by the payroll before, is deducted whole (TOTALCOMPRA
    ''' in the main currency, at the purchase's COTIZACION1), one line per purchase, as one
    ''' movement of the purchases concept (NUMTIPOMOV COMPRA) dated fecha. tipo is the branch group.
    ''' </summary>
    Public Function MovimientoProveedor2(ByVal fecha As String, ByVal fechadesde As String, ByVal fechahasta As String,
                                         ByVal codusuario As Long, ByVal codempresa As Long, ByVal codmoneda As Long,
                                         ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal condicion As String,
                                         ByVal canDecimales As Integer, ByVal tipo As Integer, ByVal barra As ProgressBar) As String
        Dim consulta As String = " SELECT E.CODEMPLEADO, T.CODTIPOMOV, C.CODCOMPRA, " &
            " ROUND(ISNULL(C.TOTALCOMPRA, 0) * ISNULL(C.COTIZACION1, 1), @CANDECIMALES) AS IMPORTE, 0 AS HORAS, 0 AS DIAS " &
            DeCompras & " INNER JOIN TIPOMOVIMIENTOSUELDO T ON T.NUMTIPOMOV = 'COMPRA' AND T.CODEMPRESA = @CODEMPRESA " &
            " WHERE E.CODEMPRESA = @CODEMPRESA AND C.CODEMPRESA = @CODEMPRESA AND C.ESTADO IS NULL " &
            " AND C.FECHACOMPRA BETWEEN @DESDE AND @HASTA " &
            " AND EXISTS (SELECT 1 FROM COMPRASFORMAPAGO FP WHERE FP.CODCOMPRA = C.CODCOMPRA) " &
            " AND NOT EXISTS (SELECT 1 FROM COMPRASRRHH R WHERE R.CODCOMPRA = C.CODCOMPRA AND R.CODEMPRESA = @CODEMPRESA) " &
            Grupo(tipo) & condicion
        Dim tomar As Action(Of DataRow, Long) =
            Sub(fila As DataRow, codigo As Long)
                cmd.CommandText = " INSERT INTO COMPRASRRHH(CODEMPLEADO, CODCOMPRA, CODEMPRESA, GENERADO, CODMOVI, IMPORTECOMPRA, IMPORTERETENCION) " &
                    " VALUES(@pEmpleado, @pCompra, @pEmpresa, 1, @pMovimiento, @pImporte, 0) "
                cmd.Parameters.AddWithValue("@pEmpleado", fila("CODEMPLEADO"))
                cmd.Parameters.AddWithValue("@pCompra", fila("CODCOMPRA"))
                cmd.Parameters.AddWithValue("@pEmpresa", codempresa)
                cmd.Parameters.AddWithValue("@pMovimiento", codigo)
                cmd.Parameters.AddWithValue("@pImporte", fila("IMPORTE"))
                cmd.ExecuteNonQuery()
            End Sub
        Return GenerarMovimiento("FACTURAS COMPRAS", 0, fecha, fechadesde, fechahasta, 0, codusuario, codempresa, codmoneda,
                                 cotizacion1, cotizacion2, canDecimales, consulta, barra, Nothing, tomar)
    End Function

    ''' <summary>
    ''' Withholdings (screen GeneracionCtaCteProveedores2): every withholding dated
    ''' fechadesde..fechahasta on a purchase that the payroll has deducted and whose withholding it
    ''' has not, is deducted (IMPORTE in the main currency, at its COTIZACION1), one line per
    ''' withholding, as one movement of the concept tipomovimiento dated fecha. tipo is the branch
    ''' group.
    ''' </summary>
    Public Function MovimientoProveedorRetenciones(ByVal tipomovimiento As Long, ByVal fecha As String, ByVal fechadesde As String,
                                                   ByVal fechahasta As String, ByVal codusuario As Long, ByVal codempresa As Long,
                                                   ByVal codmoneda As Long, ByVal cotizacion1 As String, ByVal cotizacion2 As String,
                                                   ByVal condicion As String, ByVal canDecimales As Integer, ByVal tipo As Integer,
                                                   ByVal barra As ProgressBar) As String
        Dim consulta As String = " SELECT E.CODEMPLEADO, C.CODCOMPRA, RT.CODRETEN, " &
            " ROUND(ISNULL(RT.IMPORTE, 0) * ISNULL(RT.COTIZACION1, 1), @CANDECIMALES) AS IMPORTE, 0 AS HORAS, 0 AS DIAS " &
            DeCompras & " INNER JOIN COMPRASRRHH R ON R.CODCOMPRA = C.CODCOMPRA AND R.CODEMPLEADO = E.CODEMPLEADO " &
            " INNER JOIN PAGORETENCION RT ON RT.CODCOMPRA = C.CODCOMPRA " &
            " WHERE E.CODEMPRESA = @CODEMPRESA AND R.CODEMPRESA = @CODEMPRESA AND RT.CODEMPRESA = @CODEMPRESA " &
            " AND R.CODMOVI IS NOT NULL AND R.CODMOVIRETEN IS NULL " &
            " AND RT.FECHARETEN BETWEEN @DESDE AND @HASTA " & Grupo(tipo) & condicion
        Dim tomar As Action(Of DataRow, Long) =
            Sub(fila As DataRow, codigo As Long)
                cmd.CommandText = " UPDATE COMPRASRRHH SET CODRETEN = @pRetencion, CODMOVIRETEN = @pMovimiento, IMPORTERETENCION = @pImporte " &
                    " WHERE CODCOMPRA = @pCompra AND CODEMPRESA = @pEmpresa "
                cmd.Parameters.AddWithValue("@pRetencion", fila("CODRETEN"))
                cmd.Parameters.AddWithValue("@pMovimiento", codigo)
                cmd.Parameters.AddWithValue("@pImporte", fila("IMPORTE"))
                cmd.Parameters.AddWithValue("@pCompra", fila("CODCOMPRA"))
                cmd.Parameters.AddWithValue("@pEmpresa", codempresa)
                cmd.ExecuteNonQuery()
            End Sub
        Return GenerarMovimiento("RETENCIONES", tipomovimiento, fecha, fechadesde, fechahasta, 0, codusuario, codempresa, codmoneda,
                                 cotizacion1, cotizacion2, canDecimales, consulta, barra, Nothing, tomar)
    End Function
#End Region

End Class
