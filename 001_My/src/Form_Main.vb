Public Class Form_Main

    Private Sub Form_Main_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        initialize()
    End Sub

    Private Sub Menu_AutoStart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Menu_AutoStart.Click
        ProgramAutoStart = Menu_AutoStart.Checked
        WriteSettingData()
    End Sub

    Private Sub Menu_AutoAccept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Menu_AutoAccept.Click
        ProgramAutoAccept = Menu_AutoAccept.Checked
        WriteSettingData()
    End Sub

    Private Sub Menu_Setting_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Menu_Setting.Click
        Form_Setting.ShowDialog(Me)
    End Sub
End Class
