// Stand-in for Crystal Reports (not to be had here): the export formats that the program asks for.
namespace CrystalDecisions.Shared
{
    /// <summary>Formats that ReportDocument.ExportToDisk writes. The program only exports to Excel.</summary>
    public enum ExportFormatType
    {
        /// <summary>An Excel 97-2003 workbook (.xls): one sheet per table, column names in the first row.</summary>
        Excel
    }
}
