// Stand-in for Excel's interop types (Excel is not to be had here): a workbook kept in memory and written by SaveAs.
using System.IO;

namespace Microsoft.Office.Interop.Excel
{
    /// <summary>A workbook: its sheets, and the file it was opened from or saved to.</summary>
    public class Workbook
    {
        private readonly Application application;

        internal Workbook(Application application)
        {
            this.application = application;
            Worksheets = new Sheets();
        }

        /// <summary>The sheets of the workbook, counted from 1.</summary>
        public Sheets Worksheets { get; }

        public Sheets Sheets => Worksheets;

        public object ActiveSheet => ActiveWorksheet;

        internal Worksheet ActiveWorksheet { get; set; }

        internal Application Application => application;

        internal Worksheet AddSheet(string name)
        {
            var sheet = new Worksheet(this, name);
            Worksheets.Add(sheet);
            if (ActiveWorksheet == null)
                ActiveWorksheet = sheet;
            return sheet;
        }

        /// <summary>
        /// Writes the workbook to Filename: an Excel 97-2003 workbook when the name ends in .xls, else an Excel 2007 one
        /// (.xlsx is added to a name without an extension). An existing file is replaced.
        /// </summary>
        public void SaveAs(object Filename)
        {
            string path = Filename.ToString();
            if (Path.GetExtension(path) == string.Empty)
                path += ".xlsx";
            WorkbookFile.Write(this, path);
        }

        /// <summary>Closes the workbook without saving it.</summary>
        public void Close()
        {
            application.Workbooks.Remove(this);
        }
    }
}
