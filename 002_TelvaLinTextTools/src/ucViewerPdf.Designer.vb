<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucViewerPdf
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents PdfViewer1 As DevExpress.XtraPdfViewer.PdfViewer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PdfViewer1 = New DevExpress.XtraPdfViewer.PdfViewer()
        Me.SuspendLayout()
        '
        'PdfViewer1
        '
        Me.PdfViewer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PdfViewer1.Name = "PdfViewer1"
        '
        'ucViewerPdf
        '
        Me.Controls.Add(Me.PdfViewer1)
        Me.Name = "ucViewerPdf"
        Me.ResumeLayout(False)

    End Sub

End Class
