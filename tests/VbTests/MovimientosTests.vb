Imports System.Reflection

''' <summary>Payroll movements, clock imports and corrections, opened from the main menu.</summary>
Public Class MovimientosTests
    Inherits Prueba

    ''' <summary>Leaves a control as the user does, so its Validated handler runs.</summary>
    Private Shared Sub Validar(ByVal control As Control)
        GetType(Control).GetMethod("OnValidated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, New Object() {EventArgs.Empty})
    End Sub

    Private Shared Sub Pulsar(ByVal control As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, New Object() {EventArgs.Empty})
    End Sub

    ''' <summary>The texts of the message boxes the screens opened, each answered with Yes (or OK).</summary>
    Private Shared ReadOnly Dialogos As New List(Of String)

    Private Shared Sub Responder()
        Dialogos.Clear()
        Dim t As Timer = NuevoReloj(200)
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If f.Modal Then
                                       Dim campo As FieldInfo = f.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                       Dim texto As String = If(campo IsNot Nothing, CStr(campo.GetValue(f)), "")
                                       Dialogos.Add(f.Text & ": " & texto)
                                       Console.WriteLine("DIALOGO " & f.Text & ": " & Left(texto, 1500))
                                       f.DialogResult = DialogResult.Yes
                                   End If
                               Next
                           End Sub
        t.Start()
    End Sub

    Private Shared Sub Linea(ByVal f As Movimiento, ByVal empleado As String, ByVal importe As String)
        f.TextBox4.Text = empleado
        Validar(f.TextBox4)
        f.TxtMoneda5.Text = importe
        Pulsar(f.Volcar2)
    End Sub

    Private Shared Function Importes(ByVal codmovi As Long) As String
        Dim dt As DataTable = New SentMovimiento.Movimiento().DsRecorrerDetalle(codmovi)
        Return String.Join(";", dt.Rows.Cast(Of DataRow).Select(Function(r) r("NUMEMPLEADO").ToString.Trim & "=" & CDec(r("IMPORTE")).ToString("0")))
    End Function

    <Fact>
    Public Sub MovimientoConDosLineasSeGuardaSeLeeSeModificaYSeElimina()
        Empleado(10001, "ANA", #1/1/2020#, 3000000D)
        Empleado(10002, "BETO", #1/1/2020#, 2500000D)
        Responder()
        Dim f As Movimiento = Abrir(Of Movimiento)("Movimientos", "Carga de Movimientos")
        f.cmdNuevo.PerformClick()
        Dim numero As String = f.TextBox1.Text
        f.cmdGrabar.PerformClick()
        Assert.Equal("Ingrese un Tipo de Movimiento", MDI.lblMensaje.Text)
        f.TextBox2.Text = "23"
        Validar(f.TextBox2)
        f.TxtMoneda2.Text = "1"
        Linea(f, "10001", "150.000")
        Linea(f, "10002", "200.000")
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro guardado correctamente", MDI.lblMensaje.Text)
        Dim codmovi As Long = Principal.funcion.Validar_Tabla("CODMOVI", "MOVISUELDO", "NUMMOVI", numero, EmpCodigo)
        Assert.Equal("10001=150000;10002=200000", Importes(codmovi))
        f.Close()

        ' A new screen finds it as the last movement, and it is changed there: a third line.
        Empleado(10003, "CARLA", #1/1/2020#, 2000000D)
        f = Abrir(Of Movimiento)("Movimientos", "Carga de Movimientos")
        f.cmdUltimo.PerformClick()
        Assert.Equal(numero, f.TextBox1.Text)
        Assert.Equal("23", f.TextBox2.Text)
        f.cmdModificar.PerformClick()
        Linea(f, "10003", "50.000")
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro Modificado", MDI.lblMensaje.Text)
        Assert.Equal("10001=150000;10002=200000;10003=50000", Importes(codmovi))
        Assert.Empty(Dialogos)

        f.cmdEliminar.PerformClick()
        Assert.Equal("Registro Eliminado", MDI.lblMensaje.Text)
        Assert.Equal(1, Dialogos.Count)
        Assert.Equal("", Importes(codmovi))
        Assert.Equal(0L, Principal.funcion.Validar_Tabla("CODMOVI", "MOVISUELDO", "NUMMOVI", numero, EmpCodigo))
        f.Close()
    End Sub

    <Fact>
    Public Sub HorasExtrasSeValuanPorLaHoraDelSalario()
        Empleado(10004, "HORAS", #1/1/2020#, 3000000D)
        Responder()
        Dim f As Movimiento = Abrir(Of Movimiento)("Movimientos", "Carga de Movimientos")
        f.cmdNuevo.PerformClick()
        f.TextBox2.Text = "3"
        Validar(f.TextBox2)
        f.TxtMoneda2.Text = "1"
        f.TextBox4.Text = "10004"
        Validar(f.TextBox4)
        f.TxtMoneda4.Text = "2"
        Validar(f.TxtMoneda4)
        ' 3.000.000 a month / (30 days x 8 hours) = 12.500 an hour.
        Assert.Equal(25000D, CDec(f.TxtMoneda5.Text))
        f.Close()
    End Sub

    ''' <summary>
    ''' A workbook whose sheet is named after the movement, with a title row and one row per employee.
    ''' A row or an amount given as Nothing is left without cells.
    ''' </summary>
    Private Shared Function Libro(ByVal hoja As String, ByVal ParamArray filas()() As Object) As String
        Dim ruta As String = IO.Path.Combine(IO.Path.GetTempPath(), "importar_" & Guid.NewGuid.ToString("N") & ".xls")
        Dim wb As New NPOI.HSSF.UserModel.HSSFWorkbook
        Dim sh As NPOI.SS.UserModel.ISheet = wb.CreateSheet(hoja)
        Dim titulo As NPOI.SS.UserModel.IRow = sh.CreateRow(0)
        titulo.CreateCell(0).SetCellValue("CEDULA")
        titulo.CreateCell(1).SetCellValue("EMPLEADO")
        titulo.CreateCell(2).SetCellValue("MONTO")
        For i As Integer = 0 To filas.Length - 1
            If filas(i) Is Nothing Then Continue For
            Dim r As NPOI.SS.UserModel.IRow = sh.CreateRow(i + 1)
            r.CreateCell(0).SetCellValue(CStr(filas(i)(0)))
            r.CreateCell(1).SetCellValue(CStr(filas(i)(1)))
            If filas(i)(2) IsNot Nothing Then r.CreateCell(2).SetCellValue(CDbl(filas(i)(2)))
        Next
        Using fs As New IO.FileStream(ruta, IO.FileMode.Create)
            wb.Write(fs)
        End Using
        Return ruta
    End Function

    ''' <summary>Imports the workbook into movement 18 on the date given, only the employee given if any.</summary>
    Private Shared Sub Importar(ByVal ruta As String, ByVal fecha As String, Optional ByVal empleado As String = "")
        Responder()
        Dim f As ImportarMovimientos = Abrir(Of ImportarMovimientos)("Movimientos", "Importar Movimientos")
        f.TextBox3.Text = "18"
        Validar(f.TextBox3)
        f.Fecha1.Text = fecha
        f.TextBox4.Text = empleado
        f.TextBox2.Text = ruta
        f.Btn_refrescar.PerformClick()
        f.cmdProcesar.PerformClick()
        f.Close()
    End Sub

    <Fact>
    Public Sub ImportarUnLibroDeDosEmpleadosGeneraSuMovimiento()
        Empleado(10011, "DORA", #1/1/2020#, 3000000D)
        Empleado(10012, "ELIAS", #1/1/2020#, 2500000D)
        Responder()
        Dim f As ImportarMovimientos = Abrir(Of ImportarMovimientos)("Movimientos", "Importar Movimientos")
        f.TextBox3.Text = "18"
        Validar(f.TextBox3)
        Assert.Equal("SANCIONES", f.Label2.Text)
        Dim fecha As Date = Today
        f.Fecha1.Text = fecha.ToString("dd/MM/yyyy")
        f.TextBox2.Text = Libro("SANCIONES", New Object() {"10011", "DORA", 70000}, New Object() {"10012", "ELIAS", 45000})
        f.Btn_refrescar.PerformClick()
        Assert.Equal("2", f.Lbl_TotalMarcaciones.Text)
        Dim antes As Long = Principal.funcion.Maximo("CODMOVI", "MOVISUELDO")
        f.cmdProcesar.PerformClick()
        Dim codmovi As Long = Principal.funcion.Maximo("CODMOVI", "MOVISUELDO")
        Assert.Equal(antes + 1, codmovi)
        Assert.Equal("10011=70000;10012=45000", Importes(codmovi))
        Assert.Equal("1", Principal.funcion.Descripcion_Tabla("TIPO", "MOVISUELDO", "CODMOVI", codmovi, EmpCodigo))
        Assert.Equal(2, Dialogos.Count)
        Assert.Contains("Se importaron 2 registros", Dialogos(1))
        f.Close()
    End Sub

    <Fact>
    Public Sub CorreccionRewinCambiaLosMinutosImportadosDelMes()
        Empleado(10021, "FABIO", #1/1/2020#, 3000000D)
        Dim desde As New Date(Today.Year, Today.Month, 1)
        Ejecutar("INSERT INTO HORAIMPORTACION(CODHORAIMPORTACION, CODEMPLEADO, CODMOVI, FECHADESDE, FECHAHASTA, CANTIDADMINUTOS, CODEMPRESA) VALUES (10021, 10021, 3, @p0, @p1, 120, 1)", desde, desde.AddMonths(1).AddDays(-1))
        Responder()
        Dim f As CorreccionRewin = Abrir(Of CorreccionRewin)("Movimientos", "CorreccionRewin")
        f.TextBox3.Text = "10021"
        Validar(f.TextBox3)
        f.TextBox4.Text = "3"
        Validar(f.TextBox4)
        Assert.Equal("120,00", f.TextBox1.Text)
        f.TextBox1.Text = "12,5"
        f.cmdGenerar.PerformClick()
        Assert.Equal("Registro Modificado", MDI.lblMensaje.Text)
        Assert.Equal("12,50", Principal.funcion.TraerHorasResumen(desde.ToString("dd/MM/yyyy"), desde.AddMonths(1).AddDays(-1).ToString("dd/MM/yyyy"), 10021, 3))
        Assert.Empty(Dialogos)
        f.Close()
    End Sub

    <Fact>
    Public Sub CorreccionRewinDetalleCambiaLosMinutosDeUnDia()
        Empleado(10022, "GINA", #1/1/2020#, 3000000D)
        Dim desde As New Date(Today.Year, Today.Month, 1)
        Dim hasta As Date = desde.AddMonths(1).AddDays(-1)
        Ejecutar("INSERT INTO HORAIMPORTACIONDIARIO(CODHORADIARIO, CODEMPLEADO, CODMOVI, FECHADESDE, FECHAHASTA, FECHA, CANTIDADMINUTOS, CODEMPRESA) VALUES (10022, 10022, 15, @p0, @p1, @p2, 30, 1)", desde, hasta, desde.AddDays(1))
        Responder()
        Dim f As CorreccionRewinDetalle = Abrir(Of CorreccionRewinDetalle)("Movimientos", "CorreccionRewinDetalle")
        f.TextBox3.Text = "10022"
        Validar(f.TextBox3)
        f.TextBox4.Text = "15"
        Validar(f.TextBox4)
        f.Fecha3.Text = desde.AddDays(1).ToString("dd/MM/yyyy")
        f.TextBox1.Text = "10"
        f.cmdGenerar.PerformClick()
        Assert.Equal("Registro Modificado", MDI.lblMensaje.Text)
        Assert.Equal(10D, CDec(Ejecutar("SELECT CANTIDADMINUTOS FROM HORAIMPORTACIONDIARIO WHERE CODHORADIARIO = 10022")))
        Assert.Empty(Dialogos)
        f.Close()
    End Sub

    <Fact>
    Public Sub InterfazMarcacionRelojMuestraLasEntradasDelReloj()
        Empleado(10031, "HUGO", #1/1/2020#, 3000000D)
        Ejecutar("INSERT INTO MARCACIONES(CODMARCACION, CODEMPLEADO, CODEMPRESA, FECHAMARCACION, HORAMARCACION, TIPO) VALUES (10031, 10031, 1, '02/03/2024', '02/03/2024 07:55', 'I')")
        Ejecutar("INSERT INTO MARCACIONES(CODMARCACION, CODEMPLEADO, CODEMPRESA, FECHAMARCACION, HORAMARCACION, TIPO) VALUES (10032, 10031, 1, '02/03/2024', '02/03/2024 17:05', 'O')")
        Dim f As InterfazMarcacionReloj = Abrir(Of InterfazMarcacionReloj)("Movimientos", "Obtener Marcación de Horario")
        f.RadioButton2.Checked = True
        f.cmdObtener.PerformClick()
        Dim filas As DataRow() = CType(f.dgMarcacion.DataSource, DataTable).Select("CODEMPLEADO = 10031")
        Assert.Single(filas)
        Assert.Equal("PRUEBA HUGO", filas(0)("EMPLEADO"))
        Assert.Equal(#3/2/2024#, CDate(filas(0)("FECHA")))
        Assert.Equal("Entrada", filas(0)("TIPO"))
        f.Close()
    End Sub

    <Fact>
    Public Sub ImportarLeeLaHojaDelMovimientoAunqueNoSeaLaPrimera()
        Empleado(10013, "IRMA", #1/1/2020#, 3000000D)
        Empleado(10014, "JUAN", #1/1/2020#, 2500000D)
        ' The first sheet belongs to another movement; the movement's own sheet comes second.
        Dim ruta As String = IO.Path.Combine(IO.Path.GetTempPath(), "importar_" & Guid.NewGuid.ToString("N") & ".xls")
        Dim wb As New NPOI.HSSF.UserModel.HSSFWorkbook
        For Each hoja As Object() In {New Object() {"OTRO", 99000, 88000}, New Object() {"SANCIONES", 55000, 65000}}
            Dim sh As NPOI.SS.UserModel.ISheet = wb.CreateSheet(CStr(hoja(0)))
            sh.CreateRow(0).CreateCell(0).SetCellValue("CEDULA")
            For i As Integer = 1 To 2
                Dim r As NPOI.SS.UserModel.IRow = sh.CreateRow(i)
                r.CreateCell(0).SetCellValue(CStr(10012 + i))
                r.CreateCell(1).SetCellValue("EMPLEADO")
                r.CreateCell(2).SetCellValue(CDbl(hoja(i)))
            Next
        Next
        Using fs As New IO.FileStream(ruta, IO.FileMode.Create)
            wb.Write(fs)
        End Using
        Importar(ruta, Today.ToString("dd/MM/yyyy"))
        Assert.Equal("10013=55000;10014=65000", Importes(Principal.funcion.Maximo("CODMOVI", "MOVISUELDO")))
    End Sub

    <Fact>
    Public Sub ImportarUnLibroConUnMontoVacioNoDiceQueImporto()
        Empleado(10015, "KARINA", #1/1/2020#, 3000000D)
        Empleado(10016, "LUIS", #1/1/2020#, 2500000D)
        ' The second employee's amount is left empty, so the movement is not saved.
        Dim antes As Long = Principal.funcion.Maximo("CODMOVI", "MOVISUELDO")
        Importar(Libro("SANCIONES", New Object() {"10015", "KARINA", 70000}, New Object() {"10016", "LUIS", Nothing}), Today.ToString("dd/MM/yyyy"))
        Assert.Equal(antes, Principal.funcion.Maximo("CODMOVI", "MOVISUELDO"))
        Assert.EndsWith("No se han importado registros", Dialogos.Last())
    End Sub

    <Fact>
    Public Sub ImportarConFiltroDeEmpleadoPasaPorUnaFilaEnBlanco()
        Empleado(10017, "MARTA", #1/1/2020#, 3000000D)
        Empleado(10018, "NORA", #1/1/2020#, 2500000D)
        ' The second data row is left without cells, as a blank line inside the sheet. A month of its
        ' own, so that the other imports of this class find no import in their period.
        Importar(Libro("SANCIONES", New Object() {"10017", "MARTA", 30000}, Nothing, New Object() {"10018", "NORA", 40000}), "15/08/2025", "10018")
        Assert.Equal("10018=40000", Importes(Principal.funcion.Maximo("CODMOVI", "MOVISUELDO")))
    End Sub

End Class
