Namespace VideoConverter
Partial Class About
    Inherits System.Windows.Forms.Form

    '窗体重写 dispose 以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    'Windows 窗体设计器可修改它。
    '不要使用代码编辑器修改它。
    Private WithEvents MainImage As System.Windows.Forms.PictureBox
    Private WithEvents TitleLab As System.Windows.Forms.Label
    Private WithEvents MessageLab As System.Windows.Forms.Label
    Private WithEvents HomepageLab As System.Windows.Forms.Label
    Private WithEvents SupportLab As System.Windows.Forms.Label
    Private WithEvents SupportUrl As System.Windows.Forms.LinkLabel
    Private WithEvents HomePageUrl As System.Windows.Forms.LinkLabel
    Private WithEvents ExitBtn As VideoConverter.Controls.XuImageButton
    Private WithEvents timer1 As System.Windows.Forms.Timer
    Private WithEvents VersionLable As System.Windows.Forms.Label
    Private WithEvents BuildLabel As System.Windows.Forms.Label

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.MessageLab = New System.Windows.Forms.Label
        Me.HomepageLab = New System.Windows.Forms.Label
        Me.SupportLab = New System.Windows.Forms.Label
        Me.MainImage = New System.Windows.Forms.PictureBox
        Me.TitleLab = New System.Windows.Forms.Label
        Me.HomePageUrl = New System.Windows.Forms.LinkLabel
        Me.SupportUrl = New System.Windows.Forms.LinkLabel
        Me.VersionLable = New System.Windows.Forms.Label
        Me.ExitBtn = New VideoConverter.Controls.XuImageButton
        Me.timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.BuildLabel = New System.Windows.Forms.Label
        CType(Me.MainImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MessageLab
        '
        Me.MessageLab.BackColor = System.Drawing.Color.Transparent
        Me.MessageLab.Location = New System.Drawing.Point(117, 256)
        Me.MessageLab.Name = "MessageLab"
        Me.MessageLab.Size = New System.Drawing.Size(280, 38)
        Me.MessageLab.TabIndex = 120
        Me.MessageLab.Text = "Copy(c) 2011 Drabeto All Rights Reserved " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Developed by Drabeto Sof" & _
            "tware Corporation."
        '
        'HomepageLab
        '
        Me.HomepageLab.AutoSize = True
        Me.HomepageLab.BackColor = System.Drawing.Color.Transparent
        Me.HomepageLab.Location = New System.Drawing.Point(68, 194)
        Me.HomepageLab.Name = "HomepageLab"
        Me.HomepageLab.Size = New System.Drawing.Size(71, 12)
        Me.HomepageLab.TabIndex = 121
        Me.HomepageLab.Text = "HomepageLab"
        '
        'SupportLab
        '
        Me.SupportLab.AutoSize = True
        Me.SupportLab.BackColor = System.Drawing.Color.Transparent
        Me.SupportLab.Location = New System.Drawing.Point(68, 168)
        Me.SupportLab.Name = "SupportLab"
        Me.SupportLab.Size = New System.Drawing.Size(65, 12)
        Me.SupportLab.TabIndex = 122
        Me.SupportLab.Text = "SupportLab"
        '
        'MainImage
        '
        Me.MainImage.BackColor = System.Drawing.Color.Transparent
        Me.MainImage.Location = New System.Drawing.Point(12, 66)
        Me.MainImage.Name = "MainImage"
        Me.MainImage.Size = New System.Drawing.Size(100, 50)
        Me.MainImage.TabIndex = 119
        Me.MainImage.TabStop = False
        Me.MainImage.Visible = False
        '
        'TitleLab
        '
        Me.TitleLab.AutoSize = True
        Me.TitleLab.BackColor = System.Drawing.Color.Transparent
        Me.TitleLab.Location = New System.Drawing.Point(22, 11)
        Me.TitleLab.Name = "TitleLab"
        Me.TitleLab.Size = New System.Drawing.Size(53, 12)
        Me.TitleLab.TabIndex = 117
        Me.TitleLab.Text = "TitleLab"
        Me.TitleLab.Visible = False
        '
        'HomePageUrl
        '
        Me.HomePageUrl.AutoSize = True
        Me.HomePageUrl.BackColor = System.Drawing.Color.Transparent
        Me.HomePageUrl.LinkColor = System.Drawing.Color.Blue
        Me.HomePageUrl.Location = New System.Drawing.Point(193, 194)
        Me.HomePageUrl.Name = "HomePageUrl"
        Me.HomePageUrl.Size = New System.Drawing.Size(149, 12)
        Me.HomePageUrl.TabIndex = 124
        Me.HomePageUrl.TabStop = True
        Me.HomePageUrl.Text = "Drabeto Webcam Studio"
        '
        'SupportUrl
        '
        Me.SupportUrl.AutoSize = True
        Me.SupportUrl.BackColor = System.Drawing.Color.Transparent
        Me.SupportUrl.LinkColor = System.Drawing.Color.Blue
        Me.SupportUrl.Location = New System.Drawing.Point(193, 168)
        Me.SupportUrl.Name = "SupportUrl"
        Me.SupportUrl.Size = New System.Drawing.Size(65, 12)
        Me.SupportUrl.TabIndex = 123
        Me.SupportUrl.TabStop = True
        Me.SupportUrl.Text = "SupportUrl"
        '
        'VersionLable
        '
        Me.VersionLable.BackColor = System.Drawing.Color.Transparent
        Me.VersionLable.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.VersionLable.Location = New System.Drawing.Point(128, 125)
        Me.VersionLable.Name = "VersionLable"
        Me.VersionLable.Size = New System.Drawing.Size(130, 23)
        Me.VersionLable.TabIndex = 126
        Me.VersionLable.Text = "VersionLable"
        '
        'ExitBtn
        '
        Me.ExitBtn.BackColor = System.Drawing.Color.Transparent
        Me.ExitBtn.ButtonIcon = Nothing
        Me.ExitBtn.Caption = "ExitBtn"
        Me.ExitBtn.LabHint = True
        Me.ExitBtn.Location = New System.Drawing.Point(368, 11)
        Me.ExitBtn.MouDisabled = Nothing
        Me.ExitBtn.MouDisabledB = Nothing
        Me.ExitBtn.MouMouseDown = Nothing
        Me.ExitBtn.MouMouseDownB = Nothing
        Me.ExitBtn.MouMouseOn = Nothing
        Me.ExitBtn.MouMouseOnB = Nothing
        Me.ExitBtn.MouNormal = Nothing
        Me.ExitBtn.MouNormalB = Nothing
        Me.ExitBtn.Name = "ExitBtn"
        Me.ExitBtn.SetTip = ""
        Me.ExitBtn.ShowCaption = True
        Me.ExitBtn.ShowIcon = False
        Me.ExitBtn.Size = New System.Drawing.Size(67, 26)
        Me.ExitBtn.TabIndex = 125
        '
        'timer1
        '
        '
        'BuildLabel
        '
        Me.BuildLabel.BackColor = System.Drawing.Color.Transparent
        Me.BuildLabel.Font = New System.Drawing.Font("宋体", 6.0!)
        Me.BuildLabel.Location = New System.Drawing.Point(264, 122)
        Me.BuildLabel.Name = "BuildLabel"
        Me.BuildLabel.Size = New System.Drawing.Size(78, 26)
        Me.BuildLabel.TabIndex = 127
        Me.BuildLabel.Text = "BuildLabel"
        '
        'About
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(568, 354)
        Me.Controls.Add(Me.BuildLabel)
        Me.Controls.Add(Me.VersionLable)
        Me.Controls.Add(Me.ExitBtn)
        Me.Controls.Add(Me.MessageLab)
        Me.Controls.Add(Me.HomepageLab)
        Me.Controls.Add(Me.SupportLab)
        Me.Controls.Add(Me.MainImage)
        Me.Controls.Add(Me.TitleLab)
        Me.Controls.Add(Me.HomePageUrl)
        Me.Controls.Add(Me.SupportUrl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "About"
        Me.Opacity = 0
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "About"
        CType(Me.MainImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
