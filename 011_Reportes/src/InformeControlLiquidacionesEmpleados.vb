' Wraps the embedded InformeControlLiquidacionesEmpleados.rpt layout in a typed ReportClass and
' adds a factory component for a report cache. The report class pins its resource names and
' exposes seven sections by index, with names that do not follow the section order.
' CachedInformeControlLiquidacionesEmpleados reports constant caching policy and builds a new
' report object each time CreateReport is called, passing its Site to it.
Imports System
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports System.ComponentModel

Namespace Reportes
	Public Class InformeControlLiquidacionesEmpleados
		Inherits ReportClass
	
		Public Sub New()
		End Sub
	
		''' <summary>
		''' The file name of the embedded layout. Assignments are dropped, so it stays fixed.
		''' </summary>
		Public Overrides Property ResourceName() As String
            Get
                Return "InformeControlLiquidacionesEmpleados.rpt"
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
		''' The resource lookup path is the namespace plus the file name. Both parts must match how
		''' the .rpt is embedded, or loading fails.
		''' </summary>
		Public Overrides Property FullResourceName() As String
            Get
                Return "Reportes.InformeControlLiquidacionesEmpleados.rpt"
            End Get
            Set(ByVal value As String)
                ' Do nothing
            End Set
		End Property
	
		''' <summary>
		''' Accessors fetch sections by zero-based position in the .rpt order, and their numeric
		''' suffixes are not positions. Section1 is index 0, but Section14 is index 1 and Section9
		''' is index 2.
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
		Public ReadOnly Property Section14() As CrystalDecisions.CrystalReports.Engine.Section
			Get
				Return Me.ReportDefinition.Sections(1)
			End Get
		End Property
	
		<BrowsableAttribute(false), _
		 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
		Public ReadOnly Property Section9() As CrystalDecisions.CrystalReports.Engine.Section
			Get
				Return Me.ReportDefinition.Sections(2)
			End Get
		End Property
	
		<BrowsableAttribute(false), _
		 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
		Public ReadOnly Property Section8() As CrystalDecisions.CrystalReports.Engine.Section
			Get
				' Section8 returns the fourth section, at index 3.
				Return Me.ReportDefinition.Sections(3)
			End Get
		End Property
	
		<BrowsableAttribute(false), _
		 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
		Public ReadOnly Property Section10() As CrystalDecisions.CrystalReports.Engine.Section
			Get
				Return Me.ReportDefinition.Sections(4)
			End Get
		End Property
	
		<BrowsableAttribute(false), _
		 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
		Public ReadOnly Property Section4() As CrystalDecisions.CrystalReports.Engine.Section
			Get
				' Section4 is actually the sixth section, at index 5.
				Return Me.ReportDefinition.Sections(5)
			End Get
		End Property
	
		<BrowsableAttribute(false), _
		 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
		Public ReadOnly Property Section5() As CrystalDecisions.CrystalReports.Engine.Section
			Get
				' Index 6 is the last one read, so the layout must contain at least seven
				' sections.
				Return Me.ReportDefinition.Sections(6)
			End Get
		End Property
	
	End Class

	''' <summary>
	''' A report cache drives this component to read policy values and obtain
	''' InformeControlLiquidacionesEmpleados documents.
	''' </summary>
	<Global.System.Drawing.ToolboxBitmapAttribute(GetType(CrystalDecisions.Shared.ExportOptions), "report.bmp")> _
	Public Class CachedInformeControlLiquidacionesEmpleados
		Inherits Component
		Implements ICachedReport

		Public Sub New()
			MyBase.New
		End Sub

		''' <summary>
		''' Always reports the report as cacheable, and the setter discards changes.
		''' </summary>
		Public Overloads Overridable Property IsCacheable() As Boolean Implements ICachedReport.IsCacheable
			Get
				Return True
			End Get
			Set
			End Set
		End Property

		Public Overloads Overridable Property ShareDBLogonInfo() As Boolean Implements ICachedReport.ShareDBLogonInfo
			Get
				Return False
			End Get
			Set
			End Set
		End Property

		''' <summary>
		''' The timeout is always the shared default constant, and assigned values are ignored.
		''' </summary>
		Public Overloads Overridable Property CacheTimeOut() As TimeSpan Implements ICachedReport.CacheTimeOut
			Get
				Return CachedReportConstants.DEFAULT_TIMEOUT
			End Get
			Set
			End Set
		End Property

		''' <summary>
		''' Each call constructs an independent report. Site is copied so the report resolves
		''' services through the same container as this component.
		''' </summary>
		Public Overloads Overridable Function CreateReport() As ReportDocument Implements ICachedReport.CreateReport
			Dim rpt As InformeControlLiquidacionesEmpleados = New InformeControlLiquidacionesEmpleados
			rpt.Site = Me.Site
			Return rpt
		End Function

		''' <summary>
		''' The request is ignored, and Nothing is returned as the customized key every time.
		''' </summary>
		Public Overloads Overridable Function GetCustomizedCacheKey(ByVal request As RequestContext) As String Implements ICachedReport.GetCustomizedCacheKey
			Dim key As String = Nothing

			Return key
		End Function
	End Class
End Namespace
