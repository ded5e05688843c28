' Supplies ImpresionReciboAguinados to the Crystal Reports cache through ICachedReport. The three
' settings are fixed values whose setters ignore input. CreateReport builds a new report on each
' call and hands it this component's Site. No fields are kept, so calls do not affect one another.
Imports CrystalDecisions.ReportSource
Namespace Reportes
''' <summary>
''' The ToolboxBitmap attribute takes the image resource "report.bmp" from the assembly that holds
''' ExportOptions and uses it as this component's toolbox icon.
''' </summary>
<Global.System.Drawing.ToolboxBitmap(GetType(Global.CrystalDecisions.Shared.ExportOptions), "report.bmp")> _
Public Class CachedImpresionReciboAguinados
    Inherits System.ComponentModel.Component
    Implements Global.CrystalDecisions.ReportSource.ICachedReport

    ''' <summary>
    ''' Returns True no matter what is assigned, because the setter is empty.
    ''' </summary>
    Public Overridable Property IsCacheable() As Boolean  Implements Global.CrystalDecisions.ReportSource.ICachedReport.IsCacheable
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    ''' <summary>
    ''' Returns False, so database logon info is not shared, and writes are ignored.
    ''' </summary>
    Public Overridable Property ShareDBLogonInfo() As Boolean Implements Global.CrystalDecisions.ReportSource.ICachedReport.ShareDBLogonInfo
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    ''' <summary>
    ''' Uses CachedReportConstants.DEFAULT_TIMEOUT, the same value the other cached classes return.
    ''' Setting it does nothing.
    ''' </summary>
    Public Overridable Property CacheTimeOut() As TimeSpan Implements Global.CrystalDecisions.ReportSource.ICachedReport.CacheTimeOut
        Get
            Return CachedReportConstants.DEFAULT_TIMEOUT
        End Get
        Set(ByVal value As TimeSpan)
        End Set
    End Property

    Public Overridable Function CreateReport() As Global.CrystalDecisions.CrystalReports.Engine.ReportDocument Implements Global.CrystalDecisions.ReportSource.ICachedReport.CreateReport
        Dim TempReport As ImpresionReciboAguinados = New ImpresionReciboAguinados()

        ' The report takes this component's Site, which is Nothing when the component is not
        ' sited.
        TempReport.Site = Site
        Return TempReport
    End Function

    ''' <summary>
    ''' Yields Nothing for every request; the request parameter goes unread.
    ''' </summary>
    Public Overridable Function GetCustomizedCacheKey(ByVal request As Global.CrystalDecisions.Shared.RequestContext) As String Implements Global.CrystalDecisions.ReportSource.ICachedReport.GetCustomizedCacheKey
        Dim key As String = Nothing

        Return key
    End Function
End Class
End Namespace
