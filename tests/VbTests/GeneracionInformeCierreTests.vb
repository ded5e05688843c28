''' <summary>Informe Cierre Mensual: the monthly and the annual report of a closing made from the menu.</summary>
Public Class GeneracionInformeCierreTests
    Inherits Prueba

    ''' <summary>The report's rows as the viewer exports them: column name to value, per row.</summary>
    Friend Shared Function Exportado() As List(Of Dictionary(Of String, String))
        Dim ver As VerInformes = Application.OpenForms.OfType(Of VerInformes).Last()
        Dim informe As CrystalDecisions.CrystalReports.Engine.ReportDocument = ver.MyCrystalReportViewer1.ReportSource
        Dim ruta As String = IO.Path.Combine(IO.Path.GetTempPath(), "cierre_" & Guid.NewGuid.ToString("N") & ".xls")
        informe.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.Excel, ruta)
        ver.Close()
        Dim filas As New List(Of Dictionary(Of String, String))
        Using fs As New IO.FileStream(ruta, IO.FileMode.Open, IO.FileAccess.Read)
            Dim hoja As NPOI.SS.UserModel.ISheet = NPOI.SS.UserModel.WorkbookFactory.Create(fs).GetSheetAt(0)
            Dim titulos As NPOI.SS.UserModel.IRow = hoja.GetRow(0)
            For r As Integer = 1 To hoja.LastRowNum
                Dim fila As New Dictionary(Of String, String)
                For c As Integer = 0 To titulos.LastCellNum - 1
                    Dim celda As NPOI.SS.UserModel.ICell = hoja.GetRow(r).GetCell(c)
                    fila(titulos.GetCell(c).StringCellValue) = If(celda Is Nothing, "", If(celda.CellType = NPOI.SS.UserModel.CellType.Numeric, CStr(CDec(celda.NumericCellValue)), celda.StringCellValue))
                Next
                filas.Add(fila)
            Next
        End Using
        Return filas
    End Function

    <Fact>
    Public Sub MuestraElCierreDelMesYDelAnio()
        PrepararEmpleados()
        Dim anio As String = Now.Year.ToString
        Dim cierre As GeneracionProcesoCierre = Abrir(Of GeneracionProcesoCierre)("Generación", "Proceso Cierre")
        cierre.Fecha1.Text = "01/01/" & anio
        cierre.Fecha2.Text = "31/01/" & anio
        cierre.TextBox3.Text = "11001"
        cierre.TextBox4.Text = "11002"
        Responder(DialogResult.Yes)
        cierre.cmdprocesar.Focus()
        cierre.cmdprocesar.PerformClick()
        Assert.Equal("El Proceso de Generación ha terminado", MDI.lblMensaje.Text)
        cierre.Close()

        Dim f As InformeCierre = Abrir(Of InformeCierre)("Generación", "Informe Cierre Mensual")
        f.FlatCheckBox4.Checked = False
        f.FlatCheckBox3.Checked = True
        f.Fecha1.Text = "01/01/" & anio
        f.Fecha2.Text = "31/01/" & anio
        f.TextBox5.Text = "11001"
        f.TextBox6.Text = "11002"
        f.cmdMostrar.Focus()
        f.cmdMostrar.PerformClick()
        Assert.True(Application.OpenForms.OfType(Of VerInformes).Any(), MDI.lblMensaje.Text)
        Dim mensual As List(Of Dictionary(Of String, String)) = Exportado()
        Assert.Equal(2, mensual.Count)
        Assert.Equal("3000000", mensual.First(Function(r) r("NUMEMPLEADO") = "11001")("INGRESO"))
        Assert.Equal("4500000", mensual.First(Function(r) r("NUMEMPLEADO") = "11002")("NETO"))

        f.FlatCheckBox3.Checked = False
        f.FlatCheckBox4.Checked = True
        f.cmdMostrar.PerformClick()
        Dim anual As List(Of Dictionary(Of String, String)) = Exportado()
        Dim sueldo As Dictionary(Of String, String) = anual.First(Function(r) r("NUMEMPLEADO") = "11001")
        Assert.Equal("3000000", sueldo("MES01"))
        Assert.Equal("0", sueldo("MES02"))
        Assert.Equal("3000000", sueldo("TOTAL"))
        f.Close()
    End Sub

End Class
