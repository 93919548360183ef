Namespace VideoConverter
Partial Class PropertForm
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

	Private Sub InitializeComponent()
		Me.TitleLab = New System.Windows.Forms.Label()
		Me.ExitBtn = New VideoConverter.Controls.XuImageButton()
		Me.MainImage = New System.Windows.Forms.PictureBox()
		Me.Name_Lab = New System.Windows.Forms.Label()
		Me.Length_Lab = New System.Windows.Forms.Label()
		Me.Resolution_Lab = New System.Windows.Forms.Label()
		Me.Vdeo_Vitrate_Lab = New System.Windows.Forms.Label()
		Me.Frame_Lab = New System.Windows.Forms.Label()
		Me.Sample_Lab = New System.Windows.Forms.Label()
		Me.Channel_Lab = New System.Windows.Forms.Label()
		Me.Audio_Bitrate_Lab = New System.Windows.Forms.Label()
		Me.Ok_Btn = New VideoConverter.Controls.XuImageButton()
		Me.Resolution_Edt = New System.Windows.Forms.TextBox()
		Me.Vdeo_Vitrate_Edt = New System.Windows.Forms.TextBox()
		Me.Frame_Edt = New System.Windows.Forms.TextBox()
		Me.Sample_Edt = New System.Windows.Forms.TextBox()
		Me.Channel_Edt = New System.Windows.Forms.TextBox()
		Me.Audio_Bitrate_Edt = New System.Windows.Forms.TextBox()
		Me.NameVal_Lab = New System.Windows.Forms.Label()
		Me.LengthVal_Lab = New System.Windows.Forms.Label()
		Me.VideoEncoderLab = New System.Windows.Forms.Label()
		Me.AudioEncoderLab = New System.Windows.Forms.Label()
		Me.VideoEncoderText = New System.Windows.Forms.TextBox()
		Me.AudioEncoderText = New System.Windows.Forms.TextBox()
		CType(Me.MainImage, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'TitleLab
		'
		Me.TitleLab.AutoSize = True
		Me.TitleLab.BackColor = System.Drawing.Color.Transparent
		Me.TitleLab.Location = New System.Drawing.Point(12, 11)
		Me.TitleLab.Name = "TitleLab"
		Me.TitleLab.Size = New System.Drawing.Size(53, 12)
		Me.TitleLab.TabIndex = 135
		Me.TitleLab.Text = "TitleLab"
		Me.TitleLab.Visible = False
		'
		'ExitBtn
		'
		Me.ExitBtn.BackColor = System.Drawing.Color.Transparent
		Me.ExitBtn.ButtonIcon = Nothing
		Me.ExitBtn.Caption = "ExitBtn"
		Me.ExitBtn.LabHint = True
		Me.ExitBtn.Location = New System.Drawing.Point(397, 11)
		Me.ExitBtn.MouDisabled = Nothing
		Me.ExitBtn.MouDisabledB = Nothing
		Me.ExitBtn.MouMouseDown = Nothing
		Me.ExitBtn.MouMouseDownB = Nothing
		Me.ExitBtn.MouMouseOn = Nothing
		Me.ExitBtn.MouMouseOnB = Nothing
		Me.ExitBtn.MouNormal = Nothing
		Me.ExitBtn.MouNormalB = Nothing
		Me.ExitBtn.Name = "ExitBtn"
		Me.ExitBtn.Selected = False
		Me.ExitBtn.SelectedImage = Nothing
		Me.ExitBtn.SetTip = ""
		Me.ExitBtn.ShowCaption = True
		Me.ExitBtn.ShowIcon = False
		Me.ExitBtn.Size = New System.Drawing.Size(50, 23)
		Me.ExitBtn.TabIndex = 134
		Me.ExitBtn.TextMove = True
		'
		'MainImage
		'
		Me.MainImage.BackColor = System.Drawing.Color.Transparent
		Me.MainImage.Location = New System.Drawing.Point(302, 42)
		Me.MainImage.Name = "MainImage"
		Me.MainImage.Size = New System.Drawing.Size(100, 46)
		Me.MainImage.TabIndex = 136
		Me.MainImage.TabStop = False
		'
		'Name_Lab
		'
		Me.Name_Lab.BackColor = System.Drawing.Color.Transparent
		Me.Name_Lab.Location = New System.Drawing.Point(70, 55)
		Me.Name_Lab.Name = "Name_Lab"
		Me.Name_Lab.Size = New System.Drawing.Size(58, 12)
		Me.Name_Lab.TabIndex = 137
		Me.Name_Lab.Text = "Name"
		Me.Name_Lab.Visible = False
		'
		'Length_Lab
		'
		Me.Length_Lab.BackColor = System.Drawing.Color.Transparent
		Me.Length_Lab.Location = New System.Drawing.Point(70, 77)
		Me.Length_Lab.Name = "Length_Lab"
		Me.Length_Lab.Size = New System.Drawing.Size(58, 12)
		Me.Length_Lab.TabIndex = 138
		Me.Length_Lab.Text = "Length"
		Me.Length_Lab.Visible = False
		'
		'Resolution_Lab
		'
		Me.Resolution_Lab.BackColor = System.Drawing.Color.Transparent
		Me.Resolution_Lab.Location = New System.Drawing.Point(54, 151)
		Me.Resolution_Lab.Name = "Resolution_Lab"
		Me.Resolution_Lab.Size = New System.Drawing.Size(113, 12)
		Me.Resolution_Lab.TabIndex = 143
		Me.Resolution_Lab.Text = "Resolution_Lab"
		Me.Resolution_Lab.Visible = False
		'
		'Vdeo_Vitrate_Lab
		'
		Me.Vdeo_Vitrate_Lab.BackColor = System.Drawing.Color.Transparent
		Me.Vdeo_Vitrate_Lab.Location = New System.Drawing.Point(45, 194)
		Me.Vdeo_Vitrate_Lab.Name = "Vdeo_Vitrate_Lab"
		Me.Vdeo_Vitrate_Lab.Size = New System.Drawing.Size(113, 12)
		Me.Vdeo_Vitrate_Lab.TabIndex = 144
		Me.Vdeo_Vitrate_Lab.Text = "Vdeo_Vitrate_Lab"
		Me.Vdeo_Vitrate_Lab.Visible = False
		'
		'Frame_Lab
		'
		Me.Frame_Lab.BackColor = System.Drawing.Color.Transparent
		Me.Frame_Lab.Location = New System.Drawing.Point(45, 174)
		Me.Frame_Lab.Name = "Frame_Lab"
		Me.Frame_Lab.Size = New System.Drawing.Size(113, 12)
		Me.Frame_Lab.TabIndex = 145
		Me.Frame_Lab.Text = "Frame_Lab"
		Me.Frame_Lab.Visible = False
		'
		'Sample_Lab
		'
		Me.Sample_Lab.BackColor = System.Drawing.Color.Transparent
		Me.Sample_Lab.Location = New System.Drawing.Point(252, 151)
		Me.Sample_Lab.Name = "Sample_Lab"
		Me.Sample_Lab.Size = New System.Drawing.Size(113, 12)
		Me.Sample_Lab.TabIndex = 146
		Me.Sample_Lab.Text = "Sample_Lab"
		Me.Sample_Lab.Visible = False
		'
		'Channel_Lab
		'
		Me.Channel_Lab.BackColor = System.Drawing.Color.Transparent
		Me.Channel_Lab.Location = New System.Drawing.Point(242, 175)
		Me.Channel_Lab.Name = "Channel_Lab"
		Me.Channel_Lab.Size = New System.Drawing.Size(110, 10)
		Me.Channel_Lab.TabIndex = 147
		Me.Channel_Lab.Text = "Channel_Lab"
		Me.Channel_Lab.Visible = False
		'
		'Audio_Bitrate_Lab
		'
		Me.Audio_Bitrate_Lab.BackColor = System.Drawing.Color.Transparent
		Me.Audio_Bitrate_Lab.Location = New System.Drawing.Point(240, 194)
		Me.Audio_Bitrate_Lab.Name = "Audio_Bitrate_Lab"
		Me.Audio_Bitrate_Lab.Size = New System.Drawing.Size(113, 12)
		Me.Audio_Bitrate_Lab.TabIndex = 148
		Me.Audio_Bitrate_Lab.Text = "Audio_Bitrate_Lab"
		Me.Audio_Bitrate_Lab.Visible = False
		'
		'Ok_Btn
		'
		Me.Ok_Btn.BackColor = System.Drawing.Color.Transparent
		Me.Ok_Btn.ButtonIcon = Nothing
		Me.Ok_Btn.Caption = "Ok_Btn"
		Me.Ok_Btn.LabHint = True
		Me.Ok_Btn.Location = New System.Drawing.Point(242, 271)
		Me.Ok_Btn.MouDisabled = Nothing
		Me.Ok_Btn.MouDisabledB = Nothing
		Me.Ok_Btn.MouMouseDown = Nothing
		Me.Ok_Btn.MouMouseDownB = Nothing
		Me.Ok_Btn.MouMouseOn = Nothing
		Me.Ok_Btn.MouMouseOnB = Nothing
		Me.Ok_Btn.MouNormal = Nothing
		Me.Ok_Btn.MouNormalB = Nothing
		Me.Ok_Btn.Name = "Ok_Btn"
		Me.Ok_Btn.Selected = False
		Me.Ok_Btn.SelectedImage = Nothing
		Me.Ok_Btn.SetTip = ""
		Me.Ok_Btn.ShowCaption = True
		Me.Ok_Btn.ShowIcon = False
		Me.Ok_Btn.Size = New System.Drawing.Size(50, 23)
		Me.Ok_Btn.TabIndex = 149
		Me.Ok_Btn.TextMove = True
		'
		'Resolution_Edt
		'
		Me.Resolution_Edt.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.Resolution_Edt.Location = New System.Drawing.Point(146, 151)
		Me.Resolution_Edt.Name = "Resolution_Edt"
		Me.Resolution_Edt.ReadOnly = True
		Me.Resolution_Edt.Size = New System.Drawing.Size(100, 14)
		Me.Resolution_Edt.TabIndex = 150
		Me.Resolution_Edt.Text = "0"
		'
		'Vdeo_Vitrate_Edt
		'
		Me.Vdeo_Vitrate_Edt.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.Vdeo_Vitrate_Edt.Location = New System.Drawing.Point(142, 194)
		Me.Vdeo_Vitrate_Edt.Name = "Vdeo_Vitrate_Edt"
		Me.Vdeo_Vitrate_Edt.ReadOnly = True
		Me.Vdeo_Vitrate_Edt.Size = New System.Drawing.Size(100, 14)
		Me.Vdeo_Vitrate_Edt.TabIndex = 151
		Me.Vdeo_Vitrate_Edt.Text = "0"
		'
		'Frame_Edt
		'
		Me.Frame_Edt.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.Frame_Edt.Location = New System.Drawing.Point(146, 174)
		Me.Frame_Edt.Name = "Frame_Edt"
		Me.Frame_Edt.ReadOnly = True
		Me.Frame_Edt.Size = New System.Drawing.Size(100, 14)
		Me.Frame_Edt.TabIndex = 152
		Me.Frame_Edt.Text = "0"
		'
		'Sample_Edt
		'
		Me.Sample_Edt.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.Sample_Edt.Location = New System.Drawing.Point(330, 151)
		Me.Sample_Edt.Name = "Sample_Edt"
		Me.Sample_Edt.ReadOnly = True
		Me.Sample_Edt.Size = New System.Drawing.Size(100, 14)
		Me.Sample_Edt.TabIndex = 153
		Me.Sample_Edt.Text = "0"
		'
		'Channel_Edt
		'
		Me.Channel_Edt.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.Channel_Edt.Location = New System.Drawing.Point(330, 175)
		Me.Channel_Edt.Name = "Channel_Edt"
		Me.Channel_Edt.ReadOnly = True
		Me.Channel_Edt.Size = New System.Drawing.Size(100, 14)
		Me.Channel_Edt.TabIndex = 154
		Me.Channel_Edt.Text = "0"
		'
		'Audio_Bitrate_Edt
		'
		Me.Audio_Bitrate_Edt.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.Audio_Bitrate_Edt.Location = New System.Drawing.Point(347, 195)
		Me.Audio_Bitrate_Edt.Name = "Audio_Bitrate_Edt"
		Me.Audio_Bitrate_Edt.ReadOnly = True
		Me.Audio_Bitrate_Edt.Size = New System.Drawing.Size(100, 14)
		Me.Audio_Bitrate_Edt.TabIndex = 155
		Me.Audio_Bitrate_Edt.Text = "0"
		'
		'NameVal_Lab
		'
		Me.NameVal_Lab.AutoSize = True
		Me.NameVal_Lab.BackColor = System.Drawing.Color.Transparent
		Me.NameVal_Lab.Location = New System.Drawing.Point(134, 55)
		Me.NameVal_Lab.Name = "NameVal_Lab"
		Me.NameVal_Lab.Size = New System.Drawing.Size(71, 12)
		Me.NameVal_Lab.TabIndex = 156
		Me.NameVal_Lab.Text = "NameVal_Lab"
		'
		'LengthVal_Lab
		'
		Me.LengthVal_Lab.AutoSize = True
		Me.LengthVal_Lab.BackColor = System.Drawing.Color.Transparent
		Me.LengthVal_Lab.Location = New System.Drawing.Point(134, 76)
		Me.LengthVal_Lab.Name = "LengthVal_Lab"
		Me.LengthVal_Lab.Size = New System.Drawing.Size(83, 12)
		Me.LengthVal_Lab.TabIndex = 156
		Me.LengthVal_Lab.Text = "LengthVal_Lab"
		'
		'VideoEncoderLab
		'
		Me.VideoEncoderLab.BackColor = System.Drawing.Color.Transparent
		Me.VideoEncoderLab.Location = New System.Drawing.Point(45, 214)
		Me.VideoEncoderLab.Name = "VideoEncoderLab"
		Me.VideoEncoderLab.Size = New System.Drawing.Size(113, 12)
		Me.VideoEncoderLab.TabIndex = 144
		Me.VideoEncoderLab.Text = "VideoEncoderLab"
		Me.VideoEncoderLab.Visible = False
		'
		'AudioEncoderLab
		'
		Me.AudioEncoderLab.BackColor = System.Drawing.Color.Transparent
		Me.AudioEncoderLab.Location = New System.Drawing.Point(240, 214)
		Me.AudioEncoderLab.Name = "AudioEncoderLab"
		Me.AudioEncoderLab.Size = New System.Drawing.Size(113, 12)
		Me.AudioEncoderLab.TabIndex = 148
		Me.AudioEncoderLab.Text = "AudioEncoderLab"
		Me.AudioEncoderLab.Visible = False
		'
		'VideoEncoderText
		'
		Me.VideoEncoderText.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.VideoEncoderText.Location = New System.Drawing.Point(142, 214)
		Me.VideoEncoderText.Name = "VideoEncoderText"
		Me.VideoEncoderText.ReadOnly = True
		Me.VideoEncoderText.Size = New System.Drawing.Size(100, 14)
		Me.VideoEncoderText.TabIndex = 151
		Me.VideoEncoderText.Text = "0"
		'
		'AudioEncoderText
		'
		Me.AudioEncoderText.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.AudioEncoderText.Location = New System.Drawing.Point(347, 215)
		Me.AudioEncoderText.Name = "AudioEncoderText"
		Me.AudioEncoderText.ReadOnly = True
		Me.AudioEncoderText.Size = New System.Drawing.Size(100, 14)
		Me.AudioEncoderText.TabIndex = 155
		Me.AudioEncoderText.Text = "0"
		'
		'PropertForm
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(477, 317)
		Me.Controls.Add(Me.LengthVal_Lab)
		Me.Controls.Add(Me.NameVal_Lab)
		Me.Controls.Add(Me.AudioEncoderText)
		Me.Controls.Add(Me.Audio_Bitrate_Edt)
		Me.Controls.Add(Me.Channel_Edt)
		Me.Controls.Add(Me.Sample_Edt)
		Me.Controls.Add(Me.Frame_Edt)
		Me.Controls.Add(Me.VideoEncoderText)
		Me.Controls.Add(Me.Vdeo_Vitrate_Edt)
		Me.Controls.Add(Me.Resolution_Edt)
		Me.Controls.Add(Me.AudioEncoderLab)
		Me.Controls.Add(Me.Ok_Btn)
		Me.Controls.Add(Me.Audio_Bitrate_Lab)
		Me.Controls.Add(Me.Channel_Lab)
		Me.Controls.Add(Me.Sample_Lab)
		Me.Controls.Add(Me.VideoEncoderLab)
		Me.Controls.Add(Me.Frame_Lab)
		Me.Controls.Add(Me.Vdeo_Vitrate_Lab)
		Me.Controls.Add(Me.Resolution_Lab)
		Me.Controls.Add(Me.Length_Lab)
		Me.Controls.Add(Me.Name_Lab)
		Me.Controls.Add(Me.MainImage)
		Me.Controls.Add(Me.TitleLab)
		Me.Controls.Add(Me.ExitBtn)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
		Me.Name = "PropertForm"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "PropertForm"
		CType(Me.MainImage, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub

	Private WithEvents TitleLab As System.Windows.Forms.Label
	Private WithEvents ExitBtn As VideoConverter.Controls.XuImageButton
	Private WithEvents MainImage As System.Windows.Forms.PictureBox
	Private Name_Lab As System.Windows.Forms.Label
	Private Length_Lab As System.Windows.Forms.Label
	Private Resolution_Lab As System.Windows.Forms.Label
	Private Vdeo_Vitrate_Lab As System.Windows.Forms.Label
	Private Frame_Lab As System.Windows.Forms.Label
	Private Sample_Lab As System.Windows.Forms.Label
	Private Channel_Lab As System.Windows.Forms.Label
	Private Audio_Bitrate_Lab As System.Windows.Forms.Label
	Private WithEvents Ok_Btn As VideoConverter.Controls.XuImageButton
	Private Resolution_Edt As System.Windows.Forms.TextBox
	Private Vdeo_Vitrate_Edt As System.Windows.Forms.TextBox
	Private Frame_Edt As System.Windows.Forms.TextBox
	Private Sample_Edt As System.Windows.Forms.TextBox
	Private Channel_Edt As System.Windows.Forms.TextBox
	Private Audio_Bitrate_Edt As System.Windows.Forms.TextBox
	Private NameVal_Lab As System.Windows.Forms.Label
	Private LengthVal_Lab As System.Windows.Forms.Label
	Private VideoEncoderLab As System.Windows.Forms.Label
	Private AudioEncoderLab As System.Windows.Forms.Label
	Private VideoEncoderText As System.Windows.Forms.TextBox
	Private AudioEncoderText As System.Windows.Forms.TextBox

End Class
End Namespace
