// Stand-in for Excel's interop types (Excel is not to be had here): a rectangle of cells of a worksheet. Setting a value or a
// format changes the cells that the worksheet keeps; a format set on whole columns also holds for cells added to them later.
using System;
using System.Linq;

namespace Microsoft.Office.Interop.Excel
{
    /// <summary>
    /// Cells of a worksheet. Its default member Item(row, column) is one cell counted from the range's first cell, so that
    /// Cells(2, 3) = value sets cell C2.
    /// </summary>
    public class Range
    {
        private const double DefaultColumnWidth = 8.43;

        internal Range(Worksheet sheet, Area area)
        {
            Sheet = sheet;
            Area = area;
        }

        internal Worksheet Sheet { get; }

        internal Area Area { get; }

        /// <summary>
        /// One cell, counted from 1 from the range's first cell. With one index, cells are counted along each row in turn.
        /// Setting it sets the cell's value.
        /// </summary>
        public object this[object RowIndex, object ColumnIndex = null]
        {
            get { return Cell(RowIndex, ColumnIndex); }
            set { Cell(RowIndex, ColumnIndex).Value = value; }
        }

        private Range Cell(object rowIndex, object columnIndex)
        {
            int row, column;
            if (columnIndex == null || columnIndex is System.Reflection.Missing)
            {
                int width = Area.Column2 - Area.Column1 + 1;
                int index = Convert.ToInt32(rowIndex) - 1;
                row = index / width + 1;
                column = index % width + 1;
            }
            else
            {
                row = Convert.ToInt32(rowIndex);
                column = Area.ColumnNumber(columnIndex);
            }
            row += Area.Row1 - 1;
            column += Area.Column1 - 1;
            if (row < 1 || column < 1 || row > Worksheet.MaxRows || column > Worksheet.MaxColumns)
                throw new ArgumentOutOfRangeException(nameof(rowIndex), "The cell lies outside the sheet.");
            return new Range(Sheet, new Area(row, column, row, column));
        }

        /// <summary>
        /// The value of a single cell (string, Double, Date, Boolean, or Nothing when empty), or for several cells an array
        /// (rows, columns) counted from 1. Setting it puts the value into every cell of the range.
        /// </summary>
        public object Value
        {
            get
            {
                if (Area.IsSingleCell)
                    return Sheet.FindCell(Area.Row1, Area.Column1)?.Value;
                int rows = Area.Row2 - Area.Row1 + 1;
                int columns = Area.Column2 - Area.Column1 + 1;
                var values = Array.CreateInstance(typeof(object), new[] { rows, columns }, new[] { 1, 1 });
                for (int r = 1; r <= rows; r++)
                    for (int c = 1; c <= columns; c++)
                        values.SetValue(Sheet.FindCell(Area.Row1 + r - 1, Area.Column1 + c - 1)?.Value, r, c);
                return values;
            }
            set
            {
                object stored = StoredValue(value);
                for (int r = Area.Row1; r <= Area.Row2; r++)
                    for (int c = Area.Column1; c <= Area.Column2; c++)
                    {
                        if (stored == null)
                        {
                            CellData cell = Sheet.FindCell(r, c);
                            if (cell != null)
                                cell.Value = null;
                        }
                        else
                            Sheet.GetOrAddCell(r, c).Value = stored;
                    }
            }
        }

        /// <summary>What a cell keeps for a value: numbers as Double, as Excel keeps them; nothing for an empty value.</summary>
        private static object StoredValue(object value)
        {
            if (value is Range range)
                value = range.Value;
            switch (value)
            {
                case null:
                case DBNull _:
                    return null;
                case string text:
                    return text.Length == 0 ? null : text;
                case bool _:
                case DateTime _:
                    return value;
                case byte _: case sbyte _: case short _: case ushort _: case int _: case uint _:
                case long _: case ulong _: case float _: case double _: case decimal _:
                    return Convert.ToDouble(value);
                default:
                    return value.ToString();
            }
        }

        /// <summary>The font of the range's cells.</summary>
        public Font Font => new Font(this);

        public object HorizontalAlignment
        {
            get { return FirstFormat.HorizontalAlignment ?? 1; }
            set { ApplyFormat(f => f.HorizontalAlignment = Convert.ToInt32(value)); }
        }

        public object VerticalAlignment
        {
            get { return FirstFormat.VerticalAlignment ?? -4107; }
            set { ApplyFormat(f => f.VerticalAlignment = Convert.ToInt32(value)); }
        }

        public object WrapText
        {
            get { return FirstFormat.WrapText ?? false; }
            set { ApplyFormat(f => f.WrapText = Convert.ToBoolean(value)); }
        }

        public object NumberFormat
        {
            get { return FirstFormat.NumberFormat ?? "General"; }
            set { ApplyFormat(f => f.NumberFormat = Convert.ToString(value)); }
        }

        /// <summary>True when the range lies inside one merged area. Setting True merges the range into one cell.</summary>
        public object MergeCells
        {
            get { return Sheet.MergedAreas.Any(m => m.Union(Area).Equals(m)); }
            set
            {
                if (!Convert.ToBoolean(value))
                    Sheet.Unmerge(Area);
                else if (!Area.IsSingleCell)
                    Sheet.Merge(Area);
            }
        }

        /// <summary>Width of the range's columns, in characters.</summary>
        public object ColumnWidth
        {
            get { return Sheet.ColumnWidths.TryGetValue(Area.Column1, out double width) ? width : DefaultColumnWidth; }
            set
            {
                double width = Convert.ToDouble(value);
                for (int c = Area.Column1; c <= Area.Column2; c++)
                    Sheet.ColumnWidths[c] = width;
            }
        }

        /// <summary>Draws a border along the outer edges of the range.</summary>
        public object BorderAround(object LineStyle = null, object Weight = null, object ColorIndex = null, object Color = null)
        {
            int weight = Weight == null || Weight is System.Reflection.Missing ? (int)XlBorderWeight.xlThin : Convert.ToInt32(Weight);
            for (int c = Area.Column1; c <= Area.Column2; c++)
            {
                Sheet.GetOrAddCell(Area.Row1, c).Format.BorderTop = weight;
                Sheet.GetOrAddCell(Area.Row2, c).Format.BorderBottom = weight;
            }
            for (int r = Area.Row1; r <= Area.Row2; r++)
            {
                Sheet.GetOrAddCell(r, Area.Column1).Format.BorderLeft = weight;
                Sheet.GetOrAddCell(r, Area.Column2).Format.BorderRight = weight;
            }
            return true;
        }

        /// <summary>The whole columns that the range crosses.</summary>
        public Range EntireColumn => new Range(Sheet, new Area(1, Area.Column1, Worksheet.MaxRows, Area.Column2));

        /// <summary>Sets the width of each of the range's columns that holds values to fit its longest value.</summary>
        public object AutoFit()
        {
            foreach (var column in Sheet.CellMap
                .Where(e => e.Value.Value != null && e.Key.Column >= Area.Column1 && e.Key.Column <= Area.Column2)
                .GroupBy(e => e.Key.Column))
            {
                int longest = column.Max(e => Convert.ToString(e.Value.Value).Length);
                Sheet.ColumnWidths[column.Key] = Math.Min(longest + 1, 255);
            }
            return true;
        }

        /// <summary>The first row of the range.</summary>
        public int Row => Area.Row1;

        /// <summary>For xlCellTypeLastCell: the cell at the last row and the last column that hold a value or a format.</summary>
        public Range SpecialCells(XlCellType Type, object Value = null)
        {
            if (Type != XlCellType.xlCellTypeLastCell)
                throw new NotSupportedException("SpecialCells: " + Type);
            int row = 1, column = 1;
            foreach (var key in Sheet.CellMap.Keys)
            {
                row = Math.Max(row, key.Row);
                column = Math.Max(column, key.Column);
            }
            return new Range(Sheet, new Area(row, column, row, column));
        }

        private CellFormat FirstFormat
        {
            get
            {
                CellData cell = Sheet.FindCell(Area.Row1, Area.Column1);
                if (cell != null)
                    return cell.Format;
                return Sheet.ColumnFormats.TryGetValue(Area.Column1, out CellFormat format) ? format : new CellFormat();
            }
        }

        internal CellFormat FirstCellFormat => FirstFormat;

        /// <summary>Changes the format of every cell of the range; on whole columns, also the format that new cells take.</summary>
        internal void ApplyFormat(Action<CellFormat> change)
        {
            if (Area.Row1 == 1 && Area.Row2 == Worksheet.MaxRows)
            {
                for (int c = Area.Column1; c <= Area.Column2; c++)
                {
                    if (!Sheet.ColumnFormats.TryGetValue(c, out CellFormat format))
                        Sheet.ColumnFormats[c] = format = new CellFormat();
                    change(format);
                }
                foreach (var entry in Sheet.CellMap)
                    if (entry.Key.Column >= Area.Column1 && entry.Key.Column <= Area.Column2)
                        change(entry.Value.Format);
                return;
            }
            for (int r = Area.Row1; r <= Area.Row2; r++)
                for (int c = Area.Column1; c <= Area.Column2; c++)
                    change(Sheet.GetOrAddCell(r, c).Format);
        }
    }
}
