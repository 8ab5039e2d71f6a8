<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_MessageBox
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

    '참고: 다음 프로시저는 Windows Form 디자이너에 필요합니다.
    '수정하려면 Windows 양식 디자이너를 사용하십시오.  
    '코드 편집기를 사용하여 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_MessageBox))
        Me.Panel_OutLine = New System.Windows.Forms.Panel
        Me.Panel_Main = New System.Windows.Forms.Panel
        Me.PictureBox_Ok = New System.Windows.Forms.PictureBox
        Me.PictureBox_Cancel = New System.Windows.Forms.PictureBox
        Me.Description_Label2 = New System.Windows.Forms.Label
        Me.Description_Label1 = New System.Windows.Forms.Label
        Me.Label_Title = New System.Windows.Forms.Label
        Me.PictureBox_Title = New System.Windows.Forms.PictureBox
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel_OutLine.SuspendLayout()
        Me.Panel_Main.SuspendLayout()
        CType(Me.PictureBox_Ok, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox_Cancel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox_Title, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel_OutLine
        '
        Me.Panel_OutLine.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel_OutLine.Controls.Add(Me.Panel_Main)
        Me.Panel_OutLine.Controls.Add(Me.Label_Title)
        Me.Panel_OutLine.Controls.Add(Me.PictureBox_Title)
        Me.Panel_OutLine.Location = New System.Drawing.Point(0, 0)
        Me.Panel_OutLine.Name = "Panel_OutLine"
        Me.Panel_OutLine.Size = New System.Drawing.Size(335, 75)
        Me.Panel_OutLine.TabIndex = 103
        '
        'Panel_Main
        '
        Me.Panel_Main.BackColor = System.Drawing.Color.White
        Me.Panel_Main.BackgroundImage = Resource_MyPC.상단배경
        Me.Panel_Main.Controls.Add(Me.PictureBox_Ok)
        Me.Panel_Main.Controls.Add(Me.PictureBox_Cancel)
        Me.Panel_Main.Controls.Add(Me.Description_Label2)
        Me.Panel_Main.Controls.Add(Me.Description_Label1)
        Me.Panel_Main.Location = New System.Drawing.Point(0, 25)
        Me.Panel_Main.Name = "Panel_Main"
        Me.Panel_Main.Size = New System.Drawing.Size(333, 48)
        Me.Panel_Main.TabIndex = 98
        '
        'PictureBox_Ok
        '
        Me.PictureBox_Ok.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox_Ok.Image = Resource_MyPC.확인
        Me.PictureBox_Ok.Location = New System.Drawing.Point(288, 26)
        Me.PictureBox_Ok.Name = "PictureBox_Ok"
        Me.PictureBox_Ok.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox_Ok.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox_Ok.TabIndex = 105
        Me.PictureBox_Ok.TabStop = False
        Me.ToolTip.SetToolTip(Me.PictureBox_Ok, "확인")
        '
        'PictureBox_Cancel
        '
        Me.PictureBox_Cancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox_Cancel.Image = Resource_MyPC.취소
        Me.PictureBox_Cancel.Location = New System.Drawing.Point(311, 26)
        Me.PictureBox_Cancel.Name = "PictureBox_Cancel"
        Me.PictureBox_Cancel.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox_Cancel.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox_Cancel.TabIndex = 104
        Me.PictureBox_Cancel.TabStop = False
        Me.ToolTip.SetToolTip(Me.PictureBox_Cancel, "닫기")
        '
        'Description_Label2
        '
        Me.Description_Label2.BackColor = System.Drawing.Color.Transparent
        Me.Description_Label2.ForeColor = System.Drawing.Color.Black
        Me.Description_Label2.Location = New System.Drawing.Point(6, 27)
        Me.Description_Label2.Name = "Description_Label2"
        Me.Description_Label2.Size = New System.Drawing.Size(245, 12)
        Me.Description_Label2.TabIndex = 103
        Me.Description_Label2.Text = ".."
        '
        'Description_Label1
        '
        Me.Description_Label1.BackColor = System.Drawing.Color.Transparent
        Me.Description_Label1.ForeColor = System.Drawing.Color.Black
        Me.Description_Label1.Location = New System.Drawing.Point(6, 9)
        Me.Description_Label1.Name = "Description_Label1"
        Me.Description_Label1.Size = New System.Drawing.Size(321, 12)
        Me.Description_Label1.TabIndex = 102
        Me.Description_Label1.Text = ".."
        '
        'Label_Title
        '
        Me.Label_Title.AutoSize = True
        Me.Label_Title.BackColor = System.Drawing.Color.Transparent
        Me.Label_Title.Font = New System.Drawing.Font("Gulim", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label_Title.ForeColor = System.Drawing.Color.Black
        Me.Label_Title.Location = New System.Drawing.Point(6, 7)
        Me.Label_Title.Name = "Label_Title"
        Me.Label_Title.Size = New System.Drawing.Size(158, 12)
        Me.Label_Title.TabIndex = 95
        Me.Label_Title.Text = "Zenvilio Remote Agent"
        '
        'PictureBox_Title
        '
        Me.PictureBox_Title.BackColor = System.Drawing.Color.Black
        Me.PictureBox_Title.BackgroundImage = Resource_MyPC.타이틀바
        Me.PictureBox_Title.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox_Title.Name = "PictureBox_Title"
        Me.PictureBox_Title.Size = New System.Drawing.Size(333, 25)
        Me.PictureBox_Title.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox_Title.TabIndex = 94
        Me.PictureBox_Title.TabStop = False
        '
        'Form_MessageBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(335, 75)
        Me.Controls.Add(Me.Panel_OutLine)
        Me.DoubleBuffered = True
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "Form_MessageBox"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Panel_OutLine.ResumeLayout(False)
        Me.Panel_OutLine.PerformLayout()
        Me.Panel_Main.ResumeLayout(False)
        Me.Panel_Main.PerformLayout()
        CType(Me.PictureBox_Ok, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox_Cancel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox_Title, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel_OutLine As System.Windows.Forms.Panel
    Friend WithEvents Panel_Main As System.Windows.Forms.Panel
    Friend WithEvents Label_Title As System.Windows.Forms.Label
    Friend WithEvents PictureBox_Title As System.Windows.Forms.PictureBox
    Friend WithEvents Description_Label2 As System.Windows.Forms.Label
    Friend WithEvents Description_Label1 As System.Windows.Forms.Label
    Friend WithEvents PictureBox_Ok As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox_Cancel As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
End Class
