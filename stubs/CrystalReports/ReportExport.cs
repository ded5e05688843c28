// Stand-in for Crystal Reports (not to be had here): writes a report's tables to a workbook (NPOI)
// or to plain text, in place of the lost layouts.
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using NPOI.HSSF.UserModel;
using NPOI.SS.UserModel;

namespace CrystalDecisions.CrystalReports.Engine
{
    internal static class ReportExport
    {
        /// <summary>One sheet per table: the column names in the first row, then one row per data row.</summary>
        internal static void WriteWorkbook(string reportName, IList<DataTable> tables, string path)
        {
            var book = new HSSFWorkbook();
            var dateStyle = book.CreateCellStyle();
            dateStyle.DataFormat = book.CreateDataFormat().GetFormat("dd/mm/yyyy");
            var used = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
            foreach (var table in tables)
            {
                var sheet = book.CreateSheet(SheetName(string.IsNullOrEmpty(table.TableName) ? reportName : table.TableName, used));
                var header = sheet.CreateRow(0);
                for (int c = 0; c < table.Columns.Count; c++) header.CreateCell(c).SetCellValue(table.Columns[c].ColumnName);
                int r = 1;
                foreach (DataRow row in table.Rows)
                {
                    if (row.RowState == DataRowState.Deleted) continue;
                    var line = sheet.CreateRow(r++);
                    for (int c = 0; c < table.Columns.Count; c++)
                    {
                        object v = row[c];
                        if (v == null || v == DBNull.Value) continue;
                        var cell = line.CreateCell(c);
                        switch (Type.GetTypeCode(v.GetType()))
                        {
                            case TypeCode.Byte: case TypeCode.SByte: case TypeCode.Int16: case TypeCode.UInt16:
                            case TypeCode.Int32: case TypeCode.UInt32: case TypeCode.Int64: case TypeCode.UInt64:
                            case TypeCode.Single: case TypeCode.Double: case TypeCode.Decimal:
                                cell.SetCellValue(Convert.ToDouble(v, CultureInfo.InvariantCulture));
                                break;
                            case TypeCode.Boolean:
                                cell.SetCellValue((bool)v);
                                break;
                            case TypeCode.DateTime:
                                cell.SetCellValue((DateTime)v);
                                cell.CellStyle = dateStyle;
                                break;
                            default:
                                cell.SetCellValue(Convert.ToString(v, CultureInfo.CurrentCulture));
                                break;
                        }
                    }
                }
            }
            if (book.NumberOfSheets == 0) book.CreateSheet(SheetName(reportName, used));
            string folder = Path.GetDirectoryName(Path.GetFullPath(path));
            if (!string.IsNullOrEmpty(folder)) Directory.CreateDirectory(folder);
            using (var fs = new FileStream(path, FileMode.Create, FileAccess.Write))
            {
                book.Write(fs);
            }
        }

        private static string SheetName(string name, HashSet<string> used)
        {
            var clean = new string(name.Select(ch => "\\/?*[]:".IndexOf(ch) >= 0 ? '_' : ch).ToArray());
            if (clean.Length > 31) clean = clean.Substring(0, 31);
            if (clean.Length == 0) clean = "Hoja";
            string result = clean;
            for (int i = 2; used.Contains(result); i++)
            {
                string suffix = " (" + i + ")";
                result = (clean.Length + suffix.Length > 31 ? clean.Substring(0, 31 - suffix.Length) : clean) + suffix;
            }
            used.Add(result);
            return result;
        }

        /// <summary>The report's name, then each table: its name, the column names and the rows, in padded columns.</summary>
        internal static string ToText(string reportName, IList<DataTable> tables)
        {
            var sb = new StringBuilder();
            sb.AppendLine(reportName);
            sb.AppendLine(new string('=', reportName.Length));
            foreach (var table in tables)
            {
                var rows = table.Rows.Cast<DataRow>().Where(r => r.RowState != DataRowState.Deleted)
                    .Select(r => table.Columns.Cast<DataColumn>().Select(c => Format(r[c])).ToArray()).ToList();
                var widths = table.Columns.Cast<DataColumn>().Select(c => c.ColumnName.Length).ToArray();
                foreach (var cells in rows)
                    for (int c = 0; c < cells.Length; c++) widths[c] = Math.Max(widths[c], cells[c].Length);
                sb.AppendLine();
                if (!string.IsNullOrEmpty(table.TableName)) sb.AppendLine(table.TableName);
                sb.AppendLine(Line(table.Columns.Cast<DataColumn>().Select(c => c.ColumnName).ToArray(), widths));
                sb.AppendLine(string.Join("  ", widths.Select(w => new string('-', w))));
                foreach (var cells in rows) sb.AppendLine(Line(cells, widths));
            }
            return sb.ToString();
        }

        private static string Line(string[] cells, int[] widths)
        {
            return string.Join("  ", cells.Select((s, i) => s.PadRight(widths[i]))).TrimEnd();
        }

        private static string Format(object v)
        {
            if (v == null || v == DBNull.Value) return "";
            if (v is DateTime d) return d.TimeOfDay == TimeSpan.Zero ? d.ToString("dd/MM/yyyy") : d.ToString("dd/MM/yyyy HH:mm:ss");
            return Convert.ToString(v, CultureInfo.CurrentCulture).Replace("\r", " ").Replace("\n", " ");
        }
    }
}
