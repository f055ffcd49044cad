<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucViewerDoc
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents RichEditControl1 As DevExpress.XtraRichEdit.RichEditControl

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.RichEditControl1 = New DevExpress.XtraRichEdit.RichEditControl()
        Me.SuspendLayout()
        '
        'RichEditControl1
        '
        Me.RichEditControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichEditControl1.Name = "RichEditControl1"
        '
        'ucViewerDoc
        '
        Me.Controls.Add(Me.RichEditControl1)
        Me.Name = "ucViewerDoc"
        Me.ResumeLayout(False)

    End Sub

End Class
