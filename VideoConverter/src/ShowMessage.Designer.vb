Namespace VideoConverter
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ShowMessage
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的 
    '可以使用 Windows 窗体设计器修改它的整个过程。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.MainImage = New System.Windows.Forms.PictureBox
        Me.HintImageA = New System.Windows.Forms.PictureBox
        Me.HintImageB = New System.Windows.Forms.PictureBox
        Me.textBoxMessage = New System.Windows.Forms.Label
        Me.textBoxTitle = New System.Windows.Forms.Label
        Me.StartTimer = New System.Windows.Forms.Timer(Me.components)
        Me.HintImageC = New System.Windows.Forms.PictureBox
        Me.flpMessage = New System.Windows.Forms.FlowLayoutPanel
        Me.NoBtn = New VideoConverter.Controls.XuImageButton
        Me.CancelBtn = New VideoConverter.Controls.XuImageButton
        Me.OkBtn = New VideoConverter.Controls.XuImageButton
        Me.YesBtn = New VideoConverter.Controls.XuImageButton
        Me.ckb_messageNextShow = New VideoConverter.Controls.NewCheckButton(Me.components)
        CType(Me.MainImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HintImageA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HintImageB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HintImageC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.flpMessage.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainImage
        '
        Me.MainImage.BackColor = System.Drawing.Color.Fuchsia
        Me.MainImage.Location = New System.Drawing.Point(12, 197)
        Me.MainImage.Name = "MainImage"
        Me.MainImage.Size = New System.Drawing.Size(145, 47)
        Me.MainImage.TabIndex = 0
        Me.MainImage.TabStop = False
        '
        'HintImageA
        '
        Me.HintImageA.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.HintImageA.Location = New System.Drawing.Point(26, 13)
        Me.HintImageA.Name = "HintImageA"
        Me.HintImageA.Size = New System.Drawing.Size(100, 46)
        Me.HintImageA.TabIndex = 1
        Me.HintImageA.TabStop = False
        Me.HintImageA.Visible = False
        '
        'HintImageB
        '
        Me.HintImageB.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.HintImageB.Location = New System.Drawing.Point(26, 76)
        Me.HintImageB.Name = "HintImageB"
        Me.HintImageB.Size = New System.Drawing.Size(100, 46)
        Me.HintImageB.TabIndex = 2
        Me.HintImageB.TabStop = False
        Me.HintImageB.Visible = False
        '
        'textBoxMessage
        '
        Me.textBoxMessage.AutoSize = True
        Me.textBoxMessage.BackColor = System.Drawing.Color.Transparent
        Me.textBoxMessage.Location = New System.Drawing.Point(3, 0)
        Me.textBoxMessage.Name = "textBoxMessage"
        Me.textBoxMessage.Size = New System.Drawing.Size(89, 12)
        Me.textBoxMessage.TabIndex = 45
        Me.textBoxMessage.Text = "textBoxMessage"
        '
        'textBoxTitle
        '
        Me.textBoxTitle.BackColor = System.Drawing.Color.Transparent
        Me.textBoxTitle.Location = New System.Drawing.Point(192, 51)
        Me.textBoxTitle.Name = "textBoxTitle"
        Me.textBoxTitle.Size = New System.Drawing.Size(100, 21)
        Me.textBoxTitle.TabIndex = 44
        Me.textBoxTitle.Text = "textBoxTitle"
        '
        'StartTimer
        '
        Me.StartTimer.Interval = 5
        '
        'HintImageC
        '
        Me.HintImageC.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.HintImageC.Location = New System.Drawing.Point(26, 136)
        Me.HintImageC.Name = "HintImageC"
        Me.HintImageC.Size = New System.Drawing.Size(100, 46)
        Me.HintImageC.TabIndex = 50
        Me.HintImageC.TabStop = False
        Me.HintImageC.Visible = False
        '
        'flpMessage
        '
        Me.flpMessage.BackColor = System.Drawing.Color.Transparent
        Me.flpMessage.Controls.Add(Me.textBoxMessage)
        Me.flpMessage.Location = New System.Drawing.Point(194, 76)
        Me.flpMessage.Name = "flpMessage"
        Me.flpMessage.Size = New System.Drawing.Size(275, 139)
        Me.flpMessage.TabIndex = 51
        '
        'NoBtn
        '
        Me.NoBtn.ButtonIcon = Nothing
        Me.NoBtn.Caption = "No"
        Me.NoBtn.LabHint = True
        Me.NoBtn.Location = New System.Drawing.Point(256, 221)
        Me.NoBtn.MouDisabled = Nothing
        Me.NoBtn.MouDisabledB = Nothing
        Me.NoBtn.MouMouseDown = Nothing
        Me.NoBtn.MouMouseDownB = Nothing
        Me.NoBtn.MouMouseOn = Nothing
        Me.NoBtn.MouMouseOnB = Nothing
        Me.NoBtn.MouNormal = Nothing
        Me.NoBtn.MouNormalB = Nothing
        Me.NoBtn.Name = "NoBtn"
        Me.NoBtn.SetTip = ""
        Me.NoBtn.ShowCaption = True
        Me.NoBtn.ShowIcon = False
        Me.NoBtn.Size = New System.Drawing.Size(66, 48)
        Me.NoBtn.TabIndex = 49
        '
        'CancelBtn
        '
        Me.CancelBtn.ButtonIcon = Nothing
        Me.CancelBtn.Caption = "Cancel"
        Me.CancelBtn.LabHint = True
        Me.CancelBtn.Location = New System.Drawing.Point(364, 221)
        Me.CancelBtn.MouDisabled = Nothing
        Me.CancelBtn.MouDisabledB = Nothing
        Me.CancelBtn.MouMouseDown = Nothing
        Me.CancelBtn.MouMouseDownB = Nothing
        Me.CancelBtn.MouMouseOn = Nothing
        Me.CancelBtn.MouMouseOnB = Nothing
        Me.CancelBtn.MouNormal = Nothing
        Me.CancelBtn.MouNormalB = Nothing
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.SetTip = ""
        Me.CancelBtn.ShowCaption = True
        Me.CancelBtn.ShowIcon = False
        Me.CancelBtn.Size = New System.Drawing.Size(67, 37)
        Me.CancelBtn.TabIndex = 48
        '
        'OkBtn
        '
        Me.OkBtn.ButtonIcon = Nothing
        Me.OkBtn.Caption = "OK"
        Me.OkBtn.LabHint = True
        Me.OkBtn.Location = New System.Drawing.Point(174, 221)
        Me.OkBtn.MouDisabled = Nothing
        Me.OkBtn.MouDisabledB = Nothing
        Me.OkBtn.MouMouseDown = Nothing
        Me.OkBtn.MouMouseDownB = Nothing
        Me.OkBtn.MouMouseOn = Nothing
        Me.OkBtn.MouMouseOnB = Nothing
        Me.OkBtn.MouNormal = Nothing
        Me.OkBtn.MouNormalB = Nothing
        Me.OkBtn.Name = "OkBtn"
        Me.OkBtn.SetTip = ""
        Me.OkBtn.ShowCaption = True
        Me.OkBtn.ShowIcon = False
        Me.OkBtn.Size = New System.Drawing.Size(66, 48)
        Me.OkBtn.TabIndex = 47
        '
        'YesBtn
        '
        Me.YesBtn.BackColor = System.Drawing.Color.Transparent
        Me.YesBtn.ButtonIcon = Nothing
        Me.YesBtn.Caption = "Yes"
        Me.YesBtn.LabHint = True
        Me.YesBtn.Location = New System.Drawing.Point(364, 247)
        Me.YesBtn.MouDisabled = Nothing
        Me.YesBtn.MouDisabledB = Nothing
        Me.YesBtn.MouMouseDown = Nothing
        Me.YesBtn.MouMouseDownB = Nothing
        Me.YesBtn.MouMouseOn = Nothing
        Me.YesBtn.MouMouseOnB = Nothing
        Me.YesBtn.MouNormal = Nothing
        Me.YesBtn.MouNormalB = Nothing
        Me.YesBtn.Name = "YesBtn"
        Me.YesBtn.SetTip = ""
        Me.YesBtn.ShowCaption = True
        Me.YesBtn.ShowIcon = False
        Me.YesBtn.Size = New System.Drawing.Size(47, 28)
        Me.YesBtn.TabIndex = 52
        '
        'ckb_messageNextShow
        '
        Me.ckb_messageNextShow.AutoSize = True
        Me.ckb_messageNextShow.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ckb_messageNextShow.Location = New System.Drawing.Point(81, 259)
        Me.ckb_messageNextShow.Name = "ckb_messageNextShow"
        Me.ckb_messageNextShow.NoBtnDisabled = Nothing
        Me.ckb_messageNextShow.NoBtnMouseDown = Nothing
        Me.ckb_messageNextShow.NoBtnMouseOn = Nothing
        Me.ckb_messageNextShow.NoBtnNormal = Nothing
        Me.ckb_messageNextShow.Size = New System.Drawing.Size(111, 16)
        Me.ckb_messageNextShow.TabIndex = 53
        Me.ckb_messageNextShow.Text = "newCheckButton1"
        Me.ckb_messageNextShow.UseVisualStyleBackColor = True
        Me.ckb_messageNextShow.YesBtnDisabled = Nothing
        Me.ckb_messageNextShow.YesBtnMouseDown = Nothing
        Me.ckb_messageNextShow.YesBtnMouseOn = Nothing
        Me.ckb_messageNextShow.YesBtnNormal = Nothing
        '
        'ShowMessage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(481, 287)
        Me.Controls.Add(Me.ckb_messageNextShow)
        Me.Controls.Add(Me.YesBtn)
        Me.Controls.Add(Me.flpMessage)
        Me.Controls.Add(Me.HintImageC)
        Me.Controls.Add(Me.NoBtn)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.OkBtn)
        Me.Controls.Add(Me.textBoxTitle)
        Me.Controls.Add(Me.HintImageB)
        Me.Controls.Add(Me.HintImageA)
        Me.Controls.Add(Me.MainImage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "ShowMessage"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DrabeTo Video Converter"
        CType(Me.MainImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HintImageA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HintImageB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HintImageC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.flpMessage.ResumeLayout(False)
        Me.flpMessage.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents CancelBtn As VideoConverter.Controls.XuImageButton
    Private ckb_messageNextShow As VideoConverter.Controls.NewCheckButton
    Private flpMessage As System.Windows.Forms.FlowLayoutPanel
    Private HintImageA As System.Windows.Forms.PictureBox
    Private HintImageB As System.Windows.Forms.PictureBox
    Private HintImageC As System.Windows.Forms.PictureBox
    Private WithEvents MainImage As System.Windows.Forms.PictureBox
    Private WithEvents NoBtn As VideoConverter.Controls.XuImageButton
    Private WithEvents OkBtn As VideoConverter.Controls.XuImageButton
    Private textBoxMessage As System.Windows.Forms.Label
    Private textBoxTitle As System.Windows.Forms.Label
    Private WithEvents YesBtn As VideoConverter.Controls.XuImageButton
    Private WithEvents StartTimer As System.Windows.Forms.Timer

End Class
End Namespace
