/*
 * Wraps the InfLiquidacionSalario.rpt layout as a typed ReportClass: ResourceName tells the
 * Crystal engine which embedded report to load, and seven section properties read entries of the
 * loaded ReportDefinition.Sections by fixed position. The positions must match the section order
 * inside the .rpt, since nothing here checks which section is actually returned.
 */
using CrystalDecisions.Shared;
using CrystalDecisions.CrystalReports.Engine;

namespace Reportes
{
	public class InfLiquidacionSalario : CrystalDecisions.CrystalReports.Engine.ReportClass
	{		
		public InfLiquidacionSalario()
		{
		}

		public override string ResourceName
		{
			// The string must match the embedded .rpt resource; the empty setter keeps the class
			// bound to this one layout.
			get { return "InfLiquidacionSalario.rpt"; }
			set {}
		}

		/// <summary>
		/// Hidden from designer serialization and the property browser, so sections are reached
		/// only from code.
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
		/// Names do not follow index order: Section6 reads position 2, and Section3 comes after it
		/// at position 3.
		/// </summary>
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
		System.ComponentModel.Browsable(false)]
		public CrystalDecisions.CrystalReports.Engine.Section Section6
		{
			get 
			{
				return this.ReportDefinition.Sections[2];
			}
		}
		
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
		System.ComponentModel.Browsable(false)]
		public CrystalDecisions.CrystalReports.Engine.Section Section3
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
		
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
		System.ComponentModel.Browsable(false)]
		public CrystalDecisions.CrystalReports.Engine.Section Section4
		{
			get 
			{
				return this.ReportDefinition.Sections[5];
			}
		}
		
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
		System.ComponentModel.Browsable(false)]
		public CrystalDecisions.CrystalReports.Engine.Section Section5
		{
			get 
			{
				// Position 6 is the highest used, so the layout needs seven sections for every
				// property here to resolve.
				return this.ReportDefinition.Sections[6];
			}
		}
	}
}
