''' <summary>
''' The payroll settlement reports, receipts and envelopes, opened from the menu: two employees
''' (16001 and 16002, branch 16) with movements in October 2016 and the month closed by the
''' program's own closing give each report its rows and totals; a range whose start is after its
''' end gives the screen's message and no report.
''' </summary>
Public Class LiquidacionTests
    Inherits Prueba

    Private Const GRUPO As String = "Liquidación de sueldos"
    Private Shared preparado As Boolean

    ''' <summary>Movements of October 2016 for 16001 and 16002 (amounts of 16001, 16002), and the month closed.</summary>
    Private Shared Sub Preparar()
        Ingresar()
        If preparado Then Return
        preparado = True
        Ejecutar("INSERT INTO SUCURSAL(CODSUCURSAL, NUMSUCURSAL, DESSUCURSAL, CODEMPRESA) VALUES (16, '16', 'SUCURSAL 16', 1)")
        Empleado(16001, "ANA", #1/1/2015#, 3000000D)
        Empleado(16002, "BETO", #1/1/2015#, 2400000D)
        Ejecutar("UPDATE EMPLEADO SET CODSUCURSAL = 16 WHERE CODEMPLEADO IN (16001, 16002)")
        Dim movimientos As Object(,) = {{42, 100000, 50000}, {10, 200000, 150000}, {45, 300000, 120000}, {7, 400000, 320000},
                                        {8, 250000, 200000}, {34, 50000, 40000}, {44, 10000, 10000}, {25, 60000, 30000}}
        For i As Integer = 0 To movimientos.GetLength(0) - 1
            Dim codmovi As Integer = 16000 + i
            Ejecutar("INSERT INTO MOVISUELDO(CODMOVI, NUMMOVI, FECHAMOVI, CODTIPOMOV, COTIZACION1, COTIZACION2, CODMONEDA, CODEMPRESA, CODSUCURSAL, CODUSUARIO) " &
                     "VALUES (@p0, @p0, @p1, @p2, 1, 1, 1, 1, 16, 1)", codmovi, #10/15/2016#, movimientos(i, 0))
            Ejecutar("INSERT INTO MOVISUELDODETALLE(CODMOVI, CODMOVIDETALLE, CODEMPLEADO, IMPORTE, HORAS, DIAS, OBSERVACION, CODEMPRESA) VALUES (@p0, 1, 16001, @p1, 0, 0, '', 1)", codmovi, movimientos(i, 1))
            Ejecutar("INSERT INTO MOVISUELDODETALLE(CODMOVI, CODMOVIDETALLE, CODEMPLEADO, IMPORTE, HORAS, DIAS, OBSERVACION, CODEMPRESA) VALUES (@p0, 2, 16002, @p1, 0, 0, '', 1)", codmovi, movimientos(i, 2))
        Next
        Dim generacion As New MireVia.Generacion
        Assert.Equal("El Proceso de Generación ha terminado",
                     CStr(generacion.InsertarprocesocierreMensualOtro("01/10/2016", "31/10/2016", SUELDO, "30", "8", 8, AUSENCIAS, HORASEXTRASNORMALES,
                          HORASEXTRASNOCTURNAS, HORASEXTRAS30, AGUINALDO, VACACIONES, MENSUAL, DESTAJO, JORNAL, 0, CByte(IPS), 0, 1, "1", "1",
                          UsuCodigo, EmpCodigo, "", 0, 3, MDI.ProgressBar1)))
    End Sub

    ''' <summary>
    ''' Opens the screen from the menu, fills the range (October 2016, employees 16001 to 16002 or
    ''' branch 16), clicks the button and reads back the Detalle sheet of the report shown.
    ''' </summary>
    Private Function Generar(ByVal titulo As String, ByVal boton As String) As DataTable
        Dim f As Form = Pantalla(titulo)
        Rango(f, titulo, "01/10/2016", "31/10/2016")
        Return Informe(f, boton)
    End Function

    ''' <summary>Clicks the button and reads back the Detalle sheet of the report shown.</summary>
    Friend Shared Function Informe(ByVal f As Form, ByVal boton As String) As DataTable
        Dim antes As Integer = Application.OpenForms.OfType(Of VerInformes).Count
        CType(Campo(f, boton), Button).PerformClick()
        Application.DoEvents()
        Assert.True(Application.OpenForms.OfType(Of VerInformes).Count > antes, f.Text & ": " & MDI.lblMensaje.Text)
        Dim ver As VerInformes = Application.OpenForms.OfType(Of VerInformes).Last()
        Dim documento As CrystalDecisions.CrystalReports.Engine.ReportDocument = ver.MyCrystalReportViewer1.ReportSource
        Dim ruta As String = IO.Path.Combine(IO.Path.GetTempPath(), "liquidacion_" & Guid.NewGuid.ToString("N") & ".xls")
        documento.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.Excel, ruta)
        ver.Close()
        f.Close()
        Dim dt As New DataTable
        Using fs As New IO.FileStream(ruta, IO.FileMode.Open, IO.FileAccess.Read)
            Dim hoja As NPOI.SS.UserModel.ISheet = NPOI.SS.UserModel.WorkbookFactory.Create(fs).GetSheet("Detalle")
            For Each celda As NPOI.SS.UserModel.ICell In hoja.GetRow(0).Cells
                dt.Columns.Add(celda.StringCellValue, GetType(Object))
            Next
            For r As Integer = 1 To hoja.LastRowNum
                Dim fila As DataRow = dt.NewRow
                For Each celda As NPOI.SS.UserModel.ICell In hoja.GetRow(r).Cells
                    fila(celda.ColumnIndex) = If(celda.CellType = NPOI.SS.UserModel.CellType.Numeric, CObj(CDec(celda.NumericCellValue)), celda.ToString)
                Next
                dt.Rows.Add(fila)
            Next
        End Using
        Return dt
    End Function

    ''' <summary>Fills the range: the dates, and employees 16001 to 16002 (branch 16 in the summaries).</summary>
    Private Shared Sub Rango(ByVal f As Form, ByVal titulo As String, ByVal desde As String, ByVal hasta As String)
        Campo(f, "Fecha1").Text = desde
        Campo(f, "Fecha2").Text = hasta
        If titulo.StartsWith("Resumen") Then
            Campo(f, "TextBox7").Text = "16"
            Campo(f, "TextBox8").Text = "16"
        Else
            Campo(f, "TextBox3").Text = "16001"
            Campo(f, "TextBox3").Tag = 16001
            Campo(f, "TextBox4").Text = "16002"
            Campo(f, "TextBox4").Tag = 16002
        End If
        If titulo = "PLANILLA DE PREMIOS E INCENTIVOS" Then Campo(f, "Fecha3").Text = hasta
        If titulo = "Impresión de Recibos" Then
            Campo(f, "TextBox7").Text = "42"
            Campo(f, "TextBox7").Tag = 42
        End If
    End Sub

    ''' <summary>Opens the screen from the menu and returns the window it opened.</summary>
    Private Shared Function Pantalla(ByVal titulo As String) As Form
        Preparar()
        Dim antes As Form() = MDI.MdiChildren
        Abrir(Of Form)(GRUPO, titulo)
        Return MDI.MdiChildren.Except(antes).Single()
    End Function

    ''' <summary>A control of the screen by its field name (the designer's Friend WithEvents).</summary>
    Friend Shared Function Campo(ByVal f As Form, ByVal nombre As String) As Control
        Return CType(f.GetType().GetProperty(nombre, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or
                     Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.IgnoreCase).GetValue(f), Control)
    End Function

    ''' <summary>The rows of one employee.</summary>
    Private Shared Function De(ByVal dt As DataTable, ByVal codigo As Integer) As DataRow()
        Return dt.Select("CODEMPLEADO = " & codigo)
    End Function

    ''' <summary>Both employees have rows, and 16001's net is the one given.</summary>
    Private Sub Comprobar(ByVal dt As DataTable, ByVal neto As Decimal)
        Assert.NotEmpty(De(dt, 16002))
        Assert.Equal(neto, CDec(De(dt, 16001)(0)("NETO")))
    End Sub

    <Theory>
    <InlineData("Liquidacion de Sueldos Mensuales", "cmdGenerar", 3730000)>
    <InlineData("Liquidacion de Sueldos Mensuales", "cmdpreliquidacion", 3730000)>
    <InlineData("Liquidación de Salarios", "cmdGenerar", 3730000)>
    <InlineData("Informe de Liquidación", "cmdGenerar", 3730000)>
    <InlineData("Informe de Liquidación Sueldo-Tesoreria", "cmdGenerar", 3730000)>
    <InlineData("Resumen - Liquidación de Salario Control", "cmdMostrar", 3730000)>
    <InlineData("Planilla de Comisiones", "cmdMostrar", 730000)>
    <InlineData("Planilla de Cuota Social", "cmdMostrar", 10000)>
    <InlineData("Planilla de Premios-Adelantos", "cmdMostrar", 1250000)>
    <InlineData("PLANILLA DE PREMIOS E INCENTIVOS", "cmdGenerar", 1050000)>
    <InlineData("Impresión de Recibos Comision - Adelanto", "cmdGenerar", 60000)>
    <InlineData("Recibo de Aguinaldo", "cmdGenerar", 200000)>
    <InlineData("Recibo - Comisiones", "cmdGenerar", 300000)>
    <InlineData("Recibo - Premios e Incentivos", "cmdGenerar", 100000)>
    <InlineData("Recibo -Vacaciones", "cmdGenerar", 400000)>
    <InlineData("Imprimir Sobres Premios y Adelantos", "cmdGenerar", 300000)>
    <InlineData("Imprimir Sobres Aguinaldo", "cmdGenerar", 200000)>
    <InlineData("Imprimir Sobres para Premios-Incentivos-Comisiones", "cmdGenerar", 400000)>
    <InlineData("Imprimir Sobres para Vacaciones", "cmdGenerar", 400000)>
    Public Sub ElInformeTraeLasFilasYElNetoDeCadaEmpleado(ByVal titulo As String, ByVal boton As String, ByVal neto As Integer)
        Comprobar(Generar(titulo, boton), neto)
    End Sub

    <Fact>
    Public Sub ImpresionDeRecibosTraeElTipoDeMovimientoElegido()
        Dim dt As DataTable = Generar("Impresión de Recibos", "cmdGenerar")
        Comprobar(dt, 100000)
        Assert.All(dt.Rows.Cast(Of DataRow), Sub(r) Assert.Equal("PREMIO", r("DESTIPOMOV")))
    End Sub

    <Theory>
    <InlineData("Resumen - Liquidación de Salario - Cuenta Contable")>
    <InlineData("Resumen - Liquidación de Salario - Cuenta Contable - Por Tipo de Salario")>
    Public Sub ElResumenSumaLosConceptosDeLosDosEmpleados(ByVal titulo As String)
        Dim dt As DataTable = Generar(titulo, "cmdMostrar")
        Dim sueldo As DataRow = dt.Select("DESTIPOMOV = 'SUELDO'").Single()
        Assert.Equal(2D, CDec(sueldo("EMPLEADOS")))
        Assert.Equal(5400000D, CDec(sueldo("IMPORTE")))
    End Sub

    <Fact>
    Public Sub LaPlanillaDeComisionTraeLasComisionesYSusAnticiposDeCadaEmpleado()
        Dim dt As DataTable = Generar("Planilla Liquidación - Comision", "cmdGenerar")
        For Each empleado As Integer In {16001, 16002}
            Assert.Single(dt.Select("CODEMPLEADO = " & empleado & " AND DESTIPOMOV = 'COMISIONES'"))
            Assert.Single(dt.Select("CODEMPLEADO = " & empleado & " AND DESTIPOMOV = 'ANTICIPO COMISIONISTA'"))
        Next
        ' Vacations, year-end bonus and commissions less the advance and the commission advance.
        Assert.Equal(400000D + 250000D + 300000D - 200000D - 60000D, CDec(De(dt, 16001)(0)("NETO")))
    End Sub

    <Theory>
    <InlineData("cmdpreliquidacion")>
    <InlineData("cmdGenerar")>
    Public Sub ConDescontarIpsLaLiquidacionDescuentaElNuevePorCientoDeLaBase(ByVal boton As String)
        Dim f As Form = Pantalla("Liquidacion de Sueldos Mensuales")
        Rango(f, "Liquidacion de Sueldos Mensuales", "01/10/2016", "31/10/2016")
        CType(Campo(f, "CheckBox1"), CheckBox).Checked = True
        Dim dt As DataTable = Informe(f, boton)
        ' Base: the salary 3.000.000, vacations 400.000 and the bonus 100.000 (the concepts tied to IPS).
        Assert.Equal(315000D, CDec(dt.Select("CODEMPLEADO = 16001 AND DESTIPOMOV = 'IPS'").Single()("IMPORTE")))
        Assert.Equal(3730000D - 315000D, CDec(De(dt, 16001)(0)("NETO")))
    End Sub

    <Fact>
    Public Sub LaImpresionDirectaDeLaLiquidacionDeSalariosImprimeLosRecibos()
        Dim f As Form = Pantalla("Liquidación de Salarios")
        Rango(f, "Liquidación de Salarios", "01/10/2016", "31/10/2016")
        Dim carpeta As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Impresiones")
        Dim antes As String() = If(IO.Directory.Exists(carpeta), IO.Directory.GetFiles(carpeta), New String() {})
        CType(Campo(f, "Button1"), Button).PerformClick()
        f.Close()
        Dim impreso As String = IO.File.ReadAllText(IO.Directory.GetFiles(carpeta).Except(antes).Single())
        Assert.Contains("PRUEBA ANA", impreso)
        Assert.Contains("PRUEBA BETO", impreso)
    End Sub

    <Theory>
    <InlineData("Liquidacion de Sueldos Mensuales", "cmdGenerar", "La fecha debe ser mayor")>
    <InlineData("Liquidación de Salarios", "cmdGenerar", "La fecha debe ser mayor")>
    <InlineData("Planilla Liquidación - Comision", "cmdGenerar", "La fecha debe ser mayor")>
    <InlineData("Planilla de Comisiones", "cmdMostrar", "La fecha debe ser mayor")>
    <InlineData("Informe de Liquidación", "cmdGenerar", "La fecha desde debe ser el primer dia del mes")>
    <InlineData("Informe de Liquidación Sueldo-Tesoreria", "cmdGenerar", "La fecha desde debe ser el primer dia del mes")>
    <InlineData("Resumen - Liquidación de Salario Control", "cmdMostrar", "La fecha debe ser mayor")>
    <InlineData("Resumen - Liquidación de Salario - Cuenta Contable", "cmdMostrar", "La fecha debe ser mayor")>
    <InlineData("Resumen - Liquidación de Salario - Cuenta Contable - Por Tipo de Salario", "cmdMostrar", "La fecha debe ser mayor")>
    <InlineData("Planilla de Cuota Social", "cmdMostrar", "La fecha debe ser mayor")>
    <InlineData("Planilla de Premios-Adelantos", "cmdMostrar", "La fecha debe ser mayor")>
    <InlineData("PLANILLA DE PREMIOS E INCENTIVOS", "cmdGenerar", "La fecha debe ser mayor")>
    <InlineData("Impresión de Recibos", "cmdGenerar", "La fecha debe ser mayor")>
    <InlineData("Impresión de Recibos Comision - Adelanto", "cmdGenerar", "La fecha debe ser mayor")>
    <InlineData("Recibo de Aguinaldo", "cmdGenerar", "La fecha debe ser mayor")>
    <InlineData("Recibo - Comisiones", "cmdGenerar", "La fecha debe ser mayor")>
    <InlineData("Recibo - Premios e Incentivos", "cmdGenerar", "La fecha debe ser mayor")>
    <InlineData("Recibo -Vacaciones", "cmdGenerar", "La fecha debe ser mayor")>
    <InlineData("Imprimir Sobres Premios y Adelantos", "cmdGenerar", "La fecha debe ser mayor")>
    <InlineData("Imprimir Sobres Aguinaldo", "cmdGenerar", "La fecha debe ser mayor")>
    <InlineData("Imprimir Sobres para Premios-Incentivos-Comisiones", "cmdGenerar", "La fecha debe ser mayor")>
    <InlineData("Imprimir Sobres para Vacaciones", "cmdGenerar", "La fecha debe ser mayor")>
    Public Sub UnRangoQueEmpiezaDespuesDeSuFinDaSuMensajeYNingunInforme(ByVal titulo As String, ByVal boton As String, ByVal mensaje As String)
        Dim f As Form = Pantalla(titulo)
        Rango(f, titulo, "31/10/2016", "01/10/2016")
        MDI.lblMensaje.Text = ""
        Dim antes As Integer = Application.OpenForms.OfType(Of VerInformes).Count
        CType(Campo(f, boton), Button).PerformClick()
        Application.DoEvents()
        Assert.Equal(antes, Application.OpenForms.OfType(Of VerInformes).Count)
        Assert.Equal(mensaje, MDI.lblMensaje.Text)
        f.Close()
    End Sub

    ''' <summary>
    ''' The report of a summary screen for October 2016, asked for the payment forms EFE to EFE:
    ''' 16001 is paid in cash (EFE), 16002 by cheque (CHE).
    ''' </summary>
    Private Shared Function SoloEfectivo(ByVal titulo As String) As DataTable
        Dim f As Form = Pantalla(titulo)
        Ejecutar("UPDATE EMPLEADO SET CODTIPOPAGO = CASE CODEMPLEADO WHEN 16001 THEN 1 ELSE 2 END WHERE CODEMPLEADO IN (16001, 16002)")
        Try
            Rango(f, titulo, "01/10/2016", "31/10/2016")
            Campo(f, "TextBox9").Text = "EFE"
            Campo(f, "TextBox10").Text = "EFE"
            Return Informe(f, "cmdMostrar")
        Finally
            Ejecutar("UPDATE EMPLEADO SET CODTIPOPAGO = NULL WHERE CODEMPLEADO IN (16001, 16002)")
        End Try
    End Function

    <Fact>
    Public Sub ElResumenDeControlTraeSoloLasFormasDePagoDelRango()
        Dim dt As DataTable = SoloEfectivo("Resumen - Liquidación de Salario Control")
        Assert.NotEmpty(De(dt, 16001))
        Assert.Empty(De(dt, 16002))
    End Sub

    <Fact>
    Public Sub ElResumenPorCuentaTraeSoloLasFormasDePagoDelRango()
        Dim sueldo As DataRow = SoloEfectivo("Resumen - Liquidación de Salario - Cuenta Contable").Select("DESTIPOMOV = 'SUELDO'").Single()
        Assert.Equal(1D, CDec(sueldo("EMPLEADOS")))
        Assert.Equal(3000000D, CDec(sueldo("IMPORTE")))
    End Sub

    <Fact>
    Public Sub ElResumenPorTipoDeSalarioTraeSoloLasFormasDePagoDelRango()
        Dim sueldo As DataRow = SoloEfectivo("Resumen - Liquidación de Salario - Cuenta Contable - Por Tipo de Salario").Select("DESTIPOMOV = 'SUELDO'").Single()
        Assert.Equal(1D, CDec(sueldo("EMPLEADOS")))
        Assert.Equal(3000000D, CDec(sueldo("IMPORTE")))
    End Sub

    ''' <summary>A division typed in the boxes captioned División keeps only that division's employee on the bonus and advances sheet.</summary>
    <Fact>
    Public Sub LaPlanillaDePremiosAdelantosFiltraLaDivisionDeLasCajasConSuRotulo()
        Dim f As Form = Pantalla("Planilla de Premios-Adelantos")
        Rango(f, "Planilla de Premios-Adelantos", "01/10/2016", "31/10/2016")
        Ejecutar("INSERT INTO DIVISIONEMPRESA(CODDIVISION, NUMDIVISION, DESDIVISION, CODEMPRESA) VALUES (16001, '1601', 'DIVISION 16', 1)")
        Ejecutar("UPDATE EMPLEADO SET CODDIVISION = 16001 WHERE CODEMPLEADO = 16001")
        Try
            For Each rotulo As Label In f.Controls.OfType(Of Label).Where(Function(l) l.Text.EndsWith("División*")).ToList()
                f.Controls.OfType(Of TextBox).Single(Function(c) c.Top = rotulo.Top).Text = "1601"
            Next
            Dim dt As DataTable = Informe(f, "cmdMostrar")
            Assert.NotEmpty(De(dt, 16001))
            Assert.Empty(De(dt, 16002))
        Finally
            Ejecutar("UPDATE EMPLEADO SET CODDIVISION = NULL WHERE CODEMPLEADO = 16001")
        End Try
    End Sub

End Class
