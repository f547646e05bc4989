Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.DorlaNor_Server.frmMain
        End Sub

    End Class

End Namespace
