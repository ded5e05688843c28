// Stand-in for Excel's interop types (Excel is not to be had here): what a worksheet keeps for each cell, and cell addresses.
using System;

namespace Microsoft.Office.Interop.Excel
{
    /// <summary>A cell's value (string, number, date, boolean or null) and its format.</summary>
    internal sealed class CellData
    {
        public object Value;
        public CellFormat Format = new CellFormat();
    }

    /// <summary>The format of a cell; a null field keeps the workbook's default.</summary>
    internal sealed class CellFormat
    {
        public string FontName;
        public double? FontSize;
        public bool? Bold;
        public int? HorizontalAlignment;
        public int? VerticalAlignment;
        public bool? WrapText;
        public string NumberFormat;
        public int? BorderTop;
        public int? BorderBottom;
        public int? BorderLeft;
        public int? BorderRight;

        public CellFormat Clone()
        {
            return (CellFormat)MemberwiseClone();
        }

        /// <summary>A text that is equal for two equal formats, so that a saved workbook shares one style among them.</summary>
        public string Key()
        {
            return string.Join("|", FontName, FontSize, Bold, HorizontalAlignment, VerticalAlignment, WrapText, NumberFormat,
                BorderTop, BorderBottom, BorderLeft, BorderRight);
        }

        public bool HasFont => FontName != null || FontSize != null || Bold != null;
    }

    /// <summary>A rectangle of cells, rows and columns counted from 1.</summary>
    internal struct Area
    {
        public readonly int Row1, Column1, Row2, Column2;

        public Area(int row1, int column1, int row2, int column2)
        {
            Row1 = Math.Min(row1, row2);
            Row2 = Math.Max(row1, row2);
            Column1 = Math.Min(column1, column2);
            Column2 = Math.Max(column1, column2);
        }

        public bool IsSingleCell => Row1 == Row2 && Column1 == Column2;

        public bool Intersects(Area other)
        {
            return Row1 <= other.Row2 && other.Row1 <= Row2 && Column1 <= other.Column2 && other.Column1 <= Column2;
        }

        public Area Union(Area other)
        {
            return new Area(Math.Min(Row1, other.Row1), Math.Min(Column1, other.Column1),
                Math.Max(Row2, other.Row2), Math.Max(Column2, other.Column2));
        }

        /// <summary>Reads "A1", "A1:C3", "$A$1", a column "B" or "B:D", or a row "3" or "3:5".</summary>
        public static Area Parse(string address)
        {
            string[] parts = address.Replace("$", "").Trim().Split(':');
            if (parts.Length > 2)
                throw new ArgumentException("Not a cell address: " + address);
            Area first = ParseCell(parts[0], address);
            return parts.Length == 1 ? first : first.Union(ParseCell(parts[1], address));
        }

        private static Area ParseCell(string text, string address)
        {
            text = text.Trim().ToUpperInvariant();
            int i = 0;
            int column = 0;
            while (i < text.Length && text[i] >= 'A' && text[i] <= 'Z')
            {
                column = column * 26 + (text[i] - 'A' + 1);
                i++;
            }
            int row = 0;
            string digits = text.Substring(i);
            if ((digits.Length > 0 && !int.TryParse(digits, out row)) || (column == 0 && row == 0)
                || column > Worksheet.MaxColumns || row > Worksheet.MaxRows)
                throw new ArgumentException("Not a cell address: " + address);
            if (column == 0)
                return new Area(row, 1, row, Worksheet.MaxColumns);
            if (row == 0)
                return new Area(1, column, Worksheet.MaxRows, column);
            return new Area(row, column, row, column);
        }

        /// <summary>A column number (from 1) or letters ("A", "AB").</summary>
        public static int ColumnNumber(object column)
        {
            if (column is string letters)
                return ParseCell(letters, letters).Column1;
            return Convert.ToInt32(column);
        }
    }
}
