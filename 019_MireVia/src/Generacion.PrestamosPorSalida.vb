Imports System.Data.SqlClient
Imports System.Windows.Forms

Partial Public Class Generacion

#Region "PRESTAMOS POR SALIDA"
    ''' <summary>
    ''' Loan instalments at an employee's exit (screen LiquidacionFinal): when the employee leaves,
    ''' what he still owes of his loans falls due at once, so every instalment still owed
    ''' (PRESTAMOEMPLEADODETALLE.SALDOCUOTA) due from fechadesde on, those due after the exit
    ''' included, in the main currency (a loan in another currency at cotizacionPrestamo), as one
    ''' movement of each loan's concept dated fechahasta (the exit day). Each instalment taken is
    ''' written to PRESTAMOAFECTADO, which the closing of the settlement (PROCESARAPLICACION)
    ''' applies to the instalment's balance; an instalment already taken and not yet applied is
    ''' not taken twice.
    ''' </summary>
    Public Function DescuentosPrestamosConceptosPorSalida(ByVal fechadesde As String, ByVal fechahasta As String, ByVal codusuario As Long,
                                                          ByVal codempresa As Long, ByVal codsucursal As Long, ByVal mensual As Long,
                                                          ByVal destajo As Long, ByVal jornal As Long, ByVal codmoneda As Long,
                                                          ByVal cotizacion1 As String, ByVal cotizacionPrestamo As String, ByVal condicion As String,
                                                          ByVal opcion1 As Integer, ByVal canDecimales As Integer, ByVal opcion2 As Integer,
                                                          ByVal barra As ProgressBar) As String
        Dim extras As New Dictionary(Of String, Object)
        extras.Add("@COTIZACIONPRESTAMO", If(Numero(cotizacionPrestamo) = 0, 1D, Numero(cotizacionPrestamo)))
        Dim consulta As String = " SELECT E.CODEMPLEADO, P.CODTIPOMOV, P.CODPRESTAMO, PD.NUMEROCUOTA, PD.SALDOCUOTA, " &
            " ROUND(PD.SALDOCUOTA * CASE WHEN P.CODMONEDA = (SELECT MIN(CODMONEDA) FROM MONEDA WHERE CODEMPRESA = @CODEMPRESA AND PRIORIDAD = 1) " &
            " THEN 1 ELSE @COTIZACIONPRESTAMO END, @CANDECIMALES) AS IMPORTE, 0 AS HORAS, 0 AS DIAS " & DeEmpleados &
            " INNER JOIN PRESTAMOEMPLEADO P ON P.CODEMPLEADO = E.CODEMPLEADO " &
            " INNER JOIN PRESTAMOEMPLEADODETALLE PD ON PD.CODPRESTAMO = P.CODPRESTAMO " &
            " WHERE E.CODEMPRESA = @CODEMPRESA AND P.CODEMPRESA = @CODEMPRESA AND PD.SALDOCUOTA > 0 " &
            " AND PD.FECHAVCTO >= @DESDE " &
            " AND NOT EXISTS (SELECT PA.CODPRESTAMO FROM PRESTAMOAFECTADO PA WHERE PA.CODPRESTAMO = P.CODPRESTAMO " &
            " AND PA.CODNUMEROCUOTA = PD.NUMEROCUOTA AND PA.GENERADO <> 2) " & condicion
        Dim afectar As Action(Of DataRow, Long) =
            Sub(fila As DataRow, codigo As Long)
                cmd.CommandText = " INSERT INTO PRESTAMOAFECTADO(CODAFECTADO, CODEMPLEADO, CODPRESTAMO, CODNUMEROCUOTA, NUMMOVI, CODTIPOMOVI, " &
                    " IMPORTETOTAL, IMPORTEAFECTADO, FECHAGENERACION, GENERADO, CODEMPRESA) " &
                    " VALUES((SELECT ISNULL(MAX(CODAFECTADO), 0) + 1 FROM PRESTAMOAFECTADO), @pEmpleado, @pPrestamo, @pCuota, @pMovimiento, " &
                    " @pTipo, @pSaldo, @pSaldo, CAST(@pFecha AS DATETIME), 0, @pEmpresa) "
                cmd.Parameters.AddWithValue("@pEmpleado", fila("CODEMPLEADO"))
                cmd.Parameters.AddWithValue("@pPrestamo", fila("CODPRESTAMO"))
                cmd.Parameters.AddWithValue("@pCuota", fila("NUMEROCUOTA"))
                cmd.Parameters.AddWithValue("@pMovimiento", codigo)
                cmd.Parameters.AddWithValue("@pTipo", fila("CODTIPOMOV"))
                cmd.Parameters.AddWithValue("@pSaldo", fila("SALDOCUOTA"))
                cmd.Parameters.AddWithValue("@pFecha", If(fechahasta, ""))
                cmd.Parameters.AddWithValue("@pEmpresa", codempresa)
                cmd.ExecuteNonQuery()
            End Sub
        Return GenerarMovimiento("PRESTAMOS POR SALIDA", 0, fechahasta, fechadesde, fechahasta, 0, codusuario, codempresa, codmoneda,
                                 cotizacion1, cotizacion1, canDecimales, consulta, barra, extras, afectar)
    End Function
#End Region

End Class
