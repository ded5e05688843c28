// Stand-in for Excel's interop types (Excel is not to be had here): writes a workbook kept in memory to a real .xls or .xlsx
// file, and reads one back, through NPOI.
using System;
using System.Collections.Generic;
using System.IO;
using NPOI.HSSF.UserModel;
using NPOI.SS.UserModel;
using NPOI.SS.Util;
using NPOI.XSSF.UserModel;

namespace Microsoft.Office.Interop.Excel
{
    internal static class WorkbookFile
    {
        /// <summary>Number format that a date takes when its cell has none.</summary>
        private const string DateFormat = "dd/mm/yyyy";

        /// <summary>Writes the workbook: Excel 97-2003 (HSSF) for a .xls name, else Excel 2007 (XSSF).</summary>
        public static void Write(Workbook book, string path)
        {
            bool xls = string.Equals(Path.GetExtension(path), ".xls", StringComparison.OrdinalIgnoreCase);
            IWorkbook file = xls ? (IWorkbook)new HSSFWorkbook() : new XSSFWorkbook();
            var styles = new Dictionary<string, ICellStyle>();
            var fonts = new Dictionary<string, IFont>();
            int lastColumn = xls ? 256 : Worksheet.MaxColumns;

            foreach (Worksheet sheet in book.Worksheets)
            {
                ISheet fileSheet = file.CreateSheet(sheet.Name);
                foreach (var width in sheet.ColumnWidths)
                    if (width.Key <= lastColumn)
                        fileSheet.SetColumnWidth(width.Key - 1, (int)Math.Round(Math.Min(width.Value, 255) * 256));
                foreach (var format in sheet.ColumnFormats)
                    if (format.Key <= lastColumn)
                        fileSheet.SetDefaultColumnStyle(format.Key - 1, Style(file, format.Value, false, styles, fonts));
                foreach (var entry in sheet.CellMap)
                {
                    IRow row = fileSheet.GetRow(entry.Key.Row - 1) ?? fileSheet.CreateRow(entry.Key.Row - 1);
                    ICell cell = row.CreateCell(entry.Key.Column - 1);
                    object value = entry.Value.Value;
                    switch (value)
                    {
                        case null:
                            break;
                        case string text:
                            cell.SetCellValue(text);
                            break;
                        case double number:
                            cell.SetCellValue(number);
                            break;
                        case bool flag:
                            cell.SetCellValue(flag);
                            break;
                        case DateTime date:
                            cell.SetCellValue(date);
                            break;
                    }
                    cell.CellStyle = Style(file, entry.Value.Format, value is DateTime, styles, fonts);
                }
                foreach (Area area in sheet.MergedAreas)
                    fileSheet.AddMergedRegionUnsafe(new CellRangeAddress(area.Row1 - 1, area.Row2 - 1, area.Column1 - 1, area.Column2 - 1));
            }
            if (book.ActiveWorksheet != null)
                file.SetActiveSheet(IndexOf(book, book.ActiveWorksheet));

            using (var stream = new FileStream(path, FileMode.Create, FileAccess.Write))
                file.Write(stream);
        }

        private static int IndexOf(Workbook book, Worksheet sheet)
        {
            int index = 0;
            foreach (Worksheet each in book.Worksheets)
            {
                if (each == sheet)
                    return index;
                index++;
            }
            return 0;
        }

        /// <summary>The file's style for a cell format; equal formats share one style.</summary>
        private static ICellStyle Style(IWorkbook file, CellFormat format, bool isDate, Dictionary<string, ICellStyle> styles,
            Dictionary<string, IFont> fonts)
        {
            string numberFormat = format.NumberFormat ?? (isDate ? DateFormat : null);
            string key = format.Key() + "|" + numberFormat;
            if (styles.TryGetValue(key, out ICellStyle style))
                return style;

            style = file.CreateCellStyle();
            if (format.HasFont)
            {
                string fontKey = format.FontName + "|" + format.FontSize + "|" + format.Bold;
                if (!fonts.TryGetValue(fontKey, out IFont font))
                {
                    font = file.CreateFont();
                    font.FontName = format.FontName ?? Font.DefaultName;
                    font.FontHeightInPoints = format.FontSize ?? Font.DefaultSize;
                    font.IsBold = format.Bold ?? false;
                    fonts.Add(fontKey, font);
                }
                style.SetFont(font);
            }
            if (format.HorizontalAlignment != null)
                style.Alignment = Horizontal(format.HorizontalAlignment.Value);
            if (format.VerticalAlignment != null)
                style.VerticalAlignment = Vertical(format.VerticalAlignment.Value);
            if (format.WrapText != null)
                style.WrapText = format.WrapText.Value;
            if (numberFormat != null)
                style.DataFormat = file.CreateDataFormat().GetFormat(numberFormat);
            if (format.BorderTop != null)
                style.BorderTop = Border(format.BorderTop.Value);
            if (format.BorderBottom != null)
                style.BorderBottom = Border(format.BorderBottom.Value);
            if (format.BorderLeft != null)
                style.BorderLeft = Border(format.BorderLeft.Value);
            if (format.BorderRight != null)
                style.BorderRight = Border(format.BorderRight.Value);
            styles.Add(key, style);
            return style;
        }

        private static HorizontalAlignment Horizontal(int alignment)
        {
            switch (alignment)
            {
                case (int)XlHAlign.xlHAlignCenter: return HorizontalAlignment.Center;
                case (int)XlHAlign.xlHAlignLeft: return HorizontalAlignment.Left;
                case (int)XlHAlign.xlHAlignRight: return HorizontalAlignment.Right;
                default: return HorizontalAlignment.General;
            }
        }

        private static VerticalAlignment Vertical(int alignment)
        {
            return alignment == (int)Constants.xlCenter ? VerticalAlignment.Center : VerticalAlignment.Bottom;
        }

        private static BorderStyle Border(int weight)
        {
            return weight == (int)XlBorderWeight.xlThin ? BorderStyle.Thin : BorderStyle.Medium;
        }

        /// <summary>Reads a workbook's sheets, their cells' values (not their formats) and merged areas.</summary>
        public static Workbook Read(Application application, string path)
        {
            IWorkbook file;
            using (var stream = new FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                file = WorkbookFactory.Create(stream);

            var book = new Workbook(application);
            for (int i = 0; i < file.NumberOfSheets; i++)
            {
                ISheet fileSheet = file.GetSheetAt(i);
                Worksheet sheet = book.AddSheet(fileSheet.SheetName);
                for (int r = fileSheet.FirstRowNum; r <= fileSheet.LastRowNum; r++)
                {
                    IRow row = fileSheet.GetRow(r);
                    if (row == null)
                        continue;
                    foreach (ICell cell in row.Cells)
                    {
                        // A blank cell is kept too: it holds a format, so it counts for SpecialCells(xlCellTypeLastCell).
                        sheet.GetOrAddCell(r + 1, cell.ColumnIndex + 1).Value = CellValue(cell, cell.CellType);
                    }
                }
                for (int m = 0; m < fileSheet.NumMergedRegions; m++)
                {
                    CellRangeAddress region = fileSheet.GetMergedRegion(m);
                    sheet.MergedAreas.Add(new Area(region.FirstRow + 1, region.FirstColumn + 1, region.LastRow + 1, region.LastColumn + 1));
                }
            }
            if (file.NumberOfSheets > 0)
            {
                int active = Math.Min(Math.Max(file.ActiveSheetIndex, 0), file.NumberOfSheets - 1);
                book.ActiveWorksheet = (Worksheet)book.Worksheets[active + 1];
            }
            return book;
        }

        /// <summary>A cell's value as Excel gives it: text, Double, Date for a date-formatted number, Boolean, or null.</summary>
        private static object CellValue(ICell cell, CellType type)
        {
            switch (type)
            {
                case CellType.String:
                    string text = cell.StringCellValue;
                    return string.IsNullOrEmpty(text) ? null : text;
                case CellType.Numeric:
                    if (DateUtil.IsCellDateFormatted(cell))
                        return cell.DateCellValue;
                    return cell.NumericCellValue;
                case CellType.Boolean:
                    return cell.BooleanCellValue;
                case CellType.Formula:
                    return CellValue(cell, cell.CachedFormulaResultType);
                default:
                    return null;
            }
        }
    }
}
