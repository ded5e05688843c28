// Stand-in for Excel's interop types (Excel is not to be had here): the collection of open workbooks.
using System;
using System.Collections.Generic;

namespace Microsoft.Office.Interop.Excel
{
    /// <summary>The workbooks that an Application holds. Workbooks(1) is the first one added or opened.</summary>
    public class Workbooks
    {
        private readonly Application application;
        private readonly List<Workbook> books = new List<Workbook>();

        internal Workbooks(Application application)
        {
            this.application = application;
        }

        /// <summary>The workbook at a position counted from 1.</summary>
        public Workbook this[object Index] => books[Convert.ToInt32(Index) - 1];

        /// <summary>Adds a new workbook with one empty sheet and makes it active.</summary>
        public Workbook Add(object Template = null)
        {
            var book = new Workbook(application);
            book.AddSheet("Hoja1");
            Register(book);
            return book;
        }

        /// <summary>Reads the workbook at Filename (.xls, .xlsx or .xlsm) and makes it active.</summary>
        public Workbook Open(string Filename)
        {
            var book = WorkbookFile.Read(application, Filename);
            Register(book);
            return book;
        }

        private void Register(Workbook book)
        {
            books.Add(book);
            application.ActiveWorkbook = book;
        }

        internal void Remove(Workbook book)
        {
            books.Remove(book);
            application.ActiveWorkbook = books.Count > 0 ? books[books.Count - 1] : null;
        }

        internal void CloseAll()
        {
            books.Clear();
            application.ActiveWorkbook = null;
        }
    }
}
