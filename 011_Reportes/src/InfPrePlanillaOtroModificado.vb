' Binds the embedded InfPrePlanillaOtroModificado.rpt layout to a typed ReportClass with fixed
' resource names and fifteen positional section accessors. The property names do not follow the
' section order, so each accessor has to be read by the index it uses rather than by the number in
' its name. No cache factory is declared here, so the report is constructed directly with New.
Imports System
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports System.ComponentModel

Namespace Reportes
	''' <summary>
	''' The constructor is empty, and the layout comes from the embedded resource named below.
	''' </summary>
	Public Class InfPrePlanillaOtroModificado
		Inherits ReportClass
	
		Public Sub New()
		End Sub
	
		''' <summary>
		''' Must equal the .rpt file name, and assignments are ignored.
		''' </summary>
		Public Overrides Property ResourceName() As String
            Get
                Return "InfPrePlanillaOtroModificado.rpt"
            End Get
            Set(ByVal value As String)
                ' Do nothing
            End Set
		End Property
	
		Public Overrides Property NewGenerator() As Boolean
            Get
                Return True
            End Get
            Set(ByVal value As Boolean)
                ' Do nothing
            End Set
		End Property
	
		''' <summary>
		''' A namespace-qualified resource path used to locate the layout. Keep it in step with the
		''' namespace and file name, or the report cannot load.
		''' </summary>
		Public Overrides Property FullResourceName() As String
            Get
                Return "Reportes.InfPrePlanillaOtroModificado.rpt"
            End Get
            Set(ByVal value As String)
                ' Do nothing
            End Set
		End Property
	
		''' <summary>
		''' Every section accessor returns ReportDefinition.Sections at a fixed zero-based index
		''' taken from the layout's stored order. Because the indexes are positional, reordering
		''' sections in the .rpt changes what every accessor returns.
		''' </summary>
		<BrowsableAttribute(false), _
		 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
		Public ReadOnly Property Section1() As CrystalDecisions.CrystalReports.Engine.Section
			Get
				Return Me.ReportDefinition.Sections(0)
			End Get
		End Property
	
		<BrowsableAttribute(false), _
		 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
		Public ReadOnly Property Section2() As CrystalDecisions.CrystalReports.Engine.Section
			Get
				Return Me.ReportDefinition.Sections(1)
			End Get
		End Property
	
		''' <summary>
		''' The name does not match the position: Section15 returns Sections(2), the third section,
		''' not the fifteenth.
		''' </summary>
		<BrowsableAttribute(false), _
		 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
		Public ReadOnly Property Section15() As CrystalDecisions.CrystalReports.Engine.Section
			Get
				Return Me.ReportDefinition.Sections(2)
			End Get
		End Property
	
		<BrowsableAttribute(false), _
		 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
		Public ReadOnly Property Section14() As CrystalDecisions.CrystalReports.Engine.Section
			Get
				Return Me.ReportDefinition.Sections(3)
			End Get
		End Property
	
		''' <summary>
		''' Section12 is the fifth section, at index 4.
		''' </summary>
		<BrowsableAttribute(false), _
		 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
		Public ReadOnly Property Section12() As CrystalDecisions.CrystalReports.Engine.Section
			Get
				Return Me.ReportDefinition.Sections(4)
			End Get
		End Property
	
		<BrowsableAttribute(false), _
		 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
		Public ReadOnly Property Section8() As CrystalDecisions.CrystalReports.Engine.Section
			Get
				Return Me.ReportDefinition.Sections(5)
			End Get
		End Property
	
		<BrowsableAttribute(false), _
		 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
		Public ReadOnly Property Section10() As CrystalDecisions.CrystalReports.Engine.Section
			Get
				Return Me.ReportDefinition.Sections(6)
			End Get
		End Property
	
		''' <summary>
		''' Section6 reads index 7, the eighth section.
		''' </summary>
		<BrowsableAttribute(false), _
		 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
		Public ReadOnly Property Section6() As CrystalDecisions.CrystalReports.Engine.Section
			Get
				Return Me.ReportDefinition.Sections(7)
			End Get
		End Property
	
		''' <summary>
		''' Section3 reads Sections(8), so it is the ninth section, not the third.
		''' </summary>
		<BrowsableAttribute(false), _
		 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
		Public ReadOnly Property Section3() As CrystalDecisions.CrystalReports.Engine.Section
			Get
				Return Me.ReportDefinition.Sections(8)
			End Get
		End Property
	
		<BrowsableAttribute(false), _
		 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
		Public ReadOnly Property Section7() As CrystalDecisions.CrystalReports.Engine.Section
			Get
				Return Me.ReportDefinition.Sections(9)
			End Get
		End Property
	
		<BrowsableAttribute(false), _
		 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
		Public ReadOnly Property Section11() As CrystalDecisions.CrystalReports.Engine.Section
			Get
				Return Me.ReportDefinition.Sections(10)
			End Get
		End Property
	
		<BrowsableAttribute(false), _
		 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
		Public ReadOnly Property Section9() As CrystalDecisions.CrystalReports.Engine.Section
			Get
				Return Me.ReportDefinition.Sections(11)
			End Get
		End Property
	
		''' <summary>
		''' Section13 sits at index 12.
		''' </summary>
		<BrowsableAttribute(false), _
		 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
		Public ReadOnly Property Section13() As CrystalDecisions.CrystalReports.Engine.Section
			Get
				Return Me.ReportDefinition.Sections(12)
			End Get
		End Property
	
		<BrowsableAttribute(false), _
		 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
		Public ReadOnly Property Section4() As CrystalDecisions.CrystalReports.Engine.Section
			Get
				' Section4 maps to index 13, the fourteenth section.
				Return Me.ReportDefinition.Sections(13)
			End Get
		End Property
	
		<BrowsableAttribute(false), _
		 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
		Public ReadOnly Property Section5() As CrystalDecisions.CrystalReports.Engine.Section
			Get
				' The highest index used is 14, so the layout must hold fifteen sections or more
				' for every accessor to work.
				Return Me.ReportDefinition.Sections(14)
			End Get
		End Property
	
	End Class

End Namespace
