Imports NPOI.SS.UserModel
''' <summary>
''' The legal registers, staff summaries and their workbooks (menu "Registros e informes"), each
''' opened from the menu and driven as a user does, on employees 17001-17099.
''' </summary>
Public Class RegistrosTests

    ''' <summary>Opens the screen of type T among the menu's entries with that title (two screens share one).</summary>
    Private Shared Function Pantalla(Of T As Form)(ByVal titulo As String) As T
        Ingresar()
        Dim menu As ToolStripMenuItem = MDI.MenuPrincipal.Items.Cast(Of ToolStripMenuItem).First(Function(m) m.Text = "Registros e informes")
        For Each opcion As ToolStripMenuItem In menu.DropDownItems.Cast(Of ToolStripMenuItem).Where(Function(m) m.Text = titulo)
            opcion.PerformClick()
            Application.DoEvents()
            Dim abierta As Form = MDI.MdiChildren.Last()
            If TypeOf abierta Is T Then Return CType(abierta, T)
            abierta.Close()
        Next
        Throw New InvalidOperationException(titulo)
    End Function

    ''' <summary>Answers the next save dialog with the file ruta, as a user types it and accepts.</summary>
    Private Shared Sub GuardarComo(ByVal ruta As String)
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
        Dim f As RegistroEmpleados = Pantalla(Of RegistroEmpleados)("Registro de Empleados y Obreros")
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
        Dim f As RegistroEmpleadosyObrerosNuevo = Pantalla(Of RegistroEmpleadosyObrerosNuevo)("Registro de Empleados y Obreros")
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

End Class
