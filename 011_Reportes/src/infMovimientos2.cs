/*
 * Wraps infMovimientos2.rpt as a typed ReportClass: the Crystal engine loads the embedded layout
 * named by ResourceName, and eight properties expose entries of its ReportDefinition.Sections by
 * fixed position. The numbers in the property names are not positions, so only the index inside
 * each getter tells which section comes back.
 */
using CrystalDecisions.Shared;
using CrystalDecisions.CrystalReports.Engine;

namespace Reportes
{
	public class infMovimientos2 : CrystalDecisions.CrystalReports.Engine.ReportClass
	{		
		public infMovimientos2()
		{
		}

		public override string ResourceName
		{
			// Must name the .rpt resource embedded with this class; the empty setter keeps it
			// fixed.
			get { return "infMovimientos2.rpt"; }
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
		
		/// <summary>
		/// Section14 is position 2 and Section12 follows at 3; the number in the name and the index
		/// differ, and only the index selects the section.
		/// </summary>
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
		System.ComponentModel.Browsable(false)]
		public CrystalDecisions.CrystalReports.Engine.Section Section14
		{
			get 
			{
				return this.ReportDefinition.Sections[2];
			}
		}
		
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
		System.ComponentModel.Browsable(false)]
		public CrystalDecisions.CrystalReports.Engine.Section Section12
		{
			get 
			{
				return this.ReportDefinition.Sections[3];
			}
		}
		
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
		System.ComponentModel.Browsable(false)]
		public CrystalDecisions.CrystalReports.Engine.Section Section8
		{
			get 
			{
				return this.ReportDefinition.Sections[4];
			}
		}
		
		/// <summary>
		/// Positions 4 and 5 go to Section8 and Section13; moving sections in the layout changes
		/// what these return without any compile error.
		/// </summary>
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
		System.ComponentModel.Browsable(false)]
		public CrystalDecisions.CrystalReports.Engine.Section Section13
		{
			get 
			{
				return this.ReportDefinition.Sections[5];
			}
		}
		
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
		System.ComponentModel.Browsable(false)]
		public CrystalDecisions.CrystalReports.Engine.Section Section4
		{
			get 
			{
				return this.ReportDefinition.Sections[6];
			}
		}
		
		/// <summary>
		/// Section5 reads position 7, the last one mapped, so the layout needs eight sections for
		/// every property here to resolve.
		/// </summary>
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
		System.ComponentModel.Browsable(false)]
		public CrystalDecisions.CrystalReports.Engine.Section Section5
		{
			get 
			{
				return this.ReportDefinition.Sections[7];
			}
		}
	}
}
