<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Setting
    Inherits System.Windows.Forms.Form

    'Form은 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label_ProgramID = New System.Windows.Forms.Label
        Me.Label_RelayServerIP = New System.Windows.Forms.Label
        Me.TextBox_ProgramID = New System.Windows.Forms.TextBox
        Me.TextBox_RelayServerIP = New System.Windows.Forms.TextBox
        Me.Button_Ok = New System.Windows.Forms.Button
        Me.Button_Cancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label_ProgramID
        '
        Me.Label_ProgramID.Location = New System.Drawing.Point(12, 15)
        Me.Label_ProgramID.Name = "Label_ProgramID"
        Me.Label_ProgramID.Size = New System.Drawing.Size(90, 12)
        Me.Label_ProgramID.Text = "프로그램 ID"
        '
        'Label_RelayServerIP
        '
        Me.Label_RelayServerIP.Location = New System.Drawing.Point(12, 42)
        Me.Label_RelayServerIP.Name = "Label_RelayServerIP"
        Me.Label_RelayServerIP.Size = New System.Drawing.Size(90, 12)
        Me.Label_RelayServerIP.Text = "중계 서버 IP"
        '
        'TextBox_ProgramID
        '
        Me.TextBox_ProgramID.Location = New System.Drawing.Point(108, 12)
        Me.TextBox_ProgramID.Name = "TextBox_ProgramID"
        Me.TextBox_ProgramID.Size = New System.Drawing.Size(180, 21)
        Me.TextBox_ProgramID.TabIndex = 0
        '
        'TextBox_RelayServerIP
        '
        Me.TextBox_RelayServerIP.Location = New System.Drawing.Point(108, 39)
        Me.TextBox_RelayServerIP.Name = "TextBox_RelayServerIP"
        Me.TextBox_RelayServerIP.Size = New System.Drawing.Size(180, 21)
        Me.TextBox_RelayServerIP.TabIndex = 1
        '
        'Button_Ok
        '
        Me.Button_Ok.Location = New System.Drawing.Point(132, 72)
        Me.Button_Ok.Name = "Button_Ok"
        Me.Button_Ok.Size = New System.Drawing.Size(75, 23)
        Me.Button_Ok.TabIndex = 2
        Me.Button_Ok.Text = "확인"
        '
        'Button_Cancel
        '
        Me.Button_Cancel.Location = New System.Drawing.Point(213, 72)
        Me.Button_Cancel.Name = "Button_Cancel"
        Me.Button_Cancel.Size = New System.Drawing.Size(75, 23)
        Me.Button_Cancel.TabIndex = 3
        Me.Button_Cancel.Text = "취소"
        '
        'Form_Setting
        '
        Me.AcceptButton = Me.Button_Ok
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Button_Cancel
        Me.ClientSize = New System.Drawing.Size(300, 107)
        Me.Controls.Add(Me.Label_ProgramID)
        Me.Controls.Add(Me.Label_RelayServerIP)
        Me.Controls.Add(Me.TextBox_ProgramID)
        Me.Controls.Add(Me.TextBox_RelayServerIP)
        Me.Controls.Add(Me.Button_Ok)
        Me.Controls.Add(Me.Button_Cancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_Setting"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "환경 설정"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label_ProgramID As System.Windows.Forms.Label
    Friend WithEvents Label_RelayServerIP As System.Windows.Forms.Label
    Friend WithEvents TextBox_ProgramID As System.Windows.Forms.TextBox
    Friend WithEvents TextBox_RelayServerIP As System.Windows.Forms.TextBox
    Friend WithEvents Button_Ok As System.Windows.Forms.Button
    Friend WithEvents Button_Cancel As System.Windows.Forms.Button
End Class
