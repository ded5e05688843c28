/*
 * Wraps a Crystal Reports layout embedded as an .rpt resource in a strongly typed ReportClass;
 * CachedinfPlanillaControlAguinalBancoItau.CreateReport creates it and hands over its Site.
 * ResourceName and FullResourceName let the base class locate the layout, and the Section
 * properties read the loaded definition by position.
 */
namespace Reportes {
    /// <summary>
    /// Summary description for infPlanillaControlAguinalBancoItau.
    /// </summary>
    public class infPlanillaControlAguinalBancoItau : global::CrystalDecisions.CrystalReports.Engine.ReportClass {
        
        public infPlanillaControlAguinalBancoItau() {
        }
        
        public override string ResourceName {
            get {
                return "infPlanillaControlAguinalBancoItau.rpt";
            }
            set {
                // do nothing
            }
        }
        
        public override bool NewGenerator {
            get {
                return true;
            }
            set {
                // do nothing
            }
        }
        
        /// <summary>
        /// Must match the manifest resource name, namespace Reportes plus file name, and stay
        /// consistent with ResourceName when the .rpt is renamed or moved.
        /// </summary>
        public override string FullResourceName {
            get {
                return "Reportes.infPlanillaControlAguinalBancoItau.rpt";
            }
            // Writes are dropped, keeping the resource fixed at compile time.
            set {
                // do nothing
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibilityAttribute(global::System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public global::CrystalDecisions.CrystalReports.Engine.Section Section1 {
            // Names follow positions in this class: SectionN returns position N - 1, so Section1
            // is position 0.
            get {
                return this.ReportDefinition.Sections[0];
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibilityAttribute(global::System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public global::CrystalDecisions.CrystalReports.Engine.Section Section2 {
            get {
                return this.ReportDefinition.Sections[1];
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibilityAttribute(global::System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public global::CrystalDecisions.CrystalReports.Engine.Section Section3 {
            get {
                return this.ReportDefinition.Sections[2];
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibilityAttribute(global::System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public global::CrystalDecisions.CrystalReports.Engine.Section Section4 {
            get {
                return this.ReportDefinition.Sections[3];
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibilityAttribute(global::System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public global::CrystalDecisions.CrystalReports.Engine.Section Section5 {
            // Section5 reads position 4, the highest here, so the layout needs at least five
            // sections in this order for each property to return the intended one.
            get {
                return this.ReportDefinition.Sections[4];
            }
        }
    }
}
