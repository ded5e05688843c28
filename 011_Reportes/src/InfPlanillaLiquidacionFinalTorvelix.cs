/*
 * Exposes a Crystal Reports layout, embedded in the assembly as an .rpt resource, to code as a
 * strongly typed ReportClass. The base class finds the layout through ResourceName and
 * FullResourceName and builds ReportDefinition from it.
 * CachedInfPlanillaLiquidacionFinalTorvelix.CreateReport constructs this class and copies its own
 * Site onto the new instance, so the cached wrapper serves this same layout. The Section
 * properties are named handles to the layout's sections, looked up by position, so they hold only
 * while the .rpt keeps its current section count and order. No field keeps state here: each getter
 * returns either a constant or a value read from the base-class definition.
 */
namespace Reportes {
    /// <summary>
    /// Summary description for InfPlanillaLiquidacionFinalTorvelix.
    /// </summary>
    public class InfPlanillaLiquidacionFinalTorvelix : global::CrystalDecisions.CrystalReports.Engine.ReportClass {
        
        /// <summary>
        /// The constructor does no work of its own; what the report needs comes from the overridden
        /// properties below, which the base class reads.
        /// </summary>
        public InfPlanillaLiquidacionFinalTorvelix() {
        }
        
        /// <summary>
        /// Short file name of the embedded layout; it must agree with the file part of
        /// FullResourceName, since both name the same .rpt.
        /// </summary>
        public override string ResourceName {
            get {
                return "InfPlanillaLiquidacionFinalTorvelix.rpt";
            }
            // Assignments are discarded, so the name is fixed at compile time; renaming the layout
            // means editing both getters, not setting the property.
            set {
                // do nothing
            }
        }
        
        /// <summary>
        /// There is no backing field, so every read returns true.
        /// </summary>
        public override bool NewGenerator {
            get {
                return true;
            }
            // The value is ignored, so callers cannot switch this off at run time.
            set {
                // do nothing
            }
        }
        
        /// <summary>
        /// Must match the manifest resource name of the embedded .rpt, namespace Reportes plus file
        /// name; if the file is renamed or moved to another namespace, this string has to change
        /// with it or the layout cannot be located.
        /// </summary>
        public override string FullResourceName {
            get {
                return "Reportes.InfPlanillaLiquidacionFinalTorvelix.rpt";
            }
            // Ignored like the other setters; the resource identity cannot be redirected at run
            // time.
            set {
                // do nothing
            }
        }
        
        /// <summary>
        /// Browsable(false) keeps this out of the designer's property grid, and Hidden stops the
        /// designer from writing it into generated code; the value is read live from the loaded
        /// definition, so there is nothing to persist.
        /// </summary>
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibilityAttribute(global::System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public global::CrystalDecisions.CrystalReports.Engine.Section Section1 {
            // Each getter reads ReportDefinition, so the layout must load from the resource first;
            // the number in the name is not the index, which is the section's position, and
            // Section1 is position 0.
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
        public global::CrystalDecisions.CrystalReports.Engine.Section Section14 {
            // Name and position diverge from here on: Section14 returns position 2, not 13, so
            // code must use the property rather than computing Sections[number - 1] from a name.
            get {
                return this.ReportDefinition.Sections[2];
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibilityAttribute(global::System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public global::CrystalDecisions.CrystalReports.Engine.Section Section15 {
            get {
                return this.ReportDefinition.Sections[3];
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibilityAttribute(global::System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public global::CrystalDecisions.CrystalReports.Engine.Section Section16 {
            get {
                return this.ReportDefinition.Sections[4];
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibilityAttribute(global::System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public global::CrystalDecisions.CrystalReports.Engine.Section Section18 {
            // Section18 sits at position 5, between Section16 and Section12; the properties follow
            // the layout's order, not the numeric order of their names.
            get {
                return this.ReportDefinition.Sections[5];
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibilityAttribute(global::System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public global::CrystalDecisions.CrystalReports.Engine.Section Section12 {
            get {
                return this.ReportDefinition.Sections[6];
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibilityAttribute(global::System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public global::CrystalDecisions.CrystalReports.Engine.Section Section8 {
            get {
                return this.ReportDefinition.Sections[7];
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibilityAttribute(global::System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public global::CrystalDecisions.CrystalReports.Engine.Section Section10 {
            get {
                return this.ReportDefinition.Sections[8];
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibilityAttribute(global::System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public global::CrystalDecisions.CrystalReports.Engine.Section Section6 {
            get {
                return this.ReportDefinition.Sections[9];
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibilityAttribute(global::System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public global::CrystalDecisions.CrystalReports.Engine.Section Section3 {
            // Sections 3 through 7 by name are scattered over positions 10, 17, 18, 9 and 11.
            get {
                return this.ReportDefinition.Sections[10];
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibilityAttribute(global::System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public global::CrystalDecisions.CrystalReports.Engine.Section Section7 {
            get {
                return this.ReportDefinition.Sections[11];
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibilityAttribute(global::System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public global::CrystalDecisions.CrystalReports.Engine.Section Section11 {
            get {
                return this.ReportDefinition.Sections[12];
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibilityAttribute(global::System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public global::CrystalDecisions.CrystalReports.Engine.Section Section9 {
            get {
                return this.ReportDefinition.Sections[13];
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibilityAttribute(global::System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public global::CrystalDecisions.CrystalReports.Engine.Section Section13 {
            get {
                return this.ReportDefinition.Sections[14];
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibilityAttribute(global::System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public global::CrystalDecisions.CrystalReports.Engine.Section Section19 {
            // Section19 at position 15 carries the highest number; names run 1 through 19 over
            // positions 0 through 18, one property per position with no gaps or repeats.
            get {
                return this.ReportDefinition.Sections[15];
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibilityAttribute(global::System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public global::CrystalDecisions.CrystalReports.Engine.Section Section17 {
            get {
                return this.ReportDefinition.Sections[16];
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibilityAttribute(global::System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public global::CrystalDecisions.CrystalReports.Engine.Section Section4 {
            get {
                return this.ReportDefinition.Sections[17];
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibilityAttribute(global::System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public global::CrystalDecisions.CrystalReports.Engine.Section Section5 {
            // Last position read is 18, so the layout needs at least 19 sections; adding, removing
            // or reordering a section in the .rpt shifts the positions every one of these getters
            // depends on.
            get {
                return this.ReportDefinition.Sections[18];
            }
        }
    }
}
