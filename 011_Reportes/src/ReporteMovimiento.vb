Namespace Reportes
''' <summary>
''' Typed wrapper over the embedded ReporteMovimiento.rpt layout of the payroll movement printouts (Movimiento names it).
''' </summary>
Public Class ReporteMovimiento
    Inherits Global.CrystalDecisions.CrystalReports.Engine.ReportClass

    Public Sub New()
        MyBase.New
    End Sub

    Public Overrides Property ResourceName() As String
        Get
            Return "ReporteMovimiento.rpt"
        End Get
        Set
            'Do nothing
        End Set
    End Property

    Public Overrides Property NewGenerator() As Boolean
        Get
            Return true
        End Get
        Set
            'Do nothing
        End Set
    End Property

    Public Overrides Property FullResourceName() As String
        Get
            Return "Reportes.ReporteMovimiento.rpt"
        End Get
        Set
            'Do nothing
        End Set
    End Property
End Class
End Namespace
