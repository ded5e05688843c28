// Stand-in for Excel's interop types (Excel is not to be had here): the enumerations that the program names.
// The values are those that the program also writes as plain numbers (-4108 centre, -4131 left, BorderAround's weight 2).
namespace Microsoft.Office.Interop.Excel
{
    /// <summary>Horizontal alignment of a cell. The program also uses xlHAlignCenter for the vertical alignment.</summary>
    public enum XlHAlign
    {
        xlHAlignCenter = -4108,
        xlHAlignLeft = -4131,
        xlHAlignRight = -4152
    }

    /// <summary>General constants that the program uses as alignments.</summary>
    public enum Constants
    {
        xlCenter = -4108,
        xlLeft = -4131
    }

    /// <summary>Thickness of a border drawn by Range.BorderAround.</summary>
    public enum XlBorderWeight
    {
        xlThin = 2
    }

    /// <summary>Line style of a border drawn by Range.BorderAround.</summary>
    public enum XlLineStyle
    {
        xlContinuous = 1
    }

    /// <summary>Colour of a border.</summary>
    public enum XlColorIndex
    {
        xlColorIndexAutomatic = -4105
    }

    /// <summary>Kind of cell that Range.SpecialCells looks for.</summary>
    public enum XlCellType
    {
        /// <summary>The cell at the last row and last column that hold a value or a format.</summary>
        xlCellTypeLastCell = 11
    }
}
