Imports NPOI.SS.UserModel
''' <summary>Funcion.ExportarExcel: the workbook it writes, read back.</summary>
Public Class ExcelTests

    <Fact>
    Public Sub ExportarExcelEscribeCabeceraColumnasYFilas()
        Dim cabecera As New DataTable
        cabecera.Columns.Add("Titulo")
        cabecera.Rows.Add("Planilla de prueba")
        Dim dt As New DataTable
        dt.Columns.Add("NOMBRE")
        dt.Columns.Add("IMPORTE", GetType(Decimal))
        dt.Rows.Add("ANA", 1500000D)
        dt.Rows.Add("LUIS", 2300000D)
        Dim ruta As String = IO.Path.Combine(IO.Path.GetTempPath(), "exportar_" & Guid.NewGuid.ToString("N") & ".xls")

        Funcion.Funcion.ExportarExcel(dt, cabecera, ruta)

        Using fs As New IO.FileStream(ruta, IO.FileMode.Open, IO.FileAccess.Read)
            Dim hoja As ISheet = WorkbookFactory.Create(fs).GetSheetAt(0)
            Assert.Equal("Planilla de prueba", hoja.GetRow(0).GetCell(0).StringCellValue)
            Assert.Equal("IMPORTE", hoja.GetRow(1).GetCell(1).StringCellValue)
            Assert.Equal("LUIS", hoja.GetRow(3).GetCell(0).StringCellValue)
            Assert.Equal(2300000.0, hoja.GetRow(3).GetCell(1).NumericCellValue)
        End Using
        IO.File.Delete(ruta)
    End Sub

End Class
