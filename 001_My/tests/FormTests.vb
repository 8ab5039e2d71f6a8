Public Class FormTests

    <Fact>
    Public Sub StartOpensTheMainWindowAndSeedsTheRegistry()
        FirstRun()
        WriteRegKey("Software\Microsoft\Windows\CurrentVersion\Run", "MyPC Remote Agent Relay Type", "App.exe")
        Dim autoStart, autoAccept As Boolean
        Dim main As Form_Main = Global.My.MyProject.Forms.Form_Main
        AddHandler main.Shown, Sub()
                                   autoStart = main.Menu_AutoStart.Checked
                                   autoAccept = main.Menu_AutoAccept.Checked
                                   main.Close()
                               End Sub

        Global.My.MyProject.Application.Run(New String() {})

        Assert.Equal(Environment.MachineName, Agent("ProgramID"))
        Assert.Equal("", Agent("RelayServerIP"))
        Assert.Equal(15000, Agent("RelayServerPortNo"))
        Assert.Equal("False", Agent("ProgramAutoStart"))
        Assert.Equal("True", Agent("ProgramAutoAccept"))
        Assert.False(autoStart)
        Assert.True(autoAccept)
        Assert.False(DeleteRegKey("Software\Microsoft\Windows\CurrentVersion\Run", "MyPC Remote Agent Relay Type"))
    End Sub

    <Fact>
    Public Sub BlankProgramIDOpensTheSettingsDialog()
        FirstRun()
        WriteRegKey(AgentKey, "ProgramID", " ")
        Dim warned As Integer = 0
        Dim stayed As Boolean
        Dim setting As Form_Setting = Global.My.MyProject.Forms.Form_Setting
        AddHandler setting.Shown, Sub() Later(setting, Sub()
                                      AddHandler Global.My.MyProject.Forms.Form_MessageBox.Shown, Sub(box, e) Later(box, Sub()
                                                                                                   warned += 1
                                                                                                   Raise(box, "OnKeyDown", New KeyEventArgs(Keys.Escape))
                                                                                               End Sub)
                                      setting.TextBox_RelayServerIP.Text = "127.0.0.1"
                                      setting.Button_Ok.PerformClick()
                                      stayed = setting.Visible
                                      setting.TextBox_ProgramID.Text = "PC-01"
                                      setting.Button_Ok.PerformClick()
                                  End Sub)
        Dim main As Form_Main = Global.My.MyProject.Forms.Form_Main
        main.Show()
        main.Close()

        Assert.Equal(1, warned)
        Assert.True(stayed)
        Assert.Equal("PC-01", Agent("ProgramID"))
        Assert.Equal("127.0.0.1", Agent("RelayServerIP"))

        ProgramID = ""
        RelayServerIP = ""
        main = Global.My.MyProject.Forms.Form_Main
        main.Show()
        main.Close()
        Assert.Equal("PC-01", ProgramID)
        Assert.Equal("127.0.0.1", RelayServerIP)
    End Sub

    <Fact>
    Public Sub CheckItemsWriteTheirState()
        FirstRun()
        Dim main As Form_Main = Global.My.MyProject.Forms.Form_Main
        main.Show()

        main.Menu_AutoAccept.PerformClick()
        main.Menu_AutoStart.PerformClick()
        main.Close()

        Assert.False(ProgramAutoAccept)
        Assert.Equal("False", Agent("ProgramAutoAccept"))
        Assert.True(ProgramAutoStart)
        Assert.Equal("False", Agent("ProgramAutoStart"))
    End Sub

    <Theory>
    <InlineData(0, "Ok", 1)>
    <InlineData(0, "Enter", 1)>
    <InlineData(1, "Enter", 0)>
    <InlineData(0, "Cancel", 0)>
    <InlineData(0, "Escape", 0)>
    Public Sub MessageBoxAnswers(ByVal type As Integer, ByVal action As String, ByVal expected As Integer)
        Dim okVisible As Boolean
        Dim box As Form_MessageBox = Global.My.MyProject.Forms.Form_MessageBox
        AddHandler box.Shown, Sub() Later(box, Sub()
                                  okVisible = box.PictureBox_Ok.Visible
                                  Select Case action
                                      Case "Ok" : Raise(box.PictureBox_Ok, "OnClick", EventArgs.Empty)
                                      Case "Cancel" : Raise(box.PictureBox_Cancel, "OnClick", EventArgs.Empty)
                                      Case Else : Raise(box, "OnKeyDown", New KeyEventArgs(CType([Enum].Parse(GetType(Keys), action), Keys)))
                                  End Select
                              End Sub)

        Assert.Equal(expected, DisplayMessageBox(type, "제목", "첫째 줄", "둘째 줄"))
        Assert.Equal(type = 0, okVisible)
    End Sub

    <Fact>
    Public Sub MessageBoxButtonsHoverShapeAndDrag()
        Dim okVisible, cancelVisible, hover, leave, shaped As Boolean
        Dim box As Form_MessageBox = Global.My.MyProject.Forms.Form_MessageBox
        AddHandler box.Shown, Sub() Later(box, Sub()
                                  okVisible = box.PictureBox_Ok.Visible
                                  cancelVisible = box.PictureBox_Cancel.Visible
                                  Raise(box.PictureBox_Cancel, "OnMouseHover", EventArgs.Empty)
                                  hover = CType(box.PictureBox_Cancel.Image, Bitmap).GetPixel(8, 8) = Resource_MyPC.취소_흐림.GetPixel(8, 8)
                                  Raise(box.PictureBox_Cancel, "OnMouseLeave", EventArgs.Empty)
                                  leave = CType(box.PictureBox_Cancel.Image, Bitmap).GetPixel(8, 8) = Resource_MyPC.취소.GetPixel(8, 8)
                                  shaped = box.PictureBox_Cancel.Region.IsVisible(8, 8) And Not box.PictureBox_Cancel.Region.IsVisible(0, 0)
                                  Raise(box.Label_Title, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 1, 3, 3, 0))
                                  Raise(box.PictureBox_Title, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 1, 3, 3, 0))
                                  Raise(box.PictureBox_Cancel, "OnClick", EventArgs.Empty)
                              End Sub)

        Assert.Equal(0, DisplayMessageBox(1, "제목", "", ""))
        Assert.False(okVisible)
        Assert.True(cancelVisible)
        Assert.True(hover)
        Assert.True(leave)
        Assert.True(shaped)
    End Sub
End Class
