''' <summary>
''' On load, puts the program version after "Poweroff" in LblName; BtnOK closes the window.
''' </summary>
Class FrmInfo
    Private Sub FrmInfo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LblName.Text = "Poweroff " & My.Application.Info.Version.ToString
    End Sub

    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles BtnOK.Click
        Me.Close()
    End Sub
End Class
