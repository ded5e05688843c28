// Stand-in for Excel's interop types (Excel is not to be had here): the sheets of a workbook.
using System;
using System.Collections;
using System.Collections.Generic;

namespace Microsoft.Office.Interop.Excel
{
    /// <summary>The sheets of a workbook: Worksheets(1) by position from 1, or Sheets("name") by name.</summary>
    public class Sheets : IEnumerable
    {
        private readonly List<Worksheet> sheets = new List<Worksheet>();

        internal Sheets()
        {
        }

        public object this[object Index]
        {
            get
            {
                if (Index is string name)
                {
                    var sheet = sheets.Find(s => string.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase));
                    if (sheet == null)
                        throw new ArgumentException("There is no sheet named " + name + ".");
                    return sheet;
                }
                return sheets[Convert.ToInt32(Index) - 1];
            }
        }

        public int Count => sheets.Count;

        internal void Add(Worksheet sheet)
        {
            sheets.Add(sheet);
        }

        public IEnumerator GetEnumerator()
        {
            return sheets.GetEnumerator();
        }
    }
}
