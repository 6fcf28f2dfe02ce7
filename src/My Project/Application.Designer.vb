Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.poweroff.FrmMain
        End Sub
    End Class
End Namespace
