// Stand-in for Excel's interop types (Excel is not to be had here): the application object that the program creates with
// New Excel.Application, New Excel.ApplicationClass, CreateObject("Excel.Application") or
// CreateObject("Microsoft.Office.Interop.Excel.Application"). There is no window: Visible only keeps the flag, and the
// workbooks live in memory until SaveAs writes them.
using System;
using System.Runtime.InteropServices;

namespace Microsoft.Office.Interop.Excel
{
    /// <summary>An Excel session: its open workbooks and the active sheet.</summary>
    [ProgId("Excel.Application")]
    public class Application : _Application
    {
        public Application()
        {
            Workbooks = new Workbooks(this);
        }

        /// <summary>The open workbooks, in the order they were added or opened.</summary>
        public Workbooks Workbooks { get; }

        public bool Visible { get; set; }

        public bool DisplayAlerts { get; set; } = true;

        public bool UserControl { get; set; }

        /// <summary>The active workbook's active sheet.</summary>
        public object ActiveSheet => ActiveWorkbook.ActiveSheet;

        /// <summary>The cells of the active sheet.</summary>
        public Range Cells => ActiveWorkbook.ActiveWorksheet.Cells;

        /// <summary>The sheets of the active workbook.</summary>
        public Sheets Worksheets => ActiveWorkbook.Worksheets;

        public Sheets Sheets => ActiveWorkbook.Sheets;

        internal Workbook ActiveWorkbook
        {
            get
            {
                if (activeWorkbook == null)
                    throw new InvalidOperationException("No workbook is open.");
                return activeWorkbook;
            }
            set { activeWorkbook = value; }
        }

        private Workbook activeWorkbook;

        /// <summary>Ends the session: every workbook is closed without saving.</summary>
        public void Quit()
        {
            Workbooks.CloseAll();
            Visible = false;
        }
    }

    /// <summary>
    /// Application's base: it holds the member named Application (the application itself, as ObjetoXLS.Application gives it),
    /// which a C# class can't declare under its own name.
    /// </summary>
    public class _Application
    {
        internal _Application()
        {
        }

        public Application Application => (Application)this;
    }

    /// <summary>
    /// The creatable class behind Application. Its ProgId is Application's full name, which one caller hands to CreateObject:
    /// the run-time matches a class with a ProgId by that ProgId alone.
    /// </summary>
    [ProgId("Microsoft.Office.Interop.Excel.Application")]
    public class ApplicationClass : Application
    {
    }
}
