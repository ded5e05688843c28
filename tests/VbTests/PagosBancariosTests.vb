Imports System.Reflection
Imports CrystalDecisions.CrystalReports.Engine

''' <summary>
''' The bank payment screens of advances and year-end bonus, opened from the menu: two employees
''' with an account in the bank and an advance (or bonus) movement give the bank's file with their
''' accounts and amounts and a control list with the same total; a wrong bank gives its message.
''' Each test pays on its own date, so that it sees only its own movement.
''' </summary>
Public Class PagosBancariosTests
    Inherits Prueba

    Private Const Grupo As String = "Pagos bancarios"

    ''' <summary>The answer to a dialog still waiting, stopped when a new one is set.</summary>
    Private Shared respuesta As Timer

#Region "Datos y ayudas"

    ''' <summary>The bank (if not there yet) and a company account in it.</summary>
    Friend Shared Sub Banco(ByVal codigo As Long, ByVal numero As String, ByVal cuenta As String)
        Ejecutar("IF NOT EXISTS (SELECT 1 FROM BANCO WHERE NUMBANCO = @p1) INSERT INTO BANCO(CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (@p0, @p1, @p2, 1)",
                 codigo, numero, "BANCO " & numero)
        Ejecutar("INSERT INTO CUENTABANCARIA(CODBANCO, NUMCUENTA, DESCRIPCION, CODEMPRESA, CODMONEDA) " &
                 "SELECT MAX(CODBANCO), @p1, 'CUENTA SUELDOS', 1, 1 FROM BANCO WHERE NUMBANCO = @p0", numero, cuenta)
    End Sub

    ''' <summary>
    ''' A movement of the given concept on the date, paying each employee (created with the account
    ''' in the given EMPLEADO column) the amount beside them.
    ''' </summary>
    Friend Shared Sub Movimiento(ByVal codigo As Long, ByVal tipo As Long, ByVal fecha As Date, ByVal columnaCuenta As String,
                                  ByVal ParamArray empleados() As Object)
        Ejecutar("INSERT INTO MOVISUELDO(CODMOVI, NUMMOVI, FECHAMOVI, CODTIPOMOV, CODEMPRESA, CODMONEDA, COTIZACION1, COTIZACION2, CODSUCURSAL, CODUSUARIO) " &
                 "VALUES (@p0, @p0, @p1, @p2, 1, 1, 1, 1, 1, 1)", codigo, fecha, tipo)
        For i As Integer = 0 To empleados.Length - 1 Step 3
            Dim codigoEmpleado As Long = CLng(empleados(i))
            Empleado(codigoEmpleado, "EMPLEADO " & codigoEmpleado, New Date(2020, 1, 1), 3000000D)
            Ejecutar("UPDATE EMPLEADO SET " & columnaCuenta & " = @p1 WHERE CODEMPLEADO = @p0", codigoEmpleado, empleados(i + 1))
            Ejecutar("INSERT INTO MOVISUELDODETALLE(CODMOVIDETALLE, CODMOVI, CODEMPLEADO, IMPORTE, HORAS, DIAS, OBSERVACION, CODEMPRESA) VALUES (@p0, @p1, @p0, @p2, 0, 0, '', 1)",
                     codigoEmpleado, codigo, empleados(i + 2))
        Next
    End Sub

    ''' <summary>Raises a control's Validated, as leaving it does.</summary>
    Friend Shared Sub Validar(ByVal control As Control)
        GetType(Control).GetMethod("OnValidated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, New Object() {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Answers the next folder or file dialog that a click opens with the path given, as a user who
    ''' picks it and presses OK.
    ''' </summary>
    Friend Shared Sub Responder(ByVal ruta As String)
        If respuesta IsNot Nothing Then respuesta.Stop()
        Dim reloj As Timer = NuevoReloj(100)
        respuesta = reloj
        AddHandler reloj.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                    Dim campo As FieldInfo = f.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance)
                    If campo Is Nothing Then Continue For
                    Dim dialogo As Object = campo.GetValue(f)
                    reloj.Stop()
                    If TypeOf dialogo Is FolderBrowserDialog Then
                        GetType(FolderBrowserDialog).GetField("selectedPath", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(dialogo, ruta)
                        f.DialogResult = DialogResult.OK
                    Else
                        Dim nombre As ComboBox = GetType(FileDialog).GetField("fileNameComboBox", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialogo)
                        nombre.Text = ruta
                        GetType(FileDialog).GetMethod("OnClickOpenSaveButton", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dialogo, New Object() {Nothing, EventArgs.Empty})
                    End If
                Next
            End Sub
        reloj.Start()
    End Sub

    Friend Shared Function Carpeta() As String
        Dim ruta As String = IO.Path.Combine(IO.Path.GetTempPath(), "pagos_" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(ruta)
        Return ruta
    End Function

    ''' <summary>The lines of a file the screen wrote, without empty ones.</summary>
    Friend Shared Function LineasDe(ByVal archivo As String) As String()
        Return IO.File.ReadAllLines(archivo).Where(Function(l) l.Trim <> "").ToArray()
    End Function

    ''' <summary>
    ''' The sum of a column of the report last shown, read back from its Excel export (the first
    ''' sheet, the column named in its first row).
    ''' </summary>
    Friend Shared Function TotalInforme(ByVal columna As String) As Decimal
        Dim ver As VerInformes = Application.OpenForms.OfType(Of VerInformes).LastOrDefault()
        Assert.True(ver IsNot Nothing, "No report shown: " & MDI.lblMensaje.Text)
        Dim informe As ReportDocument = ver.MyCrystalReportViewer1.ReportSource
        Dim ruta As String = IO.Path.Combine(IO.Path.GetTempPath(), "control_" & Guid.NewGuid.ToString("N") & ".xls")
        informe.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.Excel, ruta)
        ver.Close()
        Return TotalHoja(ruta, 0, columna)
    End Function

    ''' <summary>The sum of the numbers under the cell that holds the header text, in a workbook.</summary>
    Friend Shared Function TotalHoja(ByVal ruta As String, ByVal filaTitulos As Integer, ByVal columna As String) As Decimal
        Using fs As New IO.FileStream(ruta, IO.FileMode.Open, IO.FileAccess.Read)
            Dim hoja As NPOI.SS.UserModel.ISheet = NPOI.SS.UserModel.WorkbookFactory.Create(fs).GetSheetAt(0)
            Dim titulos As NPOI.SS.UserModel.IRow = hoja.GetRow(filaTitulos)
            Dim indice As Integer = titulos.Cells.First(Function(c) c.ToString = columna).ColumnIndex
            Dim suma As Decimal = 0
            For f As Integer = filaTitulos + 1 To hoja.LastRowNum
                Dim celda As NPOI.SS.UserModel.ICell = hoja.GetRow(f)?.GetCell(indice)
                If celda IsNot Nothing AndAlso celda.CellType = NPOI.SS.UserModel.CellType.Numeric Then suma += CDec(celda.NumericCellValue)
            Next
            Return suma
        End Using
    End Function

    ''' <summary>
    ''' Fills the screen as the user does: movement date (and number), bank, company account, process
    ''' date a day later, crediting date two days later and the concept, leaving each field.
    ''' </summary>
    Friend Shared Sub Completar(ByVal f As Form, ByVal fecha As Date, ByVal banco As String, ByVal cuenta As String, Optional ByVal numero As String = "")
        Campo(f, "Fecha1").Text = fecha.ToString("dd/MM/yyyy")
        If numero <> "" Then
            Campo(f, "TextBox2").Text = numero
            Validar(Campo(f, "TextBox2"))
        End If
        Campo(f, "TextBox1").Text = banco
        Validar(Campo(f, "TextBox1"))
        Campo(f, "TextBox10").Text = cuenta
        Validar(Campo(f, "TextBox10"))
        Campo(f, "Fecha4").Text = fecha.AddDays(1).ToString("dd/MM/yyyy")
        Campo(f, "Fecha3").Text = fecha.AddDays(2).ToString("dd/MM/yyyy")
        If Campo(f, "TextBox4") IsNot Nothing Then Campo(f, "TextBox4").Text = "PAGO DE PRUEBA"
        Dim hora As DateTimePicker = CType(Campo(f, "DateTimePicker1"), DateTimePicker)
        If hora IsNot Nothing Then
            hora.Checked = True
            hora.Value = fecha.AddHours(10)
        End If
    End Sub

    ''' <summary>A control of the screen by its name, or Nothing.</summary>
    Friend Shared Function Campo(ByVal f As Form, ByVal nombre As String) As Control
        Dim p As PropertyInfo = f.GetType().GetProperty(nombre, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
        Return If(p Is Nothing, Nothing, CType(p.GetValue(f, Nothing), Control))
    End Function

    ''' <summary>With a date in place (so that leaving the date says nothing), a bank that is not this screen's.</summary>
    Friend Shared Sub BancoErrado(ByVal f As Form, ByVal fecha As Date, ByVal banco As String, ByVal mensaje As String)
        Campo(f, "Fecha1").Text = fecha.ToString("dd/MM/yyyy")
        Campo(f, "TextBox1").Text = banco
        Validar(Campo(f, "TextBox1"))
        Assert.Equal(mensaje, MDI.lblMensaje.Text)
    End Sub

    ''' <summary>The working days of the month, which some control lists ask for.</summary>
    Friend Shared Sub DiasHabiles(ByVal fecha As Date)
        Ejecutar("INSERT INTO DIASHABILESPORMES(ANUAL, MES, CODDIAS, CODEMPRESA) VALUES (@p0, @p1, 22, 1)", fecha.Year, fecha.Month)
    End Sub

    ''' <summary>A cell's value as text (a number as its plain digits, whatever its display format).</summary>
    Friend Shared Function Texto(ByVal c As NPOI.SS.UserModel.ICell) As String
        If c.CellType = NPOI.SS.UserModel.CellType.Numeric Then Return CDec(c.NumericCellValue).ToString(Globalization.CultureInfo.InvariantCulture)
        Return c.ToString
    End Function

    ''' <summary>The text of the cells of a workbook's first sheet, row by row, cells joined by "|".</summary>
    Friend Shared Function Hoja(ByVal ruta As String) As String()
        Using fs As New IO.FileStream(ruta, IO.FileMode.Open, IO.FileAccess.Read)
            Dim h As NPOI.SS.UserModel.ISheet = NPOI.SS.UserModel.WorkbookFactory.Create(fs).GetSheetAt(0)
            Dim filas As New List(Of String)
            For f As Integer = 0 To h.LastRowNum
                Dim r As NPOI.SS.UserModel.IRow = h.GetRow(f)
                filas.Add(If(r Is Nothing, "", String.Join("|", r.Cells.Select(Function(c) Texto(c)))))
            Next
            Return filas.ToArray()
        End Using
    End Function

#End Region

    <Fact>
    Public Sub AnticipoContinentalDaElArchivoAplipagoYElListadoConElMismoTotalSinQuienNoTieneCuenta()
        Ingresar()
        Banco(14001, "CONTI", "001-23-1400100-01")
        Movimiento(14001, ANTICIPO, New Date(2031, 1, 15), "NROCUENTA", 14001, "002-23-5550001-01", 500000D, 14002, "003-23-5550002-01", 750000D, 14003, "", 90000D)
        Dim f As RangoPagoAdelanto = Abrir(Of RangoPagoAdelanto)(Grupo, "Proceso - Acreditación de Anticipos - Continental")
        BancoErrado(f, New Date(2031, 1, 15), "FAMI", "El tipo de Banco elegido no corresponde a esta pantalla. Favor verificar, Continental")
        f.Fecha1.Text = "15/01/2031"
        f.TextBox2.Text = "14001"
        Validar(f.TextBox2)
        f.TextBox1.Text = "CONTI"
        Validar(f.TextBox1)
        f.TextBox10.Text = "001-23-1400100-01"
        f.Fecha4.Text = "16/01/2031"
        f.Fecha3.Text = "17/01/2031"
        f.TextBox4.Text = "ANTICIPO ENERO"
        Dim ruta As String = Carpeta()
        Responder(ruta)
        f.cmdbanco.PerformClick()
        Assert.Equal("Exportación finalizada", MDI.lblMensaje.Text)
        Dim lineas() As String = LineasDe(IO.Path.Combine(ruta, "Aplipago.txt"))
        Assert.Equal(3, lineas.Length)
        Assert.StartsWith("00123" & "0001400100" & "001", lineas(0))
        Assert.Contains("000000001250000" & "17012031" & "00002", lineas(0))
        Assert.StartsWith("00223" & "0005550001" & "001", lineas(1))
        Assert.Contains("000000000500000", lineas(1))
        Assert.StartsWith("00323" & "0005550002" & "001", lineas(2))
        Assert.Contains("000000000750000", lineas(2))
        f.cmdcontrol.PerformClick()
        Assert.Equal(1250000D, TotalInforme("IMPORTE"))
        f.Close()
    End Sub

    <Fact>
    Public Sub AnticipoBancoFamiliarDaLaPlanillaExcelYLaSolicitudConElMismoTotal()
        Ingresar()
        Banco(14002, "FAMI", "7001400")
        Movimiento(14002, ANTICIPO, New Date(2031, 2, 15), "NROCUENTAFAMILIAR", 14011, "8001", 400000D, 14012, "8002", 600000D)
        Dim f As RANGOPAGOADELANTOBANCOFAMILIAR = Abrir(Of RANGOPAGOADELANTOBANCOFAMILIAR)(Grupo, "Proceso - Acreditación de Anticipos - Banco Familiar")
        BancoErrado(f, New Date(2031, 2, 15), "CONTI", "El tipo de Banco elegido no corresponde a esta pantalla. Favor verificar, Continental")
        Completar(f, New Date(2031, 2, 15), "FAMI", "7001400", "14002")
        Dim ruta As String = Carpeta()
        Responder(IO.Path.Combine(ruta, "familiar.xls"))
        f.cmdbanco.PerformClick()
        Dim filas() As String = Hoja(IO.Path.Combine(ruta, "familiar.xls"))
        Assert.Contains("CI|14011|PRUEBA, EMPLEADO 14011|400000|", filas)
        Assert.Contains("CI|14012|PRUEBA, EMPLEADO 14012|600000|", filas)
        Assert.Contains(filas, Function(l) l.Contains("la suma de Gs.  1000000"))
        f.cmdGenerar.PerformClick()
        Assert.Equal(1000000D, TotalInforme("TOTAL"))
        f.Close()
    End Sub

    <Fact>
    Public Sub AnticipoBancoRegionalDaLaPlanillaDeCuentas()
        Ingresar()
        Banco(14003, "REGIONAL", "5001400")
        Movimiento(14003, ANTICIPO, New Date(2031, 3, 14), "NROCUENTA", 14021, "6001", 300000D, 14022, "6002", 200000D)
        Dim f As RangoPagoAdelantoBancoRegional = Abrir(Of RangoPagoAdelantoBancoRegional)(Grupo, "Proceso - Acreditación de Anticipos - Banco Regional")
        BancoErrado(f, New Date(2031, 3, 14), "NOHAY", "Codigo no existe...Verifique!!!")
        Completar(f, New Date(2031, 3, 14), "REGIONAL", "5001400", "14003")
        Dim ruta As String = IO.Path.Combine(Carpeta(), "regional.xls")
        Responder(ruta)
        f.cmdbanco.PerformClick()
        Assert.Equal("Exportación finalizada", MDI.lblMensaje.Text)
        Dim filas() As String = Hoja(ruta)
        Assert.Equal("Numero_de_cuenta|Importe_del_Movimiento|Tipo", filas(0))
        Assert.Equal(New String() {"6001|300000", "6002|200000"}, filas.Skip(1).OrderBy(Function(l) l).ToArray())
        f.Close()
    End Sub

    <Fact>
    Public Sub AnticipoContinentalPorRangoDaElArchivoWebYElListado()
        Ingresar()
        Banco(14001, "CONTI", "001-23-1400100-01")
        Movimiento(14004, ANTICIPO, New Date(2031, 4, 10), "NROCUENTA", 14031, "004-23-4440001-02", 100000D)
        Movimiento(14005, ANTICIPO, New Date(2031, 4, 20), "NROCUENTA", 14032, "004-23-4440002-02", 250000D)
        Dim f As RangoPagoAdelantoContinental = Abrir(Of RangoPagoAdelantoContinental)(Grupo, "Acreditación Adelanto por Bco Continental")
        BancoErrado(f, New Date(2031, 4, 1), "NOHAY", "Codigo no existe...Verifique!!!")
        f.Fecha1.Text = "01/04/2031"
        f.Fecha2.Text = "30/04/2031"
        f.TextBox2.Text = "14004"
        Validar(f.TextBox2)
        f.TextBox3.Text = "14005"
        Validar(f.TextBox3)
        f.TextBox1.Text = "CONTI"
        Validar(f.TextBox1)
        f.TextBox10.Text = "001-23-1400100-01"
        f.Fecha4.Text = "01/05/2031"
        f.Fecha3.Text = "02/05/2031"
        Dim ruta As String = Carpeta()
        Responder(ruta)
        f.cmdWeb.PerformClick()
        Assert.Equal("Exportación finalizada", MDI.lblMensaje.Text)
        Assert.Equal(New String() {"""14031"",""004444000102"",""ANTICIPO"",""100000.00"",""NO""", """14032"",""004444000202"",""ANTICIPO"",""250000.00"",""NO"""},
                     LineasDe(IO.Path.Combine(ruta, "Webpago.txt")))
        f.cmdcontrol.PerformClick()
        Assert.Equal(350000D, TotalInforme("IMPORTE"))
        f.Close()
    End Sub

    <Fact>
    Public Sub AnticipoItauDaElArchivoTransferConSuTotal()
        Ingresar()
        Banco(14005, "ITAU", "3001400")
        Movimiento(14006, ANTICIPO, New Date(2031, 5, 15), "NROCUENTAITAU", 14041, "9001", 350000D, 14042, "9002", 450000D)
        Dim f As RangoPagoAdelantoITAU = Abrir(Of RangoPagoAdelantoITAU)(Grupo, "Proceso - Acreditación de Anticipos - ITAU")
        BancoErrado(f, New Date(2031, 5, 15), "NOHAY", "Codigo no existe...Verifique!!!")
        Completar(f, New Date(2031, 5, 15), "ITAU", "3001400", "14006")
        Dim ruta As String = Carpeta()
        Responder(ruta)
        f.cmdbanco.PerformClick()
        Assert.Equal("Exportación finalizada", MDI.lblMensaje.Text)
        Dim lineas() As String = LineasDe(IO.Path.Combine(ruta, "TRANSFER.txt"))
        Assert.Equal(3, lineas.Length)
        Assert.Contains("0000009001CPRUEBA, EMPLEADO 14041", lineas(0))
        Assert.Contains("000000000350000", lineas(0))
        Assert.Contains("0000009002CPRUEBA, EMPLEADO 14042", lineas(1))
        Assert.StartsWith("C", lineas(2))
        Assert.Contains("000000000800000", lineas(2))
        f.Close()
    End Sub

    <Fact>
    Public Sub AnticipoIxbevoDaLaPlanilla()
        Ingresar()
        Banco(14006, "IXBEVO", "2001400")
        Movimiento(14007, ANTICIPO, New Date(2031, 6, 13), "NROCUENTA", 14051, "1101", 120000D, 14052, "1102", 130000D)
        Dim f As RangoPagoAdelantoIXBEVO = Abrir(Of RangoPagoAdelantoIXBEVO)(Grupo, "Proceso - Acreditación de Anticipos - IXBEVO")
        BancoErrado(f, New Date(2031, 6, 13), "NOHAY", "Codigo no existe...Verifique!!!")
        Completar(f, New Date(2031, 6, 13), "IXBEVO", "2001400", "14007")
        f.Fecha2.Text = "13/06/2031"
        DiasHabiles(New Date(2031, 6, 13))
        Dim ruta As String = IO.Path.Combine(Carpeta(), "ixbevo.xls")
        Responder(ruta)
        f.cmdbanco.PerformClick()
        Dim filas() As String = Hoja(ruta)
        Assert.Equal("NRO_CTA|IMPORTE|NOMBRE|NRO_DOC|CARGO", filas(0))
        Assert.Equal(New String() {"1101|120000|PRUEBA, EMPLEADO 14051|14051|", "1102|130000|PRUEBA, EMPLEADO 14052|14052|"}, filas.Skip(1).ToArray())
        f.Close()
    End Sub

    <Fact>
    Public Sub AnticipoSudamerisDaElArchivoDelMovimientoYElListado()
        Ingresar()
        Banco(14007, "SUDA", "4001400")
        Movimiento(14008, ANTICIPO, New Date(2031, 7, 15), "NROCUENTA", 14061, "7101", 210000D, 14062, "7102", 290000D)
        Dim f As RangoPagoAdelantoSUDAMERIS = Abrir(Of RangoPagoAdelantoSUDAMERIS)(Grupo, "Proceso - Acreditación de Anticipos - Sudameris")
        BancoErrado(f, New Date(2031, 7, 15), "CONTI", "El tipo de Banco elegido no corresponde a esta pantalla. Favor verificar, Sudameris")
        Completar(f, New Date(2031, 7, 15), "SUDA", "4001400", "14008")
        Dim ruta As String = Carpeta()
        Responder(ruta)
        f.cmdbanco.PerformClick()
        Assert.Equal("Exportación finalizada", MDI.lblMensaje.Text)
        Dim lineas() As String = LineasDe(IO.Path.Combine(ruta, "ANTICIPO14008.txt"))
        Assert.Equal(3, lineas.Length)
        Assert.StartsWith("H;", lineas(0))
        Assert.Contains(";500000.00;2;17/07/2031;14008;", lineas(0))
        Assert.StartsWith("D;ANTICIPO;PRUEBA;;EMPLEADO;14061;PY;CI;14061;1;210000.00;17/07/2031;CTA;7101;", lineas(1))
        Assert.Contains(";290000.00;17/07/2031;CTA;7102;", lineas(2))
        f.cmdcontrol.PerformClick()
        Assert.Equal(500000D, TotalInforme("IMPORTE"))
        f.Close()
    End Sub

    <Fact>
    Public Sub AguinaldoContinentalDaElArchivoAplipagoYElListadoConElMismoTotal()
        Ingresar()
        Banco(14001, "CONTI", "001-23-1400100-01")
        Movimiento(14101, AGUINALDO, New Date(2031, 12, 15), "NROCUENTA", 14101, "002-23-6660001-01", 1800000D, 14102, "002-23-6660002-01", 2200000D)
        Dim f As RangoPagoAguinaldo = Abrir(Of RangoPagoAguinaldo)(Grupo, "Proceso - Acreditación de Aguinaldo - Continental")
        BancoErrado(f, New Date(2031, 12, 15), "ITAU", "El tipo de Banco elegido no corresponde a esta pantalla. Favor verificar, Continental")
        Completar(f, New Date(2031, 12, 15), "CONTI", "001-23-1400100-01")
        Dim ruta As String = Carpeta()
        Responder(ruta)
        f.cmdbanco.PerformClick()
        Assert.Equal("Exportación finalizada", MDI.lblMensaje.Text)
        Dim lineas() As String = LineasDe(IO.Path.Combine(ruta, "Aplipago.txt"))
        Assert.Equal(3, lineas.Length)
        Assert.Contains("000000004000000" & "17122031" & "00002", lineas(0))
        Assert.StartsWith("00223" & "0006660001" & "001", lineas(1))
        Assert.Contains("000000001800000", lineas(1))
        Assert.StartsWith("00223" & "0006660002" & "001", lineas(2))
        Assert.Contains("000000002200000", lineas(2))
        f.cmdcontrol.PerformClick()
        Assert.Equal(4000000D, TotalInforme("IMPORTE"))
        f.Close()
    End Sub

    <Fact>
    Public Sub AguinaldoBancoFamiliarDaLaPlanillaExcelYLaSolicitudConElMismoTotal()
        Ingresar()
        Banco(14002, "FAMI", "7001400")
        Movimiento(14102, AGUINALDO, New Date(2031, 12, 16), "NROCUENTAFAMILIAR", 14111, "8101", 900000D, 14112, "8102", 1100000D)
        Dim f As RangoPagoAguinaldoCOPIA = Abrir(Of RangoPagoAguinaldoCOPIA)(Grupo, "Proceso - Acreditación de Aguinaldo - Banco Familiar")
        BancoErrado(f, New Date(2031, 12, 16), "CONTI", "El tipo de Banco elegido no corresponde a esta pantalla. Favor verificar, Continental")
        Completar(f, New Date(2031, 12, 16), "FAMI", "7001400")
        Dim ruta As String = IO.Path.Combine(Carpeta(), "aguinaldo.xls")
        Responder(ruta)
        f.cmdcontrol.PerformClick()
        Dim filas() As String = Hoja(ruta)
        Assert.Contains("CI|14111|PRUEBA, EMPLEADO 14111|8101|900000", filas)
        Assert.Contains("CI|14112|PRUEBA, EMPLEADO 14112|8102|1100000", filas)
        Assert.Contains("CI||TOTAL||2000000", filas)
        f.cmdGenerar.PerformClick()
        Assert.Equal(2000000D, TotalInforme("TOTAL"))
        f.Close()
    End Sub

    <Fact>
    Public Sub AguinaldoItauDaElArchivoTransferYElListadoConElMismoTotal()
        Ingresar()
        Banco(14005, "ITAU", "3001400")
        Movimiento(14103, AGUINALDO, New Date(2031, 12, 17), "NROCUENTAITAU", 14121, "9101", 1300000D, 14122, "9102", 1700000D)
        Dim f As RangoPagoAguinaldoItau = Abrir(Of RangoPagoAguinaldoItau)(Grupo, "Proceso - Acreditación de Aguinaldo - ITAU")
        BancoErrado(f, New Date(2031, 12, 17), "NOHAY", "Codigo no existe...Verifique!!!")
        Completar(f, New Date(2031, 12, 17), "ITAU", "3001400")
        Dim ruta As String = Carpeta()
        Responder(ruta)
        f.cmdbanco.PerformClick()
        Assert.Equal("Exportación finalizada", MDI.lblMensaje.Text)
        Dim lineas() As String = LineasDe(IO.Path.Combine(ruta, "TRANSFER.txt"))
        Assert.Equal(3, lineas.Length)
        Assert.Contains("0000009101CPRUEBA, EMPLEADO 14121", lineas(0))
        Assert.Contains("000000001300000", lineas(0))
        Assert.Contains("0000009102CPRUEBA, EMPLEADO 14122", lineas(1))
        Assert.StartsWith("C", lineas(2))
        Assert.Contains("000000003000000", lineas(2))
        f.cmdcontrol.PerformClick()
        Assert.Equal(3000000D, TotalInforme("IMPORTE"))
        f.Close()
    End Sub

    <Fact>
    Public Sub AguinaldoIxbevoDaLaPlanillaDelMovimiento()
        Ingresar()
        Banco(14006, "IXBEVO", "2001400")
        Movimiento(14104, AGUINALDO, New Date(2031, 12, 18), "NROCUENTA", 14131, "1201", 500000D, 14132, "1202", 700000D)
        Dim f As RangoPagoAguinaldoIXBEVO = Abrir(Of RangoPagoAguinaldoIXBEVO)(Grupo, "Proceso - Acreditación de Aguinaldo - IXBEVO")
        BancoErrado(f, New Date(2031, 12, 18), "NOHAY", "Codigo no existe...Verifique!!!")
        Completar(f, New Date(2031, 12, 18), "IXBEVO", "2001400", "14104")
        Dim ruta As String = IO.Path.Combine(Carpeta(), "ixbevo.xls")
        Responder(ruta)
        f.cmdbanco.PerformClick()
        Assert.Equal("Debe ingresar la cantidad de días habiles para este periodo de fecha", MDI.lblMensaje.Text)
        DiasHabiles(New Date(2031, 12, 18))
        Responder(ruta)
        f.cmdbanco.PerformClick()
        Dim filas() As String = Hoja(ruta)
        Assert.Equal("NRO_CTA|IMPORTE|NOMBRE|NRO_DOC|CARGO", filas(0))
        Assert.Equal(New String() {"1201|500000|PRUEBA, EMPLEADO 14131|14131|", "1202|700000|PRUEBA, EMPLEADO 14132|14132|"}, filas.Skip(1).ToArray())
        f.Close()
    End Sub

    <Fact>
    Public Sub AguinaldoBancoRegionalDaLaPlanillaDeCuentas()
        Ingresar()
        Banco(14003, "REGIONAL", "5001400")
        Movimiento(14105, AGUINALDO, New Date(2031, 12, 19), "NROCUENTA", 14141, "6101", 650000D, 14142, "6102", 350000D)
        Dim f As RangoPagoAguinaldoRegional = Abrir(Of RangoPagoAguinaldoRegional)(Grupo, "Proceso - Acreditación de Aguinaldo - Banco Regional")
        BancoErrado(f, New Date(2031, 12, 19), "NOHAY", "Codigo no existe...Verifique!!!")
        Completar(f, New Date(2031, 12, 19), "REGIONAL", "5001400", "14105")
        Dim ruta As String = IO.Path.Combine(Carpeta(), "regional.xls")
        Responder(ruta)
        f.cmdbanco.PerformClick()
        Assert.Equal("Exportación finalizada", MDI.lblMensaje.Text)
        Dim filas() As String = Hoja(ruta)
        Assert.Equal("Numero_de_cuenta|Importe_del_Movimiento|Tipo", filas(0))
        Assert.Equal(New String() {"6101|650000", "6102|350000"}, filas.Skip(1).OrderBy(Function(l) l).ToArray())
        f.Close()
    End Sub

    <Fact>
    Public Sub AguinaldoSudamerisDaElArchivoYElListadoConElMismoTotal()
        Ingresar()
        Banco(14007, "SUDA", "4001400")
        Movimiento(14106, AGUINALDO, New Date(2031, 12, 20), "NROCUENTA", 14151, "7201", 820000D, 14152, "7202", 180000D)
        Dim f As RangoPagoAguinaldoSudameris = Abrir(Of RangoPagoAguinaldoSudameris)(Grupo, "Proceso - Acreditación de Aguinaldo - Sudameris")
        BancoErrado(f, New Date(2031, 12, 20), "CONTI", "El tipo de Banco elegido no corresponde a esta pantalla. Favor verificar, Sudameris")
        Completar(f, New Date(2031, 12, 20), "SUDA", "4001400")
        Dim ruta As String = Carpeta()
        Responder(ruta)
        f.cmdbanco.PerformClick()
        Assert.Equal("Exportación finalizada", MDI.lblMensaje.Text)
        Dim lineas() As String = LineasDe(IO.Path.Combine(ruta, "AGUINALDO20311220.txt"))
        Assert.Equal(3, lineas.Length)
        Assert.Contains(";1000000.00;2;22/12/2031;20311220;", lineas(0))
        Assert.Contains(";820000.00;22/12/2031;CTA;7201;", lineas(1))
        Assert.Contains(";180000.00;22/12/2031;CTA;7202;", lineas(2))
        f.cmdcontrol.PerformClick()
        Assert.Equal(1000000D, TotalInforme("IMPORTE"))
        f.Close()
    End Sub

    <Fact>
    Public Sub UnaCuentaTipeadaAntesDelBancoDiceQueElBancoNoTieneCuenta()
        Ingresar()
        Dim f As RangoPagoAdelantoIXBEVO = Abrir(Of RangoPagoAdelantoIXBEVO)(Grupo, "Proceso - Acreditación de Anticipos - IXBEVO")
        f.TextBox10.Text = "2001400"
        Validar(f.TextBox10)
        Assert.Equal("Este Banco no tiene una cuenta Asignada. Verifique.....", MDI.lblMensaje.Text)
        f.Close()
        Dim r As RangoPagoSalarioRegional = Abrir(Of RangoPagoSalarioRegional)(Grupo, "Proceso - Pago Salario - Banco Regional")
        r.TextBox10.Text = "5001500"
        Validar(r.TextBox10)
        Assert.Equal("Este Banco no tiene una cuenta Asignada. Verifique.....", MDI.lblMensaje.Text)
        r.Close()
    End Sub

End Class
