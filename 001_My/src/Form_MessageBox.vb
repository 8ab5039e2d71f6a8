Public Class Form_MessageBox
    Sub New()
        ' 디자이너에서 이 호출이 필요합니다.
        InitializeComponent()
    End Sub

    Public MessageBoxType As Integer

    Private Sub PictureBox_Ok_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox_Ok.MouseHover
        PictureBox_Ok.Image = Resource_MyPC.확인_흐림
    End Sub

    Private Sub PictureBox_Ok_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox_Ok.MouseLeave
        PictureBox_Ok.Image = Resource_MyPC.확인
    End Sub

    Private Sub PictureBox_Cancel_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox_Cancel.MouseHover
        PictureBox_Cancel.Image = Resource_MyPC.취소_흐림
    End Sub

    Private Sub PictureBox_Cancel_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox_Cancel.MouseLeave
        PictureBox_Cancel.Image = Resource_MyPC.취소
    End Sub

    Private Sub Form_MessageBox_KeyDown(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            MessageBoxResult = 0
            Me.Close()
            Me.Dispose()
        ElseIf e.KeyCode = Keys.Enter Then
            If MessageBoxType = 1 Then
                MessageBoxResult = 0
            Else
                MessageBoxResult = 1
            End If
            Me.Close()
            Me.Dispose()
        End If
    End Sub

    Private Sub Form_MessageBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label_Title.Parent = PictureBox_Title
        Description_Label1.Parent = Panel_Main
        Description_Label2.Parent = Panel_Main
        PictureBox_Ok.Region = GetRegion(PictureBox_Ok.Image, False)
        PictureBox_Cancel.Region = GetRegion(PictureBox_Cancel.Image, False)
    End Sub

    Private Sub Label_Title_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label_Title.MouseMove, Description_Label1.MouseMove, Description_Label2.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ControlDrag(Me.Handle)
        End If
    End Sub

    Private Sub PictureBox_Title_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_Title.MouseMove, Panel_Main.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ControlDrag(Me.Handle)
        End If
    End Sub

    Private Sub PictureBox_Ok_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox_Ok.Click
        MessageBoxResult = 1
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub PictureBox_Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox_Cancel.Click
        MessageBoxResult = 0
        Me.Close()
        Me.Dispose()
    End Sub
End Class
