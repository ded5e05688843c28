Imports System.Reflection
''' <summary>
''' The employee record screens (menu "Legajos"), each opened from the menu and driven as a user
''' does, on employees 9001-9099.
''' </summary>
Public Class LegajosTests
    Inherits Prueba

    ''' <summary>Clicks a picture button (the screens' add and delete images).</summary>
    Friend Shared Sub Clic(ByVal control As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {EventArgs.Empty})
    End Sub

    ''' <summary>The rows of the report just opened, as its workbook export gives them (column name to text).</summary>
    Friend Shared Function Informe() As List(Of Dictionary(Of String, String))
        Dim ver As VerInformes = Application.OpenForms.OfType(Of VerInformes).Last()
        Dim reporte As CrystalDecisions.CrystalReports.Engine.ReportDocument = ver.MyCrystalReportViewer1.ReportSource
        Dim ruta As String = IO.Path.Combine(IO.Path.GetTempPath(), "legajos_" & Guid.NewGuid.ToString("N") & ".xls")
        reporte.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.Excel, ruta)
        ver.Close()
        Dim filas As New List(Of Dictionary(Of String, String))
        Using fs As New IO.FileStream(ruta, IO.FileMode.Open, IO.FileAccess.Read)
            Dim hoja As NPOI.SS.UserModel.ISheet = NPOI.SS.UserModel.WorkbookFactory.Create(fs).GetSheetAt(0)
            Dim titulos As NPOI.SS.UserModel.IRow = hoja.GetRow(0)
            For r As Integer = 1 To hoja.LastRowNum
                Dim fila As New Dictionary(Of String, String)
                For c As Integer = 0 To titulos.LastCellNum - 1
                    Dim celda As NPOI.SS.UserModel.ICell = hoja.GetRow(r).GetCell(c)
                    fila(titulos.GetCell(c).StringCellValue) = If(celda Is Nothing, "", celda.ToString)
                Next
                filas.Add(fila)
            Next
        End Using
        Return filas
    End Function

    <Fact>
    Public Sub HorarioSeGuardaSeLeeYSeInforma()
        Empleado(9001, "HORARIO", #1/2/2024#, 3000000)
        Dim f As Horario = Abrir(Of Horario)("Legajos", "Horario de Entrada/Salida")
        f.TextBox1.Text = "9001"
        f.TextBox1.Tag = 9001
        Clic(f.volcar2)
        Assert.Equal("Ingrese una Fecha de Vigencia", MDI.lblMensaje.Text)
        f.Fecha1.Text = "01/03/2024"
        f.DateTimePicker1.Checked = True
        f.DateTimePicker1.Value = New Date(1900, 1, 1, 7, 0, 0)
        f.DateTimePicker2.Value = New Date(1900, 1, 1, 11, 30, 0)
        f.DateTimePicker3.Value = New Date(1900, 1, 1, 13, 0, 0)
        f.DateTimePicker4.Value = New Date(1900, 1, 1, 17, 0, 0)
        f.TxtMoneda1.Text = "8"
        Clic(f.volcar2)
        Assert.Equal("Registro guardado correctamente", MDI.lblMensaje.Text)
        Dim fila As DataRow = New SentHorario.Horario().DsRecorrerHorario(9001).Rows.Cast(Of DataRow).Single()
        Assert.Equal("01/03/2024", fila("FECHADESDE"))
        Assert.Equal("07:00:00", fila("ENTRADASAM"))
        Assert.Equal("17:00:00", fila("SALIDASPM"))
        Assert.Equal(8D, CDec(fila("HORAS")))
        f.cmdReporte.PerformClick()
        Dim linea As Dictionary(Of String, String) = Informe().Single(Function(r) r("NUMEMPLEADO") = "9001")
        Assert.Equal("07:00", linea("ENTRADAAM"))
        f.Close()
    End Sub

    <Fact>
    Public Sub ConceptoFijoSeGuardaYSeInforma()
        Empleado(9002, "CONCEPTO", #1/2/2024#, 3000000)
        Dim f As ConceptosFijos = Abrir(Of ConceptosFijos)("Legajos", "Carga de Conceptos Fijos")
        Dim tipoMov As Long = CLng(f.TextBox1.Tag)
        Assert.NotEqual(0L, tipoMov)
        f.TextBox4.Text = "9002"
        f.TextBox4.Tag = 9002
        f.TxtMoneda3.Text = "150000"
        Clic(f.Volcar2)
        Assert.Equal("Ingrese la Fecha Desde para este empleado", MDI.lblMensaje.Text)
        f.Fecha2.Text = "01/03/2024"
        f.TextBox6.Text = "CUOTA CLUB"
        Clic(f.Volcar2)
        Assert.Equal("Registro guardado correctamente", MDI.lblMensaje.Text)
        Dim fila As DataRow = New SentConceptoFijo.ConceptosFijos().DsRecorrerConceptosFijos(tipoMov).Rows.Cast(Of DataRow).Single(Function(r) CLng(r("CODEMPLEADO")) = 9002)
        Assert.Equal(150000D, CDec(fila("IMPORTE")))
        Assert.Equal("CUOTA CLUB", fila("OBSERVACION"))
        f.cmdReporte.PerformClick()
        Assert.Equal("CUOTA CLUB", Informe().Single(Function(r) r("NUMEMPLEADO") = "9002")("OBSERVACION"))
        f.Close()
    End Sub

    <Fact>
    Public Sub DiaLibreSeGuarda()
        Empleado(9003, "DIALIBRE", #1/2/2024#, 3000000)
        Dim f As Horario1 = Abrir(Of Horario1)("Legajos", "Dias Libres")
        f.TextBox1.Text = "9003"
        f.TextBox1.Tag = 9003
        f.Fecha1.Text = "04/03/2024"
        Clic(f.volcar2)
        Assert.Equal("Registro guardado correctamente", MDI.lblMensaje.Text)
        Assert.Equal(1, CInt(Ejecutar("SELECT COUNT(*) FROM DIASLIBRES WHERE CODEMPLEADO = 9003 AND FECHADESDE = '04/03/2024'")))
        f.Close()
    End Sub

    <Fact>
    Public Sub HorasCompensadasSeGuardan()
        Empleado(9004, "COMPENSA", #1/2/2024#, 3000000)
        Dim f As HorasCompensadas = Abrir(Of HorasCompensadas)("Legajos", "Horas Compensadas")
        f.TextBox1.Text = "9004"
        f.TextBox1.Tag = 9004
        f.Fecha1.Text = "05/03/2024"
        f.TextBox27.Text = "02:30"
        Clic(f.volcar2)
        Assert.Equal("Registro guardado correctamente", MDI.lblMensaje.Text)
        Assert.Equal(1, CInt(Ejecutar("SELECT COUNT(*) FROM HORASCOMPENSADAS WHERE CODEMPLEADO = 9004 AND FECHA = '05/03/2024'")))
        ' The hours come back as typed, as the screen shows them when the line is picked.
        Assert.Equal("02:30", CStr(Ejecutar("SELECT CANTIDADHORA FROM HORASCOMPENSADAS WHERE CODEMPLEADO = 9004")))
        f.Close()
    End Sub

    <Fact>
    Public Sub DiaLibreModificadoSeAuditaConSuEmpleado()
        Empleado(9020, "DIALIBREMOD", #1/2/2024#, 3000000)
        Dim f As Horario1 = Abrir(Of Horario1)("Legajos", "Dias Libres")
        f.TextBox1.Text = "9020"
        f.TextBox1.Tag = 9020
        f.Fecha1.Text = "11/03/2024"
        Clic(f.volcar2)
        Assert.Equal("Registro guardado correctamente", MDI.lblMensaje.Text)
        ' The saved line picked again, as a click on the grid does, and moved to another day.
        f.Fecha1.Tag = Ejecutar("SELECT CODDIASLIBRES FROM DIASLIBRES WHERE CODEMPLEADO = 9020")
        f.Fecha1.Text = "12/03/2024"
        Clic(f.volcar2)
        Assert.Equal("Registro Modificado", MDI.lblMensaje.Text)
        Assert.Equal("EMPLEADO 9020 - Dias Libres -", CStr(Ejecutar("SELECT NUMCODIGO FROM AUDITORIATABLAS WHERE TABLA = 'DIASLIBRES' AND MODIFICAR = 1 AND DESCRIPCION LIKE 'Fecha = 12/03/2024%'")))
        f.Close()
    End Sub

    <Fact>
    Public Sub HorasCompensadasModificadasSeAuditanConSuEmpleado()
        Empleado(9021, "COMPENSAMOD", #1/2/2024#, 3000000)
        Dim f As HorasCompensadas = Abrir(Of HorasCompensadas)("Legajos", "Horas Compensadas")
        f.TextBox1.Text = "9021"
        f.TextBox1.Tag = 9021
        f.Fecha1.Text = "13/03/2024"
        f.TextBox27.Text = "01:00"
        Clic(f.volcar2)
        Assert.Equal("Registro guardado correctamente", MDI.lblMensaje.Text)
        f.Fecha1.Tag = Ejecutar("SELECT CODHORACOMPENSADA FROM HORASCOMPENSADAS WHERE CODEMPLEADO = 9021")
        f.Fecha1.Text = "14/03/2024"
        f.TextBox27.Text = "01:30"
        Clic(f.volcar2)
        Assert.Equal("Registro Modificado", MDI.lblMensaje.Text)
        Assert.Equal("EMPLEADO 9021 - HOras Compensadas -", CStr(Ejecutar("SELECT NUMCODIGO FROM AUDITORIATABLAS WHERE TABLA = 'HORASCOMPENSADAS' AND MODIFICAR = 1 AND DESCRIPCION LIKE 'Fecha = 14/03/2024%'")))
        f.Close()
    End Sub

    <Fact>
    Public Sub NomenclaturaPorDiaPideLaNomenclaturaYSeGuarda()
        Empleado(9005, "NOMENCLA", #1/2/2024#, 3000000)
        Dim f As VariablePorDia = Abrir(Of VariablePorDia)("Legajos", "Asignación de Nomenclaturas por Día")
        f.TextBox1.Text = "9005"
        f.TextBox1.Tag = 9005
        f.Fecha1.Text = "06/03/2024"
        Clic(f.volcar2)
        Assert.Equal("Debe ingresar una nomenclatura", MDI.lblMensaje.Text)
        f.TextBox27.Text = "VAC"
        Clic(f.volcar2)
        Assert.Equal("Registro guardado correctamente", MDI.lblMensaje.Text)
        Assert.Equal("VAC", CStr(Ejecutar("SELECT RTRIM(DESNOMENCLATURADIA) FROM NOMENCLATURAPORDIA WHERE CODEMPLEADO = 9005")))
        f.Close()
    End Sub

    <Fact>
    Public Sub NomenclaturaPorDiaModificadaSeAuditaConElDocumentoDeSuEmpleado()
        Empleado(9022, "NOMENCLA MOD", #1/2/2024#, 3000000)
        Dim horario As New SentNomenclaturaPorDia.NomenclaturaPorDia
        Assert.True(horario.Insertar(9022, "11/03/2024", 1, 1, "1", 1, 1, "VAC"))
        Dim fila As Long = CLng(Ejecutar("SELECT CODNOMENCLATURADIA FROM NOMENCLATURAPORDIA WHERE CODEMPLEADO = 9022"))
        ' As the screen does, the row is modified by its own key, not by the employee's code.
        Assert.True(horario.Modificar(fila, "12/03/2024", 1, 1, "1", 1, 1, "PER"))
        Assert.StartsWith("EMPLEADO 9022 ", CStr(Ejecutar("SELECT NUMCODIGO FROM AUDITORIATABLAS WHERE TABLA = 'NOMENCLATURAPORDIA' AND MODIFICAR = 1 AND DESCRIPCION LIKE '%12/03/2024%'")))
        Ejecutar("DELETE FROM NOMENCLATURAPORDIA WHERE CODEMPLEADO = 9022")
    End Sub

    <Fact>
    Public Sub ActualizaSalarioPasaLosEmpleadosAlTipoNuevo()
        Ejecutar("INSERT INTO TIPOSALARIO(CODTIPOSALARIO, NUMTIPOSALARIO, DESTIPOSALARIO, IMPORTE, CODEMPRESA) VALUES (9001, 'T9A', 'TIPO NUEVE A', 1000000, 1)")
        Ejecutar("INSERT INTO TIPOSALARIO(CODTIPOSALARIO, NUMTIPOSALARIO, DESTIPOSALARIO, IMPORTE, CODEMPRESA) VALUES (9002, 'T9B', 'TIPO NUEVE B', 2500000, 1)")
        Empleado(9006, "ACTUALIZA", #1/2/2024#, 1000000)
        Ejecutar("UPDATE EMPLEADO SET CODTIPOSALARIO = 9001 WHERE CODEMPLEADO = 9006")
        Dim f As ActualizaSalario = Abrir(Of ActualizaSalario)("Legajos", "Actualizar Salario")
        f.TextBox1.Text = "T9A"
        f.Fecha1.Text = "29/02/2024"
        f.TextBox4.Text = "T9B"
        f.Fecha2.Text = "01/03/2024"
        Responder(DialogResult.Yes)
        f.cmdNuevo.PerformClick()
        Assert.Equal("Se han actualizado los registros....", MDI.lblMensaje.Text)
        Assert.Equal(9002, CInt(Ejecutar("SELECT CODTIPOSALARIO FROM EMPLEADO WHERE CODEMPLEADO = 9006")))
        Assert.Equal(2500000D, CDec(Ejecutar("SELECT IMPORTE FROM SALARIO WHERE CODEMPLEADO = 9006 AND FECHAVIGENCIAHASTA IS NULL")))
        f.TextBox1.Text = "T9A"
        f.TextBox4.Text = "T9B"
        f.Fecha2.Text = "01/03/2024"
        f.cmdReporte.PerformClick()
        Dim linea As Dictionary(Of String, String) = Informe().Single(Function(r) r("NUMEMPLEADO") = "9006")
        Assert.Equal("T9B", linea("NUMTIPOSALARIO"))
        Assert.Equal(2500000D, CDec(linea("IMPORTEACTUAL")))
        f.Close()
    End Sub

    <Fact>
    Public Sub ActualizaSucursalMueveAlEmpleadoYSusCierres()
        Ejecutar("INSERT INTO SUCURSAL(CODSUCURSAL, NUMSUCURSAL, DESSUCURSAL, CODEMPRESA) VALUES (9009, '99', 'SUCURSAL NUEVE', 1)")
        Empleado(9008, "SUCURSAL", #1/2/2009#, 3000000)
        Ejecutar("INSERT INTO PROCESOCIERRE(CODCIERRE, CODEMPLEADO, CODEMPRESA, FECHADESDE, FECHAHASTA, CODSUCURSAL, CODTIPOMOV, IMPORTEMOV) " &
                 "VALUES (9008, 9008, 1, '01/04/2009', '30/04/2009', 1, 1, 3000000)")
        Dim f As ActualizaSucursal = Abrir(Of ActualizaSucursal)("Legajos", "Actualizar Sucursal Empleado")
        f.TextBox1.Text = "9008"
        f.TextBox1.Tag = 9008
        f.Fecha1.Text = "01/04/2009"
        f.TextBox4.Text = "99"
        f.TextBox4.Tag = 9009
        Responder(DialogResult.Yes)
        f.cmdNuevo.PerformClick()
        Assert.Equal("Se ha actualizado la sucursal del empleado", MDI.lblMensaje.Text)
        Assert.Equal(9009, CInt(Ejecutar("SELECT CODSUCURSAL FROM EMPLEADO WHERE CODEMPLEADO = 9008")))
        Assert.Equal(9009, CInt(Ejecutar("SELECT CODSUCURSAL FROM PROCESOCIERRE WHERE CODCIERRE = 9008")))
        Assert.Equal(1, CInt(Ejecutar("SELECT COUNT(*) FROM HISTORICOSUCURSAL WHERE CODEMPLEADO = 9008 AND CODSUCURSAL = 9009 AND FECHAVIGENCIADESDE = '01/04/2009'")))
        f.Close()
    End Sub

    <Fact>
    Public Sub ProcesoSueldoDaElSueldoNuevoALaCategoriaUnaSolaVez()
        Ejecutar("INSERT INTO CATEGORIASALARIO(CODCATEGORIASALARIO, NUMCATEGORIA, DESCATEGORIA, IMPORTE, CODEMPRESA) VALUES (9001, 'C9', 'CATEGORIA NUEVE', 2000000, 1)")
        Empleado(9009, "PROCESO", #1/2/2024#, 2000000)
        Ejecutar("UPDATE EMPLEADO SET CODCATEGORIASALARIO = 9001 WHERE CODEMPLEADO = 9009")
        Dim f As ProcesoSueldo = Abrir(Of ProcesoSueldo)("Legajos", "Proceso Sueldo")
        f.TextBox7.Text = "C9"
        f.Label15.Text = "CATEGORIA NUEVE"
        f.Fecha3.Text = "01/05/2024"
        f.TxtMoneda1.Text = "2200000"
        f.cmdgenerar.PerformClick()
        Assert.Equal("Se ha generado el sueldo de 1 empleado(s)", MDI.lblMensaje.Text)
        Assert.Equal(2200000D, CDec(Ejecutar("SELECT IMPORTE FROM SALARIO WHERE CODEMPLEADO = 9009 AND FECHAVIGENCIAHASTA IS NULL")))
        Assert.Equal(#4/30/2024#, CDate(Ejecutar("SELECT FECHAVIGENCIAHASTA FROM SALARIO WHERE CODEMPLEADO = 9009 AND IMPORTE = 2000000")))
        Assert.Equal(2200000D, CDec(Ejecutar("SELECT IMPORTE FROM CATEGORIASALARIO WHERE CODCATEGORIASALARIO = 9001")))
        f.cmdgenerar.PerformClick()
        Assert.Equal("Ya existe un Salario Vigente en este Periodo", MDI.lblMensaje.Text)
        f.Close()
    End Sub

    <Fact>
    Public Sub ProcesoSueldoNoGeneraConFechasDeMesesDistintos()
        Ejecutar("INSERT INTO CATEGORIASALARIO(CODCATEGORIASALARIO, NUMCATEGORIA, DESCATEGORIA, IMPORTE, CODEMPRESA) VALUES (9019, 'C19', 'CATEGORIA DIECINUEVE', 2000000, 1)")
        Empleado(9019, "MESES", #1/2/2024#, 2000000)
        Ejecutar("UPDATE EMPLEADO SET CODCATEGORIASALARIO = 9019 WHERE CODEMPLEADO = 9019")
        Dim f As ProcesoSueldo = Abrir(Of ProcesoSueldo)("Legajos", "Proceso Sueldo")
        f.TextBox7.Text = "C19"
        f.Label15.Text = "CATEGORIA DIECINUEVE"
        f.Fecha3.Text = "01/05/2024"
        f.Fecha2.Text = "30/06/2024"
        f.TxtMoneda1.Text = "2200000"
        f.cmdgenerar.PerformClick()
        Assert.Equal("La Fecha desde debe ser del mismo mes y del mismo año que la Fecha hasta", MDI.lblMensaje.Text)
        Assert.Equal(1, CInt(Ejecutar("SELECT COUNT(*) FROM SALARIO WHERE CODEMPLEADO = 9019")))
        f.Close()
    End Sub

    <Fact>
    Public Sub LegajoGuardaNotasSeInformanYSeBorranTodas()
        Empleado(9010, "LEGAJO", #1/2/2024#, 3000000)
        Dim f As Legajo = Abrir(Of Legajo)("Legajos", "Legajo")
        f.TextBox1.Text = "9010"
        f.TextBox1.Tag = 9010
        Clic(f.Volcar2)
        Assert.Equal("Ingrese una observación", MDI.lblMensaje.Text)
        f.TextBox2.Text = "INGRESO CON CONTRATO"
        Clic(f.Volcar2)
        Assert.Equal("Registro guardado correctamente", MDI.lblMensaje.Text)
        f.TextBox2.Text = "AMONESTACION"
        Clic(f.Volcar2)
        Dim notas As DataTable = New SentLegajo.Legajo().DsRecorrerLegajo(9010)
        Assert.Equal({"INGRESO CON CONTRATO", "AMONESTACION"}, notas.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("OBSERVACION"))).ToArray())
        Assert.Equal(Date.Today.ToString("dd/MM/yyyy"), notas.Rows(0)("FECHA"))
        f.cmdReporte.PerformClick()
        Assert.Equal(2, Informe().Where(Function(r) r("NUMEMPLEADO") = "9010").Count())
        Responder(DialogResult.Yes)
        f.cmdEliminar.PerformClick()
        Assert.Equal("Registros Eliminados", MDI.lblMensaje.Text)
        Assert.Equal(0, New SentLegajo.Legajo().DsRecorrerLegajo(9010).Rows.Count)
        f.Close()
    End Sub

    <Fact>
    Public Sub HistoricoSucursalGuardaElPeriodoYSiSeConfirmaLoBorra()
        Empleado(9011, "HISTSUC", #1/2/2024#, 3000000)
        Dim f As HistoricoSucursal = Abrir(Of HistoricoSucursal)("Legajos", "SucursalEmpleado")
        f.TextBox1.Text = "9011"
        f.TextBox1.Tag = 9011
        f.Fecha1.Text = "01/02/2024"
        f.Fecha2.Text = "31/01/2024"
        f.TextBox2.Text = "1"
        f.TextBox2.Tag = 1
        Clic(f.Volcar2)
        Assert.Equal("La fecha debe ser mayor", MDI.lblMensaje.Text)
        f.Fecha2.Text = ""
        f.FlatCheckBox1.Checked = True
        Clic(f.Volcar2)
        Assert.Equal("Registro guardado correctamente", MDI.lblMensaje.Text)
        Dim fila As DataRow = New SentHistoricoSucursal.HistoricoSucursal().DsRecorrerHistoricoSucursal(0, 9011).Rows.Cast(Of DataRow).Single()
        Assert.Equal("CASA MATRIZ", fila("DESSUCURSAL"))
        Assert.Equal("", fila("FECHAVIGENCIAHASTA"))
        f.cmdReporte.PerformClick()
        Assert.Equal("01/02/2024", Informe().Single(Function(r) r("NUMEMPLEADO") = "9011")("FECHAVIGENCIADESDE"))
        Responder(DialogResult.No)
        f.cmdEliminar.PerformClick()
        Assert.Equal(1, CInt(Ejecutar("SELECT COUNT(*) FROM HISTORICOSUCURSAL WHERE CODEMPLEADO = 9011")))
        Responder(DialogResult.Yes)
        f.cmdEliminar.PerformClick()
        Assert.Equal("Registros Eliminados", MDI.lblMensaje.Text)
        Assert.Equal(0, CInt(Ejecutar("SELECT COUNT(*) FROM HISTORICOSUCURSAL WHERE CODEMPLEADO = 9011")))
        f.Close()
    End Sub

    <Fact>
    Public Sub HistoricoDivisionGuardaElPeriodoYLoInforma()
        Ejecutar("INSERT INTO DIVISIONEMPRESA(CODDIVISION, NUMDIVISION, DESDIVISION, CODEMPRESA) VALUES (9001, '91', 'DIVISION NUEVE', 1)")
        Empleado(9012, "HISTDIV", #1/2/2024#, 3000000)
        Dim f As HistoricoDivision = Abrir(Of HistoricoDivision)("Legajos", "DivisiónEmpleado")
        f.TextBox1.Text = "9012"
        f.TextBox1.Tag = 9012
        f.Fecha1.Text = "01/02/2024"
        Clic(f.Volcar2)
        Assert.Equal("Ingrese una División", MDI.lblMensaje.Text)
        f.TextBox2.Text = "91"
        f.TextBox2.Tag = 9001
        f.Fecha2.Text = "30/06/2024"
        Clic(f.Volcar2)
        Assert.Equal("Registro guardado correctamente", MDI.lblMensaje.Text)
        Dim fila As DataRow = New SentHistoricoDivision.HistoricoDivision().DsRecorrerHistoricoSucursal(0, 9012).Rows.Cast(Of DataRow).Single()
        Assert.Equal("DIVISION NUEVE", fila("DESDIVISION"))
        Assert.Equal("30/06/2024", fila("FECHAVIGENCIAHASTA"))
        f.cmdReporte.PerformClick()
        Assert.Equal("91", Informe().Single(Function(r) r("NUMEMPLEADO") = "9012")("NUMDIVISION"))
        f.Close()
    End Sub

    <Fact>
    Public Sub MovimientoFijoPideElIvaSeGuardaYSeInforma()
        Ejecutar("INSERT INTO IVA(CODIVA, NUMIVA, DESIVA, CODEMPRESA) VALUES (9001, 91, 'EXENTA NUEVE', 1)")
        Empleado(9013, "MOVFIJO", #1/2/2024#, 3000000)
        Dim f As MovimientosFijos = Abrir(Of MovimientosFijos)("Legajos", "Movimientos Fijos por Empleado")
        f.TextBox1.Text = "9013"
        f.TextBox1.Tag = 9013
        f.TextBox3.Text = "2"
        f.TextBox3.Tag = 2
        f.Label8.Text = "AUSENCIAS"
        f.Fecha1.Text = "01/03/2024"
        f.Fecha2.Text = "31/12/2024"
        f.TxtMoneda1.Text = "50000"
        Clic(f.Volcar2)
        Assert.Equal("Ingrese un IVA", MDI.lblMensaje.Text)
        f.TextBox2.Text = "91"
        f.TextBox2.Tag = 9001
        Clic(f.Volcar2)
        Assert.Equal("Registro guardado correctamente", MDI.lblMensaje.Text)
        Dim fila As DataRow = New SentMovimientosFijos.MovimientosFijos().DsRecorrerMovimientosFijos(9013).Rows.Cast(Of DataRow).Single()
        Assert.Equal("AUSENCIAS", fila("DESTIPOMOV"))
        Assert.Equal("31/12/2024", fila("FECHAVENCIMIENTO"))
        Assert.Equal(50000D, CDec(fila("IMPORTE")))
        f.cmdReporte.PerformClick()
        Assert.Equal("EXENTA NUEVE", Informe().Single(Function(r) r("NUMEMPLEADO") = "9013")("DESIVA"))
        f.Close()
    End Sub

    ''' <summary>
    ''' A line clicked in the grid is loaded, deleted or changed; the last line left is picked too,
    ''' and the empty grid takes no Tab.
    ''' </summary>
    <Fact>
    Public Sub MovimientoFijoSeEligeEnLaGrillaSeBorraYSeCambia()
        Empleado(99014, "MOVNINGUNO", #1/2/2024#, 3000000)
        Empleado(99015, "MOVDOS", #1/2/2024#, 3000000)
        For Each codigo As Long In {990151, 990152}
            Ejecutar("INSERT INTO MOVIMIENTOSFIJOS(CODMOVIMIENTOFIJO, CODEMPLEADO, CODTIPOMOV, FECHAINICIO, FECHAVENCIMIENTO, IMPORTE, CODIVA, CODEMPRESA) " &
                     "VALUES (@p0, 99015, 2, '01/03/2024', '31/12/2024', @p1, 1, 1)", codigo, (codigo Mod 10) * 10000 + 30000)
        Next
        Dim f As MovimientosFijos = Abrir(Of MovimientosFijos)("Legajos", "Movimientos Fijos por Empleado")
        ' The employee with two lines, shown after the one with none.
        f.cmdUltimo.PerformClick()
        f.cmdAnterior.PerformClick()
        f.cmdSiguiente.PerformClick()
        Assert.Equal("99015", f.TextBox1.Text)
        Dim celda As Drawing.Rectangle = f.dgMovimientosFijos.GetCellBounds(0, 0)
        Dim elegir As Action = Sub() GetType(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.dgMovimientosFijos,
                                   {New MouseEventArgs(MouseButtons.Left, 1, celda.X + 20, celda.Y + celda.Height \ 2, 0)})
        elegir()
        Assert.Equal(40000D, CDec(f.TxtMoneda1.Text))
        Responder(DialogResult.Yes)
        Clic(f.Borrar2)
        Assert.Equal("Registro Eliminado", MDI.lblMensaje.Text)
        elegir()
        Assert.Equal(50000D, CDec(f.TxtMoneda1.Text))
        f.TxtMoneda1.Text = "55000"
        Clic(f.Volcar2)
        Assert.Equal("Registro Modificado", MDI.lblMensaje.Text)
        Assert.Equal(55000D, CDec(Ejecutar("SELECT IMPORTE FROM MOVIMIENTOSFIJOS WHERE CODEMPLEADO = 99015")))
        elegir()
        Responder(DialogResult.Yes)
        Clic(f.Borrar2)
        Assert.Equal(0, CInt(Ejecutar("SELECT COUNT(*) FROM MOVIMIENTOSFIJOS WHERE CODEMPLEADO = 99015")))
        ' Tab from the amount, then back to the movement: the focus must not stop in the empty grid.
        f.TxtMoneda1.Focus()
        f.SelectNextControl(f.TxtMoneda1, True, True, True, True)
        Assert.NotSame(f.dgMovimientosFijos, f.ActiveControl)
        f.TextBox3.Focus()
        f.Close()
    End Sub

    <Fact>
    Public Sub SalarioSeGuardaSeInformaYAdicionalVaAparte()
        Ejecutar("INSERT INTO IVA(CODIVA, NUMIVA, DESIVA, CODEMPRESA) VALUES (9002, 92, 'IVA NUEVE', 1)")
        Empleado(9014, "SALARIO", #1/2/2024#, 3000000)
        Dim f As Salarios = Abrir(Of Salarios)("Legajos", "Salarios")
        f.TextBox1.Text = "9014"
        f.TextBox1.Tag = 9014
        f.Fecha1.Text = "01/06/2024"
        f.TxtMoneda1.Text = "3500000"
        f.FlatCheckBox1.Checked = True
        Clic(f.Volcar2)
        Assert.Equal("Ingrese un IVA", MDI.lblMensaje.Text)
        f.TextBox2.Text = "92"
        f.TextBox2.Tag = 9002
        Clic(f.Volcar2)
        Assert.Equal("Registro guardado correctamente", MDI.lblMensaje.Text)
        Dim fila As DataRow = New SentSalarios.Salarios().DsRecorrerSalarios(0, 9014).Rows.Cast(Of DataRow).Single(Function(r) CStr(r("FECHAVIGENCIADESDE")) = "01/06/2024")
        Assert.Equal(3500000D, CDec(fila("IMPORTE")))
        Assert.Equal("IVA NUEVE", fila("DESIVA"))
        f.cmdReporte.PerformClick()
        Assert.Equal(2, Informe().Where(Function(r) r("NUMEMPLEADO") = "9014").Count())
        f.FlatCheckBox2.Checked = True
        f.TextBox1.Text = "9014"
        f.TextBox1.Tag = 9014
        f.Fecha1.Text = "01/06/2024"
        f.TxtMoneda1.Text = "200000"
        f.TextBox2.Text = "92"
        f.TextBox2.Tag = 9002
        Clic(f.Volcar2)
        Assert.Equal("Registro guardado correctamente", MDI.lblMensaje.Text)
        Assert.Equal(200000D, CDec(Ejecutar("SELECT IMPORTE FROM SALARIOADICIONAL WHERE CODEMPLEADO = 9014")))
        Assert.Equal(2, CInt(Ejecutar("SELECT COUNT(*) FROM SALARIO WHERE CODEMPLEADO = 9014")))
        f.Close()
    End Sub

    ''' <summary>Eliminar deletes all of the employee's fixed lines, even with one of them picked in the grid.</summary>
    <Fact>
    Public Sub MovimientoFijoEliminarBorraTodasLasLineasAunConUnaElegida()
        Empleado(9015, "MOVTODOS", #1/2/2024#, 3000000)
        Dim f As MovimientosFijos = Abrir(Of MovimientosFijos)("Legajos", "Movimientos Fijos por Empleado")
        f.TextBox1.Text = "9015"
        f.TextBox1.Tag = 9015
        For Each importe As String In {"40000", "60000"}
            f.TextBox3.Text = "2"
            f.TextBox3.Tag = 2
            f.Label8.Text = "AUSENCIAS"
            f.Fecha1.Text = "01/03/2024"
            f.Fecha2.Text = "31/12/2024"
            f.TxtMoneda1.Text = importe
            f.TextBox2.Text = "1"
            f.TextBox2.Tag = 1
            Clic(f.Volcar2)
            Assert.Equal("Registro guardado correctamente", MDI.lblMensaje.Text)
        Next
        Dim celda As Drawing.Rectangle = f.dgMovimientosFijos.GetCellBounds(0, 0)
        GetType(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.dgMovimientosFijos,
            {New MouseEventArgs(MouseButtons.Left, 1, celda.X + 20, celda.Y + celda.Height \ 2, 0)})
        Assert.Equal(40000D, CDec(f.TxtMoneda1.Text))
        Responder(DialogResult.Yes)
        f.cmdEliminar.PerformClick()
        Assert.Equal("Registros Eliminados", MDI.lblMensaje.Text)
        Assert.Equal(0, CInt(Ejecutar("SELECT COUNT(*) FROM MOVIMIENTOSFIJOS WHERE CODEMPLEADO = 9015")))
        f.Close()
    End Sub

    ''' <summary>Cancelling the report-type prompt (right click on Reporte) leaves the report of all employees.</summary>
    <Fact>
    Public Sub HistoricoDivisionCancelarElTipoDeReporteNoFalla()
        Dim f As HistoricoDivision = Abrir(Of HistoricoDivision)("Legajos", "DivisiónEmpleado")
        AlAbrirseDialogo(Sub(d) d.DialogResult = DialogResult.Cancel)
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.cmdReporte,
            {New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0)})
        Assert.Equal(0, CInt(GetType(HistoricoDivision).GetField("tipo", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
        f.Close()
    End Sub

End Class
