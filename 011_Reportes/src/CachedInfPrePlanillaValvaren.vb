' Serves Crystal Reports' report cache: CreateReport constructs a new InfPrePlanillaValvaren on
' each call and gives it this component's Site. The remaining members report fixed settings:
' cacheable, no shared database logon, the library's default timeout, and the report source's
' default key. Setters throw away their input, so settings only change through a subclass
' override.
Option Strict On
Option Explicit On


Imports System.ComponentModel
Imports System.Drawing
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared

Namespace Reportes
''' <summary>
''' Cache companion for InfPrePlanillaValvaren. It hands report viewers a report built on demand,
''' with fixed cache settings.
''' </summary>
<ToolboxBitmapAttribute(GetType(CrystalDecisions.Shared.ExportOptions), "report.bmp")> _
Public Class CachedInfPrePlanillaValvaren
    Inherits Component
    Implements ICachedReport

    Public Sub New()
        MyBase.New
    End Sub

    ''' <summary>
    ''' Overridable, so a subclass can return its own key; this one defers to the report source.
    ''' </summary>
    Public Overridable Function GetCustomizedCacheKey(ByVal request As CrystalDecisions.Shared.RequestContext) As System.String Implements CrystalDecisions.ReportSource.ICachedReport.GetCustomizedCacheKey
        ' The default is to use what the ReportSource provides as its key
        Dim key As System.String = Nothing
        Return key
    End Function

    Public Overridable Function CreateReport() As CrystalDecisions.CrystalReports.Engine.ReportDocument Implements CrystalDecisions.ReportSource.ICachedReport.CreateReport
        ' Nothing is cached inside this class; every call yields a new report object.
        Dim rpt As InfPrePlanillaValvaren = New InfPrePlanillaValvaren
        ' Copies the Site across so the report sits in this component's container. When the
        ' component has no container, the report's Site is Nothing.
        rpt.Site = Me.Site
        Return rpt
    End Function

    <Browsable(False)> _
    Public Overridable Property IsCacheable() As Boolean Implements CrystalDecisions.ReportSource.ICachedReport.IsCacheable
        Get
            ' True regardless of any assignment.
            Return True
        End Get
        Set(ByVal value As Boolean)
            ' Do nothing
        End Set
    End Property

    <Browsable(False)> _
    Public Overridable Property ShareDBLogonInfo() As Boolean Implements CrystalDecisions.ReportSource.ICachedReport.ShareDBLogonInfo
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            ' Do nothing
        End Set
    End Property

    <Browsable(False)> _
    Public Overridable Property CacheTimeOut() As System.TimeSpan Implements CrystalDecisions.ReportSource.ICachedReport.CacheTimeout
        Get
            ' Reads the library's default timeout; values given to the setter are lost.
            Return CachedReportConstants.DEFAULT_TIMEOUT
        End Get
        Set(ByVal value As System.TimeSpan)
            ' Do nothing
        End Set
    End Property

End Class
End Namespace
