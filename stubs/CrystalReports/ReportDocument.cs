// Stand-in for Crystal Reports (not to be had here). No layout is rendered: the document keeps the
// data it is given with SetDataSource; the viewer shows its tables, ExportToDisk writes them to a
// workbook and PrintToPrinter writes them as plain text to a file (there is no printer here).
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.IO;
using System.Text;
using CrystalDecisions.Shared;

namespace CrystalDecisions.CrystalReports.Engine
{
    public class ReportDocument : Component
    {
        private object dataSource;
        private string fileName;
        private ReportDefinition reportDefinition;

        public ReportDocument()
        {
        }

        /// <summary>The report's sections, by position.</summary>
        public ReportDefinition ReportDefinition => reportDefinition ?? (reportDefinition = new ReportDefinition());

        /// <summary>The report's name: the file given to Load, else the report class's name.</summary>
        internal string Name => fileName != null ? Path.GetFileNameWithoutExtension(fileName) : GetType().Name;

        /// <summary>Takes a report file. Its layout is not read (nothing renders it); the file names the report.</summary>
        public virtual void Load(string filename)
        {
            fileName = filename;
        }

        public void SetDataSource(DataSet dataSet)
        {
            dataSource = dataSet;
        }

        public void SetDataSource(DataTable dataTable)
        {
            dataSource = dataTable;
        }

        /// <summary>Closes the report: it lets go of the data it was given.</summary>
        public void Close()
        {
            dataSource = null;
        }

        /// <summary>The tables of the data source, in order.</summary>
        internal IList<DataTable> GetTables()
        {
            var tables = new List<DataTable>();
            if (dataSource is DataSet ds)
            {
                foreach (DataTable t in ds.Tables) tables.Add(t);
            }
            else if (dataSource is DataTable dt)
            {
                tables.Add(dt);
            }
            return tables;
        }

        /// <summary>Writes the report's data to the file named.</summary>
        public void ExportToDisk(ExportFormatType formatType, string fileName)
        {
            switch (formatType)
            {
                case ExportFormatType.Excel:
                    ReportExport.WriteWorkbook(Name, GetTables(), fileName);
                    break;
                default:
                    throw new NotSupportedException("Export format not supported: " + formatType);
            }
        }

        /// <summary>
        /// Prints the report's data as plain text. There is no printer here: each call writes the copies
        /// asked for to a new text file in the folder Impresiones beside the program, and returns.
        /// </summary>
        public void PrintToPrinter(int nCopies, bool collated, int startPageN, int endPageN)
        {
            string text = ReportExport.ToText(Name, GetTables());
            var sb = new StringBuilder();
            for (int i = 0; i < Math.Max(1, nCopies); i++) sb.Append(text);
            string folder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Impresiones");
            Directory.CreateDirectory(folder);
            string path = Path.Combine(folder, Name + "_" + DateTime.Now.ToString("yyyyMMdd_HHmmss_fff") + ".txt");
            File.WriteAllText(path, sb.ToString(), new UTF8Encoding(false));
        }
    }

    /// <summary>Base of the program's typed report classes, each naming its layout.</summary>
    public abstract class ReportClass : ReportDocument
    {
        public virtual string ResourceName { get; set; }

        public virtual bool NewGenerator { get; set; }

        public virtual string FullResourceName { get; set; }
    }
}
