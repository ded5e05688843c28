Imports NPOI.SS.UserModel
''' <summary>
''' The legal registers, staff summaries and their workbooks (menu "Registros e informes"), each
''' opened from the menu and driven as a user does, on employees 17001-17099.
''' </summary>
Public Class RegistrosTests
    Inherits Prueba

    ''' <summary>Answers the next save dialog with the file ruta, as a user types it and accepts.</summary>
    Friend Shared Sub GuardarComo(ByVal ruta As String)
        AlAbrirseDialogo(Sub(d)
                             Dim nombre As ComboBox = Controles(d).OfType(Of ComboBox).First(Function(c) c.DropDownStyle <> ComboBoxStyle.DropDownList)
                             nombre.Text = ruta
                             d.AcceptButton.PerformClick()
                         End Sub)
    End Sub

    Private Shared Function Controles(ByVal padre As Control) As IEnumerable(Of Control)
        Return padre.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(Controles(c)))
    End Function

    Private Shared Function NuevoArchivo(ByVal nombre As String) As String
        Return IO.Path.Combine(IO.Path.GetTempPath(), nombre & "_" & Guid.NewGuid.ToString("N") & ".xls")
    End Function

    ''' <summary>The first sheet of the workbook at ruta.</summary>
    Private Shared Function Hoja(ByVal ruta As String) As ISheet
        Using fs As New IO.FileStream(ruta, IO.FileMode.Open, IO.FileAccess.Read)
            Return WorkbookFactory.Create(fs).GetSheetAt(0)
        End Using
    End Function

    ''' <summary>The sheet's row whose cell in column columna (from 0) reads texto.</summary>
    Private Shared Function Fila(ByVal hoja As ISheet, ByVal columna As Integer, ByVal texto As String) As IRow
        For r As Integer = 1 To hoja.LastRowNum
            Dim celda As ICell = hoja.GetRow(r)?.GetCell(columna)
            If celda IsNot Nothing AndAlso celda.ToString.Trim = texto Then Return hoja.GetRow(r)
        Next
        Return Nothing
    End Function

    ''' <summary>The rows of the report just opened, as its workbook export gives them (column name to text).</summary>
    Private Shared Function Informe() As List(Of Dictionary(Of String, String))
        Dim ver As VerInformes = Application.OpenForms.OfType(Of VerInformes).Last()
        Dim reporte As CrystalDecisions.CrystalReports.Engine.ReportDocument = ver.MyCrystalReportViewer1.ReportSource
        Dim ruta As String = NuevoArchivo("registro")
        reporte.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.Excel, ruta)
        ver.Close()
        Dim h As ISheet = Hoja(ruta)
        Dim titulos As IRow = h.GetRow(0)
        Dim filas As New List(Of Dictionary(Of String, String))
        For r As Integer = 1 To h.LastRowNum
            Dim f As New Dictionary(Of String, String)
            For c As Integer = 0 To titulos.LastCellNum - 1
                Dim celda As ICell = h.GetRow(r).GetCell(c)
                f(titulos.GetCell(c).StringCellValue) = If(celda Is Nothing, "", celda.ToString)
            Next
            filas.Add(f)
        Next
        Return filas
    End Function

    ''' <summary>A line of a monthly closing: hours and amount of concept concepto for the employee in that month.</summary>
    Private Shared Sub Cierre(ByVal codigo As Long, ByVal mes As Date, ByVal concepto As Long, ByVal horas As Decimal, ByVal importe As Decimal)
        Ejecutar("INSERT INTO PROCESOCIERRE(CODCIERRE, CODEMPLEADO, CODEMPRESA, FECHADESDE, FECHAHASTA, CODSUCURSAL, CODTIPOMOV, HORAMOV, IMPORTEMOV, TIPOCIERRE, SUMARESTA) " &
                 "SELECT @p0, @p0, 1, @p1, @p2, 1, @p3, @p4, @p5, 1, SUMARESTA FROM TIPOMOVIMIENTOSUELDO WHERE CODTIPOMOV = @p3",
                 codigo, mes, mes.AddMonths(1).AddDays(-1), concepto, horas, importe)
    End Sub

    <Fact>
    Public Sub RegistroDeEmpleadosPideElAnhoEInformaALosDelAnho()
        Empleado(17001, "ANA", #3/1/2031#, 3000000)
        Empleado(17002, "LUIS", #5/2/2031#, 2800000)
        Empleado(17003, "TARDIO", #1/5/2032#, 2800000)
        Dim f As RegistroEmpleados = Abrir(Of RegistroEmpleados)("Registros e informes", "Registro de Empleados y Obreros")
        f.cmdMostrar.PerformClick()
        Assert.Equal("Especifique el Año...", MDI.lblMensaje.Text)
        f.TextBox1.Text = "2031"
        f.cmdMostrar.PerformClick()
        Dim filas As List(Of Dictionary(Of String, String)) = Informe()
        Assert.Equal("ANA", filas.Single(Function(r) r("Campo1") = "17001")("Campo2"))
        Assert.Contains(filas, Function(r) r("Campo1") = "17002")
        Assert.DoesNotContain(filas, Function(r) r("Campo1") = "17003")
        f.Close()
    End Sub

    <Fact>
    Public Sub RegistroDeEmpleadosNuevoEscribeElLibro()
        Empleado(17011, "CARLA", #2/1/2031#, 3000000)
        Empleado(17012, "PEDRO", #6/1/2031#, 2800000)
        Dim f As RegistroEmpleadosyObrerosNuevo = Abrir(Of RegistroEmpleadosyObrerosNuevo)("Registros e informes", "Registro de Empleados y Obreros - Excel")
        f.TextBox1.Text = ""
        f.cmdMostrar.PerformClick()
        Assert.Equal("Especifique el Año...", MDI.lblMensaje.Text)
        f.TextBox1.Text = "2031"
        Dim ruta As String = NuevoArchivo("empleados")
        GuardarComo(ruta)
        f.cmdMostrar.PerformClick()
        Dim h As ISheet = Hoja(ruta)
        Assert.Equal("DOCUMENTO", h.GetRow(0).GetCell(1).StringCellValue)
        Assert.Equal("CARLA", Fila(h, 1, "17011").GetCell(2).StringCellValue)
        Assert.Equal("PRUEBA", Fila(h, 1, "17012").GetCell(3).StringCellValue)
        f.Close()
    End Sub

    <Fact>
    Public Sub RegistroDeEmpleadosConAnhoCeroDiceQueNoEsValido()
        Dim f As RegistroEmpleados = Abrir(Of RegistroEmpleados)("Registros e informes", "Registro de Empleados y Obreros")
        f.TextBox1.Text = "0000"
        f.cmdMostrar.PerformClick()
        Assert.Equal("Año no válido...", MDI.lblMensaje.Text)
        f.Close()
    End Sub

    <Fact>
    Public Sub RegistroDeEmpleadosNuevoDelPrimerSemestreDejaFueraALosQueEntranDespues()
        Empleado(17151, "ENERO", #1/10/2033#, 3000000)
        Empleado(17152, "AGOSTO", #8/1/2033#, 2800000)
        Dim f As RegistroEmpleadosyObrerosNuevo = Abrir(Of RegistroEmpleadosyObrerosNuevo)("Registros e informes", "Registro de Empleados y Obreros - Excel")
        f.TextBox1.Text = "2033"
        f.TextBox2.Text = "1"
        Dim ruta As String = NuevoArchivo("empleados")
        GuardarComo(ruta)
        f.cmdMostrar.PerformClick()
        Dim h As ISheet = Hoja(ruta)
        Assert.NotNull(Fila(h, 1, "17151"))
        Assert.Null(Fila(h, 1, "17152"))
        f.Close()
    End Sub

    <Fact>
    Public Sub DatosDeLaEmpresaPidenLaSucursalYVanAlLibro()
        Ejecutar("UPDATE EMPRESA SET NOMCONTRIBUYENTE = 'EMPRESA PRUEBA SA', RUCCONTRIBUYENTE = '80012345-6' WHERE CODEMPRESA = 1")
        Ejecutar("INSERT INTO SUCURSAL(CODSUCURSAL, NUMSUCURSAL, DESSUCURSAL, CODEMPRESA, NUMPATRONAL, NUMPATRONALIPS, DIRECCION, TELEFONO) " &
                 "VALUES (17002, '1702', 'SUCURSAL DATOS', 1, 'MJT1702', 'IPS1702', 'AVDA ESPAÑA 1702', '021 1702')")
        Dim f As RegistroEmpresaExcel = Abrir(Of RegistroEmpresaExcel)("Registros e informes", "Datos de la Empresa")
        f.TextBox1.Text = "2031"
        f.cmdMostrar.PerformClick()
        Assert.Equal("Ingrese la Sucursal", MDI.lblMensaje.Text)
        f.TextBox9.Text = "1702"
        f.TextBox9.Tag = 17002
        f.TextBox3.Text = "MARIA PEREZ"
        f.TextBox6.Text = "maria@empresa.com.py"
        Dim ruta As String = NuevoArchivo("empresa")
        GuardarComo(ruta)
        f.cmdMostrar.PerformClick()
        Dim h As ISheet = Hoja(ruta)
        Assert.Equal("EMPRESA PRUEBA SA", h.GetRow(4).GetCell(2).StringCellValue)
        Assert.Equal("MJT1702", h.GetRow(5).GetCell(2).StringCellValue)
        Assert.Equal("IPS1702", h.GetRow(6).GetCell(2).StringCellValue)
        Assert.Equal("80012345-6", h.GetRow(7).GetCell(2).StringCellValue)
        Assert.Equal("AVDA ESPAÑA 1702", h.GetRow(10).GetCell(2).StringCellValue)
        Assert.Equal("MARIA PEREZ", h.GetRow(13).GetCell(2).StringCellValue)
        Assert.Equal("maria@empresa.com.py", h.GetRow(16).GetCell(2).StringCellValue)
        f.Close()
    End Sub

    ''' <summary>The employees of branch 17003, employer number SJ17, whose wages the registers show.</summary>
    Private Shared Sub EmpleadoSJ17(ByVal codigo As Long, ByVal nombre As String)
        If CInt(Ejecutar("SELECT COUNT(*) FROM SUCURSAL WHERE CODSUCURSAL = 17003")) = 0 Then
            Ejecutar("INSERT INTO SUCURSAL(CODSUCURSAL, NUMSUCURSAL, DESSUCURSAL, CODEMPRESA, NUMPATRONAL) VALUES (17003, '1703', 'SUCURSAL SJ17', 1, 'SJ17')")
        End If
        Empleado(codigo, nombre, #1/2/2034#, 3000000)
        Ejecutar("UPDATE EMPLEADO SET CODSUCURSAL = 17003 WHERE CODEMPLEADO = @p0", codigo)
    End Sub

    <Fact>
    Public Sub RegistroDeSueldosYJornalesDelMes()
        EmpleadoSJ17(17021, "SUELDO")
        EmpleadoSJ17(17022, "JORNAL")
        Cierre(17021, #3/1/2034#, 1, 240, 3000000)
        Cierre(17021, #3/1/2034#, 3, 10, 180000)
        Cierre(17022, #3/1/2034#, 1, 240, 2400000)
        Cierre(17022, #3/1/2034#, 9, 0, 216000)
        Dim f As RegistroSueldosJornales = Abrir(Of RegistroSueldosJornales)("Registros e informes", "Registro de Sueldos y Jornales")
        f.cmdMostrar.PerformClick()
        Assert.Equal("Ingrese las Fechas...", MDI.lblMensaje.Text)
        f.Fecha1.Text = "01/03/2034"
        f.Fecha2.Text = "31/03/2034"
        f.FlatComboBox1.Text = "SJ17"
        f.TextBox5.Text = "17021"
        f.TextBox6.Text = "17022"
        f.cmdMostrar.PerformClick()
        Dim filas As List(Of Dictionary(Of String, String)) = Informe()
        Assert.Equal(2, filas.Count)
        Dim sueldo As Dictionary(Of String, String) = filas.Single(Function(r) r("NUMEMPLEADO") = "17021")
        Assert.Equal(3000000D, CDec(sueldo("Numero8")))
        Assert.Equal(180000D, CDec(sueldo("Numero31")))
        Assert.Equal(3180000D, CDec(sueldo("Numero24")))
        Assert.Equal(216000D, CDec(filas.Single(Function(r) r("NUMEMPLEADO") = "17022")("Numero25")))
        f.Close()
    End Sub

    <Fact>
    Public Sub RegistroDeSueldosYJornalesLimpiarQuitaLaSucursal()
        EmpleadoSJ17(17095, "LIMPIO")
        Cierre(17095, #4/1/2034#, 1, 240, 3000000)
        Dim f As RegistroSueldosJornales = Abrir(Of RegistroSueldosJornales)("Registros e informes", "Registro de Sueldos y Jornales")
        ' The branch CASA MATRIZ picked with the search, as it leaves the box; then Limpiar.
        f.TextBox9.Text = "1"
        f.TextBox9.Tag = 1
        f.cmdLimpiar.PerformClick()
        f.Fecha1.Text = "01/04/2034"
        f.Fecha2.Text = "30/04/2034"
        f.FlatComboBox1.Text = "SJ17"
        f.TextBox5.Text = "17095"
        f.TextBox6.Text = "17095"
        f.cmdMostrar.PerformClick()
        Assert.Equal(3000000D, CDec(Informe().Single(Function(r) r("NUMEMPLEADO") = "17095")("Numero10")))
        f.Close()
    End Sub

    <Fact>
    Public Sub SueldosYJornalesAnual()
        EmpleadoSJ17(17031, "ANUAL")
        EmpleadoSJ17(17032, "SEGUNDO")
        Cierre(17031, #1/1/2034#, 1, 240, 3000000)
        Cierre(17031, #8/1/2034#, 1, 240, 3100000)
        Cierre(17032, #12/1/2034#, 8, 0, 2000000)
        Dim f As RegistroSueldoJornalesSemestrales = Abrir(Of RegistroSueldoJornalesSemestrales)("Registros e informes", "Sueldos y Jornales - Anual")
        f.cmdMostrar.PerformClick()
        Assert.Equal("Especifique el Año...", MDI.lblMensaje.Text)
        f.TextBox1.Text = "2034"
        f.FlatComboBox1.Text = "SJ17"
        f.TextBox3.Text = "17031"
        f.TextBox4.Text = "17032"
        f.cmdMostrar.PerformClick()
        Dim filas As List(Of Dictionary(Of String, String)) = Informe()
        Dim anual As Dictionary(Of String, String) = filas.Single(Function(r) r("NUMEMPLEADO") = "17031")
        Assert.Equal(3000000D, CDec(anual("Numero4")))
        Assert.Equal(3100000D, CDec(anual("Numero28")))
        Assert.Equal(6100000D, CDec(anual("Numero19")))
        Assert.Equal(2000000D, CDec(filas.Single(Function(r) r("NUMEMPLEADO") = "17032")("Numero20")))
        ' Up to branch 1703 leaves out the employee of branch 1704, of the same employer number.
        Ejecutar("INSERT INTO SUCURSAL(CODSUCURSAL, NUMSUCURSAL, DESSUCURSAL, CODEMPRESA, NUMPATRONAL) VALUES (17004, '1704', 'SUCURSAL SJ17 B', 1, 'SJ17')")
        Empleado(17033, "OTRA SUCURSAL", #1/2/2034#, 3000000)
        Ejecutar("UPDATE EMPLEADO SET CODSUCURSAL = 17004 WHERE CODEMPLEADO = 17033")
        Cierre(17033, #3/1/2034#, 1, 240, 3000000)
        f.TextBox4.Text = "17033"
        f.TextBox10.Text = "1703"
        f.cmdMostrar.PerformClick()
        Assert.Equal("17031,17032", String.Join(",", Informe().Select(Function(r) r("NUMEMPLEADO")).OrderBy(Function(n) n)))
        f.Close()
    End Sub

    ''' <summary>Two men and a woman, employees of the employer number P17 in 2033; one more who left in 2032.</summary>
    Private Shared Sub PersonalP17()
        If CInt(Ejecutar("SELECT COUNT(*) FROM SUCURSAL WHERE CODSUCURSAL = 17001")) > 0 Then Return
        Ejecutar("INSERT INTO SUCURSAL(CODSUCURSAL, NUMSUCURSAL, DESSUCURSAL, CODEMPRESA, NUMPATRONAL) VALUES (17001, '1701', 'SUCURSAL P17', 1, 'P17')")
        Empleado(17041, "VARON", #2/1/2033#, 3000000)
        Empleado(17042, "MUJER", #2/1/2033#, 3000000)
        Empleado(17043, "OTRO", #4/1/2030#, 3000000)
        Empleado(17044, "IDO", #4/1/2030#, 3000000)
        Ejecutar("UPDATE EMPLEADO SET CODSUCURSAL = 17001 WHERE CODEMPLEADO BETWEEN 17041 AND 17044")
        Ejecutar("UPDATE EMPLEADO SET CODSEXO = 2 WHERE CODEMPLEADO = 17042")
        Ejecutar("UPDATE EMPLEADO SET FECHASALIDA = '30/06/2032' WHERE CODEMPLEADO = 17044")
    End Sub

    <Fact>
    Public Sub ResumenGeneralInformaYExportaLasPersonasOcupadas()
        PersonalP17()
        Dim f As ResumenGeneral = Abrir(Of ResumenGeneral)("Registros e informes", "Resumen General")
        f.cmdMostrar.PerformClick()
        Assert.Equal("Especifique el Año...", MDI.lblMensaje.Text)
        f.TextBox1.Text = "2033"
        f.cmdMostrar.PerformClick()
        Dim p17 As Dictionary(Of String, String) = Informe().Single(Function(r) r("Campo3") = "P17")
        Assert.Equal(2D, CDec(p17("Numero3")))
        Assert.Equal(1D, CDec(p17("Numero5")))
        Dim ruta As String = NuevoArchivo("resumen")
        GuardarComo(ruta)
        f.cmdExportar.PerformClick()
        Dim linea As IRow = Fila(Hoja(ruta), 0, "P17")
        Assert.Equal("2033", linea.GetCell(1).ToString)
        Assert.Equal(2.0, linea.GetCell(4).NumericCellValue)
        Assert.Equal(1.0, linea.GetCell(5).NumericCellValue)
        f.Close()
    End Sub

    <Fact>
    Public Sub ResumenGeneralRechazaUnAnhoQueNoEsDeCuatroCifras()
        Dim f As ResumenGeneral = Abrir(Of ResumenGeneral)("Registros e informes", "Resumen General")
        MDI.lblMensaje.Text = ""
        f.TextBox1.Text = "33"
        f.cmdMostrar.PerformClick()
        Assert.Equal("Año no válido...", MDI.lblMensaje.Text)
        MDI.lblMensaje.Text = ""
        f.TextBox1.Text = "0000"
        f.cmdMostrar.PerformClick()
        Assert.Equal("Año no válido...", MDI.lblMensaje.Text)
        f.Close()
    End Sub

    <Fact>
    Public Sub ResumenDePersonasOcupadasDelNumeroPatronal()
        PersonalP17()
        Dim f As ResumenPersonasOcupadas = Abrir(Of ResumenPersonasOcupadas)("Registros e informes", "Resumen de Personas Ocupadas")
        f.cmdMostrar.PerformClick()
        Assert.Equal("Especifique el Año...", MDI.lblMensaje.Text)
        f.TextBox1.Text = "2033"
        f.FlatComboBox1.Text = "P17"
        f.cmdMostrar.PerformClick()
        Dim p17 As Dictionary(Of String, String) = Informe().Single()
        Assert.Equal("P17", p17("Campo3"))
        Assert.Equal(3D, CDec(p17("Numero10")))
        f.Close()
    End Sub

    <Fact>
    Public Sub ResumenDePersonasOcupadasAlLibro()
        PersonalP17()
        Dim f As ResumenPersonasOcupadasExcel = Abrir(Of ResumenPersonasOcupadasExcel)("Registros e informes", "Resumen de Personas Ocupadas Excel")
        f.cmdMostrar.PerformClick()
        Assert.Equal("Especifique el Año...", MDI.lblMensaje.Text)
        f.TextBox1.Text = "2033"
        Dim ruta As String = NuevoArchivo("personas")
        GuardarComo(ruta)
        f.cmdMostrar.PerformClick()
        Dim linea As IRow = Fila(Hoja(ruta), 0, "P17")
        Assert.Equal(2.0, linea.GetCell(4).NumericCellValue)
        Assert.Equal(1.0, linea.GetCell(5).NumericCellValue)
        f.Close()
    End Sub

    <Fact>
    Public Sub ResumenDePersonasOcupadasParaExcellAlLibro()
        PersonalP17()
        Dim f As ResumenPersonasOcupadas_Excell = Abrir(Of ResumenPersonasOcupadas_Excell)("Registros e informes", "Resumen de Personas Ocupadas para Excell")
        f.cmdMostrar.PerformClick()
        Assert.Equal("Especifique el Año...", MDI.lblMensaje.Text)
        f.TextBox1.Text = "2033"
        f.cmdMostrar.PerformClick()
        Assert.Equal("Ingrese una Sucursal...", MDI.lblMensaje.Text)
        f.TextBox9.Text = "1701"
        f.TextBox9.Tag = 17001
        Dim ruta As String = NuevoArchivo("personas2")
        GuardarComo(ruta)
        f.cmdMostrar.PerformClick()
        Dim linea As IRow = Fila(Hoja(ruta), 0, "P17")
        Assert.Equal(2.0, linea.GetCell(4).NumericCellValue)
        Assert.Equal(1.0, linea.GetCell(5).NumericCellValue)
        f.Close()
    End Sub

    <Fact>
    Public Sub RegistroDeSueldosYJornalesAlLibro()
        EmpleadoSJ17(17051, "ENERO")
        EmpleadoSJ17(17052, "JULIO")
        Cierre(17051, #1/1/2035#, 1, 240, 3000000)
        Cierre(17052, #7/1/2035#, 1, 200, 2500000)
        Dim f As RegistroSueldoJornalesExcel = Abrir(Of RegistroSueldoJornalesExcel)("Registros e informes", "Registro de Sueldos y Jornales - Excel")
        f.cmdMostrar.PerformClick()
        Assert.Equal("Especifique el Año...", MDI.lblMensaje.Text)
        f.TextBox1.Text = "2035"
        f.TextBox3.Text = "17051"
        f.TextBox4.Text = "17052"
        Dim ruta As String = NuevoArchivo("sueldos")
        GuardarComo(ruta)
        f.cmdMostrar.PerformClick()
        Dim h As ISheet = Hoja(ruta)
        Assert.Equal("S_ENE", h.GetRow(0).GetCell(5).StringCellValue)
        Assert.Equal(3000000.0, Fila(h, 1, "17051").GetCell(5).NumericCellValue)
        Assert.Equal(200.0, Fila(h, 1, "17052").GetCell(16).NumericCellValue)
        Assert.Equal(2500000.0, Fila(h, 1, "17052").GetCell(17).NumericCellValue)
        f.Close()
    End Sub

    <Fact>
    Public Sub SueldosYJornalesSemestralAlLibro()
        EmpleadoSJ17(17061, "PRIMERO")
        EmpleadoSJ17(17062, "SEGUNDO")
        Cierre(17061, #2/1/2035#, 1, 240, 3000000)
        Cierre(17062, #2/1/2035#, 1, 240, 2000000)
        Cierre(17062, #2/1/2035#, 3, 5, 90000)
        Dim f As RegistroSueldoJornalesSemestralesNuevo2014Excel = Abrir(Of RegistroSueldoJornalesSemestralesNuevo2014Excel)("Registros e informes", "Sueldos y Jornales - Semestral - Excel")
        f.TextBox1.Text = "2035"
        f.cmdMostrar.PerformClick()
        Assert.Equal("Ingrese la Sucursal", MDI.lblMensaje.Text)
        f.TextBox9.Text = "1703"
        f.TextBox9.Tag = 17003
        f.FlatComboBox1.Text = "SJ17"
        f.TextBox2.Text = "1"
        f.TextBox3.Text = "17061"
        f.TextBox4.Text = "17062"
        Dim ruta As String = NuevoArchivo("semestral")
        GuardarComo(ruta)
        f.cmdMostrar.PerformClick()
        Dim h As ISheet = Hoja(ruta)
        Assert.Equal("SJ17", Fila(h, 1, "17061").GetCell(0).StringCellValue)
        Assert.Equal(3000000.0, Fila(h, 1, "17061").GetCell(7).NumericCellValue)
        Assert.Equal(5.0, Fila(h, 1, "17062").GetCell(28).NumericCellValue)
        Assert.Equal(2090000.0, Fila(h, 1, "17062").GetCell(38).NumericCellValue)
        f.Close()
    End Sub

    <Fact>
    Public Sub SueldosYJornalesSemestralAlLibroConLasHorasDeSetiembre()
        EmpleadoSJ17(17097, "SETIEMBRE")
        Cierre(17097, #9/1/2035#, 1, 200, 2500000)
        Dim f As RegistroSueldoJornalesSemestralesNuevo2014Excel = Abrir(Of RegistroSueldoJornalesSemestralesNuevo2014Excel)("Registros e informes", "Sueldos y Jornales - Semestral - Excel")
        f.TextBox1.Text = "2035"
        f.TextBox9.Text = "1703"
        f.TextBox9.Tag = 17003
        f.FlatComboBox1.Text = "SJ17"
        f.TextBox2.Text = "2"
        f.TextBox3.Text = "17097"
        f.TextBox4.Text = "17097"
        Dim ruta As String = NuevoArchivo("setiembre")
        GuardarComo(ruta)
        f.cmdMostrar.PerformClick()
        Dim h As ISheet = Hoja(ruta)
        Assert.Equal("H_SET", h.GetRow(0).GetCell(20).StringCellValue)
        Assert.Equal(200.0, Fila(h, 1, "17097").GetCell(20).NumericCellValue)
        Assert.Equal(2500000.0, Fila(h, 1, "17097").GetCell(21).NumericCellValue)
        f.Close()
    End Sub

    <Fact>
    Public Sub PlanillaDeIPSInformaYEscribeElArchivo()
        EmpleadoSJ17(17071, "IPS UNO")
        EmpleadoSJ17(17072, "IPS DOS")
        Ejecutar("UPDATE EMPLEADO SET NUMEROIPS = 'S' + NUMEMPLEADO WHERE CODEMPLEADO IN (17071, 17072)")
        Cierre(17071, #3/1/2036#, 1, 240, 3000000)
        Cierre(17071, #3/1/2036#, 9, 0, 270000)
        Cierre(17072, #3/1/2036#, 1, 240, 2400000)
        Cierre(17072, #3/1/2036#, 3, 8, 100000)
        Dim f As CopiaRangoPlanillaIPSREIWIN = Abrir(Of CopiaRangoPlanillaIPSREIWIN)("Registros e informes", "Planilla de IPS")
        f.Fecha1.Text = ""
        f.cmdMostrar.PerformClick()
        Assert.Equal("Ingrese una fecha", MDI.lblMensaje.Text)
        f.Fecha1.Text = "01/03/2036"
        f.Fecha2.Text = "31/03/2036"
        f.TextBox3.Text = "17071"
        f.TextBox4.Text = "17072"
        f.cmdMostrar.PerformClick()
        Dim filas As List(Of Dictionary(Of String, String)) = Informe()
        Assert.Equal(2, filas.Count)
        Dim uno As Dictionary(Of String, String) = filas.Single(Function(r) r("CEDULA") = "17071")
        Assert.Equal(3000000D, CDec(uno("SALARIO")))
        Assert.Equal(270000D, CDec(uno("IPS")))
        Assert.Equal(30D, CDec(uno("DIAS")))
        Assert.Equal(2500000D, CDec(filas.Single(Function(r) r("CEDULA") = "17072")("SALARIO")))
        ' The file: the folder dialog accepted as it opens (no folder chosen) leaves it in the current folder.
        f.FlatCheckBox1.Checked = True
        Responder(DialogResult.OK)
        f.cmdMostrar.PerformClick()
        Assert.Equal("Exportación finalizada; Total Imponible = 5500000 ", MDI.lblMensaje.Text)
        Dim lineas As String() = IO.File.ReadAllLines("ATDISKET[1].txt")
        IO.File.Delete("ATDISKET[1].txt")
        Assert.Equal(2, lineas.Length)
        Assert.Contains(";S17071;17071;PRUEBA;IPS UNO;2;30;3000000;032036;0;3000000", lineas(0) & lineas(1))
        f.Close()
    End Sub

    <Fact>
    Public Sub SueldosYJornalesSemestralAlLibroConLasHorasExtrasAlCien()
        EmpleadoSJ17(17085, "EXTRAS")
        Cierre(17085, #3/1/2035#, 1, 240, 3000000)
        Cierre(17085, #3/1/2035#, 5, 4, 80000)
        Dim f As RegistroSueldoJornalesSemestralesNuevo2014Excel = Abrir(Of RegistroSueldoJornalesSemestralesNuevo2014Excel)("Registros e informes", "Sueldos y Jornales - Semestral - Excel")
        f.TextBox1.Text = "2035"
        f.TextBox9.Text = "1703"
        f.TextBox9.Tag = 17003
        f.FlatComboBox1.Text = "SJ17"
        f.TextBox2.Text = "1"
        f.TextBox3.Text = "17085"
        f.TextBox4.Text = "17085"
        Dim ruta As String = NuevoArchivo("extras")
        GuardarComo(ruta)
        f.cmdMostrar.PerformClick()
        Dim h As ISheet = Hoja(ruta)
        Assert.Equal("S_100", h.GetRow(0).GetCell(31).StringCellValue)
        Assert.Equal(4.0, Fila(h, 1, "17085").GetCell(30).NumericCellValue)
        Assert.Equal(80000.0, Fila(h, 1, "17085").GetCell(31).NumericCellValue)
        f.Close()
    End Sub

    ''' <summary>The semestral type (right click on Mostrar, answer 2) is not available: no workbook of the whole year is written for it.</summary>
    <Fact>
    Public Sub ResumenDePersonasOcupadasSemestralNoDisponible()
        PersonalP17()
        Dim f As ResumenPersonasOcupadasExcel = Abrir(Of ResumenPersonasOcupadasExcel)("Registros e informes", "Resumen de Personas Ocupadas Excel")
        AlAbrirseDialogo(Sub(d)
                             Controles(d).OfType(Of TextBox).First().Text = "2"
                             d.DialogResult = DialogResult.OK
                         End Sub)
        GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.cmdMostrar,
            {New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0)})
        f.TextBox1.Text = "2033"
        f.TextBox2.Text = "1"
        Dim ruta As String = NuevoArchivo("semestral")
        GuardarComo(ruta)
        f.cmdMostrar.PerformClick()
        Assert.Equal("Opción no disponible", MDI.lblMensaje.Text)
        Assert.False(IO.File.Exists(ruta))
        f.Close()
    End Sub

End Class
