Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.TelvaLin.TextTools.frmMain
        End Sub

    End Class

End Namespace
