''' <summary>
''' The window of the reports: the caller sets MyCrystalReportViewer1.ReportSource (and
''' DisplayGroupTree) and shows it.
''' </summary>
Public Class VerInformes
    Inherits Form
    Friend WithEvents MyCrystalReportViewer1 As CrystalDecisions.Windows.Forms.CrystalReportViewer

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        MyCrystalReportViewer1 = New CrystalDecisions.Windows.Forms.CrystalReportViewer With {.Name = "MyCrystalReportViewer1", .Dock = DockStyle.Fill}
        Controls.Add(MyCrystalReportViewer1)
        ClientSize = New Size(800, 600)
        Text = "Informes"
    End Sub
End Class
