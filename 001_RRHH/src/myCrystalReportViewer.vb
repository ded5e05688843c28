''' <summary>
''' The program's report viewer control, as VerInformes holds it: the Crystal Reports viewer
''' (stubs/CrystalReports stands in for it here), filling the form that shows a report.
''' </summary>
Public Class myCrystalReportViewer
    Inherits CrystalDecisions.Windows.Forms.CrystalReportViewer

End Class
