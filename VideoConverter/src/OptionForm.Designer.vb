Namespace VideoConverter
Partial Class OptionForm
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me.TitleLab = New System.Windows.Forms.Label()
        Me.GeneralPan = New System.Windows.Forms.Panel()
        Me.Lang_Com = New System.Windows.Forms.ComboBox()
        Me.Skin_Com = New System.Windows.Forms.ComboBox()
        Me.LanguageLab = New System.Windows.Forms.Label()
        Me.SkinLab = New System.Windows.Forms.Label()
        Me.FormatPan = New System.Windows.Forms.Panel()
        Me.ChangPathBtn = New VideoConverter.Controls.XuImageButton()
        Me.OpenPicPathBtn = New VideoConverter.Controls.XuImageButton()
        Me.PicPathTextBox = New System.Windows.Forms.TextBox()
        Me.Format_Com = New System.Windows.Forms.ComboBox()
        Me.FormatLab = New System.Windows.Forms.Label()
        Me.PicPathLab = New System.Windows.Forms.Label()
        Me.MainImgae = New System.Windows.Forms.PictureBox()
        Me.SelectPathDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.CancelBtn = New VideoConverter.Controls.XuImageButton()
        Me.OkBtn = New VideoConverter.Controls.XuImageButton()
        Me.FormatBtn = New VideoConverter.Controls.XuImageButton()
        Me.GeneralBtn = New VideoConverter.Controls.XuImageButton()
        Me.ExitBtn = New VideoConverter.Controls.XuImageButton()
        Me.GeneralPan.SuspendLayout()
        Me.FormatPan.SuspendLayout()
        CType(Me.MainImgae, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TitleLab
        '
        Me.TitleLab.BackColor = System.Drawing.Color.Transparent
        Me.TitleLab.Location = New System.Drawing.Point(29, 8)
        Me.TitleLab.Name = "TitleLab"
        Me.TitleLab.Size = New System.Drawing.Size(58, 12)
        Me.TitleLab.TabIndex = 135
        Me.TitleLab.Text = "Option"
        Me.TitleLab.Visible = False
        '
        'GeneralPan
        '
        Me.GeneralPan.BackColor = System.Drawing.Color.Transparent
        Me.GeneralPan.Controls.Add(Me.Lang_Com)
        Me.GeneralPan.Controls.Add(Me.Skin_Com)
        Me.GeneralPan.Controls.Add(Me.LanguageLab)
        Me.GeneralPan.Controls.Add(Me.SkinLab)
        Me.GeneralPan.Location = New System.Drawing.Point(146, 155)
        Me.GeneralPan.Name = "GeneralPan"
        Me.GeneralPan.Size = New System.Drawing.Size(377, 123)
        Me.GeneralPan.TabIndex = 138
        '
        'Lang_Com
        '
        Me.Lang_Com.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Lang_Com.FormattingEnabled = True
        Me.Lang_Com.Location = New System.Drawing.Point(235, 57)
        Me.Lang_Com.Name = "Lang_Com"
        Me.Lang_Com.Size = New System.Drawing.Size(121, 20)
        Me.Lang_Com.TabIndex = 139
        '
        'Skin_Com
        '
        Me.Skin_Com.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Skin_Com.FormattingEnabled = True
        Me.Skin_Com.Location = New System.Drawing.Point(235, 19)
        Me.Skin_Com.Name = "Skin_Com"
        Me.Skin_Com.Size = New System.Drawing.Size(121, 20)
        Me.Skin_Com.TabIndex = 138
        '
        'LanguageLab
        '
        Me.LanguageLab.BackColor = System.Drawing.Color.Transparent
        Me.LanguageLab.Location = New System.Drawing.Point(20, 57)
        Me.LanguageLab.Name = "LanguageLab"
        Me.LanguageLab.Size = New System.Drawing.Size(58, 12)
        Me.LanguageLab.TabIndex = 137
        Me.LanguageLab.Text = "Language"
        Me.LanguageLab.Visible = False
        '
        'SkinLab
        '
        Me.SkinLab.BackColor = System.Drawing.Color.Transparent
        Me.SkinLab.Location = New System.Drawing.Point(20, 27)
        Me.SkinLab.Name = "SkinLab"
        Me.SkinLab.Size = New System.Drawing.Size(58, 12)
        Me.SkinLab.TabIndex = 136
        Me.SkinLab.Text = "Skin"
        Me.SkinLab.Visible = False
        '
        'FormatPan
        '
        Me.FormatPan.BackColor = System.Drawing.Color.Transparent
        Me.FormatPan.Controls.Add(Me.ChangPathBtn)
        Me.FormatPan.Controls.Add(Me.OpenPicPathBtn)
        Me.FormatPan.Controls.Add(Me.PicPathTextBox)
        Me.FormatPan.Controls.Add(Me.Format_Com)
        Me.FormatPan.Controls.Add(Me.FormatLab)
        Me.FormatPan.Controls.Add(Me.PicPathLab)
        Me.FormatPan.Location = New System.Drawing.Point(146, 301)
        Me.FormatPan.Name = "FormatPan"
        Me.FormatPan.Size = New System.Drawing.Size(475, 123)
        Me.FormatPan.TabIndex = 139
        Me.FormatPan.Visible = False
        '
        'ChangPathBtn
        '
        Me.ChangPathBtn.ButtonIcon = Nothing
        Me.ChangPathBtn.Caption = "ChangPathBtn"
        Me.ChangPathBtn.LabHint = True
        Me.ChangPathBtn.Location = New System.Drawing.Point(301, 39)
        Me.ChangPathBtn.MouDisabled = Nothing
        Me.ChangPathBtn.MouDisabledB = Nothing
        Me.ChangPathBtn.MouMouseDown = Nothing
        Me.ChangPathBtn.MouMouseDownB = Nothing
        Me.ChangPathBtn.MouMouseOn = Nothing
        Me.ChangPathBtn.MouMouseOnB = Nothing
        Me.ChangPathBtn.MouNormal = Nothing
        Me.ChangPathBtn.MouNormalB = Nothing
        Me.ChangPathBtn.Name = "ChangPathBtn"
        Me.ChangPathBtn.SetTip = ""
        Me.ChangPathBtn.ShowCaption = True
        Me.ChangPathBtn.ShowIcon = False
        Me.ChangPathBtn.Size = New System.Drawing.Size(94, 29)
        Me.ChangPathBtn.TabIndex = 145
        '
        'OpenPicPathBtn
        '
        Me.OpenPicPathBtn.ButtonIcon = Nothing
        Me.OpenPicPathBtn.Caption = "Open"
        Me.OpenPicPathBtn.LabHint = True
        Me.OpenPicPathBtn.Location = New System.Drawing.Point(378, 12)
        Me.OpenPicPathBtn.MouDisabled = Nothing
        Me.OpenPicPathBtn.MouDisabledB = Nothing
        Me.OpenPicPathBtn.MouMouseDown = Nothing
        Me.OpenPicPathBtn.MouMouseDownB = Nothing
        Me.OpenPicPathBtn.MouMouseOn = Nothing
        Me.OpenPicPathBtn.MouMouseOnB = Nothing
        Me.OpenPicPathBtn.MouNormal = Nothing
        Me.OpenPicPathBtn.MouNormalB = Nothing
        Me.OpenPicPathBtn.Name = "OpenPicPathBtn"
        Me.OpenPicPathBtn.SetTip = ""
        Me.OpenPicPathBtn.ShowCaption = True
        Me.OpenPicPathBtn.ShowIcon = False
        Me.OpenPicPathBtn.Size = New System.Drawing.Size(94, 29)
        Me.OpenPicPathBtn.TabIndex = 144
        '
        'PicPathTextBox
        '
        Me.PicPathTextBox.BackColor = System.Drawing.Color.White
        Me.PicPathTextBox.ForeColor = System.Drawing.SystemColors.GrayText
        Me.PicPathTextBox.Location = New System.Drawing.Point(124, 22)
        Me.PicPathTextBox.Name = "PicPathTextBox"
        Me.PicPathTextBox.ReadOnly = True
        Me.PicPathTextBox.Size = New System.Drawing.Size(171, 21)
        Me.PicPathTextBox.TabIndex = 143
        '
        'Format_Com
        '
        Me.Format_Com.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Format_Com.FormattingEnabled = True
        Me.Format_Com.Items.AddRange(New Object() {"jpg", "bmp", "png"})
        Me.Format_Com.Location = New System.Drawing.Point(156, 55)
        Me.Format_Com.Name = "Format_Com"
        Me.Format_Com.Size = New System.Drawing.Size(121, 20)
        Me.Format_Com.TabIndex = 142
        '
        'FormatLab
        '
        Me.FormatLab.BackColor = System.Drawing.Color.Transparent
        Me.FormatLab.Location = New System.Drawing.Point(20, 55)
        Me.FormatLab.Name = "FormatLab"
        Me.FormatLab.Size = New System.Drawing.Size(107, 12)
        Me.FormatLab.TabIndex = 141
        Me.FormatLab.Text = "Save picture format"
        Me.FormatLab.Visible = False
        '
        'PicPathLab
        '
        Me.PicPathLab.BackColor = System.Drawing.Color.Transparent
        Me.PicPathLab.Location = New System.Drawing.Point(20, 25)
        Me.PicPathLab.Name = "PicPathLab"
        Me.PicPathLab.Size = New System.Drawing.Size(107, 12)
        Me.PicPathLab.TabIndex = 140
        Me.PicPathLab.Text = "Save picture path"
        Me.PicPathLab.Visible = False
        '
        'MainImgae
        '
        Me.MainImgae.BackColor = System.Drawing.Color.Transparent
        Me.MainImgae.Location = New System.Drawing.Point(32, 48)
        Me.MainImgae.Name = "MainImgae"
        Me.MainImgae.Size = New System.Drawing.Size(100, 46)
        Me.MainImgae.TabIndex = 147
        Me.MainImgae.TabStop = False
        '
        'CancelBtn
        '
        Me.CancelBtn.ButtonIcon = Nothing
        Me.CancelBtn.Caption = "Cancel"
        Me.CancelBtn.LabHint = True
        Me.CancelBtn.Location = New System.Drawing.Point(629, 212)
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
        Me.CancelBtn.Size = New System.Drawing.Size(94, 29)
        Me.CancelBtn.TabIndex = 146
        '
        'OkBtn
        '
        Me.OkBtn.ButtonIcon = Nothing
        Me.OkBtn.Caption = "Ok"
        Me.OkBtn.LabHint = True
        Me.OkBtn.Location = New System.Drawing.Point(629, 165)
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
        Me.OkBtn.Size = New System.Drawing.Size(94, 29)
        Me.OkBtn.TabIndex = 145
        '
        'FormatBtn
        '
        Me.FormatBtn.BackColor = System.Drawing.Color.Transparent
        Me.FormatBtn.ButtonIcon = Nothing
        Me.FormatBtn.Caption = "FormatBtn"
        Me.FormatBtn.LabHint = True
        Me.FormatBtn.Location = New System.Drawing.Point(270, 109)
        Me.FormatBtn.MouDisabled = Nothing
        Me.FormatBtn.MouDisabledB = Nothing
        Me.FormatBtn.MouMouseDown = Nothing
        Me.FormatBtn.MouMouseDownB = Nothing
        Me.FormatBtn.MouMouseOn = Nothing
        Me.FormatBtn.MouMouseOnB = Nothing
        Me.FormatBtn.MouNormal = Nothing
        Me.FormatBtn.MouNormalB = Nothing
        Me.FormatBtn.Name = "FormatBtn"
        Me.FormatBtn.SetTip = ""
        Me.FormatBtn.ShowCaption = True
        Me.FormatBtn.ShowIcon = False
        Me.FormatBtn.Size = New System.Drawing.Size(113, 23)
        Me.FormatBtn.TabIndex = 137
        '
        'GeneralBtn
        '
        Me.GeneralBtn.BackColor = System.Drawing.Color.Transparent
        Me.GeneralBtn.ButtonIcon = Nothing
        Me.GeneralBtn.Caption = "GeneralBtn"
        Me.GeneralBtn.LabHint = True
        Me.GeneralBtn.Location = New System.Drawing.Point(133, 109)
        Me.GeneralBtn.MouDisabled = Nothing
        Me.GeneralBtn.MouDisabledB = Nothing
        Me.GeneralBtn.MouMouseDown = Nothing
        Me.GeneralBtn.MouMouseDownB = Nothing
        Me.GeneralBtn.MouMouseOn = Nothing
        Me.GeneralBtn.MouMouseOnB = Nothing
        Me.GeneralBtn.MouNormal = Nothing
        Me.GeneralBtn.MouNormalB = Nothing
        Me.GeneralBtn.Name = "GeneralBtn"
        Me.GeneralBtn.SetTip = ""
        Me.GeneralBtn.ShowCaption = True
        Me.GeneralBtn.ShowIcon = False
        Me.GeneralBtn.Size = New System.Drawing.Size(91, 23)
        Me.GeneralBtn.TabIndex = 136
        '
        'ExitBtn
        '
        Me.ExitBtn.BackColor = System.Drawing.Color.Transparent
        Me.ExitBtn.ButtonIcon = Nothing
        Me.ExitBtn.Caption = "ExitBtn"
        Me.ExitBtn.LabHint = True
        Me.ExitBtn.Location = New System.Drawing.Point(750, 11)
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
        Me.ExitBtn.Size = New System.Drawing.Size(50, 23)
        Me.ExitBtn.TabIndex = 134
        '
        'OptionForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(812, 444)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.OkBtn)
        Me.Controls.Add(Me.FormatPan)
        Me.Controls.Add(Me.GeneralPan)
        Me.Controls.Add(Me.FormatBtn)
        Me.Controls.Add(Me.GeneralBtn)
        Me.Controls.Add(Me.TitleLab)
        Me.Controls.Add(Me.ExitBtn)
        Me.Controls.Add(Me.MainImgae)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "OptionForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "OptionForm"
        Me.GeneralPan.ResumeLayout(False)
        Me.FormatPan.ResumeLayout(False)
        Me.FormatPan.PerformLayout()
        CType(Me.MainImgae, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents TitleLab As System.Windows.Forms.Label
    Private WithEvents ExitBtn As VideoConverter.Controls.XuImageButton
    Private WithEvents GeneralBtn As VideoConverter.Controls.XuImageButton
    Private WithEvents FormatBtn As VideoConverter.Controls.XuImageButton
    Private GeneralPan As System.Windows.Forms.Panel
    Private SkinLab As System.Windows.Forms.Label
    Private LanguageLab As System.Windows.Forms.Label
    Private Skin_Com As System.Windows.Forms.ComboBox
    Private Lang_Com As System.Windows.Forms.ComboBox
    Private FormatPan As System.Windows.Forms.Panel
    Private FormatLab As System.Windows.Forms.Label
    Private PicPathLab As System.Windows.Forms.Label
    Private Format_Com As System.Windows.Forms.ComboBox
    Private PicPathTextBox As System.Windows.Forms.TextBox
    Private WithEvents OpenPicPathBtn As VideoConverter.Controls.XuImageButton
    Private WithEvents ChangPathBtn As VideoConverter.Controls.XuImageButton

    Private SelectPathDialog As System.Windows.Forms.FolderBrowserDialog
    Private WithEvents MainImgae As System.Windows.Forms.PictureBox
    Private WithEvents CancelBtn As VideoConverter.Controls.XuImageButton
    Private WithEvents OkBtn As VideoConverter.Controls.XuImageButton

End Class
End Namespace
