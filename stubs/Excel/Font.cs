// Stand-in for Excel's interop types (Excel is not to be had here): the font of a range's cells.
using System;

namespace Microsoft.Office.Interop.Excel
{
    /// <summary>Font of the cells of a range. Reading gives the first cell's; setting changes every cell.</summary>
    public class Font
    {
        internal const string DefaultName = "Calibri";
        internal const double DefaultSize = 11;

        private readonly Range range;

        internal Font(Range range)
        {
            this.range = range;
        }

        public object Bold
        {
            get { return range.FirstCellFormat.Bold ?? false; }
            set { range.ApplyFormat(f => f.Bold = Convert.ToBoolean(value)); }
        }

        /// <summary>Size in points.</summary>
        public object Size
        {
            get { return range.FirstCellFormat.FontSize ?? DefaultSize; }
            set { range.ApplyFormat(f => f.FontSize = Convert.ToDouble(value)); }
        }

        public object Name
        {
            get { return range.FirstCellFormat.FontName ?? DefaultName; }
            set { range.ApplyFormat(f => f.FontName = Convert.ToString(value)); }
        }
    }
}
