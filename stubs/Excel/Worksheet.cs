// Stand-in for Excel's interop types (Excel is not to be had here): a worksheet that keeps its cells, their formats, the
// column widths and the merged areas in memory.
using System.Collections.Generic;

namespace Microsoft.Office.Interop.Excel
{
    /// <summary>A worksheet. Rows and columns are counted from 1.</summary>
    public class Worksheet
    {
        internal const int MaxRows = 1048576;
        internal const int MaxColumns = 16384;

        internal readonly Dictionary<(int Row, int Column), CellData> CellMap = new Dictionary<(int, int), CellData>();
        internal readonly Dictionary<int, CellFormat> ColumnFormats = new Dictionary<int, CellFormat>();
        internal readonly Dictionary<int, double> ColumnWidths = new Dictionary<int, double>();
        internal readonly List<Area> MergedAreas = new List<Area>();

        internal Worksheet(Workbook parent, string name)
        {
            Parent = parent;
            Name = name;
        }

        internal Workbook Parent { get; }

        public string Name { get; set; }

        public Application Application => Parent.Application;

        /// <summary>Every cell of the sheet; Cells(row, column) is one cell.</summary>
        public Range Cells => new Range(this, new Area(1, 1, MaxRows, MaxColumns));

        /// <summary>Every column of the sheet.</summary>
        public Range Columns => Cells;

        /// <summary>
        /// The cells from Cell1 to Cell2: each is an address ("A1", "A1:B2", "B") or a Range; Cell2 may be left out.
        /// </summary>
        public Range Range(object Cell1, object Cell2 = null)
        {
            Area area = ToArea(Cell1);
            if (Cell2 != null && !(Cell2 is System.Reflection.Missing))
                area = area.Union(ToArea(Cell2));
            return new Range(this, area);
        }

        private Area ToArea(object cell)
        {
            if (cell is Range range)
                return range.Area;
            return Area.Parse(cell.ToString());
        }

        /// <summary>Saves the whole workbook, as Workbook.SaveAs does.</summary>
        public void SaveAs(string Filename)
        {
            Parent.SaveAs(Filename);
        }

        /// <summary>Makes this the workbook's active sheet.</summary>
        public void Select()
        {
            Parent.ActiveWorksheet = this;
        }

        internal CellData GetOrAddCell(int row, int column)
        {
            if (!CellMap.TryGetValue((row, column), out CellData cell))
            {
                cell = new CellData();
                if (ColumnFormats.TryGetValue(column, out CellFormat format))
                    cell.Format = format.Clone();
                CellMap.Add((row, column), cell);
            }
            return cell;
        }

        internal CellData FindCell(int row, int column)
        {
            CellMap.TryGetValue((row, column), out CellData cell);
            return cell;
        }

        /// <summary>Merges an area, together with the merged areas that it overlaps.</summary>
        internal void Merge(Area area)
        {
            bool grown = true;
            while (grown)
            {
                grown = false;
                foreach (Area other in MergedAreas.ToArray())
                {
                    if (other.Intersects(area))
                    {
                        MergedAreas.Remove(other);
                        area = area.Union(other);
                        grown = true;
                    }
                }
            }
            MergedAreas.Add(area);
        }

        internal void Unmerge(Area area)
        {
            MergedAreas.RemoveAll(other => other.Intersects(area));
        }
    }
}
