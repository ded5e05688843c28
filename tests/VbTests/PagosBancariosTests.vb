Imports System.Reflection
Imports CrystalDecisions.CrystalReports.Engine

''' <summary>
''' The bank payment screens of advances and year-end bonus, opened from the menu: two employees
''' with an account in the bank and an advance (or bonus) movement give the bank's file with their
''' accounts and amounts and a control list with the same total; a wrong bank gives its message.
''' Each test pays on its own date, so that it sees only its own movement.
''' </summary>
Public Class PagosBancariosTests

    Private Const Grupo As String = "Pagos bancarios"

#Region "Datos y ayudas"

    ''' <summary>The bank (if not there yet) and a company account in it.</summary>
    Private Shared Sub Banco(ByVal codigo As Long, ByVal numero As String, ByVal cuenta As String)
        Ejecutar("IF NOT EXISTS (SELECT 1 FROM BANCO WHERE NUMBANCO = @p1) INSERT INTO BANCO(CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (@p0, @p1, @p2, 1)",
                 codigo, numero, "BANCO " & numero)
        Ejecutar("INSERT INTO CUENTABANCARIA(CODBANCO, NUMCUENTA, DESCRIPCION, CODEMPRESA, CODMONEDA) " &
                 "SELECT MAX(CODBANCO), @p1, 'CUENTA SUELDOS', 1, 1 FROM BANCO WHERE NUMBANCO = @p0", numero, cuenta)
    End Sub

    ''' <summary>
    ''' A movement of the given concept on the date, paying each employee (created with the account
    ''' in the given EMPLEADO column) the amount beside them.
    ''' </summary>
    Private Shared Sub Movimiento(ByVal codigo As Long, ByVal tipo As Long, ByVal fecha As Date, ByVal columnaCuenta As String,
                                  ByVal ParamArray empleados() As Object)
        Ejecutar("INSERT INTO MOVISUELDO(CODMOVI, NUMMOVI, FECHAMOVI, CODTIPOMOV, CODEMPRESA, CODMONEDA, COTIZACION1, COTIZACION2, CODSUCURSAL, CODUSUARIO) " &
                 "VALUES (@p0, @p0, @p1, @p2, 1, 1, 1, 1, 1, 1)", codigo, fecha, tipo)
        For i As Integer = 0 To empleados.Length - 1 Step 3
            Dim codigoEmpleado As Long = CLng(empleados(i))
            Empleado(codigoEmpleado, "EMPLEADO " & codigoEmpleado, New Date(2020, 1, 1), 3000000D)
            Ejecutar("UPDATE EMPLEADO SET " & columnaCuenta & " = @p1 WHERE CODEMPLEADO = @p0", codigoEmpleado, empleados(i + 1))
            Ejecutar("INSERT INTO MOVISUELDODETALLE(CODMOVIDETALLE, CODMOVI, CODEMPLEADO, IMPORTE, CODEMPRESA) VALUES (@p0, @p1, @p0, @p2, 1)",
                     codigoEmpleado, codigo, empleados(i + 2))
        Next
    End Sub

    ''' <summary>Raises a control's Validated, as leaving it does.</summary>
    Private Shared Sub Validar(ByVal control As Control)
        GetType(Control).GetMethod("OnValidated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, New Object() {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Answers the next folder or file dialog that a click opens with the path given, as a user who
    ''' picks it and presses OK.
    ''' </summary>
    Private Shared Sub Responder(ByVal ruta As String)
        Dim reloj As New Timer With {.Interval = 100}
        AddHandler reloj.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                    Dim campo As FieldInfo = f.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance)
                    If campo Is Nothing Then Continue For
                    Dim dialogo As Object = campo.GetValue(f)
                    If TypeOf dialogo Is FolderBrowserDialog Then
                        GetType(FolderBrowserDialog).GetField("selectedPath", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(dialogo, ruta)
                    Else
                        GetType(FileDialog).GetField("fileNames", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(dialogo, New String() {ruta})
                    End If
                    reloj.Stop()
                    f.DialogResult = DialogResult.OK
                Next
            End Sub
        reloj.Start()
    End Sub

    Private Shared Function Carpeta() As String
        Dim ruta As String = IO.Path.Combine(IO.Path.GetTempPath(), "pagos_" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(ruta)
        Return ruta
    End Function

    ''' <summary>The lines of a file the screen wrote, without empty ones.</summary>
    Private Shared Function LineasDe(ByVal archivo As String) As String()
        Return IO.File.ReadAllLines(archivo).Where(Function(l) l.Trim <> "").ToArray()
    End Function

    ''' <summary>
    ''' The sum of a column of the report last shown, read back from its Excel export (the first
    ''' sheet, the column named in its first row).
    ''' </summary>
    Private Shared Function TotalInforme(ByVal columna As String) As Decimal
        Dim ver As VerInformes = Application.OpenForms.OfType(Of VerInformes).Last()
        Dim informe As ReportDocument = ver.MyCrystalReportViewer1.ReportSource
        Dim ruta As String = IO.Path.Combine(IO.Path.GetTempPath(), "control_" & Guid.NewGuid.ToString("N") & ".xls")
        informe.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.Excel, ruta)
        ver.Close()
        Return TotalHoja(ruta, 0, columna)
    End Function

    ''' <summary>The sum of the numbers under the cell that holds the header text, in a workbook.</summary>
    Private Shared Function TotalHoja(ByVal ruta As String, ByVal filaTitulos As Integer, ByVal columna As String) As Decimal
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

#End Region

    <Fact>
    Public Sub AnticipoContinentalDaElArchivoAplipagoYElListadoConElMismoTotal()
        Ingresar()
        Banco(14001, "CONTI", "001-23-1400100-01")
        Movimiento(14001, ANTICIPO, New Date(2031, 1, 15), "NROCUENTA", 14001, "002-23-5550001-01", 500000D, 14002, "003-23-5550002-01", 750000D)
        Dim f As RangoPagoAdelanto = Abrir(Of RangoPagoAdelanto)(Grupo, "Proceso - Acreditación de Anticipos - Continental")
        f.TextBox1.Text = "FAMI"
        Validar(f.TextBox1)
        Assert.Equal("El tipo de Banco elegido no corresponde a esta pantalla. Favor verificar, Continental", MDI.lblMensaje.Text)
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

End Class
