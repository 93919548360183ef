Namespace VideoConverter
Partial Public Class SettingForm
    Inherits System.Windows.Forms.Form

#Region "Bind Component Events"

    Private WithEvents Default_Btn As VideoConverter.Controls.XuImageButton
    Private WithEvents ExitBtn As VideoConverter.Controls.XuImageButton
    Private WithEvents MainImage As System.Windows.Forms.PictureBox
    Private WithEvents pic_Resolution_lock As System.Windows.Forms.PictureBox
    Private WithEvents Resolution_SuiCom As System.Windows.Forms.ComboBox
    Private WithEvents SetCancel_Btn As VideoConverter.Controls.XuImageButton
    Private WithEvents SetOk_Btn As VideoConverter.Controls.XuImageButton
    Private WithEvents TitleLab As System.Windows.Forms.Label
    Private WithEvents txt_Resolution_x As System.Windows.Forms.TextBox
    Private WithEvents txt_Resolution_y As System.Windows.Forms.TextBox

#End Region

#Region "Controls Defined"

    Private AudioBitrate_SuiCom As System.Windows.Forms.ComboBox
    Private AudioBitrateLab As System.Windows.Forms.Label
    Private AudioChannel_SuiCom As System.Windows.Forms.ComboBox
    Private AudioChannelLab As System.Windows.Forms.Label
    Private AudioEncoder_SuiCom As System.Windows.Forms.ComboBox
    Private AudioEncoderLab As System.Windows.Forms.Label
    Private AudioPan As System.Windows.Forms.Panel
    Private VideoPan As System.Windows.Forms.Panel
    Private VideoBitrate_SuiCom As System.Windows.Forms.ComboBox
    Private VideoBitrateLab As System.Windows.Forms.Label
    Private FrameRate_SuiCom As System.Windows.Forms.ComboBox
    Private FrameRateLab As System.Windows.Forms.Label
    Private VideoEncoder_SuiCom As System.Windows.Forms.ComboBox
    Private VideoEncoderLab As System.Windows.Forms.Label
    Private ResolutionLab As System.Windows.Forms.Label
    Private SampleRateLab As System.Windows.Forms.Label
    Private SampleRate_SuiCom As System.Windows.Forms.ComboBox
    Private drmImageList1 As VideoConverter.CustContrls.DRMImageList
    Private components As System.ComponentModel.IContainer
    Private tip_pic_lock As System.Windows.Forms.ToolTip
    Private lab_Resolution_ As System.Windows.Forms.Label

#End Region

#Region "Windows 窗体设计器生成的代码"

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MainImage = New System.Windows.Forms.PictureBox()
        Me.TitleLab = New System.Windows.Forms.Label()
        Me.VideoBitrate_SuiCom = New System.Windows.Forms.ComboBox()
        Me.FrameRate_SuiCom = New System.Windows.Forms.ComboBox()
        Me.VideoEncoder_SuiCom = New System.Windows.Forms.ComboBox()
        Me.Resolution_SuiCom = New System.Windows.Forms.ComboBox()
        Me.VideoBitrateLab = New System.Windows.Forms.Label()
        Me.FrameRateLab = New System.Windows.Forms.Label()
        Me.VideoEncoderLab = New System.Windows.Forms.Label()
        Me.ResolutionLab = New System.Windows.Forms.Label()
        Me.AudioChannel_SuiCom = New System.Windows.Forms.ComboBox()
        Me.AudioBitrate_SuiCom = New System.Windows.Forms.ComboBox()
        Me.SampleRate_SuiCom = New System.Windows.Forms.ComboBox()
        Me.AudioEncoder_SuiCom = New System.Windows.Forms.ComboBox()
        Me.AudioChannelLab = New System.Windows.Forms.Label()
        Me.AudioBitrateLab = New System.Windows.Forms.Label()
        Me.SampleRateLab = New System.Windows.Forms.Label()
        Me.AudioEncoderLab = New System.Windows.Forms.Label()
        Me.VideoPan = New System.Windows.Forms.Panel()
        Me.lab_Resolution_ = New System.Windows.Forms.Label()
        Me.pic_Resolution_lock = New System.Windows.Forms.PictureBox()
        Me.txt_Resolution_y = New System.Windows.Forms.TextBox()
        Me.txt_Resolution_x = New System.Windows.Forms.TextBox()
        Me.AudioPan = New System.Windows.Forms.Panel()
        Me.tip_pic_lock = New System.Windows.Forms.ToolTip(Me.components)
        Me.drmImageList1 = New VideoConverter.CustContrls.DRMImageList()
        Me.SetCancel_Btn = New VideoConverter.Controls.XuImageButton()
        Me.SetOk_Btn = New VideoConverter.Controls.XuImageButton()
        Me.Default_Btn = New VideoConverter.Controls.XuImageButton()
        Me.ExitBtn = New VideoConverter.Controls.XuImageButton()
        CType(Me.MainImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.VideoPan.SuspendLayout()
        CType(Me.pic_Resolution_lock, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.AudioPan.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainImage
        '
        Me.MainImage.Location = New System.Drawing.Point(89, 9)
        Me.MainImage.Name = "MainImage"
        Me.MainImage.Size = New System.Drawing.Size(141, 14)
        Me.MainImage.TabIndex = 0
        Me.MainImage.TabStop = False
        '
        'TitleLab
        '
        Me.TitleLab.AutoSize = True
        Me.TitleLab.BackColor = System.Drawing.Color.Transparent
        Me.TitleLab.Location = New System.Drawing.Point(12, 11)
        Me.TitleLab.Name = "TitleLab"
        Me.TitleLab.Size = New System.Drawing.Size(53, 12)
        Me.TitleLab.TabIndex = 137
        Me.TitleLab.Text = "TitleLab"
        Me.TitleLab.Visible = False
        '
        'VideoBitrate_SuiCom
        '
        Me.VideoBitrate_SuiCom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.VideoBitrate_SuiCom.FormattingEnabled = True
        Me.VideoBitrate_SuiCom.Location = New System.Drawing.Point(258, 82)
        Me.VideoBitrate_SuiCom.Name = "VideoBitrate_SuiCom"
        Me.VideoBitrate_SuiCom.Size = New System.Drawing.Size(121, 20)
        Me.VideoBitrate_SuiCom.TabIndex = 164
        '
        'FrameRate_SuiCom
        '
        Me.FrameRate_SuiCom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FrameRate_SuiCom.FormattingEnabled = True
        Me.FrameRate_SuiCom.Location = New System.Drawing.Point(258, 54)
        Me.FrameRate_SuiCom.Name = "FrameRate_SuiCom"
        Me.FrameRate_SuiCom.Size = New System.Drawing.Size(121, 20)
        Me.FrameRate_SuiCom.TabIndex = 163
        '
        'VideoEncoder_SuiCom
        '
        Me.VideoEncoder_SuiCom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.VideoEncoder_SuiCom.FormattingEnabled = True
        Me.VideoEncoder_SuiCom.Location = New System.Drawing.Point(83, 82)
        Me.VideoEncoder_SuiCom.Name = "VideoEncoder_SuiCom"
        Me.VideoEncoder_SuiCom.Size = New System.Drawing.Size(121, 20)
        Me.VideoEncoder_SuiCom.TabIndex = 162
        '
        'Resolution_SuiCom
        '
        Me.Resolution_SuiCom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Resolution_SuiCom.FormattingEnabled = True
        Me.Resolution_SuiCom.Location = New System.Drawing.Point(83, 54)
        Me.Resolution_SuiCom.Name = "Resolution_SuiCom"
        Me.Resolution_SuiCom.Size = New System.Drawing.Size(121, 20)
        Me.Resolution_SuiCom.TabIndex = 161
        '
        'VideoBitrateLab
        '
        Me.VideoBitrateLab.AutoSize = True
        Me.VideoBitrateLab.BackColor = System.Drawing.Color.Transparent
        Me.VideoBitrateLab.Location = New System.Drawing.Point(210, 82)
        Me.VideoBitrateLab.Name = "VideoBitrateLab"
        Me.VideoBitrateLab.Size = New System.Drawing.Size(47, 12)
        Me.VideoBitrateLab.TabIndex = 160
        Me.VideoBitrateLab.Text = "Setting"
        Me.VideoBitrateLab.Visible = False
        '
        'FrameRateLab
        '
        Me.FrameRateLab.AutoSize = True
        Me.FrameRateLab.BackColor = System.Drawing.Color.Transparent
        Me.FrameRateLab.Location = New System.Drawing.Point(210, 62)
        Me.FrameRateLab.Name = "FrameRateLab"
        Me.FrameRateLab.Size = New System.Drawing.Size(47, 12)
        Me.FrameRateLab.TabIndex = 159
        Me.FrameRateLab.Text = "Setting"
        Me.FrameRateLab.Visible = False
        '
        'VideoEncoderLab
        '
        Me.VideoEncoderLab.AutoSize = True
        Me.VideoEncoderLab.BackColor = System.Drawing.Color.Transparent
        Me.VideoEncoderLab.Location = New System.Drawing.Point(30, 82)
        Me.VideoEncoderLab.Name = "VideoEncoderLab"
        Me.VideoEncoderLab.Size = New System.Drawing.Size(47, 12)
        Me.VideoEncoderLab.TabIndex = 158
        Me.VideoEncoderLab.Text = "Setting"
        Me.VideoEncoderLab.Visible = False
        '
        'ResolutionLab
        '
        Me.ResolutionLab.AutoSize = True
        Me.ResolutionLab.BackColor = System.Drawing.Color.Transparent
        Me.ResolutionLab.Location = New System.Drawing.Point(30, 62)
        Me.ResolutionLab.Name = "ResolutionLab"
        Me.ResolutionLab.Size = New System.Drawing.Size(47, 12)
        Me.ResolutionLab.TabIndex = 157
        Me.ResolutionLab.Text = "Setting"
        Me.ResolutionLab.Visible = False
        '
        'AudioChannel_SuiCom
        '
        Me.AudioChannel_SuiCom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AudioChannel_SuiCom.FormattingEnabled = True
        Me.AudioChannel_SuiCom.Location = New System.Drawing.Point(267, 64)
        Me.AudioChannel_SuiCom.Name = "AudioChannel_SuiCom"
        Me.AudioChannel_SuiCom.Size = New System.Drawing.Size(121, 20)
        Me.AudioChannel_SuiCom.TabIndex = 168
        '
        'AudioBitrate_SuiCom
        '
        Me.AudioBitrate_SuiCom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AudioBitrate_SuiCom.FormattingEnabled = True
        Me.AudioBitrate_SuiCom.Location = New System.Drawing.Point(267, 36)
        Me.AudioBitrate_SuiCom.Name = "AudioBitrate_SuiCom"
        Me.AudioBitrate_SuiCom.Size = New System.Drawing.Size(121, 20)
        Me.AudioBitrate_SuiCom.TabIndex = 167
        '
        'SampleRate_SuiCom
        '
        Me.SampleRate_SuiCom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SampleRate_SuiCom.FormattingEnabled = True
        Me.SampleRate_SuiCom.Location = New System.Drawing.Point(92, 64)
        Me.SampleRate_SuiCom.Name = "SampleRate_SuiCom"
        Me.SampleRate_SuiCom.Size = New System.Drawing.Size(121, 20)
        Me.SampleRate_SuiCom.TabIndex = 166
        '
        'AudioEncoder_SuiCom
        '
        Me.AudioEncoder_SuiCom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AudioEncoder_SuiCom.FormattingEnabled = True
        Me.AudioEncoder_SuiCom.Location = New System.Drawing.Point(92, 36)
        Me.AudioEncoder_SuiCom.Name = "AudioEncoder_SuiCom"
        Me.AudioEncoder_SuiCom.Size = New System.Drawing.Size(121, 20)
        Me.AudioEncoder_SuiCom.TabIndex = 165
        '
        'AudioChannelLab
        '
        Me.AudioChannelLab.AutoSize = True
        Me.AudioChannelLab.BackColor = System.Drawing.Color.Transparent
        Me.AudioChannelLab.Location = New System.Drawing.Point(219, 69)
        Me.AudioChannelLab.Name = "AudioChannelLab"
        Me.AudioChannelLab.Size = New System.Drawing.Size(47, 12)
        Me.AudioChannelLab.TabIndex = 164
        Me.AudioChannelLab.Text = "Setting"
        Me.AudioChannelLab.Visible = False
        '
        'AudioBitrateLab
        '
        Me.AudioBitrateLab.AutoSize = True
        Me.AudioBitrateLab.BackColor = System.Drawing.Color.Transparent
        Me.AudioBitrateLab.Location = New System.Drawing.Point(219, 39)
        Me.AudioBitrateLab.Name = "AudioBitrateLab"
        Me.AudioBitrateLab.Size = New System.Drawing.Size(47, 12)
        Me.AudioBitrateLab.TabIndex = 163
        Me.AudioBitrateLab.Text = "Setting"
        Me.AudioBitrateLab.Visible = False
        '
        'SampleRateLab
        '
        Me.SampleRateLab.AutoSize = True
        Me.SampleRateLab.BackColor = System.Drawing.Color.Transparent
        Me.SampleRateLab.Location = New System.Drawing.Point(39, 64)
        Me.SampleRateLab.Name = "SampleRateLab"
        Me.SampleRateLab.Size = New System.Drawing.Size(47, 12)
        Me.SampleRateLab.TabIndex = 162
        Me.SampleRateLab.Text = "Setting"
        Me.SampleRateLab.Visible = False
        '
        'AudioEncoderLab
        '
        Me.AudioEncoderLab.AutoSize = True
        Me.AudioEncoderLab.BackColor = System.Drawing.Color.Transparent
        Me.AudioEncoderLab.Location = New System.Drawing.Point(39, 44)
        Me.AudioEncoderLab.Name = "AudioEncoderLab"
        Me.AudioEncoderLab.Size = New System.Drawing.Size(47, 12)
        Me.AudioEncoderLab.TabIndex = 161
        Me.AudioEncoderLab.Text = "Setting"
        Me.AudioEncoderLab.Visible = False
        '
        'VideoPan
        '
        Me.VideoPan.BackColor = System.Drawing.Color.Transparent
        Me.VideoPan.Controls.Add(Me.lab_Resolution_)
        Me.VideoPan.Controls.Add(Me.pic_Resolution_lock)
        Me.VideoPan.Controls.Add(Me.txt_Resolution_y)
        Me.VideoPan.Controls.Add(Me.txt_Resolution_x)
        Me.VideoPan.Controls.Add(Me.Resolution_SuiCom)
        Me.VideoPan.Controls.Add(Me.ResolutionLab)
        Me.VideoPan.Controls.Add(Me.VideoBitrate_SuiCom)
        Me.VideoPan.Controls.Add(Me.VideoEncoderLab)
        Me.VideoPan.Controls.Add(Me.FrameRateLab)
        Me.VideoPan.Controls.Add(Me.VideoBitrateLab)
        Me.VideoPan.Controls.Add(Me.FrameRate_SuiCom)
        Me.VideoPan.Controls.Add(Me.VideoEncoder_SuiCom)
        Me.VideoPan.Location = New System.Drawing.Point(38, 81)
        Me.VideoPan.Name = "VideoPan"
        Me.VideoPan.Size = New System.Drawing.Size(390, 141)
        Me.VideoPan.TabIndex = 169
        '
        'lab_Resolution_
        '
        Me.lab_Resolution_.AutoSize = True
        Me.lab_Resolution_.Location = New System.Drawing.Point(189, 27)
        Me.lab_Resolution_.Name = "lab_Resolution_"
        Me.lab_Resolution_.Size = New System.Drawing.Size(41, 12)
        Me.lab_Resolution_.TabIndex = 167
        Me.lab_Resolution_.Text = "label1"
        '
        'pic_Resolution_lock
        '
        Me.pic_Resolution_lock.BackColor = System.Drawing.Color.Transparent
        Me.pic_Resolution_lock.Location = New System.Drawing.Point(318, 12)
        Me.pic_Resolution_lock.Name = "pic_Resolution_lock"
        Me.pic_Resolution_lock.Size = New System.Drawing.Size(16, 36)
        Me.pic_Resolution_lock.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pic_Resolution_lock.TabIndex = 166
        Me.pic_Resolution_lock.TabStop = False
        '
        'txt_Resolution_y
        '
        Me.txt_Resolution_y.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_Resolution_y.Location = New System.Drawing.Point(212, 18)
        Me.txt_Resolution_y.MaxLength = 4
        Me.txt_Resolution_y.Multiline = True
        Me.txt_Resolution_y.Name = "txt_Resolution_y"
        Me.txt_Resolution_y.Size = New System.Drawing.Size(100, 21)
        Me.txt_Resolution_y.TabIndex = 165
        Me.txt_Resolution_y.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txt_Resolution_x
        '
        Me.txt_Resolution_x.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_Resolution_x.Location = New System.Drawing.Point(83, 18)
        Me.txt_Resolution_x.MaxLength = 4
        Me.txt_Resolution_x.Multiline = True
        Me.txt_Resolution_x.Name = "txt_Resolution_x"
        Me.txt_Resolution_x.Size = New System.Drawing.Size(100, 21)
        Me.txt_Resolution_x.TabIndex = 165
        Me.txt_Resolution_x.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'AudioPan
        '
        Me.AudioPan.BackColor = System.Drawing.Color.Transparent
        Me.AudioPan.Controls.Add(Me.AudioEncoder_SuiCom)
        Me.AudioPan.Controls.Add(Me.AudioEncoderLab)
        Me.AudioPan.Controls.Add(Me.AudioChannel_SuiCom)
        Me.AudioPan.Controls.Add(Me.SampleRateLab)
        Me.AudioPan.Controls.Add(Me.AudioBitrate_SuiCom)
        Me.AudioPan.Controls.Add(Me.AudioBitrateLab)
        Me.AudioPan.Controls.Add(Me.SampleRate_SuiCom)
        Me.AudioPan.Controls.Add(Me.AudioChannelLab)
        Me.AudioPan.Location = New System.Drawing.Point(35, 244)
        Me.AudioPan.Name = "AudioPan"
        Me.AudioPan.Size = New System.Drawing.Size(445, 115)
        Me.AudioPan.TabIndex = 170
        '
        'tip_pic_lock
        '
        Me.tip_pic_lock.AutomaticDelay = 200
        Me.tip_pic_lock.AutoPopDelay = 5000
        Me.tip_pic_lock.InitialDelay = 200
        Me.tip_pic_lock.ReshowDelay = 40
        '
        'drmImageList1
        '
        Me.drmImageList1.BackColor = System.Drawing.Color.DarkRed
        Me.drmImageList1.Location = New System.Drawing.Point(275, 12)
        Me.drmImageList1.Name = "drmImageList1"
        Me.drmImageList1.Size = New System.Drawing.Size(75, 23)
        Me.drmImageList1.TabIndex = 171
        Me.drmImageList1.Text = "drmImageList1"
        Me.drmImageList1.Visible = False
        '
        'SetCancel_Btn
        '
        Me.SetCancel_Btn.BackColor = System.Drawing.Color.Transparent
        Me.SetCancel_Btn.ButtonIcon = Nothing
        Me.SetCancel_Btn.Caption = "SetCancel_Btn"
        Me.SetCancel_Btn.LabHint = True
        Me.SetCancel_Btn.Location = New System.Drawing.Point(372, 417)
        Me.SetCancel_Btn.MouDisabled = Nothing
        Me.SetCancel_Btn.MouDisabledB = Nothing
        Me.SetCancel_Btn.MouMouseDown = Nothing
        Me.SetCancel_Btn.MouMouseDownB = Nothing
        Me.SetCancel_Btn.MouMouseOn = Nothing
        Me.SetCancel_Btn.MouMouseOnB = Nothing
        Me.SetCancel_Btn.MouNormal = Nothing
        Me.SetCancel_Btn.MouNormalB = Nothing
        Me.SetCancel_Btn.Name = "SetCancel_Btn"
        Me.SetCancel_Btn.SetTip = ""
        Me.SetCancel_Btn.ShowCaption = True
        Me.SetCancel_Btn.ShowIcon = False
        Me.SetCancel_Btn.Size = New System.Drawing.Size(90, 23)
        Me.SetCancel_Btn.TabIndex = 150
        '
        'SetOk_Btn
        '
        Me.SetOk_Btn.BackColor = System.Drawing.Color.Transparent
        Me.SetOk_Btn.ButtonIcon = Nothing
        Me.SetOk_Btn.Caption = "SetOk_Btn"
        Me.SetOk_Btn.LabHint = True
        Me.SetOk_Btn.Location = New System.Drawing.Point(288, 420)
        Me.SetOk_Btn.MouDisabled = Nothing
        Me.SetOk_Btn.MouDisabledB = Nothing
        Me.SetOk_Btn.MouMouseDown = Nothing
        Me.SetOk_Btn.MouMouseDownB = Nothing
        Me.SetOk_Btn.MouMouseOn = Nothing
        Me.SetOk_Btn.MouMouseOnB = Nothing
        Me.SetOk_Btn.MouNormal = Nothing
        Me.SetOk_Btn.MouNormalB = Nothing
        Me.SetOk_Btn.Name = "SetOk_Btn"
        Me.SetOk_Btn.SetTip = ""
        Me.SetOk_Btn.ShowCaption = True
        Me.SetOk_Btn.ShowIcon = False
        Me.SetOk_Btn.Size = New System.Drawing.Size(76, 23)
        Me.SetOk_Btn.TabIndex = 149
        '
        'Default_Btn
        '
        Me.Default_Btn.BackColor = System.Drawing.Color.Transparent
        Me.Default_Btn.ButtonIcon = Nothing
        Me.Default_Btn.Caption = "Default"
        Me.Default_Btn.LabHint = True
        Me.Default_Btn.Location = New System.Drawing.Point(204, 417)
        Me.Default_Btn.MouDisabled = Nothing
        Me.Default_Btn.MouDisabledB = Nothing
        Me.Default_Btn.MouMouseDown = Nothing
        Me.Default_Btn.MouMouseDownB = Nothing
        Me.Default_Btn.MouMouseOn = Nothing
        Me.Default_Btn.MouMouseOnB = Nothing
        Me.Default_Btn.MouNormal = Nothing
        Me.Default_Btn.MouNormalB = Nothing
        Me.Default_Btn.Name = "Default_Btn"
        Me.Default_Btn.SetTip = ""
        Me.Default_Btn.ShowCaption = True
        Me.Default_Btn.ShowIcon = False
        Me.Default_Btn.Size = New System.Drawing.Size(50, 23)
        Me.Default_Btn.TabIndex = 148
        '
        'ExitBtn
        '
        Me.ExitBtn.BackColor = System.Drawing.Color.Transparent
        Me.ExitBtn.ButtonIcon = Nothing
        Me.ExitBtn.Caption = "ExitBtn"
        Me.ExitBtn.LabHint = True
        Me.ExitBtn.Location = New System.Drawing.Point(430, 12)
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
        Me.ExitBtn.TabIndex = 136
        '
        'SettingForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(492, 453)
        Me.Controls.Add(Me.drmImageList1)
        Me.Controls.Add(Me.AudioPan)
        Me.Controls.Add(Me.VideoPan)
        Me.Controls.Add(Me.SetCancel_Btn)
        Me.Controls.Add(Me.SetOk_Btn)
        Me.Controls.Add(Me.Default_Btn)
        Me.Controls.Add(Me.TitleLab)
        Me.Controls.Add(Me.ExitBtn)
        Me.Controls.Add(Me.MainImage)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "SettingForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SettingForm"
        CType(Me.MainImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.VideoPan.ResumeLayout(False)
        Me.VideoPan.PerformLayout()
        CType(Me.pic_Resolution_lock, System.ComponentModel.ISupportInitialize).EndInit()
        Me.AudioPan.ResumeLayout(False)
        Me.AudioPan.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
End Namespace
