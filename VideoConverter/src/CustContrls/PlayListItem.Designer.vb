Namespace VideoConverter.CustContrls

    Partial Public Class PlayListItem

        Private MainImage As System.Windows.Forms.PictureBox
        Private ThumbnailPic As System.Windows.Forms.PictureBox
        Private OutNamePic As System.Windows.Forms.PictureBox
        Private WithEvents OutNameText As System.Windows.Forms.TextBox
        Private WithEvents OutNameLab As System.Windows.Forms.Label
        Private FileTimePic As System.Windows.Forms.PictureBox
        Private FileTimeLab As System.Windows.Forms.Label
        Private ViewSizePic As System.Windows.Forms.PictureBox
        Private ViewSizeLab As System.Windows.Forms.Label
        Private AudioStreamPic As System.Windows.Forms.PictureBox
        Private AudioInfoPic As System.Windows.Forms.PictureBox
        Private AudioInfoLab As System.Windows.Forms.Label
        Private SubTitlePic As System.Windows.Forms.PictureBox
        Private SubTitleLab As System.Windows.Forms.Label
        Private ConvertStatePic As System.Windows.Forms.PictureBox
        Private WithEvents AudioStreamBtn As VideoConverter.Controls.XuImageButton
        Private ConvertProgressBar As VideoConverter.Controls.PlayProgressBar
        Private cmsAudioStreamSelect As System.Windows.Forms.ContextMenuStrip

        Private ConvertTypeBtn As VideoConverter.Controls.XuImageButton
        Public WithEvents StopBtn As VideoConverter.Controls.XuImageButton
        Private WithEvents DeleteBtn As VideoConverter.Controls.XuImageButton
        Private WithEvents MoveUpBtn As VideoConverter.Controls.XuImageButton
        Private WithEvents MoveDownBtn As VideoConverter.Controls.XuImageButton
        Private pan_operation As DoubleBufferedPanel
        Private labProgress As System.Windows.Forms.Label

        Private components As System.ComponentModel.IContainer

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If (components IsNot Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Me.OutNameText = New System.Windows.Forms.TextBox()
            Me.ThumbnailPic = New System.Windows.Forms.PictureBox()
            Me.OutNamePic = New System.Windows.Forms.PictureBox()
            Me.FileTimePic = New System.Windows.Forms.PictureBox()
            Me.ViewSizePic = New System.Windows.Forms.PictureBox()
            Me.OutNameLab = New System.Windows.Forms.Label()
            Me.FileTimeLab = New System.Windows.Forms.Label()
            Me.ViewSizeLab = New System.Windows.Forms.Label()
            Me.MainImage = New System.Windows.Forms.PictureBox()
            Me.AudioInfoPic = New System.Windows.Forms.PictureBox()
            Me.AudioInfoLab = New System.Windows.Forms.Label()
            Me.SubTitlePic = New System.Windows.Forms.PictureBox()
            Me.SubTitleLab = New System.Windows.Forms.Label()
            Me.cmsAudioStreamSelect = New System.Windows.Forms.ContextMenuStrip(Me.components)
            Me.AudioStreamPic = New System.Windows.Forms.PictureBox()
            Me.pan_operation = New DoubleBufferedPanel()
            Me.ConvertTypeBtn = New VideoConverter.Controls.XuImageButton()
            Me.ConvertStatePic = New System.Windows.Forms.PictureBox()
            Me.MoveDownBtn = New VideoConverter.Controls.XuImageButton()
            Me.DeleteBtn = New VideoConverter.Controls.XuImageButton()
            Me.MoveUpBtn = New VideoConverter.Controls.XuImageButton()
            Me.StopBtn = New VideoConverter.Controls.XuImageButton()
            Me.AudioStreamBtn = New VideoConverter.Controls.XuImageButton()
            Me.ConvertProgressBar = New VideoConverter.Controls.PlayProgressBar()
            Me.labProgress = New System.Windows.Forms.Label()
            CType(Me.ThumbnailPic, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.OutNamePic, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.FileTimePic, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.ViewSizePic, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.MainImage, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.AudioInfoPic, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.SubTitlePic, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.AudioStreamPic, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.pan_operation.SuspendLayout()
            CType(Me.ConvertStatePic, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'OutNameText
            '
            Me.OutNameText.BorderStyle = System.Windows.Forms.BorderStyle.None
            Me.OutNameText.Location = New System.Drawing.Point(168, 10)
            Me.OutNameText.Name = "OutNameText"
            Me.OutNameText.Size = New System.Drawing.Size(100, 14)
            Me.OutNameText.TabIndex = 0
            Me.OutNameText.Visible = False
            '
            'ThumbnailPic
            '
            Me.ThumbnailPic.Location = New System.Drawing.Point(3, 23)
            Me.ThumbnailPic.Name = "ThumbnailPic"
            Me.ThumbnailPic.Size = New System.Drawing.Size(103, 81)
            Me.ThumbnailPic.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
            Me.ThumbnailPic.TabIndex = 2
            Me.ThumbnailPic.TabStop = False
            '
            'OutNamePic
            '
            Me.OutNamePic.BackColor = System.Drawing.Color.Transparent
            Me.OutNamePic.Location = New System.Drawing.Point(139, 23)
            Me.OutNamePic.Name = "OutNamePic"
            Me.OutNamePic.Size = New System.Drawing.Size(23, 16)
            Me.OutNamePic.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
            Me.OutNamePic.TabIndex = 3
            Me.OutNamePic.TabStop = False
            '
            'FileTimePic
            '
            Me.FileTimePic.BackColor = System.Drawing.Color.Transparent
            Me.FileTimePic.Location = New System.Drawing.Point(170, 103)
            Me.FileTimePic.Name = "FileTimePic"
            Me.FileTimePic.Size = New System.Drawing.Size(23, 16)
            Me.FileTimePic.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
            Me.FileTimePic.TabIndex = 3
            Me.FileTimePic.TabStop = False
            '
            'ViewSizePic
            '
            Me.ViewSizePic.BackColor = System.Drawing.Color.Transparent
            Me.ViewSizePic.Location = New System.Drawing.Point(218, 103)
            Me.ViewSizePic.Name = "ViewSizePic"
            Me.ViewSizePic.Size = New System.Drawing.Size(23, 16)
            Me.ViewSizePic.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
            Me.ViewSizePic.TabIndex = 3
            Me.ViewSizePic.TabStop = False
            '
            'OutNameLab
            '
            Me.OutNameLab.AutoSize = True
            Me.OutNameLab.BackColor = System.Drawing.Color.Transparent
            Me.OutNameLab.Location = New System.Drawing.Point(168, 27)
            Me.OutNameLab.Name = "OutNameLab"
            Me.OutNameLab.Size = New System.Drawing.Size(41, 12)
            Me.OutNameLab.TabIndex = 4
            Me.OutNameLab.Text = "label1"
            '
            'FileTimeLab
            '
            Me.FileTimeLab.AutoSize = True
            Me.FileTimeLab.BackColor = System.Drawing.Color.Transparent
            Me.FileTimeLab.Location = New System.Drawing.Point(195, 103)
            Me.FileTimeLab.Name = "FileTimeLab"
            Me.FileTimeLab.Size = New System.Drawing.Size(0, 12)
            Me.FileTimeLab.TabIndex = 4
            '
            'ViewSizeLab
            '
            Me.ViewSizeLab.AutoSize = True
            Me.ViewSizeLab.BackColor = System.Drawing.Color.Transparent
            Me.ViewSizeLab.Location = New System.Drawing.Point(247, 103)
            Me.ViewSizeLab.Name = "ViewSizeLab"
            Me.ViewSizeLab.Size = New System.Drawing.Size(71, 12)
            Me.ViewSizeLab.TabIndex = 4
            Me.ViewSizeLab.Text = "ViewSizeLab"
            '
            'MainImage
            '
            Me.MainImage.Location = New System.Drawing.Point(21, 5)
            Me.MainImage.Name = "MainImage"
            Me.MainImage.Size = New System.Drawing.Size(105, 12)
            Me.MainImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
            Me.MainImage.TabIndex = 148
            Me.MainImage.TabStop = False
            '
            'AudioInfoPic
            '
            Me.AudioInfoPic.BackColor = System.Drawing.Color.Transparent
            Me.AudioInfoPic.Location = New System.Drawing.Point(308, 23)
            Me.AudioInfoPic.Name = "AudioInfoPic"
            Me.AudioInfoPic.Size = New System.Drawing.Size(28, 21)
            Me.AudioInfoPic.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
            Me.AudioInfoPic.TabIndex = 149
            Me.AudioInfoPic.TabStop = False
            Me.AudioInfoPic.Visible = False
            '
            'AudioInfoLab
            '
            Me.AudioInfoLab.AutoSize = True
            Me.AudioInfoLab.Location = New System.Drawing.Point(348, 27)
            Me.AudioInfoLab.Name = "AudioInfoLab"
            Me.AudioInfoLab.Size = New System.Drawing.Size(77, 12)
            Me.AudioInfoLab.TabIndex = 150
            Me.AudioInfoLab.Text = "AudioInfoLab"
            Me.AudioInfoLab.Visible = False
            '
            'SubTitlePic
            '
            Me.SubTitlePic.BackColor = System.Drawing.Color.Transparent
            Me.SubTitlePic.Location = New System.Drawing.Point(324, 98)
            Me.SubTitlePic.Name = "SubTitlePic"
            Me.SubTitlePic.Size = New System.Drawing.Size(28, 21)
            Me.SubTitlePic.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
            Me.SubTitlePic.TabIndex = 149
            Me.SubTitlePic.TabStop = False
            Me.SubTitlePic.Visible = False
            '
            'SubTitleLab
            '
            Me.SubTitleLab.AutoSize = True
            Me.SubTitleLab.Location = New System.Drawing.Point(373, 103)
            Me.SubTitleLab.Name = "SubTitleLab"
            Me.SubTitleLab.Size = New System.Drawing.Size(71, 12)
            Me.SubTitleLab.TabIndex = 150
            Me.SubTitleLab.Text = "SubTitleLab"
            Me.SubTitleLab.Visible = False
            '
            'cmsAudioStreamSelect
            '
            Me.cmsAudioStreamSelect.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(188, Byte), Integer))
            Me.cmsAudioStreamSelect.Name = "cmsAudioStreamSelect"
            Me.cmsAudioStreamSelect.Size = New System.Drawing.Size(61, 4)
            '
            'AudioStreamPic
            '
            Me.AudioStreamPic.BackColor = System.Drawing.Color.Transparent
            Me.AudioStreamPic.Location = New System.Drawing.Point(139, 98)
            Me.AudioStreamPic.Name = "AudioStreamPic"
            Me.AudioStreamPic.Size = New System.Drawing.Size(23, 16)
            Me.AudioStreamPic.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
            Me.AudioStreamPic.TabIndex = 3
            Me.AudioStreamPic.TabStop = False
            '
            'pan_operation
            '
            Me.pan_operation.BackColor = System.Drawing.Color.Transparent
            Me.pan_operation.Controls.Add(Me.ConvertTypeBtn)
            Me.pan_operation.Controls.Add(Me.ConvertStatePic)
            Me.pan_operation.Controls.Add(Me.MoveDownBtn)
            Me.pan_operation.Controls.Add(Me.DeleteBtn)
            Me.pan_operation.Controls.Add(Me.MoveUpBtn)
            Me.pan_operation.Controls.Add(Me.StopBtn)
            Me.pan_operation.Location = New System.Drawing.Point(464, 27)
            Me.pan_operation.Name = "pan_operation"
            Me.pan_operation.Size = New System.Drawing.Size(230, 92)
            Me.pan_operation.TabIndex = 152
            '
            'ConvertTypeBtn
            '
            Me.ConvertTypeBtn.BackColor = System.Drawing.Color.DarkRed
            Me.ConvertTypeBtn.ButtonIcon = Nothing
            Me.ConvertTypeBtn.Caption = "ConvertTypeBtn"
            Me.ConvertTypeBtn.LabHint = True
            Me.ConvertTypeBtn.Location = New System.Drawing.Point(22, 18)
            Me.ConvertTypeBtn.MouDisabled = Nothing
            Me.ConvertTypeBtn.MouDisabledB = Nothing
            Me.ConvertTypeBtn.MouMouseDown = Nothing
            Me.ConvertTypeBtn.MouMouseDownB = Nothing
            Me.ConvertTypeBtn.MouMouseOn = Nothing
            Me.ConvertTypeBtn.MouMouseOnB = Nothing
            Me.ConvertTypeBtn.MouNormal = Nothing
            Me.ConvertTypeBtn.MouNormalB = Nothing
            Me.ConvertTypeBtn.Name = "ConvertTypeBtn"
            Me.ConvertTypeBtn.Selected = False
            Me.ConvertTypeBtn.SelectedImage = Nothing
            Me.ConvertTypeBtn.SetTip = ""
            Me.ConvertTypeBtn.ShowCaption = False
            Me.ConvertTypeBtn.ShowIcon = False
            Me.ConvertTypeBtn.Size = New System.Drawing.Size(79, 52)
            Me.ConvertTypeBtn.TabIndex = 147
            Me.ConvertTypeBtn.TextMove = True
            '
            'ConvertStatePic
            '
            Me.ConvertStatePic.BackColor = System.Drawing.Color.Transparent
            Me.ConvertStatePic.Location = New System.Drawing.Point(138, 18)
            Me.ConvertStatePic.Name = "ConvertStatePic"
            Me.ConvertStatePic.Size = New System.Drawing.Size(28, 20)
            Me.ConvertStatePic.TabIndex = 151
            Me.ConvertStatePic.TabStop = False
            Me.ConvertStatePic.Visible = False
            '
            'MoveDownBtn
            '
            Me.MoveDownBtn.BackColor = System.Drawing.Color.Transparent
            Me.MoveDownBtn.ButtonIcon = Nothing
            Me.MoveDownBtn.Caption = "Down"
            Me.MoveDownBtn.LabHint = True
            Me.MoveDownBtn.Location = New System.Drawing.Point(171, 36)
            Me.MoveDownBtn.MouDisabled = Nothing
            Me.MoveDownBtn.MouDisabledB = Nothing
            Me.MoveDownBtn.MouMouseDown = Nothing
            Me.MoveDownBtn.MouMouseDownB = Nothing
            Me.MoveDownBtn.MouMouseOn = Nothing
            Me.MoveDownBtn.MouMouseOnB = Nothing
            Me.MoveDownBtn.MouNormal = Nothing
            Me.MoveDownBtn.MouNormalB = Nothing
            Me.MoveDownBtn.Name = "MoveDownBtn"
            Me.MoveDownBtn.Selected = False
            Me.MoveDownBtn.SelectedImage = Nothing
            Me.MoveDownBtn.SetTip = ""
            Me.MoveDownBtn.ShowCaption = True
            Me.MoveDownBtn.ShowIcon = False
            Me.MoveDownBtn.Size = New System.Drawing.Size(36, 29)
            Me.MoveDownBtn.TabIndex = 147
            Me.MoveDownBtn.TextMove = True
            Me.MoveDownBtn.Visible = False
            '
            'DeleteBtn
            '
            Me.DeleteBtn.BackColor = System.Drawing.Color.Transparent
            Me.DeleteBtn.ButtonIcon = Nothing
            Me.DeleteBtn.Caption = "Del"
            Me.DeleteBtn.LabHint = True
            Me.DeleteBtn.Location = New System.Drawing.Point(181, 19)
            Me.DeleteBtn.MouDisabled = Nothing
            Me.DeleteBtn.MouDisabledB = Nothing
            Me.DeleteBtn.MouMouseDown = Nothing
            Me.DeleteBtn.MouMouseDownB = Nothing
            Me.DeleteBtn.MouMouseOn = Nothing
            Me.DeleteBtn.MouMouseOnB = Nothing
            Me.DeleteBtn.MouNormal = Nothing
            Me.DeleteBtn.MouNormalB = Nothing
            Me.DeleteBtn.Name = "DeleteBtn"
            Me.DeleteBtn.Selected = False
            Me.DeleteBtn.SelectedImage = Nothing
            Me.DeleteBtn.SetTip = ""
            Me.DeleteBtn.ShowCaption = True
            Me.DeleteBtn.ShowIcon = False
            Me.DeleteBtn.Size = New System.Drawing.Size(26, 19)
            Me.DeleteBtn.TabIndex = 147
            Me.DeleteBtn.TextMove = True
            Me.DeleteBtn.Visible = False
            '
            'MoveUpBtn
            '
            Me.MoveUpBtn.BackColor = System.Drawing.Color.Transparent
            Me.MoveUpBtn.ButtonIcon = Nothing
            Me.MoveUpBtn.Caption = "Up"
            Me.MoveUpBtn.LabHint = True
            Me.MoveUpBtn.Location = New System.Drawing.Point(123, 44)
            Me.MoveUpBtn.MouDisabled = Nothing
            Me.MoveUpBtn.MouDisabledB = Nothing
            Me.MoveUpBtn.MouMouseDown = Nothing
            Me.MoveUpBtn.MouMouseDownB = Nothing
            Me.MoveUpBtn.MouMouseOn = Nothing
            Me.MoveUpBtn.MouMouseOnB = Nothing
            Me.MoveUpBtn.MouNormal = Nothing
            Me.MoveUpBtn.MouNormalB = Nothing
            Me.MoveUpBtn.Name = "MoveUpBtn"
            Me.MoveUpBtn.Selected = False
            Me.MoveUpBtn.SelectedImage = Nothing
            Me.MoveUpBtn.SetTip = ""
            Me.MoveUpBtn.ShowCaption = True
            Me.MoveUpBtn.ShowIcon = False
            Me.MoveUpBtn.Size = New System.Drawing.Size(22, 19)
            Me.MoveUpBtn.TabIndex = 147
            Me.MoveUpBtn.TextMove = True
            Me.MoveUpBtn.Visible = False
            '
            'StopBtn
            '
            Me.StopBtn.BackColor = System.Drawing.Color.Transparent
            Me.StopBtn.BtnType = True
            Me.StopBtn.ButtonIcon = Nothing
            Me.StopBtn.Caption = "Stop"
            Me.StopBtn.LabHint = True
            Me.StopBtn.Location = New System.Drawing.Point(151, 62)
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
            Me.StopBtn.Size = New System.Drawing.Size(31, 27)
            Me.StopBtn.TabIndex = 147
            Me.StopBtn.TextMove = True
            Me.StopBtn.Visible = False
            '
            'AudioStreamBtn
            '
            Me.AudioStreamBtn.BackColor = System.Drawing.Color.DarkRed
            Me.AudioStreamBtn.ButtonIcon = Nothing
            Me.AudioStreamBtn.Caption = ""
            Me.AudioStreamBtn.LabHint = True
            Me.AudioStreamBtn.Location = New System.Drawing.Point(206, 63)
            Me.AudioStreamBtn.MouDisabled = Nothing
            Me.AudioStreamBtn.MouDisabledB = Nothing
            Me.AudioStreamBtn.MouMouseDown = Nothing
            Me.AudioStreamBtn.MouMouseDownB = Nothing
            Me.AudioStreamBtn.MouMouseOn = Nothing
            Me.AudioStreamBtn.MouMouseOnB = Nothing
            Me.AudioStreamBtn.MouNormal = Nothing
            Me.AudioStreamBtn.MouNormalB = Nothing
            Me.AudioStreamBtn.Name = "AudioStreamBtn"
            Me.AudioStreamBtn.Selected = False
            Me.AudioStreamBtn.SelectedImage = Nothing
            Me.AudioStreamBtn.SetTip = ""
            Me.AudioStreamBtn.ShowCaption = False
            Me.AudioStreamBtn.ShowIcon = False
            Me.AudioStreamBtn.Size = New System.Drawing.Size(71, 24)
            Me.AudioStreamBtn.TabIndex = 147
            Me.AudioStreamBtn.TextMove = False
            '
            'ConvertProgressBar
            '
            Me.ConvertProgressBar.AlwayChangeValue = False
            Me.ConvertProgressBar.AlwayShowProgressBtn = False
            Me.ConvertProgressBar.BackColor = System.Drawing.Color.Transparent
            Me.ConvertProgressBar.CanChangeProgressByMouse = False
            Me.ConvertProgressBar.ElementOffset_X = 7
            Me.ConvertProgressBar.ForeColor = System.Drawing.Color.Transparent
            Me.ConvertProgressBar.ForeImage = Nothing
            Me.ConvertProgressBar.Location = New System.Drawing.Point(296, 63)
            Me.ConvertProgressBar.MaxValue = CType(100, Long)
            Me.ConvertProgressBar.Name = "ConvertProgressBar"
            Me.ConvertProgressBar.ProgressBackImage = Nothing
            Me.ConvertProgressBar.ProgressHeight = 0
            Me.ConvertProgressBar.ProgressWidth = 86
            Me.ConvertProgressBar.Size = New System.Drawing.Size(100, 14)
            Me.ConvertProgressBar.TabIndex = 6
            Me.ConvertProgressBar.Value = CType(0, Long)
            Me.ConvertProgressBar.ValueBtnColor = System.Drawing.Color.Transparent
            Me.ConvertProgressBar.ValueBtnImage = Nothing
            Me.ConvertProgressBar.ValueBtnRectangle = New System.Drawing.Rectangle(-7, 0, 14, 14)
            Me.ConvertProgressBar.ValueImageBtnDefault = Nothing
            Me.ConvertProgressBar.ValueImageBtnDisabled = Nothing
            Me.ConvertProgressBar.ValueImageBtnDown = Nothing
            Me.ConvertProgressBar.ValueImageBtnOn = Nothing
            Me.ConvertProgressBar.Visible = False
            '
            'labProgress
            '
            Me.labProgress.AutoSize = True
            Me.labProgress.BackColor = System.Drawing.Color.Transparent
            Me.labProgress.Location = New System.Drawing.Point(402, 63)
            Me.labProgress.Name = "labProgress"
            Me.labProgress.Size = New System.Drawing.Size(23, 12)
            Me.labProgress.TabIndex = 153
            Me.labProgress.Text = "lab"
            Me.labProgress.Visible = False
            '
            'PlayListItem
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.Controls.Add(Me.labProgress)
            Me.Controls.Add(Me.pan_operation)
            Me.Controls.Add(Me.SubTitleLab)
            Me.Controls.Add(Me.AudioInfoLab)
            Me.Controls.Add(Me.SubTitlePic)
            Me.Controls.Add(Me.AudioInfoPic)
            Me.Controls.Add(Me.MainImage)
            Me.Controls.Add(Me.AudioStreamBtn)
            Me.Controls.Add(Me.ConvertProgressBar)
            Me.Controls.Add(Me.ViewSizeLab)
            Me.Controls.Add(Me.FileTimeLab)
            Me.Controls.Add(Me.OutNameLab)
            Me.Controls.Add(Me.ViewSizePic)
            Me.Controls.Add(Me.AudioStreamPic)
            Me.Controls.Add(Me.FileTimePic)
            Me.Controls.Add(Me.OutNamePic)
            Me.Controls.Add(Me.ThumbnailPic)
            Me.Controls.Add(Me.OutNameText)
            Me.DoubleBuffered = True
            Me.Name = "PlayListItem"
            Me.Size = New System.Drawing.Size(707, 180)
            CType(Me.ThumbnailPic, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.OutNamePic, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.FileTimePic, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.ViewSizePic, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.MainImage, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.AudioInfoPic, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.SubTitlePic, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.AudioStreamPic, System.ComponentModel.ISupportInitialize).EndInit()
            Me.pan_operation.ResumeLayout(False)
            CType(Me.ConvertStatePic, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub

    End Class

End Namespace
