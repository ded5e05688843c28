Imports System.Reflection

''' <summary>Loans, their instalments and listings, and the final settlements' control list, from the menu.</summary>
Public Class PrestamosTests
    Inherits Prueba

    Private Const Grupo As String = "Préstamos y liquidación final"

    ''' <summary>Raises a control's KeyPress as the keyboard does, so the form's own handlers run.</summary>
    Friend Shared Sub Tecla(ByVal control As Control, ByVal tecla As Char)
        GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, New Object() {New KeyPressEventArgs(tecla)})
    End Sub

    ''' <summary>Raises a control's Validated, as leaving it does.</summary>
    Friend Shared Sub Dejar(ByVal control As Control)
        GetType(Control).GetMethod("OnValidated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, New Object() {EventArgs.Empty})
    End Sub

    ''' <summary>The data of the last report shown, as its export writes it: one sheet per table, named after it.</summary>
    Friend Shared Function Informe() As NPOI.SS.UserModel.IWorkbook
        Dim ver As VerInformes = Application.OpenForms.OfType(Of VerInformes).Last()
        Dim doc As CrystalDecisions.CrystalReports.Engine.ReportDocument = ver.MyCrystalReportViewer1.ReportSource
        Dim ruta As String = IO.Path.Combine(IO.Path.GetTempPath(), "prestamos_" & Guid.NewGuid.ToString("N") & ".xls")
        doc.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.Excel, ruta)
        ver.Close()
        Using fs As New IO.FileStream(ruta, IO.FileMode.Open, IO.FileAccess.Read)
            Return NPOI.SS.UserModel.WorkbookFactory.Create(fs)
        End Using
    End Function

    ''' <summary>The value of the named column in row fila (1 = first data row) of a report sheet.</summary>
    Friend Shared Function Celda(ByVal hoja As NPOI.SS.UserModel.ISheet, ByVal fila As Integer, ByVal columna As String) As String
        Dim encabezado As NPOI.SS.UserModel.IRow = hoja.GetRow(0)
        For c As Integer = 0 To encabezado.LastCellNum - 1
            If encabezado.GetCell(c).StringCellValue = columna Then
                Dim valor As NPOI.SS.UserModel.ICell = hoja.GetRow(fila).GetCell(c)
                If valor Is Nothing Then Return ""
                If valor.CellType = NPOI.SS.UserModel.CellType.Numeric Then Return CStr(valor.NumericCellValue)
                Return valor.StringCellValue
            End If
        Next
        Throw New ArgumentException(columna)
    End Function

    ''' <summary>A loan of the employee with its instalments (amount, balance), due monthly from the date given.</summary>
    Private Shared Sub PrestamoGuardado(ByVal codigo As Long, ByVal empleado As Long, ByVal fecha As Date, ByVal ParamArray cuotas()() As Decimal)
        Ejecutar("INSERT INTO PRESTAMOEMPLEADO(CODPRESTAMO, CODEMPLEADO, CODEMPRESA, NUMPRESTAMO, CODMONEDA, FECHAPRESTAMO, CODTIPOMOV, " &
                 "CANTIDADCUOTAS, CAPITAL, CODSUCURSAL, COTIZACION1, COTIZACION2, INTERES, PERIODO, PORINTERES, PRIMERVENCIMIENTO, TOTALPRESTAMO) " &
                 "VALUES (@p0, @p1, 1, @p0, 1, @p2, 16, @p3, @p4, 1, 1, 1, 0, 1, 0, @p5, @p4)",
                 codigo, empleado, fecha, cuotas.Length, cuotas.Sum(Function(c) c(0)), fecha.AddMonths(1))
        For i As Integer = 0 To cuotas.Length - 1
            Ejecutar("INSERT INTO PRESTAMOEMPLEADODETALLE(CODPRESTAMO, NUMEROCUOTA, LIN, FECHAVCTO, IMPORTECUOTA, SALDOCUOTA) " &
                     "VALUES (@p0, @p1, @p1, @p2, @p3, @p4)", codigo, i + 1, fecha.AddMonths(i + 1), cuotas(i)(0), cuotas(i)(1))
        Next
    End Sub

    <Fact>
    Public Sub ListadoDeCuotasMuestraSoloLosPrestamosPendientesDelEmpleado()
        Empleado(13001, "LISTADO", #1/2/2020#, 3000000)
        PrestamoGuardado(13001, 13001, #3/1/2024#, {500000D, 0D}, {500000D, 500000D})
        PrestamoGuardado(13002, 13001, #3/5/2024#, {200000D, 0D})
        Dim f As RangoPrestamos = Abrir(Of RangoPrestamos)(Grupo, "Listado de Movimientos - Emitidos en Cuotas")
        f.TextBox5.Text = "13001"
        f.TextBox6.Text = "13001"
        f.RadioButton2.Checked = True
        f.cmdMostrar.PerformClick()
        Dim libro As NPOI.SS.UserModel.IWorkbook = Informe()
        Dim hoja As NPOI.SS.UserModel.ISheet = libro.GetSheet("Detalle")
        f.Close()
        Assert.Equal(2, hoja.LastRowNum)
        Assert.Equal("13001", Celda(hoja, 1, "NUMPRESTAMO"))
        Assert.Equal("500000", Celda(hoja, 2, "SALDOCUOTA"))
        Assert.Equal("Pendientes", Celda(libro.GetSheet("Cabecera"), 1, "Campo2"))
    End Sub

    <Fact>
    Public Sub ControlDeLiquidacionesFinalesDejaFueraLasSinFormaDePago()
        Empleado(13011, "SALIDO PAGADO", #1/2/2020#, 3000000)
        Empleado(13012, "SALIDO SIN PAGO", #1/2/2020#, 3000000)
        For Each e As Long In {13011, 13012}
            Ejecutar("INSERT INTO LIQUIDACIONSUELDO(CODLIQUIDACION, CODEMPLEADO, CODEMPRESA, CODMONEDA, FECHALIQUIDACION, FECHAINGRESO, FECHASALIDA, MOTIVOSALIDA) " &
                     "VALUES (@p0, @p0, 1, 1, '15/06/2024', '02/01/2020', '14/06/2024', 'RENUNCIA')", e)
            Ejecutar("INSERT INTO LIQUIDACIONSUELDODETALLE(CODLIQUIDACION, CODLIQUIDACIONDETALLE, CODTIPOMOV, DESCRIPCION, IMPORTE, CODEMPRESA) VALUES (@p0, 1, 29, 'SALARIO', 1500000, 1)", e)
            Ejecutar("INSERT INTO LIQUIDACIONSUELDODETALLE(CODLIQUIDACION, CODLIQUIDACIONDETALLE, CODTIPOMOV, DESCRIPCION, IMPORTE, CODEMPRESA) VALUES (@p0, 2, 9, 'IPS', 135000, 1)", e)
        Next
        Ejecutar("INSERT INTO LIQUIDACIONFORMAPAGO(CODPAGO, CODEMPLEADO, CODEMPRESA, TIPOLIQUIDACION, FECHADESDE, FECHAHASTA, FECHAPAGO) " &
                 "VALUES (13011, 13011, 1, 7, '01/06/2024', '14/06/2024', '20/06/2024')")
        Dim f As RangoCargaSueldoFinal = Abrir(Of RangoCargaSueldoFinal)(Grupo, "Control de Liquidaciones Finales")
        f.Fecha1.Text = "01/06/2024"
        f.Fecha2.Text = "30/06/2024"
        f.TextBox3.Text = "13011"
        f.TextBox4.Text = "13012"
        f.cmdMostrar.PerformClick()
        Dim hoja As NPOI.SS.UserModel.ISheet = Informe().GetSheet("Detalle")
        Assert.Equal(1, hoja.LastRowNum)
        Assert.Equal("13011", Celda(hoja, 1, "NUMEMPLEADO"))
        Assert.Equal("1365000", Celda(hoja, 1, "NETO"))
        Assert.Equal("20/06/2024", Celda(hoja, 1, "FECHAPAGO"))
        f.CheckBox1.Checked = True
        f.cmdMostrar.PerformClick()
        Assert.Equal(2, Informe().GetSheet("Detalle").LastRowNum)
        f.Close()
    End Sub

    <Fact>
    Public Sub CambioDeVencimientoCorreLaCuotaElegidaYLasSiguientesMesAMes()
        Empleado(13021, "VENCIMIENTOS", #1/2/2020#, 3000000)
        PrestamoGuardado(13021, 13021, #1/15/2024#, {100000D, 0D}, {100000D, 100000D}, {100000D, 100000D})
        Dim f As CambioVencimientoPrestamo = Abrir(Of CambioVencimientoPrestamo)(Grupo, "Cambio de Vencimiento")
        f.cmdProcesar.PerformClick()
        Assert.Equal("Ingrese un Empleado", MDI.lblMensaje.Text)
        f.TextBox3.Text = "13021"
        Dejar(f.TextBox3)
        f.TextBox1.Text = "13021"
        Dejar(f.TextBox1)
        f.TextBox2.Text = "2"
        ' The new date must come after the due date of the instalment before (the paid first one).
        f.Fecha3.Text = "15/02/2024"
        Dejar(f.Fecha3)
        Assert.Equal("La fecha de vencimiento debe ser mayor al vcto de la cuota anterior", MDI.lblMensaje.Text)
        f.Fecha3.Text = "31/05/2024"
        Dejar(f.Fecha3)
        Tecla(f.Fecha3, ChrW(13))
        Responder(DialogResult.OK)
        f.cmdProcesar.PerformClick()
        Assert.Equal("Vencimiento de Cuotas actualizadas", MDI.lblMensaje.Text)
        f.Close()
        Dim cuotas As DataTable = New SentPrestamoEmpleado.Prestamo().DsRecorrerDetalle(13021)
        Assert.Equal({"15/02/2024", "31/05/2024", "30/06/2024"}, cuotas.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("VENCIMIENTO"))).ToArray())
    End Sub

    <Fact>
    Public Sub PrestamoSeGuardaConSusCuotasYSuFormaDePagoYSeImprime()
        Empleado(13031, "PRESTATARIO", #1/2/2020#, 3000000)
        Dim f As Prestamo = Abrir(Of Prestamo)(Grupo, "Cuotas")
        f.cmdNuevo.PerformClick()
        f.cmdGrabar.PerformClick()
        Assert.Equal("Ingrese el Tipo de Movimiento", MDI.lblMensaje.Text)
        f.TextBox5.Text = "16"
        Dejar(f.TextBox5)
        f.TextBox3.Text = "13031"
        Dejar(f.TextBox3)
        f.TxtMoneda1.Text = "1000000"
        f.TextBox2.Text = "3"
        f.Fecha2.Text = "10/02/2024"
        f.TxtMoneda3.Text = "10"
        f.cmdcuotas.PerformClick()
        f.cmdpagos.PerformClick()
        f.TextBox51.Text = "EFE"
        Dejar(f.TextBox51)
        f.TxtMoneda14.Text = "1000000"
        f.TextBox4.Text = "1"
        Tecla(f.TextBox4, ChrW(13))
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro guardado correctamente", MDI.lblMensaje.Text)
        Dim codigo As Long = CLng(f.TextBox1.Tag)
        Dim prestamo As New SentPrestamoEmpleado.Prestamo
        Assert.Equal("1100000", CDec(prestamo.DsRecorrerDescripcion(codigo).Rows(0)("TOTAL")).ToString("0"))
        Dim cuotas As DataTable = prestamo.DsRecorrerDetalle(codigo)
        Assert.Equal({"366667 10/02/2024", "366667 10/03/2024", "366666 10/04/2024"},
                     cuotas.Rows.Cast(Of DataRow).Select(Function(r) CDec(r("CUOTA")).ToString("0") & " " & CStr(r("VENCIMIENTO"))).ToArray())
        Dim pagos As DataTable = prestamo.DsRecorrerPago(codigo)
        Assert.Equal(1, pagos.Rows.Count)
        Assert.Equal(1000000D, CDec(pagos.Rows(0)("IMPORTE")))
        f.cmdimprimir.PerformClick()
        Dim recibo As NPOI.SS.UserModel.ISheet = Informe().GetSheet("Detalle")
        Assert.Equal(3, recibo.LastRowNum)
        Assert.Equal("PRUEBA PRESTATARIO", Celda(recibo, 1, "EMPLEADO"))
        f.Close()
    End Sub

End Class
