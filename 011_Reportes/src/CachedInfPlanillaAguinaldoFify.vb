' Supplies a cache-aware factory for the InfPlanillaAguinaldoFify report. A caching host reads the
' three policy properties and calls CreateReport to get a document, which carries this component's
' Site. Every property returns a fixed value and ignores whatever is assigned to it.
Option Explicit On

Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports System.ComponentModel

Namespace Reportes

    ''' <summary>
    ''' Implementing ICachedReport is what lets a report cache query the policy properties and ask
    ''' this component to build the report on demand.
    ''' </summary>
    <Global.System.Drawing.ToolboxBitmapAttribute(GetType(CrystalDecisions.Shared.ExportOptions), "report.bmp")> _
    Public Class CachedInfPlanillaAguinaldoFify
        Inherits Component
        Implements ICachedReport

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' The setter body is empty, so assigning False has no effect and callers keep reading
        ''' True.
        ''' </summary>
        Public Overloads Overridable Property IsCacheable() As Boolean Implements ICachedReport.IsCacheable
            Get
                Return True
            End Get
            Set(ByVal Value As Boolean)
            End Set
        End Property

        ''' <summary>
        ''' Fixed at False whatever is assigned.
        ''' </summary>
        Public Overloads Overridable Property ShareDBLogonInfo() As Boolean Implements ICachedReport.ShareDBLogonInfo
            Get
                Return False
            End Get
            Set(ByVal Value As Boolean)
            End Set
        End Property

        Public Overloads Overridable Property CacheTimeOut() As TimeSpan Implements ICachedReport.CacheTimeOut
            Get
                Return CachedReportConstants.DEFAULT_TIMEOUT
            End Get
            Set(ByVal Value As TimeSpan)
            End Set
        End Property

        ''' <summary>
        ''' A new report object is created on every call, so callers never share one document
        ''' instance through this factory.
        ''' </summary>
        Public Overloads Overridable Function CreateReport() As ReportDocument _
                                               Implements ICachedReport.CreateReport

            Dim rpt As New InfPlanillaAguinaldoFify

            ' Copying Site lets the report resolve container services through the same site as
            ' this component. If the component is not sited, the report gets Nothing.
            rpt.Site = Me.Site
            Return rpt
        End Function

        ''' <summary>
        ''' Returns Nothing for every request, and the request argument is never read.
        ''' </summary>
        Public Overloads Overridable Function _
              GetCustomizedCacheKey(ByVal request As RequestContext) As String _
                           Implements ICachedReport.GetCustomizedCacheKey
            Dim key As String

            key = Nothing
            Return key
        End Function
    End Class
End Namespace
