// Stand-in for Crystal Reports (not to be had here). The layouts (.rpt) are gone, so a report's
// definition holds only the five plain sections of an empty layout; the typed report classes
// return them by position.
using System.Collections.Generic;

namespace CrystalDecisions.CrystalReports.Engine
{
    public class Section
    {
        internal Section(string name)
        {
            Name = name;
        }

        public string Name { get; }
    }

    public class Sections
    {
        private readonly List<Section> items = new List<Section>();

        internal Sections(IEnumerable<Section> sections)
        {
            items.AddRange(sections);
        }

        public Section this[int index] => items[index];

        public int Count => items.Count;
    }

    public class ReportDefinition
    {
        internal ReportDefinition()
        {
            // Report header, page header, details, report footer, page footer.
            Sections = new Sections(new[]
            {
                new Section("Section1"), new Section("Section2"), new Section("Section3"),
                new Section("Section4"), new Section("Section5")
            });
        }

        public Sections Sections { get; }
    }
}
