Imports System.Data.SqlClient
Imports System.Windows.Forms

Partial Public Class Generacion

#Region "AGUINALDO"
    ''' <summary>
    ''' What the same generator already paid the employee of the concept in the year, before the
    ''' movement's date (its lines carry the generator's name in OBSERVACION).
    ''' </summary>
    Private Const AguinaldoPagado As String = " ISNULL((SELECT SUM(MD.IMPORTE * ISNULL(M.COTIZACION1, 1)) " &
        " FROM MOVISUELDO M INNER JOIN MOVISUELDODETALLE MD ON M.CODMOVI = MD.CODMOVI " &
        " WHERE MD.CODEMPLEADO = E.CODEMPLEADO AND M.CODTIPOMOV = @TIPO AND MD.OBSERVACION = @OBSERVACION " &
        " AND M.FECHAMOVI >= @INICIOANIO AND M.FECHAMOVI < @FECHA), 0) "

    Private Function DatosAguinaldo(ByVal nombre As String, ByVal fecha As Date, ByVal cuota As Integer) As Dictionary(Of String, Object)
        Dim extras As New Dictionary(Of String, Object)
        extras.Add("@OBSERVACION", "GENERACION - " & nombre)
        extras.Add("@INICIOANIO", New Date(fecha.Year, 1, 1))
        extras.Add("@CUOTA", cuota)
        Return extras
    End Function

    ''' <summary>
    ''' Year-end bonus in up to four instalments (screen NUEVOGeneracionAguinaldo). The bonus is
    ''' the one FNIMPORTEAGUINALDO gives (a twelfth of the salary earned) from the 1st of January
    ''' of fechacalculo's year, or the employee's entry, to fechacalculo, or his exit. Instalment
    ''' control (1 to 4, paid in September to December) brings what he has received from this
    ''' generator in the year up to control quarters of it, as one movement dated fechamovimiento.
    ''' With tipo 0 only the employees insured in IPS take part, with 1 all of them.
    ''' </summary>
    Public Function AguinaldoTorvelixNUEVO(ByVal tipomovimiento As Long, ByVal fechacalculo As String, ByVal fechamovimiento As String,
                                           ByVal codusuario As Long, ByVal codempresa As Long, ByVal codmoneda As Long,
                                           ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal condicion As String,
                                           ByVal canDecimales As Integer, ByVal horasLaborales As Object, ByVal diasLaborales As Object,
                                           ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long,
                                           ByVal control As Integer, ByVal tipo As Integer, ByVal barra As ProgressBar) As String
        Const nombre As String = "AGUINALDO"
        Dim corte As Date = CDate(fechacalculo)
        Dim consulta As String = " SELECT A.CODEMPLEADO, A.IMPORTE, 0 AS HORAS, 0 AS DIAS FROM (SELECT E.CODEMPLEADO, " &
            " ROUND(ISNULL(DBO.FNIMPORTEAGUINALDO(E.CODEMPLEADO, " &
            " CASE WHEN E.FECHAINGRESO > @DESDE THEN E.FECHAINGRESO ELSE @DESDE END, " &
            " CASE WHEN E.FECHASALIDA < @HASTA THEN E.FECHASALIDA ELSE @HASTA END, " &
            " @HORASLABORALES, @DIASLABORALES, @CANDECIMALES, @HASTA), 0) * @CUOTA / 4, @CANDECIMALES) - " & AguinaldoPagado & " AS IMPORTE " &
            DeEmpleados & " WHERE E.CODEMPRESA = @CODEMPRESA AND E.FECHAINGRESO <= @HASTA " &
            If(tipo = 0, " AND E.FECHAINGRESOIPS IS NOT NULL ", "") & condicion & ") AS A WHERE A.IMPORTE > 0 "
        Return GenerarMovimiento(nombre, tipomovimiento, fechamovimiento, New Date(corte.Year, 1, 1).ToString("dd/MM/yyyy"), fechacalculo, 0,
                                 codusuario, codempresa, codmoneda, cotizacion1, cotizacion2, canDecimales, consulta, barra,
                                 DatosAguinaldo(nombre, CDate(fechamovimiento), Math.Max(1, Math.Min(4, control))))
    End Function

    ''' <summary>
    ''' Year-end bonus on commissions (screen GeneracionAguinaldoComision): a twelfth of the
    ''' commissions (movements of the concept comision, in the main currency) between the two
    ''' dates considered, less what this generator already paid the employee in the year (the
    ''' partial payment, control 1, before the net one, control 2), as one movement dated
    ''' fechamovimiento. With tipo 0 only the employees insured in IPS take part.
    ''' </summary>
    Public Function AguinaldoPORcomision(ByVal tipomovimiento As Long, ByVal fechamovimiento As String, ByVal fecha1 As String,
                                         ByVal fecha2 As String, ByVal codusuario As Long, ByVal codempresa As Long,
                                         ByVal codmoneda As Long, ByVal cotizacion1 As String, ByVal cotizacion2 As String,
                                         ByVal condicion As String, ByVal canDecimales As Integer, ByVal horasLaborales As Object,
                                         ByVal diasLaborales As Object, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long,
                                         ByVal control As Integer, ByVal tipo As Integer, ByVal barra As ProgressBar,
                                         ByVal comision As Long) As String
        Const nombre As String = "AGUINALDO POR COMISION"
        Dim desde As Date = CDate(fecha1), hasta As Date = CDate(fecha2)
        If hasta < desde Then
            desde = CDate(fecha2)
            hasta = CDate(fecha1)
        End If
        Dim extras As Dictionary(Of String, Object) = DatosAguinaldo(nombre, CDate(fechamovimiento), control)
        extras.Add("@COMISION", comision)
        Dim consulta As String = " SELECT A.CODEMPLEADO, A.IMPORTE, 0 AS HORAS, 0 AS DIAS FROM (SELECT E.CODEMPLEADO, " &
            " ROUND(ISNULL((SELECT SUM(MD.IMPORTE * ISNULL(M.COTIZACION1, 1)) FROM MOVISUELDO M " &
            " INNER JOIN MOVISUELDODETALLE MD ON M.CODMOVI = MD.CODMOVI WHERE MD.CODEMPLEADO = E.CODEMPLEADO " &
            " AND M.CODTIPOMOV = @COMISION AND M.FECHAMOVI BETWEEN @DESDE AND @HASTA), 0) / 12, @CANDECIMALES) - " & AguinaldoPagado & " AS IMPORTE " &
            DeEmpleados & " WHERE E.CODEMPRESA = @CODEMPRESA AND E.FECHAINGRESO <= @HASTA " &
            If(tipo = 0, " AND E.FECHAINGRESOIPS IS NOT NULL ", "") & condicion & ") AS A WHERE A.IMPORTE > 0 "
        Return GenerarMovimiento(nombre, tipomovimiento, fechamovimiento, desde.ToString("dd/MM/yyyy"), hasta.ToString("dd/MM/yyyy"), 0,
                                 codusuario, codempresa, codmoneda, cotizacion1, cotizacion2, canDecimales, consulta, barra, extras)
    End Function
#End Region

#Region "DESCUENTOS DE CUENTA CORRIENTE"
    ''' <summary>
    ''' The employees who are customers (EMPLEADO.CODCLIENTE), with the salary of the period, for
    ''' the current-account deductions that TipoDescuentoCtacte works out per customer.
    ''' </summary>
    Private Function Clientes(ByVal condicion As String) As String
        Return " SELECT E.CODEMPLEADO, E.CODCLIENTE, " & SalarioPeriodo & " AS SALARIO, " &
            " CAST(0 AS NUMERIC(18,2)) AS IMPORTE, 0 AS HORAS, 0 AS DIAS " & DeEmpleados &
            " WHERE E.CODEMPRESA = @CODEMPRESA AND E.FECHAINGRESO <= @HASTA AND E.CODCLIENTE IS NOT NULL " & condicion
    End Function

    ''' <summary>
    ''' Deductions of the employees' customer balances (screen GeneracionDescuentoCtaCte2), as one
    ''' movement of the concept ctacte dated fechahasta, from TipoDescuentoCtacte: with vencimiento
    ''' 1 the first unpaid instalment of each invoice and promissory note issued by fechahasta,
    ''' with 2 every instalment due by fecha, with 3 every instalment due from fechadesde to
    ''' fechahasta. With porcentaje above zero a deduction goes no higher than that share of the
    ''' salary of fechadesde..fechahasta.
    ''' </summary>
    Public Function DESCUENTOSCTACTE_1(ByVal ctacte As Long, ByVal fecha As String, ByVal fechadesde As String, ByVal fechahasta As String,
                                       ByVal codusuario As Long, ByVal codempresa As Long, ByVal codmoneda As Long,
                                       ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal condicion As String,
                                       ByVal porcentaje As Object, ByVal canDecimales As Integer, ByVal vencimiento As Integer,
                                       ByVal barra As ProgressBar) As String
        Dim tope As Decimal = Numero(porcentaje)
        Dim calcular As Action(Of DataRow) =
            Sub(fila As DataRow)
                Dim saldo As Decimal
                If vencimiento = 2 Then
                    saldo = TipoDescuentoCtacte(CLng(fila("CODCLIENTE")), fechadesde, fecha, fechahasta, 2, canDecimales, codempresa)
                Else
                    saldo = TipoDescuentoCtacte(CLng(fila("CODCLIENTE")), fechadesde, fechahasta, fechahasta, If(vencimiento = 1, 1, 3), canDecimales, codempresa)
                End If
                If tope > 0 Then saldo = Math.Min(saldo, CDec(fila("SALARIO")) * tope / 100)
                fila("IMPORTE") = Math.Round(saldo, canDecimales, MidpointRounding.AwayFromZero)
            End Sub
        Return GenerarMovimiento("CUENTA CORRIENTE", ctacte, fechahasta, fechadesde, fechahasta, tope, codusuario, codempresa, codmoneda,
                                 cotizacion1, cotizacion2, canDecimales, Clientes(condicion), barra, Nothing, Nothing, calcular)
    End Function

    ''' <summary>
    ''' Deductions of the employees' customer balances (screen GeneracionDescuentoCtaCtedeEmpleados),
    ''' whole, as one movement of the concept ctacte dated fechamovimiento, from
    ''' TipoDescuentoCtacte: item 1 the first unpaid instalment of each invoice and promissory note
    ''' issued by fechahasta, 2 every instalment due by fechahasta, 3 those due from fechadesde to
    ''' fechahasta.
    ''' </summary>
    Public Function MovimientoCtaCteClientes(ByVal ctacte As Long, ByVal fechadesde As String, ByVal fechahasta As String,
                                             ByVal fechamovimiento As String, ByVal codusuario As Long, ByVal codempresa As Long,
                                             ByVal codmoneda As Long, ByVal cotizacion1 As String, ByVal cotizacion2 As String,
                                             ByVal condicion As String, ByVal canDecimales As Integer, ByVal item As Integer,
                                             ByVal barra As ProgressBar) As String
        Dim calcular As Action(Of DataRow) =
            Sub(fila As DataRow)
                fila("IMPORTE") = Math.Round(TipoDescuentoCtacte(CLng(fila("CODCLIENTE")), fechadesde, fechahasta, fechamovimiento, item,
                                                                  canDecimales, codempresa), canDecimales, MidpointRounding.AwayFromZero)
            End Sub
        Return GenerarMovimiento("CUENTA CORRIENTE CLIENTES", ctacte, fechamovimiento, fechadesde, fechahasta, 0, codusuario, codempresa,
                                 codmoneda, cotizacion1, cotizacion2, canDecimales, Clientes(condicion), barra, Nothing, Nothing, calcular)
    End Function
#End Region

End Class
