' Binds the embedded CrystalReport1.rpt layout to a typed ReportClass and pairs it with a
' component that a report cache can use to build it. CrystalReport1 fixes its resource names and
' exposes five sections by their position in the layout. CachedCrystalReport1 reports fixed cache
' settings and constructs a fresh CrystalReport1 in each CreateReport call, handing over its own
' Site.
Imports System
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports System.ComponentModel

Namespace Reportes
	''' <summary>
	''' The constructor does nothing itself, and the layout is loaded through ReportClass using the
	''' resource names below.
	''' </summary>
	Public Class CrystalReport1
		Inherits ReportClass
	
		Public Sub New()
		End Sub
	
		''' <summary>
		''' Must match the .rpt file name exactly, or the layout cannot be found. Assignments are
		''' discarded, so the name cannot be redirected at run time.
		''' </summary>
		Public Overrides Property ResourceName() As String
            Get
                Return "CrystalReport1.rpt"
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
		''' The embedded-resource path is the namespace prefix plus the file name. It must change
		''' together with the namespace or the file name, or loading the layout fails.
		''' </summary>
		Public Overrides Property FullResourceName() As String
            Get
                Return "Reportes.CrystalReport1.rpt"
            End Get
            Set(ByVal value As String)
                ' Do nothing
            End Set
		End Property
	
		''' <summary>
		''' Each SectionN getter reads the loaded definition by zero-based index, so Section1 is
		''' whichever section comes first in the .rpt. Adding or removing sections in the layout
		''' shifts what these properties return.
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
	
		<BrowsableAttribute(false), _
		 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
		Public ReadOnly Property Section3() As CrystalDecisions.CrystalReports.Engine.Section
			Get
				Return Me.ReportDefinition.Sections(2)
			End Get
		End Property
	
		<BrowsableAttribute(false), _
		 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
		Public ReadOnly Property Section4() As CrystalDecisions.CrystalReports.Engine.Section
			Get
				Return Me.ReportDefinition.Sections(3)
			End Get
		End Property
	
		<BrowsableAttribute(false), _
		 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
		Public ReadOnly Property Section5() As CrystalDecisions.CrystalReports.Engine.Section
			Get
				' Index 4 assumes the layout holds at least five sections.
				Return Me.ReportDefinition.Sections(4)
			End Get
		End Property
	
	End Class

	''' <summary>
	''' A cache host uses this component to obtain CrystalReport1 instances, and every policy value
	''' it reports is a constant.
	''' </summary>
	<Global.System.Drawing.ToolboxBitmapAttribute(GetType(CrystalDecisions.Shared.ExportOptions), "report.bmp")> _
	Public Class CachedCrystalReport1
		Inherits Component
		Implements ICachedReport

		Public Sub New()
			MyBase.New
		End Sub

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
		''' Always the shared default from CachedReportConstants, and assigning a different TimeSpan
		''' is ignored.
		''' </summary>
		Public Overloads Overridable Property CacheTimeOut() As TimeSpan Implements ICachedReport.CacheTimeOut
			Get
				Return CachedReportConstants.DEFAULT_TIMEOUT
			End Get
			Set
			End Set
		End Property

		''' <summary>
		''' Each call yields a distinct CrystalReport1. Its Site is copied from this component, so
		''' both resolve services through the same container.
		''' </summary>
		Public Overloads Overridable Function CreateReport() As ReportDocument Implements ICachedReport.CreateReport
			Dim rpt As CrystalReport1 = New CrystalReport1
			rpt.Site = Me.Site
			Return rpt
		End Function

		''' <summary>
		''' No custom cache key is produced; Nothing comes back whatever the request contains.
		''' </summary>
		Public Overloads Overridable Function GetCustomizedCacheKey(ByVal request As RequestContext) As String Implements ICachedReport.GetCustomizedCacheKey
			Dim key As String = Nothing

			Return key
		End Function
	End Class
End Namespace
