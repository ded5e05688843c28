/*
 * Wraps infCategoriaSalario.rpt as a typed ReportClass whose ResourceName selects the embedded
 * layout for the Crystal engine. Its five section properties return ReportDefinition.Sections
 * entries 0 to 4 in the same order as their numeric names, so each depends on the layout keeping
 * that section order.
 */
using CrystalDecisions.Shared;
using CrystalDecisions.CrystalReports.Engine;

namespace Reportes
{
	public class infCategoriaSalario : CrystalDecisions.CrystalReports.Engine.ReportClass
	{		
		public infCategoriaSalario()
		{
		}

		public override string ResourceName
		{
			// Keep this string equal to the embedded resource name; assignments through the setter
			// are ignored.
			get { return "infCategoriaSalario.rpt"; }
			set {}
		}

		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
		System.ComponentModel.Browsable(false)]
		public CrystalDecisions.CrystalReports.Engine.Section Section1
		{
			get 
			{
				return this.ReportDefinition.Sections[0];
			}
		}
		
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
		System.ComponentModel.Browsable(false)]
		public CrystalDecisions.CrystalReports.Engine.Section Section2
		{
			get 
			{
				return this.ReportDefinition.Sections[1];
			}
		}
		
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
		System.ComponentModel.Browsable(false)]
		public CrystalDecisions.CrystalReports.Engine.Section Section3
		{
			get 
			{
				return this.ReportDefinition.Sections[2];
			}
		}
		
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
		System.ComponentModel.Browsable(false)]
		public CrystalDecisions.CrystalReports.Engine.Section Section4
		{
			get 
			{
				return this.ReportDefinition.Sections[3];
			}
		}
		
		/// <summary>
		/// Section5 uses the highest index here, 4, so the layout must define at least five
		/// sections for every property to resolve.
		/// </summary>
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
		System.ComponentModel.Browsable(false)]
		public CrystalDecisions.CrystalReports.Engine.Section Section5
		{
			get 
			{
				return this.ReportDefinition.Sections[4];
			}
		}
	}
}
