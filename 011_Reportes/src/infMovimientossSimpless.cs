/*
 * Wraps infMovimientossSimpless.rpt as a typed ReportClass: ResourceName names the embedded layout
 * for the Crystal engine, and twelve section properties return ReportDefinition.Sections entries 0
 * through 11 by fixed index. The property names match those of infMovimientosCargados2 without
 * Section15 and Section16, so shared names sit at different positions in the two classes. Code
 * moving between the two reports cannot assume a given section name maps to the same index.
 */
using CrystalDecisions.Shared;
using CrystalDecisions.CrystalReports.Engine;

namespace Reportes
{
	public class infMovimientossSimpless : CrystalDecisions.CrystalReports.Engine.ReportClass
	{		
		public infMovimientossSimpless()
		{
		}

		public override string ResourceName
		{
			// Must equal the embedded resource name; assignments through the setter are ignored.
			get { return "infMovimientossSimpless.rpt"; }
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
		/// Section14 is position 2 here as in infMovimientosCargados2, but no Section15 follows.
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
		
		/// <summary>
		/// Section7 reads position 3 here, where infMovimientosCargados2 maps it to 4, because
		/// Section15 is absent.
		/// </summary>
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
		System.ComponentModel.Browsable(false)]
		public CrystalDecisions.CrystalReports.Engine.Section Section7
		{
			get 
			{
				return this.ReportDefinition.Sections[3];
			}
		}
		
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
		System.ComponentModel.Browsable(false)]
		public CrystalDecisions.CrystalReports.Engine.Section Section10
		{
			get 
			{
				return this.ReportDefinition.Sections[4];
			}
		}
		
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
		System.ComponentModel.Browsable(false)]
		public CrystalDecisions.CrystalReports.Engine.Section Section12
		{
			get 
			{
				return this.ReportDefinition.Sections[5];
			}
		}
		
		/// <summary>
		/// Section8 is position 6, one lower than its position 7 in infMovimientosCargados2.
		/// </summary>
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
		System.ComponentModel.Browsable(false)]
		public CrystalDecisions.CrystalReports.Engine.Section Section8
		{
			get 
			{
				return this.ReportDefinition.Sections[6];
			}
		}
		
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
		System.ComponentModel.Browsable(false)]
		public CrystalDecisions.CrystalReports.Engine.Section Section13
		{
			get 
			{
				return this.ReportDefinition.Sections[7];
			}
		}
		
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
		System.ComponentModel.Browsable(false)]
		public CrystalDecisions.CrystalReports.Engine.Section Section11
		{
			get 
			{
				return this.ReportDefinition.Sections[8];
			}
		}
		
		/// <summary>
		/// Section9 is position 9; Section16 is absent, so Section4 follows directly at 10.
		/// </summary>
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
		System.ComponentModel.Browsable(false)]
		public CrystalDecisions.CrystalReports.Engine.Section Section9
		{
			get 
			{
				return this.ReportDefinition.Sections[9];
			}
		}
		
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
		System.ComponentModel.Browsable(false)]
		public CrystalDecisions.CrystalReports.Engine.Section Section4
		{
			get 
			{
				return this.ReportDefinition.Sections[10];
			}
		}
		
		/// <summary>
		/// Section5 reads position 11, the last one, so the layout needs twelve sections for every
		/// property here to resolve.
		/// </summary>
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
		System.ComponentModel.Browsable(false)]
		public CrystalDecisions.CrystalReports.Engine.Section Section5
		{
			get 
			{
				return this.ReportDefinition.Sections[11];
			}
		}
	}
}
