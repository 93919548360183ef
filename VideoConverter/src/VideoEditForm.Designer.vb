Namespace VideoConverter
Partial Class VideoEditForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TitleLab = New System.Windows.Forms.Label()
        Me.TabCropPanel = New System.Windows.Forms.Panel()
        Me.ViewTypesBox = New System.Windows.Forms.ComboBox()
        Me.BottomNum = New System.Windows.Forms.NumericUpDown()
        Me.TopNum = New System.Windows.Forms.NumericUpDown()
        Me.RightNum = New System.Windows.Forms.NumericUpDown()
        Me.LeftNum = New System.Windows.Forms.NumericUpDown()
        Me.ZoomLab = New System.Windows.Forms.Label()
        Me.BottomLab = New System.Windows.Forms.Label()
        Me.TopLab = New System.Windows.Forms.Label()
        Me.RightLab = New System.Windows.Forms.Label()
        Me.LeftLab = New System.Windows.Forms.Label()
        Me.CropResetBtn = New VideoConverter.Controls.XuImageButton()
        Me.TabEffectPanel = New System.Windows.Forms.Panel()
        Me.EffectSaturation_Track = New VideoConverter.Controls.PlayProgressBar()
        Me.EffectContrast_Track = New VideoConverter.Controls.PlayProgressBar()
        Me.EffectBright_Track = New VideoConverter.Controls.PlayProgressBar()
        Me.EffectBox = New System.Windows.Forms.ComboBox()
        Me.EffectLab = New System.Windows.Forms.Label()
        Me.SaturationLab = New System.Windows.Forms.Label()
        Me.ContrastLab = New System.Windows.Forms.Label()
        Me.BrightLab = New System.Windows.Forms.Label()
        Me.EffectResetBtn = New VideoConverter.Controls.XuImageButton()
        Me.DepthLab = New System.Windows.Forms.Label()
        Me.OutputPanel = New System.Windows.Forms.Panel()
        Me.MainImage = New System.Windows.Forms.PictureBox()
        Me.PlayerTimeLab = New System.Windows.Forms.Label()
        Me.StartTimer = New System.Windows.Forms.Timer(Me.components)
        Me.Tab3DEffectPanel = New System.Windows.Forms.Panel()
        Me.EffectLab_3d = New System.Windows.Forms.Label()
        Me.EffectDepth_Track = New VideoConverter.Controls.PlayProgressBar()
        Me.EffectBox_3d = New VideoConverter.CustContrls.NewCombobox()
        Me.btn_effectReset3D = New VideoConverter.Controls.XuImageButton()
        Me.TabAudioEffectPanel = New System.Windows.Forms.Panel()
        Me.VolumeValueLab = New System.Windows.Forms.Label()
        Me.ShowFadeOutLab = New System.Windows.Forms.Label()
        Me.ShowFadeInLab = New System.Windows.Forms.Label()
        Me.SetFadeOutDownBtn = New VideoConverter.Controls.XuImageButton()
        Me.SetFadeOutUpBtn = New VideoConverter.Controls.XuImageButton()
        Me.SetFadeInDownBtn = New VideoConverter.Controls.XuImageButton()
        Me.SetFadeInUpBtn = New VideoConverter.Controls.XuImageButton()
        Me.ShowFadeOutPic = New System.Windows.Forms.PictureBox()
        Me.ShowFadeInPic = New System.Windows.Forms.PictureBox()
        Me.btn_addVol = New VideoConverter.Controls.XuImageButton()
        Me.btn_subVol = New VideoConverter.Controls.XuImageButton()
        Me.VolumeFadeOut_Track = New VideoConverter.Controls.PlayProgressBar()
        Me.VolumeFadeIn_Track = New VideoConverter.Controls.PlayProgressBar()
        Me.VolumeFadeInLab = New System.Windows.Forms.Label()
        Me.VolumeFadeOutLab = New System.Windows.Forms.Label()
        Me.Volume_Track = New VideoConverter.Controls.PlayProgressBar()
        Me.VolumeLab = New System.Windows.Forms.Label()
        Me.btn_audioReset = New VideoConverter.Controls.XuImageButton()
        Me.pic_playaudio = New System.Windows.Forms.PictureBox()
        Me.TabWatermarkPanel = New System.Windows.Forms.Panel()
        Me.WaterText = New System.Windows.Forms.TextBox()
        Me.ApplytoallBtn = New VideoConverter.Controls.XuImageButton()
        Me.TransparencyNumLab = New System.Windows.Forms.Label()
        Me.WaterFontBtn = New VideoConverter.Controls.XuImageButton()
        Me.ImageWaterBtn = New VideoConverter.Controls.XuImageButton()
        Me.rbTextType = New VideoConverter.Controls.NewRadioButton()
        Me.rbImageType = New VideoConverter.Controls.NewRadioButton()
        Me.rbNone = New VideoConverter.Controls.NewRadioButton()
        Me.Transparency_Track = New VideoConverter.Controls.PlayProgressBar()
        Me.TransparencyLab = New System.Windows.Forms.Label()
        Me.TabWatermarkBtn = New VideoConverter.Controls.XuImageButton()
        Me.TabAudioEffectBtn = New VideoConverter.Controls.XuImageButton()
        Me.Tab3DEffectBtn = New VideoConverter.Controls.XuImageButton()
        Me.OriginalPanel = New VideoConverter.CustContrls.DoubleBufferedPanel()
        Me.ImgPreList = New VideoConverter.CustContrls.ImagePreviewList()
        Me.VideoTrack_TBar = New VideoConverter.Controls.PlayProgressBar()
        Me.TabEffectBtn = New VideoConverter.Controls.XuImageButton()
        Me.TabCropBtn = New VideoConverter.Controls.XuImageButton()
        Me.VerticalVideoBtn = New VideoConverter.Controls.XuImageButton()
        Me.HorizontalVideoBtn = New VideoConverter.Controls.XuImageButton()
        Me.AntiClockwiseVideoBtn = New VideoConverter.Controls.XuImageButton()
        Me.ClockwiseVideoBtn = New VideoConverter.Controls.XuImageButton()
        Me.StopBtn = New VideoConverter.Controls.XuImageButton()
        Me.PlayBtn = New VideoConverter.Controls.XuImageButton()
        Me.MinBtn = New VideoConverter.Controls.XuImageButton()
        Me.OkBtn = New VideoConverter.Controls.XuImageButton()
        Me.ExitBtn = New VideoConverter.Controls.XuImageButton()
        Me.IMG_Glasses = New VideoConverter.CustContrls.DRMImageList()
        Me.TabCropPanel.SuspendLayout()
        CType(Me.BottomNum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TopNum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RightNum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LeftNum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabEffectPanel.SuspendLayout()
        CType(Me.MainImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Tab3DEffectPanel.SuspendLayout()
        Me.TabAudioEffectPanel.SuspendLayout()
        CType(Me.ShowFadeOutPic, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ShowFadeInPic, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_playaudio, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabWatermarkPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'TitleLab
        '
        Me.TitleLab.AutoSize = True
        Me.TitleLab.BackColor = System.Drawing.Color.Transparent
        Me.TitleLab.Location = New System.Drawing.Point(4, -1)
        Me.TitleLab.Name = "TitleLab"
        Me.TitleLab.Size = New System.Drawing.Size(45, 13)
        Me.TitleLab.TabIndex = 140
        Me.TitleLab.Text = "TitleLab"
        '
        'TabCropPanel
        '
        Me.TabCropPanel.BackColor = System.Drawing.Color.Transparent
        Me.TabCropPanel.Controls.Add(Me.ViewTypesBox)
        Me.TabCropPanel.Controls.Add(Me.BottomNum)
        Me.TabCropPanel.Controls.Add(Me.TopNum)
        Me.TabCropPanel.Controls.Add(Me.RightNum)
        Me.TabCropPanel.Controls.Add(Me.LeftNum)
        Me.TabCropPanel.Controls.Add(Me.ZoomLab)
        Me.TabCropPanel.Controls.Add(Me.BottomLab)
        Me.TabCropPanel.Controls.Add(Me.TopLab)
        Me.TabCropPanel.Controls.Add(Me.RightLab)
        Me.TabCropPanel.Controls.Add(Me.LeftLab)
        Me.TabCropPanel.Controls.Add(Me.CropResetBtn)
        Me.TabCropPanel.Location = New System.Drawing.Point(55, 207)
        Me.TabCropPanel.Name = "TabCropPanel"
        Me.TabCropPanel.Size = New System.Drawing.Size(643, 69)
        Me.TabCropPanel.TabIndex = 163
        '
        'ViewTypesBox
        '
        Me.ViewTypesBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ViewTypesBox.FormattingEnabled = True
        Me.ViewTypesBox.Items.AddRange(New Object() {"Original", "Full", "16:9", "4:3"})
        Me.ViewTypesBox.Location = New System.Drawing.Point(49, 40)
        Me.ViewTypesBox.Name = "ViewTypesBox"
        Me.ViewTypesBox.Size = New System.Drawing.Size(121, 21)
        Me.ViewTypesBox.TabIndex = 172
        '
        'BottomNum
        '
        Me.BottomNum.Increment = New Decimal(New Integer() {2, 0, 0, 0})
        Me.BottomNum.Location = New System.Drawing.Point(534, 8)
        Me.BottomNum.Maximum = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.BottomNum.Name = "BottomNum"
        Me.BottomNum.Size = New System.Drawing.Size(84, _minWidthHeight)
        Me.BottomNum.TabIndex = 171
        '
        'TopNum
        '
        Me.TopNum.Increment = New Decimal(New Integer() {2, 0, 0, 0})
        Me.TopNum.Location = New System.Drawing.Point(352, 8)
        Me.TopNum.Maximum = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.TopNum.Name = "TopNum"
        Me.TopNum.Size = New System.Drawing.Size(69, _minWidthHeight)
        Me.TopNum.TabIndex = 170
        '
        'RightNum
        '
        Me.RightNum.Increment = New Decimal(New Integer() {2, 0, 0, 0})
        Me.RightNum.Location = New System.Drawing.Point(203, 8)
        Me.RightNum.Maximum = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.RightNum.Name = "RightNum"
        Me.RightNum.Size = New System.Drawing.Size(70, _minWidthHeight)
        Me.RightNum.TabIndex = 169
        '
        'LeftNum
        '
        Me.LeftNum.Increment = New Decimal(New Integer() {2, 0, 0, 0})
        Me.LeftNum.Location = New System.Drawing.Point(49, 8)
        Me.LeftNum.Maximum = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.LeftNum.Name = "LeftNum"
        Me.LeftNum.Size = New System.Drawing.Size(76, _minWidthHeight)
        Me.LeftNum.TabIndex = 168
        '
        'ZoomLab
        '
        Me.ZoomLab.BackColor = System.Drawing.Color.Transparent
        Me.ZoomLab.Location = New System.Drawing.Point(13, 40)
        Me.ZoomLab.Name = "ZoomLab"
        Me.ZoomLab.Size = New System.Drawing.Size(58, 13)
        Me.ZoomLab.TabIndex = 167
        Me.ZoomLab.Text = "Zoom"
        '
        'BottomLab
        '
        Me.BottomLab.BackColor = System.Drawing.Color.Transparent
        Me.BottomLab.Location = New System.Drawing.Point(480, 10)
        Me.BottomLab.Name = "BottomLab"
        Me.BottomLab.Size = New System.Drawing.Size(58, 13)
        Me.BottomLab.TabIndex = 166
        Me.BottomLab.Text = "Bottom"
        '
        'TopLab
        '
        Me.TopLab.BackColor = System.Drawing.Color.Transparent
        Me.TopLab.Location = New System.Drawing.Point(310, 10)
        Me.TopLab.Name = "TopLab"
        Me.TopLab.Size = New System.Drawing.Size(58, 13)
        Me.TopLab.TabIndex = 165
        Me.TopLab.Text = "Top"
        '
        'RightLab
        '
        Me.RightLab.BackColor = System.Drawing.Color.Transparent
        Me.RightLab.Location = New System.Drawing.Point(153, 10)
        Me.RightLab.Name = "RightLab"
        Me.RightLab.Size = New System.Drawing.Size(58, 13)
        Me.RightLab.TabIndex = 164
        Me.RightLab.Text = "Right"
        '
        'LeftLab
        '
        Me.LeftLab.BackColor = System.Drawing.Color.Transparent
        Me.LeftLab.Location = New System.Drawing.Point(13, 10)
        Me.LeftLab.Name = "LeftLab"
        Me.LeftLab.Size = New System.Drawing.Size(36, 13)
        Me.LeftLab.TabIndex = 163
        Me.LeftLab.Text = "Left"
        '
        'CropResetBtn
        '
        Me.CropResetBtn.BackColor = System.Drawing.Color.Transparent
        Me.CropResetBtn.ButtonIcon = Nothing
        Me.CropResetBtn.Caption = "Reset"
        Me.CropResetBtn.LabHint = True
        Me.CropResetBtn.Location = New System.Drawing.Point(509, 40)
        Me.CropResetBtn.MouDisabled = Nothing
        Me.CropResetBtn.MouDisabledB = Nothing
        Me.CropResetBtn.MouMouseDown = Nothing
        Me.CropResetBtn.MouMouseDownB = Nothing
        Me.CropResetBtn.MouMouseOn = Nothing
        Me.CropResetBtn.MouMouseOnB = Nothing
        Me.CropResetBtn.MouNormal = Nothing
        Me.CropResetBtn.MouNormalB = Nothing
        Me.CropResetBtn.Name = "CropResetBtn"
        Me.CropResetBtn.Selected = False
        Me.CropResetBtn.SelectedImage = Nothing
        Me.CropResetBtn.SetTip = ""
        Me.CropResetBtn.ShowCaption = True
        Me.CropResetBtn.ShowIcon = False
        Me.CropResetBtn.Size = New System.Drawing.Size(100, 25)
        Me.CropResetBtn.TabIndex = 162
        Me.CropResetBtn.TextMove = True
        '
        'TabEffectPanel
        '
        Me.TabEffectPanel.BackColor = System.Drawing.Color.Transparent
        Me.TabEffectPanel.Controls.Add(Me.EffectSaturation_Track)
        Me.TabEffectPanel.Controls.Add(Me.EffectContrast_Track)
        Me.TabEffectPanel.Controls.Add(Me.EffectBright_Track)
        Me.TabEffectPanel.Controls.Add(Me.EffectBox)
        Me.TabEffectPanel.Controls.Add(Me.EffectLab)
        Me.TabEffectPanel.Controls.Add(Me.SaturationLab)
        Me.TabEffectPanel.Controls.Add(Me.ContrastLab)
        Me.TabEffectPanel.Controls.Add(Me.BrightLab)
        Me.TabEffectPanel.Controls.Add(Me.EffectResetBtn)
        Me.TabEffectPanel.Location = New System.Drawing.Point(55, 283)
        Me.TabEffectPanel.Name = "TabEffectPanel"
        Me.TabEffectPanel.Size = New System.Drawing.Size(643, 80)
        Me.TabEffectPanel.TabIndex = 164
        Me.TabEffectPanel.Visible = False
        '
        'EffectSaturation_Track
        '
        Me.EffectSaturation_Track.AlwayChangeValue = True
        Me.EffectSaturation_Track.AlwayShowProgressBtn = True
        Me.EffectSaturation_Track.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.EffectSaturation_Track.CanChangeProgressByMouse = True
        Me.EffectSaturation_Track.ElementOffset_X = 6
        Me.EffectSaturation_Track.ForeColor = System.Drawing.Color.Transparent
        Me.EffectSaturation_Track.ForeImage = Nothing
        Me.EffectSaturation_Track.Location = New System.Drawing.Point(406, 8)
        Me.EffectSaturation_Track.MaxValue = CType(100, Long)
        Me.EffectSaturation_Track.Name = "EffectSaturation_Track"
        Me.EffectSaturation_Track.ProgressBackImage = Nothing
        Me.EffectSaturation_Track.ProgressHeight = 1
        Me.EffectSaturation_Track.ProgressWidth = 88
        Me.EffectSaturation_Track.Size = New System.Drawing.Size(100, 14)
        Me.EffectSaturation_Track.TabIndex = 180
        Me.EffectSaturation_Track.Tag = "Satruation"
        Me.EffectSaturation_Track.Value = CType(0, Long)
        Me.EffectSaturation_Track.ValueBtnColor = System.Drawing.Color.Red
        Me.EffectSaturation_Track.ValueBtnImage = Nothing
        Me.EffectSaturation_Track.ValueBtnRectangle = New System.Drawing.Rectangle(-1, 0, 14, 14)
        Me.EffectSaturation_Track.ValueImageBtnDefault = Nothing
        Me.EffectSaturation_Track.ValueImageBtnDisabled = Nothing
        Me.EffectSaturation_Track.ValueImageBtnDown = Nothing
        Me.EffectSaturation_Track.ValueImageBtnOn = Nothing
        '
        'EffectContrast_Track
        '
        Me.EffectContrast_Track.AlwayChangeValue = True
        Me.EffectContrast_Track.AlwayShowProgressBtn = True
        Me.EffectContrast_Track.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.EffectContrast_Track.CanChangeProgressByMouse = True
        Me.EffectContrast_Track.ElementOffset_X = 6
        Me.EffectContrast_Track.ForeColor = System.Drawing.Color.Transparent
        Me.EffectContrast_Track.ForeImage = Nothing
        Me.EffectContrast_Track.Location = New System.Drawing.Point(230, 8)
        Me.EffectContrast_Track.MaxValue = CType(100, Long)
        Me.EffectContrast_Track.Name = "EffectContrast_Track"
        Me.EffectContrast_Track.ProgressBackImage = Nothing
        Me.EffectContrast_Track.ProgressHeight = 1
        Me.EffectContrast_Track.ProgressWidth = 88
        Me.EffectContrast_Track.Size = New System.Drawing.Size(100, 14)
        Me.EffectContrast_Track.TabIndex = 179
        Me.EffectContrast_Track.Tag = "Contrast"
        Me.EffectContrast_Track.Value = CType(0, Long)
        Me.EffectContrast_Track.ValueBtnColor = System.Drawing.Color.Red
        Me.EffectContrast_Track.ValueBtnImage = Nothing
        Me.EffectContrast_Track.ValueBtnRectangle = New System.Drawing.Rectangle(-1, 0, 14, 14)
        Me.EffectContrast_Track.ValueImageBtnDefault = Nothing
        Me.EffectContrast_Track.ValueImageBtnDisabled = Nothing
        Me.EffectContrast_Track.ValueImageBtnDown = Nothing
        Me.EffectContrast_Track.ValueImageBtnOn = Nothing
        '
        'EffectBright_Track
        '
        Me.EffectBright_Track.AlwayChangeValue = True
        Me.EffectBright_Track.AlwayShowProgressBtn = True
        Me.EffectBright_Track.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.EffectBright_Track.CanChangeProgressByMouse = True
        Me.EffectBright_Track.ElementOffset_X = 6
        Me.EffectBright_Track.ForeColor = System.Drawing.Color.Transparent
        Me.EffectBright_Track.ForeImage = Nothing
        Me.EffectBright_Track.Location = New System.Drawing.Point(80, 8)
        Me.EffectBright_Track.MaxValue = CType(100, Long)
        Me.EffectBright_Track.Name = "EffectBright_Track"
        Me.EffectBright_Track.ProgressBackImage = Nothing
        Me.EffectBright_Track.ProgressHeight = 1
        Me.EffectBright_Track.ProgressWidth = 78
        Me.EffectBright_Track.Size = New System.Drawing.Size(90, 14)
        Me.EffectBright_Track.TabIndex = 178
        Me.EffectBright_Track.Tag = "Brightness"
        Me.EffectBright_Track.Value = CType(0, Long)
        Me.EffectBright_Track.ValueBtnColor = System.Drawing.Color.Red
        Me.EffectBright_Track.ValueBtnImage = Nothing
        Me.EffectBright_Track.ValueBtnRectangle = New System.Drawing.Rectangle(-1, 0, 14, 14)
        Me.EffectBright_Track.ValueImageBtnDefault = Nothing
        Me.EffectBright_Track.ValueImageBtnDisabled = Nothing
        Me.EffectBright_Track.ValueImageBtnDown = Nothing
        Me.EffectBright_Track.ValueImageBtnOn = Nothing
        '
        'EffectBox
        '
        Me.EffectBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.EffectBox.FormattingEnabled = True
        Me.EffectBox.Items.AddRange(New Object() {"No Effect", "Gray", "Emboss", "Old film"})
        Me.EffectBox.Location = New System.Drawing.Point(91, 47)
        Me.EffectBox.Name = "EffectBox"
        Me.EffectBox.Size = New System.Drawing.Size(121, 21)
        Me.EffectBox.TabIndex = 177
        '
        'EffectLab
        '
        Me.EffectLab.BackColor = System.Drawing.Color.Transparent
        Me.EffectLab.Location = New System.Drawing.Point(19, 47)
        Me.EffectLab.Name = "EffectLab"
        Me.EffectLab.Size = New System.Drawing.Size(65, 13)
        Me.EffectLab.TabIndex = 176
        Me.EffectLab.Text = "Effect:"
        '
        'SaturationLab
        '
        Me.SaturationLab.BackColor = System.Drawing.Color.Transparent
        Me.SaturationLab.Location = New System.Drawing.Point(336, 8)
        Me.SaturationLab.Name = "SaturationLab"
        Me.SaturationLab.Size = New System.Drawing.Size(58, 13)
        Me.SaturationLab.TabIndex = 175
        Me.SaturationLab.Text = "Saturation"
        '
        'ContrastLab
        '
        Me.ContrastLab.BackColor = System.Drawing.Color.Transparent
        Me.ContrastLab.Location = New System.Drawing.Point(177, 8)
        Me.ContrastLab.Name = "ContrastLab"
        Me.ContrastLab.Size = New System.Drawing.Size(58, 13)
        Me.ContrastLab.TabIndex = 174
        Me.ContrastLab.Text = "Contrast"
        '
        'BrightLab
        '
        Me.BrightLab.BackColor = System.Drawing.Color.Transparent
        Me.BrightLab.Location = New System.Drawing.Point(27, 8)
        Me.BrightLab.Name = "BrightLab"
        Me.BrightLab.Size = New System.Drawing.Size(58, 13)
        Me.BrightLab.TabIndex = 173
        Me.BrightLab.Text = "Bright"
        '
        'EffectResetBtn
        '
        Me.EffectResetBtn.BackColor = System.Drawing.Color.Transparent
        Me.EffectResetBtn.ButtonIcon = Nothing
        Me.EffectResetBtn.Caption = "Reset"
        Me.EffectResetBtn.LabHint = True
        Me.EffectResetBtn.Location = New System.Drawing.Point(505, 50)
        Me.EffectResetBtn.MouDisabled = Nothing
        Me.EffectResetBtn.MouDisabledB = Nothing
        Me.EffectResetBtn.MouMouseDown = Nothing
        Me.EffectResetBtn.MouMouseDownB = Nothing
        Me.EffectResetBtn.MouMouseOn = Nothing
        Me.EffectResetBtn.MouMouseOnB = Nothing
        Me.EffectResetBtn.MouNormal = Nothing
        Me.EffectResetBtn.MouNormalB = Nothing
        Me.EffectResetBtn.Name = "EffectResetBtn"
        Me.EffectResetBtn.Selected = False
        Me.EffectResetBtn.SelectedImage = Nothing
        Me.EffectResetBtn.SetTip = ""
        Me.EffectResetBtn.ShowCaption = True
        Me.EffectResetBtn.ShowIcon = False
        Me.EffectResetBtn.Size = New System.Drawing.Size(100, 25)
        Me.EffectResetBtn.TabIndex = 163
        Me.EffectResetBtn.TextMove = True
        '
        'DepthLab
        '
        Me.DepthLab.AutoSize = True
        Me.DepthLab.Location = New System.Drawing.Point(248, 15)
        Me.DepthLab.Name = "DepthLab"
        Me.DepthLab.Size = New System.Drawing.Size(36, 13)
        Me.DepthLab.TabIndex = 181
        Me.DepthLab.Text = "Depth"
        '
        'OutputPanel
        '
        Me.OutputPanel.BackColor = System.Drawing.Color.Transparent
        Me.OutputPanel.Location = New System.Drawing.Point(375, 87)
        Me.OutputPanel.Name = "OutputPanel"
        Me.OutputPanel.Size = New System.Drawing.Size(323, 70)
        Me.OutputPanel.TabIndex = 171
        '
        'MainImage
        '
        Me.MainImage.Location = New System.Drawing.Point(124, 12)
        Me.MainImage.Name = "MainImage"
        Me.MainImage.Size = New System.Drawing.Size(139, 14)
        Me.MainImage.TabIndex = 141
        Me.MainImage.TabStop = False
        '
        'PlayerTimeLab
        '
        Me.PlayerTimeLab.AutoSize = True
        Me.PlayerTimeLab.Location = New System.Drawing.Point(518, 187)
        Me.PlayerTimeLab.Name = "PlayerTimeLab"
        Me.PlayerTimeLab.Size = New System.Drawing.Size(77, 13)
        Me.PlayerTimeLab.TabIndex = 172
        Me.PlayerTimeLab.Text = "PlayerTimeLab"
        '
        'StartTimer
        '
        Me.StartTimer.Enabled = True
        '
        'Tab3DEffectPanel
        '
        Me.Tab3DEffectPanel.BackColor = System.Drawing.Color.Transparent
        Me.Tab3DEffectPanel.Controls.Add(Me.EffectLab_3d)
        Me.Tab3DEffectPanel.Controls.Add(Me.EffectDepth_Track)
        Me.Tab3DEffectPanel.Controls.Add(Me.DepthLab)
        Me.Tab3DEffectPanel.Controls.Add(Me.EffectBox_3d)
        Me.Tab3DEffectPanel.Controls.Add(Me.btn_effectReset3D)
        Me.Tab3DEffectPanel.Location = New System.Drawing.Point(55, 369)
        Me.Tab3DEffectPanel.Name = "Tab3DEffectPanel"
        Me.Tab3DEffectPanel.Size = New System.Drawing.Size(643, 67)
        Me.Tab3DEffectPanel.TabIndex = 183
        Me.Tab3DEffectPanel.Visible = False
        '
        'EffectLab_3d
        '
        Me.EffectLab_3d.AutoSize = True
        Me.EffectLab_3d.Location = New System.Drawing.Point(21, 16)
        Me.EffectLab_3d.Name = "EffectLab_3d"
        Me.EffectLab_3d.Size = New System.Drawing.Size(55, 13)
        Me.EffectLab_3d.TabIndex = 185
        Me.EffectLab_3d.Text = "3D Effect:"
        '
        'EffectDepth_Track
        '
        Me.EffectDepth_Track.AlwayChangeValue = True
        Me.EffectDepth_Track.AlwayShowProgressBtn = True
        Me.EffectDepth_Track.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.EffectDepth_Track.CanChangeProgressByMouse = True
        Me.EffectDepth_Track.ElementOffset_X = 7
        Me.EffectDepth_Track.ForeColor = System.Drawing.Color.Transparent
        Me.EffectDepth_Track.ForeImage = Nothing
        Me.EffectDepth_Track.Location = New System.Drawing.Point(295, 13)
        Me.EffectDepth_Track.MaxValue = CType(10, Long)
        Me.EffectDepth_Track.Name = "EffectDepth_Track"
        Me.EffectDepth_Track.ProgressBackImage = Nothing
        Me.EffectDepth_Track.ProgressHeight = 2
        Me.EffectDepth_Track.ProgressWidth = 86
        Me.EffectDepth_Track.Size = New System.Drawing.Size(100, 15)
        Me.EffectDepth_Track.TabIndex = 182
        Me.EffectDepth_Track.Tag = ""
        Me.EffectDepth_Track.Value = CType(0, Long)
        Me.EffectDepth_Track.ValueBtnColor = System.Drawing.Color.Red
        Me.EffectDepth_Track.ValueBtnImage = Nothing
        Me.EffectDepth_Track.ValueBtnRectangle = New System.Drawing.Rectangle(0, 0, 15, 15)
        Me.EffectDepth_Track.ValueImageBtnDefault = Nothing
        Me.EffectDepth_Track.ValueImageBtnDisabled = Nothing
        Me.EffectDepth_Track.ValueImageBtnDown = Nothing
        Me.EffectDepth_Track.ValueImageBtnOn = Nothing
        '
        'EffectBox_3d
        '
        Me.EffectBox_3d.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.EffectBox_3d.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.EffectBox_3d.FormattingEnabled = True
        Me.EffectBox_3d.HeaderBorderColor = System.Drawing.Color.FromArgb(CType(CType(135, Byte), Integer), CType(CType(136, Byte), Integer), CType(CType(136, Byte), Integer))
        Me.EffectBox_3d.Items.AddRange(New Object() {"No Effect", "Gray", "Emboss", "Old film"})
        Me.EffectBox_3d.Location = New System.Drawing.Point(92, 13)
        Me.EffectBox_3d.Name = "EffectBox_3d"
        Me.EffectBox_3d.SelectedItemColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.EffectBox_3d.ShowImage = False
        Me.EffectBox_3d.Size = New System.Drawing.Size(121, 21)
        Me.EffectBox_3d.TabIndex = 183
        '
        'btn_effectReset3D
        '
        Me.btn_effectReset3D.BackColor = System.Drawing.Color.Transparent
        Me.btn_effectReset3D.ButtonIcon = Nothing
        Me.btn_effectReset3D.Caption = "Reset"
        Me.btn_effectReset3D.LabHint = True
        Me.btn_effectReset3D.Location = New System.Drawing.Point(509, 41)
        Me.btn_effectReset3D.MouDisabled = Nothing
        Me.btn_effectReset3D.MouDisabledB = Nothing
        Me.btn_effectReset3D.MouMouseDown = Nothing
        Me.btn_effectReset3D.MouMouseDownB = Nothing
        Me.btn_effectReset3D.MouMouseOn = Nothing
        Me.btn_effectReset3D.MouMouseOnB = Nothing
        Me.btn_effectReset3D.MouNormal = Nothing
        Me.btn_effectReset3D.MouNormalB = Nothing
        Me.btn_effectReset3D.Name = "btn_effectReset3D"
        Me.btn_effectReset3D.Selected = False
        Me.btn_effectReset3D.SelectedImage = Nothing
        Me.btn_effectReset3D.SetTip = ""
        Me.btn_effectReset3D.ShowCaption = True
        Me.btn_effectReset3D.ShowIcon = False
        Me.btn_effectReset3D.Size = New System.Drawing.Size(100, 25)
        Me.btn_effectReset3D.TabIndex = 183
        Me.btn_effectReset3D.TextMove = True
        '
        'TabAudioEffectPanel
        '
        Me.TabAudioEffectPanel.BackColor = System.Drawing.Color.Transparent
        Me.TabAudioEffectPanel.Controls.Add(Me.VolumeValueLab)
        Me.TabAudioEffectPanel.Controls.Add(Me.ShowFadeOutLab)
        Me.TabAudioEffectPanel.Controls.Add(Me.ShowFadeInLab)
        Me.TabAudioEffectPanel.Controls.Add(Me.SetFadeOutDownBtn)
        Me.TabAudioEffectPanel.Controls.Add(Me.SetFadeOutUpBtn)
        Me.TabAudioEffectPanel.Controls.Add(Me.SetFadeInDownBtn)
        Me.TabAudioEffectPanel.Controls.Add(Me.SetFadeInUpBtn)
        Me.TabAudioEffectPanel.Controls.Add(Me.ShowFadeOutPic)
        Me.TabAudioEffectPanel.Controls.Add(Me.ShowFadeInPic)
        Me.TabAudioEffectPanel.Controls.Add(Me.btn_addVol)
        Me.TabAudioEffectPanel.Controls.Add(Me.btn_subVol)
        Me.TabAudioEffectPanel.Controls.Add(Me.VolumeFadeOut_Track)
        Me.TabAudioEffectPanel.Controls.Add(Me.VolumeFadeIn_Track)
        Me.TabAudioEffectPanel.Controls.Add(Me.VolumeFadeInLab)
        Me.TabAudioEffectPanel.Controls.Add(Me.VolumeFadeOutLab)
        Me.TabAudioEffectPanel.Controls.Add(Me.Volume_Track)
        Me.TabAudioEffectPanel.Controls.Add(Me.VolumeLab)
        Me.TabAudioEffectPanel.Controls.Add(Me.btn_audioReset)
        Me.TabAudioEffectPanel.Location = New System.Drawing.Point(55, 443)
        Me.TabAudioEffectPanel.Name = "TabAudioEffectPanel"
        Me.TabAudioEffectPanel.Size = New System.Drawing.Size(643, 81)
        Me.TabAudioEffectPanel.TabIndex = 186
        Me.TabAudioEffectPanel.Visible = False
        '
        'VolumeValueLab
        '
        Me.VolumeValueLab.AutoSize = True
        Me.VolumeValueLab.BackColor = System.Drawing.Color.Transparent
        Me.VolumeValueLab.Location = New System.Drawing.Point(67, 49)
        Me.VolumeValueLab.Name = "VolumeValueLab"
        Me.VolumeValueLab.Size = New System.Drawing.Size(69, 13)
        Me.VolumeValueLab.TabIndex = 200
        Me.VolumeValueLab.Text = "VolumeValue"
        '
        'ShowFadeOutLab
        '
        Me.ShowFadeOutLab.AutoSize = True
        Me.ShowFadeOutLab.BackColor = System.Drawing.Color.Transparent
        Me.ShowFadeOutLab.Location = New System.Drawing.Point(457, 65)
        Me.ShowFadeOutLab.Name = "ShowFadeOutLab"
        Me.ShowFadeOutLab.Size = New System.Drawing.Size(93, 13)
        Me.ShowFadeOutLab.TabIndex = 198
        Me.ShowFadeOutLab.Text = "ShowFadeOutLab"
        '
        'ShowFadeInLab
        '
        Me.ShowFadeInLab.AutoSize = True
        Me.ShowFadeInLab.BackColor = System.Drawing.Color.Transparent
        Me.ShowFadeInLab.Location = New System.Drawing.Point(247, 62)
        Me.ShowFadeInLab.Name = "ShowFadeInLab"
        Me.ShowFadeInLab.Size = New System.Drawing.Size(85, 13)
        Me.ShowFadeInLab.TabIndex = 199
        Me.ShowFadeInLab.Text = "ShowFadeInLab"
        '
        'SetFadeOutDownBtn
        '
        Me.SetFadeOutDownBtn.BackColor = System.Drawing.Color.Transparent
        Me.SetFadeOutDownBtn.ButtonIcon = Nothing
        Me.SetFadeOutDownBtn.Caption = "SetFadeOutDownBtn"
        Me.SetFadeOutDownBtn.LabHint = True
        Me.SetFadeOutDownBtn.Location = New System.Drawing.Point(512, 53)
        Me.SetFadeOutDownBtn.MouDisabled = Nothing
        Me.SetFadeOutDownBtn.MouDisabledB = Nothing
        Me.SetFadeOutDownBtn.MouMouseDown = Nothing
        Me.SetFadeOutDownBtn.MouMouseDownB = Nothing
        Me.SetFadeOutDownBtn.MouMouseOn = Nothing
        Me.SetFadeOutDownBtn.MouMouseOnB = Nothing
        Me.SetFadeOutDownBtn.MouNormal = Nothing
        Me.SetFadeOutDownBtn.MouNormalB = Nothing
        Me.SetFadeOutDownBtn.Name = "SetFadeOutDownBtn"
        Me.SetFadeOutDownBtn.Selected = False
        Me.SetFadeOutDownBtn.SelectedImage = Nothing
        Me.SetFadeOutDownBtn.SetTip = ""
        Me.SetFadeOutDownBtn.ShowCaption = True
        Me.SetFadeOutDownBtn.ShowIcon = False
        Me.SetFadeOutDownBtn.Size = New System.Drawing.Size(29, 13)
        Me.SetFadeOutDownBtn.TabIndex = 196
        Me.SetFadeOutDownBtn.TextMove = True
        '
        'SetFadeOutUpBtn
        '
        Me.SetFadeOutUpBtn.BackColor = System.Drawing.Color.Transparent
        Me.SetFadeOutUpBtn.ButtonIcon = Nothing
        Me.SetFadeOutUpBtn.Caption = "SetFadeOutUpBtn"
        Me.SetFadeOutUpBtn.LabHint = True
        Me.SetFadeOutUpBtn.Location = New System.Drawing.Point(512, 38)
        Me.SetFadeOutUpBtn.MouDisabled = Nothing
        Me.SetFadeOutUpBtn.MouDisabledB = Nothing
        Me.SetFadeOutUpBtn.MouMouseDown = Nothing
        Me.SetFadeOutUpBtn.MouMouseDownB = Nothing
        Me.SetFadeOutUpBtn.MouMouseOn = Nothing
        Me.SetFadeOutUpBtn.MouMouseOnB = Nothing
        Me.SetFadeOutUpBtn.MouNormal = Nothing
        Me.SetFadeOutUpBtn.MouNormalB = Nothing
        Me.SetFadeOutUpBtn.Name = "SetFadeOutUpBtn"
        Me.SetFadeOutUpBtn.Selected = False
        Me.SetFadeOutUpBtn.SelectedImage = Nothing
        Me.SetFadeOutUpBtn.SetTip = ""
        Me.SetFadeOutUpBtn.ShowCaption = True
        Me.SetFadeOutUpBtn.ShowIcon = False
        Me.SetFadeOutUpBtn.Size = New System.Drawing.Size(29, 13)
        Me.SetFadeOutUpBtn.TabIndex = 197
        Me.SetFadeOutUpBtn.TextMove = True
        '
        'SetFadeInDownBtn
        '
        Me.SetFadeInDownBtn.BackColor = System.Drawing.Color.Transparent
        Me.SetFadeInDownBtn.ButtonIcon = Nothing
        Me.SetFadeInDownBtn.Caption = "SetFadeInDownBtn"
        Me.SetFadeInDownBtn.LabHint = True
        Me.SetFadeInDownBtn.Location = New System.Drawing.Point(312, 50)
        Me.SetFadeInDownBtn.MouDisabled = Nothing
        Me.SetFadeInDownBtn.MouDisabledB = Nothing
        Me.SetFadeInDownBtn.MouMouseDown = Nothing
        Me.SetFadeInDownBtn.MouMouseDownB = Nothing
        Me.SetFadeInDownBtn.MouMouseOn = Nothing
        Me.SetFadeInDownBtn.MouMouseOnB = Nothing
        Me.SetFadeInDownBtn.MouNormal = Nothing
        Me.SetFadeInDownBtn.MouNormalB = Nothing
        Me.SetFadeInDownBtn.Name = "SetFadeInDownBtn"
        Me.SetFadeInDownBtn.Selected = False
        Me.SetFadeInDownBtn.SelectedImage = Nothing
        Me.SetFadeInDownBtn.SetTip = ""
        Me.SetFadeInDownBtn.ShowCaption = True
        Me.SetFadeInDownBtn.ShowIcon = False
        Me.SetFadeInDownBtn.Size = New System.Drawing.Size(29, 13)
        Me.SetFadeInDownBtn.TabIndex = 194
        Me.SetFadeInDownBtn.TextMove = True
        '
        'SetFadeInUpBtn
        '
        Me.SetFadeInUpBtn.BackColor = System.Drawing.Color.Transparent
        Me.SetFadeInUpBtn.ButtonIcon = Nothing
        Me.SetFadeInUpBtn.Caption = "SetFadeInUpBtn"
        Me.SetFadeInUpBtn.LabHint = True
        Me.SetFadeInUpBtn.Location = New System.Drawing.Point(312, 35)
        Me.SetFadeInUpBtn.MouDisabled = Nothing
        Me.SetFadeInUpBtn.MouDisabledB = Nothing
        Me.SetFadeInUpBtn.MouMouseDown = Nothing
        Me.SetFadeInUpBtn.MouMouseDownB = Nothing
        Me.SetFadeInUpBtn.MouMouseOn = Nothing
        Me.SetFadeInUpBtn.MouMouseOnB = Nothing
        Me.SetFadeInUpBtn.MouNormal = Nothing
        Me.SetFadeInUpBtn.MouNormalB = Nothing
        Me.SetFadeInUpBtn.Name = "SetFadeInUpBtn"
        Me.SetFadeInUpBtn.Selected = False
        Me.SetFadeInUpBtn.SelectedImage = Nothing
        Me.SetFadeInUpBtn.SetTip = ""
        Me.SetFadeInUpBtn.ShowCaption = True
        Me.SetFadeInUpBtn.ShowIcon = False
        Me.SetFadeInUpBtn.Size = New System.Drawing.Size(29, 13)
        Me.SetFadeInUpBtn.TabIndex = 195
        Me.SetFadeInUpBtn.TextMove = True
        '
        'ShowFadeOutPic
        '
        Me.ShowFadeOutPic.BackColor = System.Drawing.Color.Transparent
        Me.ShowFadeOutPic.Location = New System.Drawing.Point(468, 41)
        Me.ShowFadeOutPic.Name = "ShowFadeOutPic"
        Me.ShowFadeOutPic.Size = New System.Drawing.Size(38, 21)
        Me.ShowFadeOutPic.TabIndex = 192
        Me.ShowFadeOutPic.TabStop = False
        '
        'ShowFadeInPic
        '
        Me.ShowFadeInPic.BackColor = System.Drawing.Color.Transparent
        Me.ShowFadeInPic.Location = New System.Drawing.Point(241, 36)
        Me.ShowFadeInPic.Name = "ShowFadeInPic"
        Me.ShowFadeInPic.Size = New System.Drawing.Size(65, 21)
        Me.ShowFadeInPic.TabIndex = 193
        Me.ShowFadeInPic.TabStop = False
        '
        'btn_addVol
        '
        Me.btn_addVol.BackColor = System.Drawing.Color.Transparent
        Me.btn_addVol.ButtonIcon = Nothing
        Me.btn_addVol.Caption = "addVol"
        Me.btn_addVol.LabHint = True
        Me.btn_addVol.Location = New System.Drawing.Point(135, 35)
        Me.btn_addVol.MouDisabled = Nothing
        Me.btn_addVol.MouDisabledB = Nothing
        Me.btn_addVol.MouMouseDown = Nothing
        Me.btn_addVol.MouMouseDownB = Nothing
        Me.btn_addVol.MouMouseOn = Nothing
        Me.btn_addVol.MouMouseOnB = Nothing
        Me.btn_addVol.MouNormal = Nothing
        Me.btn_addVol.MouNormalB = Nothing
        Me.btn_addVol.Name = "btn_addVol"
        Me.btn_addVol.Selected = False
        Me.btn_addVol.SelectedImage = Nothing
        Me.btn_addVol.SetTip = ""
        Me.btn_addVol.ShowCaption = True
        Me.btn_addVol.ShowIcon = False
        Me.btn_addVol.Size = New System.Drawing.Size(56, 18)
        Me.btn_addVol.TabIndex = 191
        Me.btn_addVol.TextMove = True
        '
        'btn_subVol
        '
        Me.btn_subVol.BackColor = System.Drawing.Color.Transparent
        Me.btn_subVol.ButtonIcon = Nothing
        Me.btn_subVol.Caption = "subVol"
        Me.btn_subVol.LabHint = True
        Me.btn_subVol.Location = New System.Drawing.Point(30, 35)
        Me.btn_subVol.MouDisabled = Nothing
        Me.btn_subVol.MouDisabledB = Nothing
        Me.btn_subVol.MouMouseDown = Nothing
        Me.btn_subVol.MouMouseDownB = Nothing
        Me.btn_subVol.MouMouseOn = Nothing
        Me.btn_subVol.MouMouseOnB = Nothing
        Me.btn_subVol.MouNormal = Nothing
        Me.btn_subVol.MouNormalB = Nothing
        Me.btn_subVol.Name = "btn_subVol"
        Me.btn_subVol.Selected = False
        Me.btn_subVol.SelectedImage = Nothing
        Me.btn_subVol.SetTip = ""
        Me.btn_subVol.ShowCaption = True
        Me.btn_subVol.ShowIcon = False
        Me.btn_subVol.Size = New System.Drawing.Size(56, 18)
        Me.btn_subVol.TabIndex = 190
        Me.btn_subVol.TextMove = True
        '
        'VolumeFadeOut_Track
        '
        Me.VolumeFadeOut_Track.AlwayChangeValue = True
        Me.VolumeFadeOut_Track.AlwayShowProgressBtn = True
        Me.VolumeFadeOut_Track.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.VolumeFadeOut_Track.CanChangeProgressByMouse = True
        Me.VolumeFadeOut_Track.ElementOffset_X = 7
        Me.VolumeFadeOut_Track.ForeColor = System.Drawing.Color.Transparent
        Me.VolumeFadeOut_Track.ForeImage = Nothing
        Me.VolumeFadeOut_Track.Location = New System.Drawing.Point(438, 18)
        Me.VolumeFadeOut_Track.MaxValue = CType(10, Long)
        Me.VolumeFadeOut_Track.Name = "VolumeFadeOut_Track"
        Me.VolumeFadeOut_Track.ProgressBackImage = Nothing
        Me.VolumeFadeOut_Track.ProgressHeight = 2
        Me.VolumeFadeOut_Track.ProgressWidth = 86
        Me.VolumeFadeOut_Track.Size = New System.Drawing.Size(100, 15)
        Me.VolumeFadeOut_Track.TabIndex = 189
        Me.VolumeFadeOut_Track.Tag = ""
        Me.VolumeFadeOut_Track.Value = CType(0, Long)
        Me.VolumeFadeOut_Track.ValueBtnColor = System.Drawing.Color.Red
        Me.VolumeFadeOut_Track.ValueBtnImage = Nothing
        Me.VolumeFadeOut_Track.ValueBtnRectangle = New System.Drawing.Rectangle(0, 0, 15, 15)
        Me.VolumeFadeOut_Track.ValueImageBtnDefault = Nothing
        Me.VolumeFadeOut_Track.ValueImageBtnDisabled = Nothing
        Me.VolumeFadeOut_Track.ValueImageBtnDown = Nothing
        Me.VolumeFadeOut_Track.ValueImageBtnOn = Nothing
        '
        'VolumeFadeIn_Track
        '
        Me.VolumeFadeIn_Track.AlwayChangeValue = True
        Me.VolumeFadeIn_Track.AlwayShowProgressBtn = True
        Me.VolumeFadeIn_Track.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.VolumeFadeIn_Track.CanChangeProgressByMouse = True
        Me.VolumeFadeIn_Track.ElementOffset_X = 7
        Me.VolumeFadeIn_Track.ForeColor = System.Drawing.Color.Transparent
        Me.VolumeFadeIn_Track.ForeImage = Nothing
        Me.VolumeFadeIn_Track.Location = New System.Drawing.Point(241, 14)
        Me.VolumeFadeIn_Track.MaxValue = CType(10, Long)
        Me.VolumeFadeIn_Track.Name = "VolumeFadeIn_Track"
        Me.VolumeFadeIn_Track.ProgressBackImage = Nothing
        Me.VolumeFadeIn_Track.ProgressHeight = 2
        Me.VolumeFadeIn_Track.ProgressWidth = 86
        Me.VolumeFadeIn_Track.Size = New System.Drawing.Size(100, 15)
        Me.VolumeFadeIn_Track.TabIndex = 188
        Me.VolumeFadeIn_Track.Tag = ""
        Me.VolumeFadeIn_Track.Value = CType(0, Long)
        Me.VolumeFadeIn_Track.ValueBtnColor = System.Drawing.Color.Red
        Me.VolumeFadeIn_Track.ValueBtnImage = Nothing
        Me.VolumeFadeIn_Track.ValueBtnRectangle = New System.Drawing.Rectangle(0, 0, 15, 15)
        Me.VolumeFadeIn_Track.ValueImageBtnDefault = Nothing
        Me.VolumeFadeIn_Track.ValueImageBtnDisabled = Nothing
        Me.VolumeFadeIn_Track.ValueImageBtnDown = Nothing
        Me.VolumeFadeIn_Track.ValueImageBtnOn = Nothing
        '
        'VolumeFadeInLab
        '
        Me.VolumeFadeInLab.AutoSize = True
        Me.VolumeFadeInLab.Location = New System.Drawing.Point(194, 16)
        Me.VolumeFadeInLab.Name = "VolumeFadeInLab"
        Me.VolumeFadeInLab.Size = New System.Drawing.Size(39, 13)
        Me.VolumeFadeInLab.TabIndex = 187
        Me.VolumeFadeInLab.Text = "Fadein"
        '
        'VolumeFadeOutLab
        '
        Me.VolumeFadeOutLab.AutoSize = True
        Me.VolumeFadeOutLab.Location = New System.Drawing.Point(363, 18)
        Me.VolumeFadeOutLab.Name = "VolumeFadeOutLab"
        Me.VolumeFadeOutLab.Size = New System.Drawing.Size(48, 13)
        Me.VolumeFadeOutLab.TabIndex = 186
        Me.VolumeFadeOutLab.Text = "FadeOut"
        '
        'Volume_Track
        '
        Me.Volume_Track.AlwayChangeValue = True
        Me.Volume_Track.AlwayShowProgressBtn = True
        Me.Volume_Track.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Volume_Track.CanChangeProgressByMouse = True
        Me.Volume_Track.ElementOffset_X = 7
        Me.Volume_Track.ForeColor = System.Drawing.Color.Transparent
        Me.Volume_Track.ForeImage = Nothing
        Me.Volume_Track.Location = New System.Drawing.Point(63, 16)
        Me.Volume_Track.MaxValue = CType(10, Long)
        Me.Volume_Track.Name = "Volume_Track"
        Me.Volume_Track.ProgressBackImage = Nothing
        Me.Volume_Track.ProgressHeight = 2
        Me.Volume_Track.ProgressWidth = 86
        Me.Volume_Track.Size = New System.Drawing.Size(100, 15)
        Me.Volume_Track.TabIndex = 185
        Me.Volume_Track.Tag = ""
        Me.Volume_Track.Value = CType(0, Long)
        Me.Volume_Track.ValueBtnColor = System.Drawing.Color.Red
        Me.Volume_Track.ValueBtnImage = Nothing
        Me.Volume_Track.ValueBtnRectangle = New System.Drawing.Rectangle(0, 0, 15, 15)
        Me.Volume_Track.ValueImageBtnDefault = Nothing
        Me.Volume_Track.ValueImageBtnDisabled = Nothing
        Me.Volume_Track.ValueImageBtnDown = Nothing
        Me.Volume_Track.ValueImageBtnOn = Nothing
        '
        'VolumeLab
        '
        Me.VolumeLab.AutoSize = True
        Me.VolumeLab.Location = New System.Drawing.Point(7, 18)
        Me.VolumeLab.Name = "VolumeLab"
        Me.VolumeLab.Size = New System.Drawing.Size(42, 13)
        Me.VolumeLab.TabIndex = 184
        Me.VolumeLab.Text = "Volume"
        '
        'btn_audioReset
        '
        Me.btn_audioReset.BackColor = System.Drawing.Color.Transparent
        Me.btn_audioReset.ButtonIcon = Nothing
        Me.btn_audioReset.Caption = "Reset"
        Me.btn_audioReset.LabHint = True
        Me.btn_audioReset.Location = New System.Drawing.Point(562, 43)
        Me.btn_audioReset.MouDisabled = Nothing
        Me.btn_audioReset.MouDisabledB = Nothing
        Me.btn_audioReset.MouMouseDown = Nothing
        Me.btn_audioReset.MouMouseDownB = Nothing
        Me.btn_audioReset.MouMouseOn = Nothing
        Me.btn_audioReset.MouMouseOnB = Nothing
        Me.btn_audioReset.MouNormal = Nothing
        Me.btn_audioReset.MouNormalB = Nothing
        Me.btn_audioReset.Name = "btn_audioReset"
        Me.btn_audioReset.Selected = False
        Me.btn_audioReset.SelectedImage = Nothing
        Me.btn_audioReset.SetTip = ""
        Me.btn_audioReset.ShowCaption = True
        Me.btn_audioReset.ShowIcon = False
        Me.btn_audioReset.Size = New System.Drawing.Size(56, 18)
        Me.btn_audioReset.TabIndex = 183
        Me.btn_audioReset.TextMove = True
        '
        'pic_playaudio
        '
        Me.pic_playaudio.Location = New System.Drawing.Point(12, 113)
        Me.pic_playaudio.Name = "pic_playaudio"
        Me.pic_playaudio.Size = New System.Drawing.Size(50, 23)
        Me.pic_playaudio.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic_playaudio.TabIndex = 188
        Me.pic_playaudio.TabStop = False
        '
        'TabWatermarkPanel
        '
        Me.TabWatermarkPanel.BackColor = System.Drawing.Color.Transparent
        Me.TabWatermarkPanel.Controls.Add(Me.WaterText)
        Me.TabWatermarkPanel.Controls.Add(Me.ApplytoallBtn)
        Me.TabWatermarkPanel.Controls.Add(Me.TransparencyNumLab)
        Me.TabWatermarkPanel.Controls.Add(Me.WaterFontBtn)
        Me.TabWatermarkPanel.Controls.Add(Me.ImageWaterBtn)
        Me.TabWatermarkPanel.Controls.Add(Me.rbTextType)
        Me.TabWatermarkPanel.Controls.Add(Me.rbImageType)
        Me.TabWatermarkPanel.Controls.Add(Me.rbNone)
        Me.TabWatermarkPanel.Controls.Add(Me.Transparency_Track)
        Me.TabWatermarkPanel.Controls.Add(Me.TransparencyLab)
        Me.TabWatermarkPanel.Location = New System.Drawing.Point(55, 531)
        Me.TabWatermarkPanel.Name = "TabWatermarkPanel"
        Me.TabWatermarkPanel.Size = New System.Drawing.Size(643, 74)
        Me.TabWatermarkPanel.TabIndex = 186
        Me.TabWatermarkPanel.Visible = False
        '
        'WaterText
        '
        Me.WaterText.Location = New System.Drawing.Point(125, 44)
        Me.WaterText.Name = "WaterText"
        Me.WaterText.Size = New System.Drawing.Size(85, _minWidthHeight)
        Me.WaterText.TabIndex = 193
        '
        'ApplytoallBtn
        '
        Me.ApplytoallBtn.ButtonIcon = Nothing
        Me.ApplytoallBtn.Caption = "Apply to all"
        Me.ApplytoallBtn.LabHint = True
        Me.ApplytoallBtn.Location = New System.Drawing.Point(488, 47)
        Me.ApplytoallBtn.MouDisabled = Nothing
        Me.ApplytoallBtn.MouDisabledB = Nothing
        Me.ApplytoallBtn.MouMouseDown = Nothing
        Me.ApplytoallBtn.MouMouseDownB = Nothing
        Me.ApplytoallBtn.MouMouseOn = Nothing
        Me.ApplytoallBtn.MouMouseOnB = Nothing
        Me.ApplytoallBtn.MouNormal = Nothing
        Me.ApplytoallBtn.MouNormalB = Nothing
        Me.ApplytoallBtn.Name = "ApplytoallBtn"
        Me.ApplytoallBtn.Selected = False
        Me.ApplytoallBtn.SelectedImage = Nothing
        Me.ApplytoallBtn.SetTip = ""
        Me.ApplytoallBtn.ShowCaption = True
        Me.ApplytoallBtn.ShowIcon = False
        Me.ApplytoallBtn.Size = New System.Drawing.Size(92, 14)
        Me.ApplytoallBtn.TabIndex = 192
        Me.ApplytoallBtn.TextMove = True
        '
        'TransparencyNumLab
        '
        Me.TransparencyNumLab.AutoSize = True
        Me.TransparencyNumLab.Location = New System.Drawing.Point(573, 21)
        Me.TransparencyNumLab.Name = "TransparencyNumLab"
        Me.TransparencyNumLab.Size = New System.Drawing.Size(112, 13)
        Me.TransparencyNumLab.TabIndex = 190
        Me.TransparencyNumLab.Text = "TransparencyNumLab"
        '
        'WaterFontBtn
        '
        Me.WaterFontBtn.ButtonIcon = Nothing
        Me.WaterFontBtn.Caption = " FontBtn"
        Me.WaterFontBtn.LabHint = True
        Me.WaterFontBtn.Location = New System.Drawing.Point(247, 50)
        Me.WaterFontBtn.MouDisabled = Nothing
        Me.WaterFontBtn.MouDisabledB = Nothing
        Me.WaterFontBtn.MouMouseDown = Nothing
        Me.WaterFontBtn.MouMouseDownB = Nothing
        Me.WaterFontBtn.MouMouseOn = Nothing
        Me.WaterFontBtn.MouMouseOnB = Nothing
        Me.WaterFontBtn.MouNormal = Nothing
        Me.WaterFontBtn.MouNormalB = Nothing
        Me.WaterFontBtn.Name = "WaterFontBtn"
        Me.WaterFontBtn.Selected = False
        Me.WaterFontBtn.SelectedImage = Nothing
        Me.WaterFontBtn.SetTip = ""
        Me.WaterFontBtn.ShowCaption = False
        Me.WaterFontBtn.ShowIcon = False
        Me.WaterFontBtn.Size = New System.Drawing.Size(58, 14)
        Me.WaterFontBtn.TabIndex = 189
        Me.WaterFontBtn.TextMove = True
        '
        'ImageWaterBtn
        '
        Me.ImageWaterBtn.ButtonIcon = Nothing
        Me.ImageWaterBtn.Caption = " ImageBtn"
        Me.ImageWaterBtn.LabHint = True
        Me.ImageWaterBtn.Location = New System.Drawing.Point(120, 23)
        Me.ImageWaterBtn.MouDisabled = Nothing
        Me.ImageWaterBtn.MouDisabledB = Nothing
        Me.ImageWaterBtn.MouMouseDown = Nothing
        Me.ImageWaterBtn.MouMouseDownB = Nothing
        Me.ImageWaterBtn.MouMouseOn = Nothing
        Me.ImageWaterBtn.MouMouseOnB = Nothing
        Me.ImageWaterBtn.MouNormal = Nothing
        Me.ImageWaterBtn.MouNormalB = Nothing
        Me.ImageWaterBtn.Name = "ImageWaterBtn"
        Me.ImageWaterBtn.Selected = False
        Me.ImageWaterBtn.SelectedImage = Nothing
        Me.ImageWaterBtn.SetTip = ""
        Me.ImageWaterBtn.ShowCaption = False
        Me.ImageWaterBtn.ShowIcon = False
        Me.ImageWaterBtn.Size = New System.Drawing.Size(39, 16)
        Me.ImageWaterBtn.TabIndex = 188
        Me.ImageWaterBtn.TextMove = True
        '
        'rbTextType
        '
        Me.rbTextType.AutoSize = True
        Me.rbTextType.Location = New System.Drawing.Point(15, 47)
        Me.rbTextType.Name = "rbTextType"
        Me.rbTextType.NoBtnDisabled = Nothing
        Me.rbTextType.NoBtnMouseDown = Nothing
        Me.rbTextType.NoBtnMouseOn = Nothing
        Me.rbTextType.NoBtnNormal = Nothing
        Me.rbTextType.Size = New System.Drawing.Size(73, 17)
        Me.rbTextType.TabIndex = 185
        Me.rbTextType.TabStop = True
        Me.rbTextType.Text = "Text Type"
        Me.rbTextType.UseVisualStyleBackColor = True
        Me.rbTextType.YesBtnDisabled = Nothing
        Me.rbTextType.YesBtnMouseDown = Nothing
        Me.rbTextType.YesBtnMouseOn = Nothing
        Me.rbTextType.YesBtnNormal = Nothing
        '
        'rbImageType
        '
        Me.rbImageType.AutoSize = True
        Me.rbImageType.Location = New System.Drawing.Point(15, 25)
        Me.rbImageType.Name = "rbImageType"
        Me.rbImageType.NoBtnDisabled = Nothing
        Me.rbImageType.NoBtnMouseDown = Nothing
        Me.rbImageType.NoBtnMouseOn = Nothing
        Me.rbImageType.NoBtnNormal = Nothing
        Me.rbImageType.Size = New System.Drawing.Size(81, 17)
        Me.rbImageType.TabIndex = 184
        Me.rbImageType.TabStop = True
        Me.rbImageType.Text = "Image Type"
        Me.rbImageType.UseVisualStyleBackColor = True
        Me.rbImageType.YesBtnDisabled = Nothing
        Me.rbImageType.YesBtnMouseDown = Nothing
        Me.rbImageType.YesBtnMouseOn = Nothing
        Me.rbImageType.YesBtnNormal = Nothing
        '
        'rbNone
        '
        Me.rbNone.AutoSize = True
        Me.rbNone.Location = New System.Drawing.Point(15, 3)
        Me.rbNone.Name = "rbNone"
        Me.rbNone.NoBtnDisabled = Nothing
        Me.rbNone.NoBtnMouseDown = Nothing
        Me.rbNone.NoBtnMouseOn = Nothing
        Me.rbNone.NoBtnNormal = Nothing
        Me.rbNone.Size = New System.Drawing.Size(51, 17)
        Me.rbNone.TabIndex = 183
        Me.rbNone.TabStop = True
        Me.rbNone.Text = "None"
        Me.rbNone.UseVisualStyleBackColor = True
        Me.rbNone.YesBtnDisabled = Nothing
        Me.rbNone.YesBtnMouseDown = Nothing
        Me.rbNone.YesBtnMouseOn = Nothing
        Me.rbNone.YesBtnNormal = Nothing
        '
        'Transparency_Track
        '
        Me.Transparency_Track.AlwayChangeValue = True
        Me.Transparency_Track.AlwayShowProgressBtn = True
        Me.Transparency_Track.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Transparency_Track.CanChangeProgressByMouse = True
        Me.Transparency_Track.ElementOffset_X = 7
        Me.Transparency_Track.ForeColor = System.Drawing.Color.Transparent
        Me.Transparency_Track.ForeImage = Nothing
        Me.Transparency_Track.Location = New System.Drawing.Point(467, 18)
        Me.Transparency_Track.MaxValue = CType(255, Long)
        Me.Transparency_Track.Name = "Transparency_Track"
        Me.Transparency_Track.ProgressBackImage = Nothing
        Me.Transparency_Track.ProgressHeight = 2
        Me.Transparency_Track.ProgressWidth = 86
        Me.Transparency_Track.Size = New System.Drawing.Size(100, 15)
        Me.Transparency_Track.TabIndex = 182
        Me.Transparency_Track.Tag = ""
        Me.Transparency_Track.Value = CType(125, Long)
        Me.Transparency_Track.ValueBtnColor = System.Drawing.Color.Red
        Me.Transparency_Track.ValueBtnImage = Nothing
        Me.Transparency_Track.ValueBtnRectangle = New System.Drawing.Rectangle(42, 0, 15, 15)
        Me.Transparency_Track.ValueImageBtnDefault = Nothing
        Me.Transparency_Track.ValueImageBtnDisabled = Nothing
        Me.Transparency_Track.ValueImageBtnDown = Nothing
        Me.Transparency_Track.ValueImageBtnOn = Nothing
        '
        'TransparencyLab
        '
        Me.TransparencyLab.AutoSize = True
        Me.TransparencyLab.Location = New System.Drawing.Point(384, 21)
        Me.TransparencyLab.Name = "TransparencyLab"
        Me.TransparencyLab.Size = New System.Drawing.Size(72, 13)
        Me.TransparencyLab.TabIndex = 181
        Me.TransparencyLab.Text = "Transparency"
        '
        'TabWatermarkBtn
        '
        Me.TabWatermarkBtn.BackColor = System.Drawing.Color.Transparent
        Me.TabWatermarkBtn.ButtonIcon = Nothing
        Me.TabWatermarkBtn.Caption = "Watermark"
        Me.TabWatermarkBtn.LabHint = True
        Me.TabWatermarkBtn.Location = New System.Drawing.Point(285, 185)
        Me.TabWatermarkBtn.MouDisabled = Nothing
        Me.TabWatermarkBtn.MouDisabledB = Nothing
        Me.TabWatermarkBtn.MouMouseDown = Nothing
        Me.TabWatermarkBtn.MouMouseDownB = Nothing
        Me.TabWatermarkBtn.MouMouseOn = Nothing
        Me.TabWatermarkBtn.MouMouseOnB = Nothing
        Me.TabWatermarkBtn.MouNormal = Nothing
        Me.TabWatermarkBtn.MouNormalB = Nothing
        Me.TabWatermarkBtn.Name = "TabWatermarkBtn"
        Me.TabWatermarkBtn.Selected = False
        Me.TabWatermarkBtn.SelectedImage = Nothing
        Me.TabWatermarkBtn.SetTip = ""
        Me.TabWatermarkBtn.ShowCaption = True
        Me.TabWatermarkBtn.ShowIcon = False
        Me.TabWatermarkBtn.Size = New System.Drawing.Size(61, 14)
        Me.TabWatermarkBtn.TabIndex = 189
        Me.TabWatermarkBtn.TextMove = True
        '
        'TabAudioEffectBtn
        '
        Me.TabAudioEffectBtn.BackColor = System.Drawing.Color.Transparent
        Me.TabAudioEffectBtn.ButtonIcon = Nothing
        Me.TabAudioEffectBtn.Caption = "Audio"
        Me.TabAudioEffectBtn.LabHint = True
        Me.TabAudioEffectBtn.Location = New System.Drawing.Point(335, 185)
        Me.TabAudioEffectBtn.MouDisabled = Nothing
        Me.TabAudioEffectBtn.MouDisabledB = Nothing
        Me.TabAudioEffectBtn.MouMouseDown = Nothing
        Me.TabAudioEffectBtn.MouMouseDownB = Nothing
        Me.TabAudioEffectBtn.MouMouseOn = Nothing
        Me.TabAudioEffectBtn.MouMouseOnB = Nothing
        Me.TabAudioEffectBtn.MouNormal = Nothing
        Me.TabAudioEffectBtn.MouNormalB = Nothing
        Me.TabAudioEffectBtn.Name = "TabAudioEffectBtn"
        Me.TabAudioEffectBtn.Selected = False
        Me.TabAudioEffectBtn.SelectedImage = Nothing
        Me.TabAudioEffectBtn.SetTip = ""
        Me.TabAudioEffectBtn.ShowCaption = True
        Me.TabAudioEffectBtn.ShowIcon = False
        Me.TabAudioEffectBtn.Size = New System.Drawing.Size(61, 14)
        Me.TabAudioEffectBtn.TabIndex = 187
        Me.TabAudioEffectBtn.TextMove = True
        '
        'Tab3DEffectBtn
        '
        Me.Tab3DEffectBtn.BackColor = System.Drawing.Color.Transparent
        Me.Tab3DEffectBtn.ButtonIcon = Nothing
        Me.Tab3DEffectBtn.Caption = "3dEffect"
        Me.Tab3DEffectBtn.LabHint = True
        Me.Tab3DEffectBtn.Location = New System.Drawing.Point(218, 186)
        Me.Tab3DEffectBtn.MouDisabled = Nothing
        Me.Tab3DEffectBtn.MouDisabledB = Nothing
        Me.Tab3DEffectBtn.MouMouseDown = Nothing
        Me.Tab3DEffectBtn.MouMouseDownB = Nothing
        Me.Tab3DEffectBtn.MouMouseOn = Nothing
        Me.Tab3DEffectBtn.MouMouseOnB = Nothing
        Me.Tab3DEffectBtn.MouNormal = Nothing
        Me.Tab3DEffectBtn.MouNormalB = Nothing
        Me.Tab3DEffectBtn.Name = "Tab3DEffectBtn"
        Me.Tab3DEffectBtn.Selected = False
        Me.Tab3DEffectBtn.SelectedImage = Nothing
        Me.Tab3DEffectBtn.SetTip = ""
        Me.Tab3DEffectBtn.ShowCaption = True
        Me.Tab3DEffectBtn.ShowIcon = False
        Me.Tab3DEffectBtn.Size = New System.Drawing.Size(81, 14)
        Me.Tab3DEffectBtn.TabIndex = 184
        Me.Tab3DEffectBtn.TextMove = True
        '
        'OriginalPanel
        '
        Me.OriginalPanel.BackColor = System.Drawing.Color.Transparent
        Me.OriginalPanel.Location = New System.Drawing.Point(106, 87)
        Me.OriginalPanel.Name = "OriginalPanel"
        Me.OriginalPanel.Size = New System.Drawing.Size(270, 70)
        Me.OriginalPanel.TabIndex = 170
        '
        'ImgPreList
        '
        Me.ImgPreList.BackColor = System.Drawing.Color.DarkRed
        Me.ImgPreList.CanDelete = False
        Me.ImgPreList.ElementImgSize = New System.Drawing.Size(0, 0)
        Me.ImgPreList.ElementSpacing = 4
        Me.ImgPreList.Location = New System.Drawing.Point(67, 33)
        Me.ImgPreList.Name = "ImgPreList"
        Me.ImgPreList.PictureBoxBorderColorStr = Nothing
        Me.ImgPreList.Size = New System.Drawing.Size(639, 48)
        Me.ImgPreList.TabIndex = 169
        '
        'VideoTrack_TBar
        '
        Me.VideoTrack_TBar.AlwayChangeValue = False
        Me.VideoTrack_TBar.AlwayShowProgressBtn = False
        Me.VideoTrack_TBar.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.VideoTrack_TBar.CanChangeProgressByMouse = True
        Me.VideoTrack_TBar.ElementOffset_X = 6
        Me.VideoTrack_TBar.ForeColor = System.Drawing.Color.Yellow
        Me.VideoTrack_TBar.ForeImage = Nothing
        Me.VideoTrack_TBar.Location = New System.Drawing.Point(420, 185)
        Me.VideoTrack_TBar.MaxValue = CType(100, Long)
        Me.VideoTrack_TBar.Name = "VideoTrack_TBar"
        Me.VideoTrack_TBar.ProgressBackImage = Nothing
        Me.VideoTrack_TBar.ProgressHeight = 1
        Me.VideoTrack_TBar.ProgressWidth = 69
        Me.VideoTrack_TBar.Size = New System.Drawing.Size(81, 14)
        Me.VideoTrack_TBar.TabIndex = 166
        Me.VideoTrack_TBar.Value = CType(0, Long)
        Me.VideoTrack_TBar.ValueBtnColor = System.Drawing.Color.Red
        Me.VideoTrack_TBar.ValueBtnImage = Nothing
        Me.VideoTrack_TBar.ValueBtnRectangle = New System.Drawing.Rectangle(-1, 0, 14, 14)
        Me.VideoTrack_TBar.ValueImageBtnDefault = Nothing
        Me.VideoTrack_TBar.ValueImageBtnDisabled = Nothing
        Me.VideoTrack_TBar.ValueImageBtnDown = Nothing
        Me.VideoTrack_TBar.ValueImageBtnOn = Nothing
        '
        'TabEffectBtn
        '
        Me.TabEffectBtn.BackColor = System.Drawing.Color.Transparent
        Me.TabEffectBtn.ButtonIcon = Nothing
        Me.TabEffectBtn.Caption = "TabEffectBtn"
        Me.TabEffectBtn.LabHint = True
        Me.TabEffectBtn.Location = New System.Drawing.Point(137, 186)
        Me.TabEffectBtn.MouDisabled = Nothing
        Me.TabEffectBtn.MouDisabledB = Nothing
        Me.TabEffectBtn.MouMouseDown = Nothing
        Me.TabEffectBtn.MouMouseDownB = Nothing
        Me.TabEffectBtn.MouMouseOn = Nothing
        Me.TabEffectBtn.MouMouseOnB = Nothing
        Me.TabEffectBtn.MouNormal = Nothing
        Me.TabEffectBtn.MouNormalB = Nothing
        Me.TabEffectBtn.Name = "TabEffectBtn"
        Me.TabEffectBtn.Selected = False
        Me.TabEffectBtn.SelectedImage = Nothing
        Me.TabEffectBtn.SetTip = ""
        Me.TabEffectBtn.ShowCaption = True
        Me.TabEffectBtn.ShowIcon = False
        Me.TabEffectBtn.Size = New System.Drawing.Size(81, 14)
        Me.TabEffectBtn.TabIndex = 162
        Me.TabEffectBtn.TextMove = True
        '
        'TabCropBtn
        '
        Me.TabCropBtn.BackColor = System.Drawing.Color.Transparent
        Me.TabCropBtn.ButtonIcon = Nothing
        Me.TabCropBtn.Caption = "TabCropBtn"
        Me.TabCropBtn.LabHint = True
        Me.TabCropBtn.Location = New System.Drawing.Point(56, 186)
        Me.TabCropBtn.MouDisabled = Nothing
        Me.TabCropBtn.MouDisabledB = Nothing
        Me.TabCropBtn.MouMouseDown = Nothing
        Me.TabCropBtn.MouMouseDownB = Nothing
        Me.TabCropBtn.MouMouseOn = Nothing
        Me.TabCropBtn.MouMouseOnB = Nothing
        Me.TabCropBtn.MouNormal = Nothing
        Me.TabCropBtn.MouNormalB = Nothing
        Me.TabCropBtn.Name = "TabCropBtn"
        Me.TabCropBtn.Selected = False
        Me.TabCropBtn.SelectedImage = Nothing
        Me.TabCropBtn.SetTip = ""
        Me.TabCropBtn.ShowCaption = True
        Me.TabCropBtn.ShowIcon = False
        Me.TabCropBtn.Size = New System.Drawing.Size(81, 14)
        Me.TabCropBtn.TabIndex = 161
        Me.TabCropBtn.TextMove = True
        '
        'VerticalVideoBtn
        '
        Me.VerticalVideoBtn.BackColor = System.Drawing.Color.Transparent
        Me.VerticalVideoBtn.ButtonIcon = Nothing
        Me.VerticalVideoBtn.Caption = "VerticalVideoBtn"
        Me.VerticalVideoBtn.LabHint = True
        Me.VerticalVideoBtn.Location = New System.Drawing.Point(327, 164)
        Me.VerticalVideoBtn.MouDisabled = Nothing
        Me.VerticalVideoBtn.MouDisabledB = Nothing
        Me.VerticalVideoBtn.MouMouseDown = Nothing
        Me.VerticalVideoBtn.MouMouseDownB = Nothing
        Me.VerticalVideoBtn.MouMouseOn = Nothing
        Me.VerticalVideoBtn.MouMouseOnB = Nothing
        Me.VerticalVideoBtn.MouNormal = Nothing
        Me.VerticalVideoBtn.MouNormalB = Nothing
        Me.VerticalVideoBtn.Name = "VerticalVideoBtn"
        Me.VerticalVideoBtn.Selected = False
        Me.VerticalVideoBtn.SelectedImage = Nothing
        Me.VerticalVideoBtn.SetTip = ""
        Me.VerticalVideoBtn.ShowCaption = True
        Me.VerticalVideoBtn.ShowIcon = False
        Me.VerticalVideoBtn.Size = New System.Drawing.Size(110, 14)
        Me.VerticalVideoBtn.TabIndex = 159
        Me.VerticalVideoBtn.Tag = "0"
        Me.VerticalVideoBtn.TextMove = True
        '
        'HorizontalVideoBtn
        '
        Me.HorizontalVideoBtn.BackColor = System.Drawing.Color.Transparent
        Me.HorizontalVideoBtn.ButtonIcon = Nothing
        Me.HorizontalVideoBtn.Caption = "HorizontalVideoBtn"
        Me.HorizontalVideoBtn.LabHint = True
        Me.HorizontalVideoBtn.Location = New System.Drawing.Point(190, 164)
        Me.HorizontalVideoBtn.MouDisabled = Nothing
        Me.HorizontalVideoBtn.MouDisabledB = Nothing
        Me.HorizontalVideoBtn.MouMouseDown = Nothing
        Me.HorizontalVideoBtn.MouMouseDownB = Nothing
        Me.HorizontalVideoBtn.MouMouseOn = Nothing
        Me.HorizontalVideoBtn.MouMouseOnB = Nothing
        Me.HorizontalVideoBtn.MouNormal = Nothing
        Me.HorizontalVideoBtn.MouNormalB = Nothing
        Me.HorizontalVideoBtn.Name = "HorizontalVideoBtn"
        Me.HorizontalVideoBtn.Selected = False
        Me.HorizontalVideoBtn.SelectedImage = Nothing
        Me.HorizontalVideoBtn.SetTip = ""
        Me.HorizontalVideoBtn.ShowCaption = True
        Me.HorizontalVideoBtn.ShowIcon = False
        Me.HorizontalVideoBtn.Size = New System.Drawing.Size(131, 14)
        Me.HorizontalVideoBtn.TabIndex = 158
        Me.HorizontalVideoBtn.Tag = "1"
        Me.HorizontalVideoBtn.TextMove = True
        '
        'AntiClockwiseVideoBtn
        '
        Me.AntiClockwiseVideoBtn.BackColor = System.Drawing.Color.Transparent
        Me.AntiClockwiseVideoBtn.ButtonIcon = Nothing
        Me.AntiClockwiseVideoBtn.Caption = "AntiClockwiseVideoBtn"
        Me.AntiClockwiseVideoBtn.LabHint = True
        Me.AntiClockwiseVideoBtn.Location = New System.Drawing.Point(601, 164)
        Me.AntiClockwiseVideoBtn.MouDisabled = Nothing
        Me.AntiClockwiseVideoBtn.MouDisabledB = Nothing
        Me.AntiClockwiseVideoBtn.MouMouseDown = Nothing
        Me.AntiClockwiseVideoBtn.MouMouseDownB = Nothing
        Me.AntiClockwiseVideoBtn.MouMouseOn = Nothing
        Me.AntiClockwiseVideoBtn.MouMouseOnB = Nothing
        Me.AntiClockwiseVideoBtn.MouNormal = Nothing
        Me.AntiClockwiseVideoBtn.MouNormalB = Nothing
        Me.AntiClockwiseVideoBtn.Name = "AntiClockwiseVideoBtn"
        Me.AntiClockwiseVideoBtn.Selected = False
        Me.AntiClockwiseVideoBtn.SelectedImage = Nothing
        Me.AntiClockwiseVideoBtn.SetTip = ""
        Me.AntiClockwiseVideoBtn.ShowCaption = True
        Me.AntiClockwiseVideoBtn.ShowIcon = False
        Me.AntiClockwiseVideoBtn.Size = New System.Drawing.Size(137, 14)
        Me.AntiClockwiseVideoBtn.TabIndex = 157
        Me.AntiClockwiseVideoBtn.TextMove = True
        '
        'ClockwiseVideoBtn
        '
        Me.ClockwiseVideoBtn.BackColor = System.Drawing.Color.Transparent
        Me.ClockwiseVideoBtn.ButtonIcon = Nothing
        Me.ClockwiseVideoBtn.Caption = "ClockwiseVideoBtn"
        Me.ClockwiseVideoBtn.LabHint = True
        Me.ClockwiseVideoBtn.Location = New System.Drawing.Point(464, 165)
        Me.ClockwiseVideoBtn.MouDisabled = Nothing
        Me.ClockwiseVideoBtn.MouDisabledB = Nothing
        Me.ClockwiseVideoBtn.MouMouseDown = Nothing
        Me.ClockwiseVideoBtn.MouMouseDownB = Nothing
        Me.ClockwiseVideoBtn.MouMouseOn = Nothing
        Me.ClockwiseVideoBtn.MouMouseOnB = Nothing
        Me.ClockwiseVideoBtn.MouNormal = Nothing
        Me.ClockwiseVideoBtn.MouNormalB = Nothing
        Me.ClockwiseVideoBtn.Name = "ClockwiseVideoBtn"
        Me.ClockwiseVideoBtn.Selected = False
        Me.ClockwiseVideoBtn.SelectedImage = Nothing
        Me.ClockwiseVideoBtn.SetTip = ""
        Me.ClockwiseVideoBtn.ShowCaption = True
        Me.ClockwiseVideoBtn.ShowIcon = False
        Me.ClockwiseVideoBtn.Size = New System.Drawing.Size(117, 14)
        Me.ClockwiseVideoBtn.TabIndex = 157
        Me.ClockwiseVideoBtn.TextMove = True
        '
        'StopBtn
        '
        Me.StopBtn.BackColor = System.Drawing.Color.Transparent
        Me.StopBtn.ButtonIcon = Nothing
        Me.StopBtn.Caption = "StopBtn"
        Me.StopBtn.LabHint = True
        Me.StopBtn.Location = New System.Drawing.Point(109, 164)
        Me.StopBtn.MouDisabled = Nothing
        Me.StopBtn.MouDisabledB = Nothing
        Me.StopBtn.MouMouseDown = Nothing
        Me.StopBtn.MouMouseDownB = Nothing
        Me.StopBtn.MouMouseOn = Nothing
        Me.StopBtn.MouMouseOnB = Nothing
        Me.StopBtn.MouNormal = Nothing
        Me.StopBtn.MouNormalB = Nothing
        Me.StopBtn.Name = "StopBtn"
        Me.StopBtn.Selected = False
        Me.StopBtn.SelectedImage = Nothing
        Me.StopBtn.SetTip = ""
        Me.StopBtn.ShowCaption = True
        Me.StopBtn.ShowIcon = False
        Me.StopBtn.Size = New System.Drawing.Size(71, 14)
        Me.StopBtn.TabIndex = 153
        Me.StopBtn.TextMove = True
        '
        'PlayBtn
        '
        Me.PlayBtn.BackColor = System.Drawing.Color.Transparent
        Me.PlayBtn.BtnState = True
        Me.PlayBtn.BtnType = True
        Me.PlayBtn.ButtonIcon = Nothing
        Me.PlayBtn.Caption = "PlayBtn"
        Me.PlayBtn.LabHint = True
        Me.PlayBtn.Location = New System.Drawing.Point(53, 164)
        Me.PlayBtn.MouDisabled = Nothing
        Me.PlayBtn.MouDisabledB = Nothing
        Me.PlayBtn.MouMouseDown = Nothing
        Me.PlayBtn.MouMouseDownB = Nothing
        Me.PlayBtn.MouMouseOn = Nothing
        Me.PlayBtn.MouMouseOnB = Nothing
        Me.PlayBtn.MouNormal = Nothing
        Me.PlayBtn.MouNormalB = Nothing
        Me.PlayBtn.Name = "PlayBtn"
        Me.PlayBtn.Selected = False
        Me.PlayBtn.SelectedImage = Nothing
        Me.PlayBtn.SetTip = ""
        Me.PlayBtn.ShowCaption = True
        Me.PlayBtn.ShowIcon = False
        Me.PlayBtn.Size = New System.Drawing.Size(81, 14)
        Me.PlayBtn.TabIndex = 152
        Me.PlayBtn.TextMove = True
        '
        'MinBtn
        '
        Me.MinBtn.BackColor = System.Drawing.Color.Transparent
        Me.MinBtn.ButtonIcon = Nothing
        Me.MinBtn.Caption = "MinBtn"
        Me.MinBtn.LabHint = True
        Me.MinBtn.Location = New System.Drawing.Point(692, 1)
        Me.MinBtn.MouDisabled = Nothing
        Me.MinBtn.MouDisabledB = Nothing
        Me.MinBtn.MouMouseDown = Nothing
        Me.MinBtn.MouMouseDownB = Nothing
        Me.MinBtn.MouMouseOn = Nothing
        Me.MinBtn.MouMouseOnB = Nothing
        Me.MinBtn.MouNormal = Nothing
        Me.MinBtn.MouNormalB = Nothing
        Me.MinBtn.Name = "MinBtn"
        Me.MinBtn.Selected = False
        Me.MinBtn.SelectedImage = Nothing
        Me.MinBtn.SetTip = ""
        Me.MinBtn.ShowCaption = True
        Me.MinBtn.ShowIcon = False
        Me.MinBtn.Size = New System.Drawing.Size(50, 25)
        Me.MinBtn.TabIndex = 151
        Me.MinBtn.TextMove = True
        '
        'OkBtn
        '
        Me.OkBtn.BackColor = System.Drawing.Color.Transparent
        Me.OkBtn.ButtonIcon = Nothing
        Me.OkBtn.Caption = "OkBtn"
        Me.OkBtn.LabHint = True
        Me.OkBtn.Location = New System.Drawing.Point(704, 290)
        Me.OkBtn.MouDisabled = Nothing
        Me.OkBtn.MouDisabledB = Nothing
        Me.OkBtn.MouMouseDown = Nothing
        Me.OkBtn.MouMouseDownB = Nothing
        Me.OkBtn.MouMouseOn = Nothing
        Me.OkBtn.MouMouseOnB = Nothing
        Me.OkBtn.MouNormal = Nothing
        Me.OkBtn.MouNormalB = Nothing
        Me.OkBtn.Name = "OkBtn"
        Me.OkBtn.Selected = False
        Me.OkBtn.SelectedImage = Nothing
        Me.OkBtn.SetTip = ""
        Me.OkBtn.ShowCaption = True
        Me.OkBtn.ShowIcon = False
        Me.OkBtn.Size = New System.Drawing.Size(50, 25)
        Me.OkBtn.TabIndex = 149
        Me.OkBtn.TextMove = True
        '
        'ExitBtn
        '
        Me.ExitBtn.BackColor = System.Drawing.Color.Transparent
        Me.ExitBtn.ButtonIcon = Nothing
        Me.ExitBtn.Caption = "ExitBtn"
        Me.ExitBtn.LabHint = True
        Me.ExitBtn.Location = New System.Drawing.Point(768, 1)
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
        Me.ExitBtn.Size = New System.Drawing.Size(50, 25)
        Me.ExitBtn.TabIndex = 139
        Me.ExitBtn.TextMove = True
        '
        'IMG_Glasses
        '
        Me.IMG_Glasses.BackColor = System.Drawing.Color.Aqua
        Me.IMG_Glasses.Location = New System.Drawing.Point(776, 33)
        Me.IMG_Glasses.Name = "IMG_Glasses"
        Me.IMG_Glasses.Size = New System.Drawing.Size(41, 39)
        Me.IMG_Glasses.TabIndex = 185
        Me.IMG_Glasses.Text = "drmImageList1"
        '
        'VideoEditForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(829, 618)
        Me.Controls.Add(Me.TabWatermarkBtn)
        Me.Controls.Add(Me.TabWatermarkPanel)
        Me.Controls.Add(Me.pic_playaudio)
        Me.Controls.Add(Me.TabAudioEffectBtn)
        Me.Controls.Add(Me.TabAudioEffectPanel)
        Me.Controls.Add(Me.Tab3DEffectBtn)
        Me.Controls.Add(Me.Tab3DEffectPanel)
        Me.Controls.Add(Me.PlayerTimeLab)
        Me.Controls.Add(Me.OriginalPanel)
        Me.Controls.Add(Me.MainImage)
        Me.Controls.Add(Me.OutputPanel)
        Me.Controls.Add(Me.ImgPreList)
        Me.Controls.Add(Me.TabEffectPanel)
        Me.Controls.Add(Me.VideoTrack_TBar)
        Me.Controls.Add(Me.TabCropPanel)
        Me.Controls.Add(Me.TabEffectBtn)
        Me.Controls.Add(Me.TabCropBtn)
        Me.Controls.Add(Me.VerticalVideoBtn)
        Me.Controls.Add(Me.HorizontalVideoBtn)
        Me.Controls.Add(Me.AntiClockwiseVideoBtn)
        Me.Controls.Add(Me.ClockwiseVideoBtn)
        Me.Controls.Add(Me.StopBtn)
        Me.Controls.Add(Me.PlayBtn)
        Me.Controls.Add(Me.MinBtn)
        Me.Controls.Add(Me.OkBtn)
        Me.Controls.Add(Me.TitleLab)
        Me.Controls.Add(Me.ExitBtn)
        Me.Controls.Add(Me.IMG_Glasses)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "VideoEditForm"
        Me.Opacity = 0R
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DrabeTo Video Converter"
        Me.TabCropPanel.ResumeLayout(False)
        CType(Me.BottomNum, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TopNum, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RightNum, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LeftNum, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabEffectPanel.ResumeLayout(False)
        CType(Me.MainImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Tab3DEffectPanel.ResumeLayout(False)
        Me.Tab3DEffectPanel.PerformLayout()
        Me.TabAudioEffectPanel.ResumeLayout(False)
        Me.TabAudioEffectPanel.PerformLayout()
        CType(Me.ShowFadeOutPic, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ShowFadeInPic, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_playaudio, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabWatermarkPanel.ResumeLayout(False)
        Me.TabWatermarkPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
