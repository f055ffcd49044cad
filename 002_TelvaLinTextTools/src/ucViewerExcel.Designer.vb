<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucViewerExcel
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents SpreadsheetControl1 As DevExpress.XtraSpreadsheet.SpreadsheetControl

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SpreadsheetControl1 = New DevExpress.XtraSpreadsheet.SpreadsheetControl()
        Me.SuspendLayout()
        '
        'SpreadsheetControl1
        '
        Me.SpreadsheetControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SpreadsheetControl1.Name = "SpreadsheetControl1"
        '
        'ucViewerExcel
        '
        Me.Controls.Add(Me.SpreadsheetControl1)
        Me.Name = "ucViewerExcel"
        Me.ResumeLayout(False)

    End Sub

End Class
