/*
 * Wraps infMovimientosCargados2.rpt as a typed ReportClass: ResourceName names the embedded layout
 * the Crystal engine loads, and fourteen section properties return ReportDefinition.Sections
 * entries 0 through 13 by fixed index. Property names run in a scattered order (1, 2, 14, 15, 7,
 * 10, 12, 8, 13, 11, 9, 16, 4, 5), so the index in each getter, not the name, decides the section.
 * Any change to the section order in the .rpt must be mirrored in these indexes.
 */
using CrystalDecisions.Shared;
using CrystalDecisions.CrystalReports.Engine;

namespace Reportes
{
	public class infMovimientosCargados2 : CrystalDecisions.CrystalReports.Engine.ReportClass
	{		
		public infMovimientosCargados2()
		{
		}

		public override string ResourceName
		{
			// The setter discards assignments so the report always loads this embedded resource.
			get { return "infMovimientosCargados2.rpt"; }
			set {}
		}

		/// <summary>
		/// These attributes keep every section property out of designer serialization and the
		/// property browser.
		/// </summary>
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
		/// Section14 and Section15 take positions 2 and 3, directly after the first two sections.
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
		public CrystalDecisions.CrystalReports.Engine.Section Section15
		{
			get 
			{
				return this.ReportDefinition.Sections[3];
			}
		}
		
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
		System.ComponentModel.Browsable(false)]
		public CrystalDecisions.CrystalReports.Engine.Section Section7
		{
			get 
			{
				return this.ReportDefinition.Sections[4];
			}
		}
		
		/// <summary>
		/// Section10 is position 5 and Section12 position 6; neither matches its name's number.
		/// </summary>
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
		System.ComponentModel.Browsable(false)]
		public CrystalDecisions.CrystalReports.Engine.Section Section10
		{
			get 
			{
				return this.ReportDefinition.Sections[5];
			}
		}
		
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
		System.ComponentModel.Browsable(false)]
		public CrystalDecisions.CrystalReports.Engine.Section Section12
		{
			get 
			{
				return this.ReportDefinition.Sections[6];
			}
		}
		
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
		System.ComponentModel.Browsable(false)]
		public CrystalDecisions.CrystalReports.Engine.Section Section8
		{
			get 
			{
				return this.ReportDefinition.Sections[7];
			}
		}
		
		/// <summary>
		/// Positions 8 to 10 run Section13, Section11, Section9, descending by name while ascending
		/// by index.
		/// </summary>
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
		System.ComponentModel.Browsable(false)]
		public CrystalDecisions.CrystalReports.Engine.Section Section13
		{
			get 
			{
				return this.ReportDefinition.Sections[8];
			}
		}
		
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
		System.ComponentModel.Browsable(false)]
		public CrystalDecisions.CrystalReports.Engine.Section Section11
		{
			get 
			{
				return this.ReportDefinition.Sections[9];
			}
		}
		
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
		System.ComponentModel.Browsable(false)]
		public CrystalDecisions.CrystalReports.Engine.Section Section9
		{
			get 
			{
				return this.ReportDefinition.Sections[10];
			}
		}
		
		/// <summary>
		/// Section16 sits at position 11, before Section4 and Section5, so the highest name number
		/// is not the last index.
		/// </summary>
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
		System.ComponentModel.Browsable(false)]
		public CrystalDecisions.CrystalReports.Engine.Section Section16
		{
			get 
			{
				return this.ReportDefinition.Sections[11];
			}
		}
		
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
		System.ComponentModel.Browsable(false)]
		public CrystalDecisions.CrystalReports.Engine.Section Section4
		{
			get 
			{
				return this.ReportDefinition.Sections[12];
			}
		}
		
		/// <summary>
		/// Section5 reads position 13, the last one, so the layout needs fourteen sections for all
		/// properties to resolve.
		/// </summary>
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
		System.ComponentModel.Browsable(false)]
		public CrystalDecisions.CrystalReports.Engine.Section Section5
		{
			get 
			{
				return this.ReportDefinition.Sections[13];
			}
		}
	}
}
