Public Class Form_Setting

    Private Sub Form_Setting_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TextBox_ProgramID.Text = ProgramID
        TextBox_RelayServerIP.Text = RelayServerIP
    End Sub

    Private Sub Button_Ok_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_Ok.Click
        If Trim(TextBox_ProgramID.Text) = "" Or Trim(TextBox_RelayServerIP.Text) = "" Then
            DisplayMessageBox(1, "환경 설정", "프로그램 ID와 중계 서버 IP를 입력하십시오.", "")
            Exit Sub
        End If
        ProgramID = TextBox_ProgramID.Text
        RelayServerIP = TextBox_RelayServerIP.Text
        WriteSettingData()
        Me.Close()
    End Sub

    Private Sub Button_Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_Cancel.Click
        Me.Close()
    End Sub
End Class
