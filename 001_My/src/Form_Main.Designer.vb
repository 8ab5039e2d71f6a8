<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Main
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
        Me.MenuStrip = New System.Windows.Forms.MenuStrip
        Me.Menu_Program = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_AutoStart = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_AutoAccept = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_Setting = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip
        '
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Program})
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.Size = New System.Drawing.Size(335, 24)
        Me.MenuStrip.TabIndex = 0
        '
        'Menu_Program
        '
        Me.Menu_Program.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_AutoStart, Me.Menu_AutoAccept, Me.Menu_Setting})
        Me.Menu_Program.Name = "Menu_Program"
        Me.Menu_Program.Text = "프로그램"
        '
        'Menu_AutoStart
        '
        Me.Menu_AutoStart.CheckOnClick = True
        Me.Menu_AutoStart.Name = "Menu_AutoStart"
        Me.Menu_AutoStart.Text = "자동 시작"
        '
        'Menu_AutoAccept
        '
        Me.Menu_AutoAccept.CheckOnClick = True
        Me.Menu_AutoAccept.Name = "Menu_AutoAccept"
        Me.Menu_AutoAccept.Text = "자동 수락"
        '
        'Menu_Setting
        '
        Me.Menu_Setting.Image = Resource_MyPC.메뉴_설정_이미지
        Me.Menu_Setting.Name = "Menu_Setting"
        Me.Menu_Setting.Text = "환경 설정"
        '
        'Form_Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(335, 75)
        Me.Controls.Add(Me.MenuStrip)
        Me.Icon = Resource_MyPC.Icon_Remote_Control
        Me.MainMenuStrip = Me.MenuStrip
        Me.Name = "Form_Main"
        Me.Text = "MyPC Remote Agent"
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents Menu_Program As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_AutoStart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_AutoAccept As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Setting As System.Windows.Forms.ToolStripMenuItem
End Class
