Namespace VideoConverter
Partial Class TrimForm
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    Private WithEvents AddClipBtn As VideoConverter.Controls.XuImageButton
    Private WithEvents DelClipBtn As VideoConverter.Controls.XuImageButton
    Private WithEvents ExitBtn As VideoConverter.Controls.XuImageButton
    Private ImgPreList As VideoConverter.CustContrls.ImagePreviewList
    Private WithEvents MainImage As System.Windows.Forms.PictureBox
    Private WithEvents mergeFilesCheck As VideoConverter.Controls.NewCheckButton
    Private WithEvents MinBtn As VideoConverter.Controls.XuImageButton
    Private WithEvents MoveEndTimeBtn As VideoConverter.Controls.XuImageButton
    Private WithEvents MoveStartTimeBtn As VideoConverter.Controls.XuImageButton
    Private WithEvents OkBtn As VideoConverter.Controls.XuImageButton
    Private play_Bar As VideoConverter.Controls.PlayProgressBar
    Private WithEvents PlayBtn As VideoConverter.Controls.XuImageButton
    Private WithEvents PlayClipBtn As VideoConverter.Controls.XuImageButton
    Private PlayPanel As System.Windows.Forms.Panel
    Private WithEvents SetEndTimeByPlayBtn As VideoConverter.Controls.XuImageButton
    Private WithEvents SetEndTimeDownBtn As VideoConverter.Controls.XuImageButton
    Private SetEndTimeLab As System.Windows.Forms.Label
    Private WithEvents SetEndTimeOkBtn As VideoConverter.Controls.XuImageButton
    Private WithEvents SetEndTimeUpBtn As VideoConverter.Controls.XuImageButton
    Private WithEvents SetStartTimeByPlayBtn As VideoConverter.Controls.XuImageButton
    Private WithEvents SetStartTimeDownBtn As VideoConverter.Controls.XuImageButton
    Private SetStartTimeLab As System.Windows.Forms.Label
    Private WithEvents SetStartTimeOkBtn As VideoConverter.Controls.XuImageButton
    Private WithEvents SetStartTimeUpBtn As VideoConverter.Controls.XuImageButton
    Private ShowEndTimeLab As System.Windows.Forms.Label
    Private ShowEndTimePic As System.Windows.Forms.PictureBox
    Private ShowStartTimeLab As System.Windows.Forms.Label
    Private ShowStartTimePic As System.Windows.Forms.PictureBox
    Private WithEvents StartTimer As System.Windows.Forms.Timer
    Private WithEvents StopBtn As VideoConverter.Controls.XuImageButton
    Private TitleEndTimeLab As System.Windows.Forms.Label
    Private WithEvents TitleLab As System.Windows.Forms.Label
    Private TitleNameLab As System.Windows.Forms.Label
    Private TitleStartTimeLab As System.Windows.Forms.Label
    Private TitleTimeLangthLab As System.Windows.Forms.Label
    Public WithEvents TrimItemsListView As TrimListView
    Private TrimNumLab As System.Windows.Forms.Label

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso (Me.components IsNot Nothing) Then
            Me.components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TitleLab = New System.Windows.Forms.Label()
        Me.MainImage = New System.Windows.Forms.PictureBox()
        Me.PlayPanel = New System.Windows.Forms.Panel()
        Me.TrimNumLab = New System.Windows.Forms.Label()

        Me.TrimItemsListView = New TrimListView()
        Me.ImgPreList = New VideoConverter.CustContrls.ImagePreviewList()
        Me.mergeFilesCheck = New VideoConverter.Controls.NewCheckButton(Me.components)
        Me.play_Bar = New VideoConverter.Controls.PlayProgressBar()
        Me.MoveEndTimeBtn = New VideoConverter.Controls.XuImageButton()
        Me.MoveStartTimeBtn = New VideoConverter.Controls.XuImageButton()
        Me.OkBtn = New VideoConverter.Controls.XuImageButton()
        Me.DelClipBtn = New VideoConverter.Controls.XuImageButton()
        Me.AddClipBtn = New VideoConverter.Controls.XuImageButton()
        Me.SetEndTimeByPlayBtn = New VideoConverter.Controls.XuImageButton()
        Me.SetStartTimeByPlayBtn = New VideoConverter.Controls.XuImageButton()
        Me.StopBtn = New VideoConverter.Controls.XuImageButton()
        Me.PlayClipBtn = New VideoConverter.Controls.XuImageButton()
        Me.PlayBtn = New VideoConverter.Controls.XuImageButton()
        Me.MinBtn = New VideoConverter.Controls.XuImageButton()
        Me.ExitBtn = New VideoConverter.Controls.XuImageButton()
        Me.StartTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SetStartTimeLab = New System.Windows.Forms.Label()
        Me.SetEndTimeLab = New System.Windows.Forms.Label()
        Me.ShowStartTimePic = New System.Windows.Forms.PictureBox()
        Me.ShowEndTimePic = New System.Windows.Forms.PictureBox()
        Me.SetStartTimeUpBtn = New VideoConverter.Controls.XuImageButton()
        Me.SetStartTimeDownBtn = New VideoConverter.Controls.XuImageButton()
        Me.SetEndTimeUpBtn = New VideoConverter.Controls.XuImageButton()
        Me.SetEndTimeDownBtn = New VideoConverter.Controls.XuImageButton()
        Me.SetStartTimeOkBtn = New VideoConverter.Controls.XuImageButton()
        Me.SetEndTimeOkBtn = New VideoConverter.Controls.XuImageButton()
        Me.ShowStartTimeLab = New System.Windows.Forms.Label()
        Me.ShowEndTimeLab = New System.Windows.Forms.Label()
        Me.TitleNameLab = New System.Windows.Forms.Label()
        Me.TitleStartTimeLab = New System.Windows.Forms.Label()
        Me.TitleEndTimeLab = New System.Windows.Forms.Label()
        Me.TitleTimeLangthLab = New System.Windows.Forms.Label()
        CType(Me.MainImage, System.ComponentModel.ISupportInitialize).BeginInit()

        CType(Me.ShowStartTimePic, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ShowEndTimePic, System.ComponentModel.ISupportInitialize).BeginInit()

        Me.SuspendLayout()
        '
        'TitleLab
        '
        Me.TitleLab.AutoSize = True
        Me.TitleLab.BackColor = System.Drawing.Color.Transparent
        Me.TitleLab.Location = New System.Drawing.Point(17, 11)
        Me.TitleLab.Name = "TitleLab"
        Me.TitleLab.Size = New System.Drawing.Size(53, 12)
        Me.TitleLab.TabIndex = 137
        Me.TitleLab.Text = "TitleLab"
        Me.TitleLab.Visible = False
        '
        'MainImage
        '
        Me.MainImage.Location = New System.Drawing.Point(12, 35)
        Me.MainImage.Name = "MainImage"
        Me.MainImage.Size = New System.Drawing.Size(27, 91)
        Me.MainImage.TabIndex = 138
        Me.MainImage.TabStop = False
        '
        'PlayPanel
        '
        Me.PlayPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.PlayPanel.Location = New System.Drawing.Point(101, 112)
        Me.PlayPanel.Name = "PlayPanel"
        Me.PlayPanel.Size = New System.Drawing.Size(494, 157)
        Me.PlayPanel.TabIndex = 149
        '
        'TrimNumLab
        '
        Me.TrimNumLab.BackColor = System.Drawing.Color.Transparent
        Me.TrimNumLab.Location = New System.Drawing.Point(186, 396)
        Me.TrimNumLab.Name = "TrimNumLab"
        Me.TrimNumLab.Size = New System.Drawing.Size(58, 12)
        Me.TrimNumLab.TabIndex = 161
        Me.TrimNumLab.Text = "Clip:1 Segments(Total)"
        Me.TrimNumLab.Visible = False
        '
        'TrimItemsListView
        '
        Me.TrimItemsListView.AutoScroll = True
        Me.TrimItemsListView.BackColor = System.Drawing.Color.FromArgb(CType(CType(195, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(189, Byte), Integer))
        Me.TrimItemsListView.ElementTIEndL = 0
        Me.TrimItemsListView.ElementTILengthL = 0
        Me.TrimItemsListView.ElementTIStartL = 0
        Me.TrimItemsListView.ElementTITtileL = 0
        Me.TrimItemsListView.ItemHeight = 18
        Me.TrimItemsListView.Location = New System.Drawing.Point(188, 411)
        Me.TrimItemsListView.MediaLength = CType(0, Long)
        Me.TrimItemsListView.Name = "TrimItemsListView"
        Me.TrimItemsListView.SelectedItem = Nothing
        Me.TrimItemsListView.SelectedItemColor = System.Drawing.Color.Empty
        Me.TrimItemsListView.Size = New System.Drawing.Size(293, 81)
        Me.TrimItemsListView.TabIndex = 160
        '
        'ImgPreList
        '
        Me.ImgPreList.BackColor = System.Drawing.Color.GreenYellow
        Me.ImgPreList.CanDelete = False
        Me.ImgPreList.ElementImgSize = New System.Drawing.Size(0, 0)
        Me.ImgPreList.ElementSpacing = 4
        Me.ImgPreList.Location = New System.Drawing.Point(89, 0)
        Me.ImgPreList.Name = "ImgPreList"
        Me.ImgPreList.PictureBoxBorderColorStr = Nothing
        Me.ImgPreList.Size = New System.Drawing.Size(587, 106)
        Me.ImgPreList.TabIndex = 156
        '
        'mergeFilesCheck
        '
        Me.mergeFilesCheck.AutoSize = True
        Me.mergeFilesCheck.BackColor = System.Drawing.Color.Transparent
        Me.mergeFilesCheck.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.mergeFilesCheck.Location = New System.Drawing.Point(12, 476)
        Me.mergeFilesCheck.Name = "mergeFilesCheck"
        Me.mergeFilesCheck.NoBtnDisabled = Nothing
        Me.mergeFilesCheck.NoBtnMouseDown = Nothing
        Me.mergeFilesCheck.NoBtnMouseOn = Nothing
        Me.mergeFilesCheck.NoBtnNormal = Nothing
        Me.mergeFilesCheck.Size = New System.Drawing.Size(111, 16)
        Me.mergeFilesCheck.TabIndex = 155
        Me.mergeFilesCheck.Text = "mergeFilesCheck"
        Me.mergeFilesCheck.UseVisualStyleBackColor = False
        Me.mergeFilesCheck.YesBtnDisabled = Nothing
        Me.mergeFilesCheck.YesBtnMouseDown = Nothing
        Me.mergeFilesCheck.YesBtnMouseOn = Nothing
        Me.mergeFilesCheck.YesBtnNormal = Nothing
        '
        'play_Bar
        '
        Me.play_Bar.AlwayChangeValue = False
        Me.play_Bar.AlwayShowProgressBtn = False
        Me.play_Bar.BackColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.play_Bar.CanChangeProgressByMouse = True
        Me.play_Bar.ElementOffset_X = 6
        Me.play_Bar.ForeColor = System.Drawing.Color.Yellow
        Me.play_Bar.ForeImage = Nothing
        Me.play_Bar.Location = New System.Drawing.Point(300, 323)
        Me.play_Bar.MaxValue = CType(100, Long)
        Me.play_Bar.Name = "play_Bar"
        Me.play_Bar.ProgressBackImage = Nothing
        Me.play_Bar.ProgressHeight = 3
        Me.play_Bar.ProgressWidth = 88
        Me.play_Bar.Size = New System.Drawing.Size(100, 13)
        Me.play_Bar.TabIndex = 153
        Me.play_Bar.Value = CType(0, Long)
        Me.play_Bar.ValueBtnColor = System.Drawing.Color.Red
        Me.play_Bar.ValueBtnImage = Nothing
        Me.play_Bar.ValueBtnRectangle = New System.Drawing.Rectangle(1, 0, 13, 13)
        Me.play_Bar.ValueImageBtnDefault = Nothing
        Me.play_Bar.ValueImageBtnDisabled = Nothing
        Me.play_Bar.ValueImageBtnDown = Nothing
        Me.play_Bar.ValueImageBtnOn = Nothing
        '
        'MoveEndTimeBtn
        '
        Me.MoveEndTimeBtn.BackColor = System.Drawing.Color.Transparent
        Me.MoveEndTimeBtn.ButtonIcon = Nothing
        Me.MoveEndTimeBtn.Caption = "MoveEndTimeBtn"
        Me.MoveEndTimeBtn.LabHint = True
        Me.MoveEndTimeBtn.Location = New System.Drawing.Point(406, 323)
        Me.MoveEndTimeBtn.MouDisabled = Nothing
        Me.MoveEndTimeBtn.MouDisabledB = Nothing
        Me.MoveEndTimeBtn.MouMouseDown = Nothing
        Me.MoveEndTimeBtn.MouMouseDownB = Nothing
        Me.MoveEndTimeBtn.MouMouseOn = Nothing
        Me.MoveEndTimeBtn.MouMouseOnB = Nothing
        Me.MoveEndTimeBtn.MouNormal = Nothing
        Me.MoveEndTimeBtn.MouNormalB = Nothing
        Me.MoveEndTimeBtn.Name = "MoveEndTimeBtn"
        Me.MoveEndTimeBtn.Selected = False
        Me.MoveEndTimeBtn.SelectedImage = Nothing
        Me.MoveEndTimeBtn.SetTip = ""
        Me.MoveEndTimeBtn.ShowCaption = True
        Me.MoveEndTimeBtn.ShowIcon = False
        Me.MoveEndTimeBtn.Size = New System.Drawing.Size(93, 23)
        Me.MoveEndTimeBtn.TabIndex = 152
        Me.MoveEndTimeBtn.Tag = "0"
        Me.MoveEndTimeBtn.TextMove = True
        '
        'MoveStartTimeBtn
        '
        Me.MoveStartTimeBtn.BackColor = System.Drawing.Color.Transparent
        Me.MoveStartTimeBtn.ButtonIcon = Nothing
        Me.MoveStartTimeBtn.Caption = "MoveStartTimeBtn"
        Me.MoveStartTimeBtn.LabHint = True
        Me.MoveStartTimeBtn.Location = New System.Drawing.Point(188, 323)
        Me.MoveStartTimeBtn.MouDisabled = Nothing
        Me.MoveStartTimeBtn.MouDisabledB = Nothing
        Me.MoveStartTimeBtn.MouMouseDown = Nothing
        Me.MoveStartTimeBtn.MouMouseDownB = Nothing
        Me.MoveStartTimeBtn.MouMouseOn = Nothing
        Me.MoveStartTimeBtn.MouMouseOnB = Nothing
        Me.MoveStartTimeBtn.MouNormal = Nothing
        Me.MoveStartTimeBtn.MouNormalB = Nothing
        Me.MoveStartTimeBtn.Name = "MoveStartTimeBtn"
        Me.MoveStartTimeBtn.Selected = False
        Me.MoveStartTimeBtn.SelectedImage = Nothing
        Me.MoveStartTimeBtn.SetTip = ""
        Me.MoveStartTimeBtn.ShowCaption = True
        Me.MoveStartTimeBtn.ShowIcon = False
        Me.MoveStartTimeBtn.Size = New System.Drawing.Size(128, 23)
        Me.MoveStartTimeBtn.TabIndex = 151
        Me.MoveStartTimeBtn.Tag = "1"
        Me.MoveStartTimeBtn.TextMove = True
        '
        'OkBtn
        '
        Me.OkBtn.BackColor = System.Drawing.Color.Transparent
        Me.OkBtn.ButtonIcon = Nothing
        Me.OkBtn.Caption = "OkBtn"
        Me.OkBtn.LabHint = True
        Me.OkBtn.Location = New System.Drawing.Point(651, 469)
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
        Me.OkBtn.Size = New System.Drawing.Size(50, 23)
        Me.OkBtn.TabIndex = 147
        Me.OkBtn.TextMove = True
        '
        'DelClipBtn
        '
        Me.DelClipBtn.BackColor = System.Drawing.Color.Transparent
        Me.DelClipBtn.ButtonIcon = Nothing
        Me.DelClipBtn.Caption = "DelClipBtn"
        Me.DelClipBtn.LabHint = True
        Me.DelClipBtn.Location = New System.Drawing.Point(487, 356)
        Me.DelClipBtn.MouDisabled = Nothing
        Me.DelClipBtn.MouDisabledB = Nothing
        Me.DelClipBtn.MouMouseDown = Nothing
        Me.DelClipBtn.MouMouseDownB = Nothing
        Me.DelClipBtn.MouMouseOn = Nothing
        Me.DelClipBtn.MouMouseOnB = Nothing
        Me.DelClipBtn.MouNormal = Nothing
        Me.DelClipBtn.MouNormalB = Nothing
        Me.DelClipBtn.Name = "DelClipBtn"
        Me.DelClipBtn.Selected = False
        Me.DelClipBtn.SelectedImage = Nothing
        Me.DelClipBtn.SetTip = ""
        Me.DelClipBtn.ShowCaption = True
        Me.DelClipBtn.ShowIcon = False
        Me.DelClipBtn.Size = New System.Drawing.Size(71, 23)
        Me.DelClipBtn.TabIndex = 146
        Me.DelClipBtn.TextMove = True
        '
        'AddClipBtn
        '
        Me.AddClipBtn.BackColor = System.Drawing.Color.Transparent
        Me.AddClipBtn.ButtonIcon = Nothing
        Me.AddClipBtn.Caption = "AddClipBtn"
        Me.AddClipBtn.LabHint = True
        Me.AddClipBtn.Location = New System.Drawing.Point(410, 356)
        Me.AddClipBtn.MouDisabled = Nothing
        Me.AddClipBtn.MouDisabledB = Nothing
        Me.AddClipBtn.MouMouseDown = Nothing
        Me.AddClipBtn.MouMouseDownB = Nothing
        Me.AddClipBtn.MouMouseOn = Nothing
        Me.AddClipBtn.MouMouseOnB = Nothing
        Me.AddClipBtn.MouNormal = Nothing
        Me.AddClipBtn.MouNormalB = Nothing
        Me.AddClipBtn.Name = "AddClipBtn"
        Me.AddClipBtn.Selected = False
        Me.AddClipBtn.SelectedImage = Nothing
        Me.AddClipBtn.SetTip = ""
        Me.AddClipBtn.ShowCaption = True
        Me.AddClipBtn.ShowIcon = False
        Me.AddClipBtn.Size = New System.Drawing.Size(71, 23)
        Me.AddClipBtn.TabIndex = 145
        Me.AddClipBtn.TextMove = True
        '
        'SetEndTimeByPlayBtn
        '
        Me.SetEndTimeByPlayBtn.BackColor = System.Drawing.Color.Transparent
        Me.SetEndTimeByPlayBtn.ButtonIcon = Nothing
        Me.SetEndTimeByPlayBtn.Caption = "SetEndTimeByPlayBtn"
        Me.SetEndTimeByPlayBtn.LabHint = True
        Me.SetEndTimeByPlayBtn.Location = New System.Drawing.Point(325, 356)
        Me.SetEndTimeByPlayBtn.MouDisabled = Nothing
        Me.SetEndTimeByPlayBtn.MouDisabledB = Nothing
        Me.SetEndTimeByPlayBtn.MouMouseDown = Nothing
        Me.SetEndTimeByPlayBtn.MouMouseDownB = Nothing
        Me.SetEndTimeByPlayBtn.MouMouseOn = Nothing
        Me.SetEndTimeByPlayBtn.MouMouseOnB = Nothing
        Me.SetEndTimeByPlayBtn.MouNormal = Nothing
        Me.SetEndTimeByPlayBtn.MouNormalB = Nothing
        Me.SetEndTimeByPlayBtn.Name = "SetEndTimeByPlayBtn"
        Me.SetEndTimeByPlayBtn.Selected = False
        Me.SetEndTimeByPlayBtn.SelectedImage = Nothing
        Me.SetEndTimeByPlayBtn.SetTip = ""
        Me.SetEndTimeByPlayBtn.ShowCaption = True
        Me.SetEndTimeByPlayBtn.ShowIcon = False
        Me.SetEndTimeByPlayBtn.Size = New System.Drawing.Size(89, 23)
        Me.SetEndTimeByPlayBtn.TabIndex = 144
        Me.SetEndTimeByPlayBtn.TextMove = True
        '
        'SetStartTimeByPlayBtn
        '
        Me.SetStartTimeByPlayBtn.BackColor = System.Drawing.Color.Transparent
        Me.SetStartTimeByPlayBtn.ButtonIcon = Nothing
        Me.SetStartTimeByPlayBtn.Caption = "SetStartTimeByPlayBtn"
        Me.SetStartTimeByPlayBtn.LabHint = True
        Me.SetStartTimeByPlayBtn.Location = New System.Drawing.Point(239, 356)
        Me.SetStartTimeByPlayBtn.MouDisabled = Nothing
        Me.SetStartTimeByPlayBtn.MouDisabledB = Nothing
        Me.SetStartTimeByPlayBtn.MouMouseDown = Nothing
        Me.SetStartTimeByPlayBtn.MouMouseDownB = Nothing
        Me.SetStartTimeByPlayBtn.MouMouseOn = Nothing
        Me.SetStartTimeByPlayBtn.MouMouseOnB = Nothing
        Me.SetStartTimeByPlayBtn.MouNormal = Nothing
        Me.SetStartTimeByPlayBtn.MouNormalB = Nothing
        Me.SetStartTimeByPlayBtn.Name = "SetStartTimeByPlayBtn"
        Me.SetStartTimeByPlayBtn.Selected = False
        Me.SetStartTimeByPlayBtn.SelectedImage = Nothing
        Me.SetStartTimeByPlayBtn.SetTip = ""
        Me.SetStartTimeByPlayBtn.ShowCaption = True
        Me.SetStartTimeByPlayBtn.ShowIcon = False
        Me.SetStartTimeByPlayBtn.Size = New System.Drawing.Size(89, 23)
        Me.SetStartTimeByPlayBtn.TabIndex = 143
        Me.SetStartTimeByPlayBtn.TextMove = True
        '
        'StopBtn
        '
        Me.StopBtn.BackColor = System.Drawing.Color.Transparent
        Me.StopBtn.ButtonIcon = Nothing
        Me.StopBtn.Caption = "StopBtn"
        Me.StopBtn.LabHint = True
        Me.StopBtn.Location = New System.Drawing.Point(75, 356)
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
        Me.StopBtn.Size = New System.Drawing.Size(62, 23)
        Me.StopBtn.TabIndex = 142
        Me.StopBtn.TextMove = True
        '
        'PlayClipBtn
        '
        Me.PlayClipBtn.BackColor = System.Drawing.Color.Transparent
        Me.PlayClipBtn.ButtonIcon = Nothing
        Me.PlayClipBtn.Caption = "PlayClipBtn"
        Me.PlayClipBtn.LabHint = True
        Me.PlayClipBtn.Location = New System.Drawing.Point(156, 356)
        Me.PlayClipBtn.MouDisabled = Nothing
        Me.PlayClipBtn.MouDisabledB = Nothing
        Me.PlayClipBtn.MouMouseDown = Nothing
        Me.PlayClipBtn.MouMouseDownB = Nothing
        Me.PlayClipBtn.MouMouseOn = Nothing
        Me.PlayClipBtn.MouMouseOnB = Nothing
        Me.PlayClipBtn.MouNormal = Nothing
        Me.PlayClipBtn.MouNormalB = Nothing
        Me.PlayClipBtn.Name = "PlayClipBtn"
        Me.PlayClipBtn.Selected = False
        Me.PlayClipBtn.SelectedImage = Nothing
        Me.PlayClipBtn.SetTip = ""
        Me.PlayClipBtn.ShowCaption = True
        Me.PlayClipBtn.ShowIcon = False
        Me.PlayClipBtn.Size = New System.Drawing.Size(77, 23)
        Me.PlayClipBtn.TabIndex = 141
        Me.PlayClipBtn.TextMove = True
        '
        'PlayBtn
        '
        Me.PlayBtn.BackColor = System.Drawing.Color.Transparent
        Me.PlayBtn.BtnState = True
        Me.PlayBtn.BtnType = True
        Me.PlayBtn.ButtonIcon = Nothing
        Me.PlayBtn.Caption = "PlayBtn"
        Me.PlayBtn.LabHint = True
        Me.PlayBtn.Location = New System.Drawing.Point(15, 356)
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
        Me.PlayBtn.Size = New System.Drawing.Size(55, 23)
        Me.PlayBtn.TabIndex = 140
        Me.PlayBtn.TextMove = True
        '
        'MinBtn
        '
        Me.MinBtn.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.MinBtn.ButtonIcon = Nothing
        Me.MinBtn.Caption = "MinBtn"
        Me.MinBtn.LabHint = True
        Me.MinBtn.Location = New System.Drawing.Point(700, 0)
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
        Me.MinBtn.Size = New System.Drawing.Size(50, 23)
        Me.MinBtn.TabIndex = 139
        Me.MinBtn.TextMove = True
        '
        'ExitBtn
        '
        Me.ExitBtn.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ExitBtn.ButtonIcon = Nothing
        Me.ExitBtn.Caption = "ExitBtn"
        Me.ExitBtn.LabHint = True
        Me.ExitBtn.Location = New System.Drawing.Point(756, 0)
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
        Me.ExitBtn.TabIndex = 136
        Me.ExitBtn.TextMove = True
        '
        'StartTimer
        '
        Me.StartTimer.Enabled = True
        '
        'SetStartTimeLab
        '
        Me.SetStartTimeLab.AutoSize = True
        Me.SetStartTimeLab.BackColor = System.Drawing.Color.Transparent
        Me.SetStartTimeLab.Location = New System.Drawing.Point(564, 344)
        Me.SetStartTimeLab.Name = "SetStartTimeLab"
        Me.SetStartTimeLab.Size = New System.Drawing.Size(95, 12)
        Me.SetStartTimeLab.TabIndex = 162
        Me.SetStartTimeLab.Text = "SetStartTimeLab"
        '
        'SetEndTimeLab
        '
        Me.SetEndTimeLab.AutoSize = True
        Me.SetEndTimeLab.BackColor = System.Drawing.Color.Transparent
        Me.SetEndTimeLab.Location = New System.Drawing.Point(564, 362)
        Me.SetEndTimeLab.Name = "SetEndTimeLab"
        Me.SetEndTimeLab.Size = New System.Drawing.Size(83, 12)
        Me.SetEndTimeLab.TabIndex = 162
        Me.SetEndTimeLab.Text = "SetEndTimeLab"
        '
        'ShowStartTimePic
        '
        Me.ShowStartTimePic.BackColor = System.Drawing.Color.Transparent
        Me.ShowStartTimePic.Location = New System.Drawing.Point(665, 337)
        Me.ShowStartTimePic.Name = "ShowStartTimePic"
        Me.ShowStartTimePic.Size = New System.Drawing.Size(65, 19)
        Me.ShowStartTimePic.TabIndex = 163
        Me.ShowStartTimePic.TabStop = False
        '
        'ShowEndTimePic
        '
        Me.ShowEndTimePic.BackColor = System.Drawing.Color.Transparent
        Me.ShowEndTimePic.Location = New System.Drawing.Point(665, 362)
        Me.ShowEndTimePic.Name = "ShowEndTimePic"
        Me.ShowEndTimePic.Size = New System.Drawing.Size(65, 19)
        Me.ShowEndTimePic.TabIndex = 163
        Me.ShowEndTimePic.TabStop = False
        '
        'SetStartTimeUpBtn
        '
        Me.SetStartTimeUpBtn.BackColor = System.Drawing.Color.Transparent
        Me.SetStartTimeUpBtn.ButtonIcon = Nothing
        Me.SetStartTimeUpBtn.Caption = "SetStartTimeUpBtn"
        Me.SetStartTimeUpBtn.LabHint = True
        Me.SetStartTimeUpBtn.Location = New System.Drawing.Point(734, 327)
        Me.SetStartTimeUpBtn.MouDisabled = Nothing
        Me.SetStartTimeUpBtn.MouDisabledB = Nothing
        Me.SetStartTimeUpBtn.MouMouseDown = Nothing
        Me.SetStartTimeUpBtn.MouMouseDownB = Nothing
        Me.SetStartTimeUpBtn.MouMouseOn = Nothing
        Me.SetStartTimeUpBtn.MouMouseOnB = Nothing
        Me.SetStartTimeUpBtn.MouNormal = Nothing
        Me.SetStartTimeUpBtn.MouNormalB = Nothing
        Me.SetStartTimeUpBtn.Name = "SetStartTimeUpBtn"
        Me.SetStartTimeUpBtn.Selected = False
        Me.SetStartTimeUpBtn.SelectedImage = Nothing
        Me.SetStartTimeUpBtn.SetTip = ""
        Me.SetStartTimeUpBtn.ShowCaption = True
        Me.SetStartTimeUpBtn.ShowIcon = False
        Me.SetStartTimeUpBtn.Size = New System.Drawing.Size(29, 12)
        Me.SetStartTimeUpBtn.TabIndex = 164
        Me.SetStartTimeUpBtn.TextMove = True
        '
        'SetStartTimeDownBtn
        '
        Me.SetStartTimeDownBtn.BackColor = System.Drawing.Color.Transparent
        Me.SetStartTimeDownBtn.ButtonIcon = Nothing
        Me.SetStartTimeDownBtn.Caption = "SetStartTimeDownBtn"
        Me.SetStartTimeDownBtn.LabHint = True
        Me.SetStartTimeDownBtn.Location = New System.Drawing.Point(734, 341)
        Me.SetStartTimeDownBtn.MouDisabled = Nothing
        Me.SetStartTimeDownBtn.MouDisabledB = Nothing
        Me.SetStartTimeDownBtn.MouMouseDown = Nothing
        Me.SetStartTimeDownBtn.MouMouseDownB = Nothing
        Me.SetStartTimeDownBtn.MouMouseOn = Nothing
        Me.SetStartTimeDownBtn.MouMouseOnB = Nothing
        Me.SetStartTimeDownBtn.MouNormal = Nothing
        Me.SetStartTimeDownBtn.MouNormalB = Nothing
        Me.SetStartTimeDownBtn.Name = "SetStartTimeDownBtn"
        Me.SetStartTimeDownBtn.Selected = False
        Me.SetStartTimeDownBtn.SelectedImage = Nothing
        Me.SetStartTimeDownBtn.SetTip = ""
        Me.SetStartTimeDownBtn.ShowCaption = True
        Me.SetStartTimeDownBtn.ShowIcon = False
        Me.SetStartTimeDownBtn.Size = New System.Drawing.Size(29, 12)
        Me.SetStartTimeDownBtn.TabIndex = 164
        Me.SetStartTimeDownBtn.TextMove = True
        '
        'SetEndTimeUpBtn
        '
        Me.SetEndTimeUpBtn.BackColor = System.Drawing.Color.Transparent
        Me.SetEndTimeUpBtn.ButtonIcon = Nothing
        Me.SetEndTimeUpBtn.Caption = "SetEndTimeUpBtn"
        Me.SetEndTimeUpBtn.LabHint = True
        Me.SetEndTimeUpBtn.Location = New System.Drawing.Point(736, 359)
        Me.SetEndTimeUpBtn.MouDisabled = Nothing
        Me.SetEndTimeUpBtn.MouDisabledB = Nothing
        Me.SetEndTimeUpBtn.MouMouseDown = Nothing
        Me.SetEndTimeUpBtn.MouMouseDownB = Nothing
        Me.SetEndTimeUpBtn.MouMouseOn = Nothing
        Me.SetEndTimeUpBtn.MouMouseOnB = Nothing
        Me.SetEndTimeUpBtn.MouNormal = Nothing
        Me.SetEndTimeUpBtn.MouNormalB = Nothing
        Me.SetEndTimeUpBtn.Name = "SetEndTimeUpBtn"
        Me.SetEndTimeUpBtn.Selected = False
        Me.SetEndTimeUpBtn.SelectedImage = Nothing
        Me.SetEndTimeUpBtn.SetTip = ""
        Me.SetEndTimeUpBtn.ShowCaption = True
        Me.SetEndTimeUpBtn.ShowIcon = False
        Me.SetEndTimeUpBtn.Size = New System.Drawing.Size(29, 12)
        Me.SetEndTimeUpBtn.TabIndex = 164
        Me.SetEndTimeUpBtn.TextMove = True
        '
        'SetEndTimeDownBtn
        '
        Me.SetEndTimeDownBtn.BackColor = System.Drawing.Color.Transparent
        Me.SetEndTimeDownBtn.ButtonIcon = Nothing
        Me.SetEndTimeDownBtn.Caption = "SetEndTimeDownBtn"
        Me.SetEndTimeDownBtn.LabHint = True
        Me.SetEndTimeDownBtn.Location = New System.Drawing.Point(736, 373)
        Me.SetEndTimeDownBtn.MouDisabled = Nothing
        Me.SetEndTimeDownBtn.MouDisabledB = Nothing
        Me.SetEndTimeDownBtn.MouMouseDown = Nothing
        Me.SetEndTimeDownBtn.MouMouseDownB = Nothing
        Me.SetEndTimeDownBtn.MouMouseOn = Nothing
        Me.SetEndTimeDownBtn.MouMouseOnB = Nothing
        Me.SetEndTimeDownBtn.MouNormal = Nothing
        Me.SetEndTimeDownBtn.MouNormalB = Nothing
        Me.SetEndTimeDownBtn.Name = "SetEndTimeDownBtn"
        Me.SetEndTimeDownBtn.Selected = False
        Me.SetEndTimeDownBtn.SelectedImage = Nothing
        Me.SetEndTimeDownBtn.SetTip = ""
        Me.SetEndTimeDownBtn.ShowCaption = True
        Me.SetEndTimeDownBtn.ShowIcon = False
        Me.SetEndTimeDownBtn.Size = New System.Drawing.Size(29, 12)
        Me.SetEndTimeDownBtn.TabIndex = 164
        Me.SetEndTimeDownBtn.TextMove = True
        '
        'SetStartTimeOkBtn
        '
        Me.SetStartTimeOkBtn.BackColor = System.Drawing.Color.Transparent
        Me.SetStartTimeOkBtn.ButtonIcon = Nothing
        Me.SetStartTimeOkBtn.Caption = "SetStartTimeOkBtn"
        Me.SetStartTimeOkBtn.LabHint = True
        Me.SetStartTimeOkBtn.Location = New System.Drawing.Point(778, 316)
        Me.SetStartTimeOkBtn.MouDisabled = Nothing
        Me.SetStartTimeOkBtn.MouDisabledB = Nothing
        Me.SetStartTimeOkBtn.MouMouseDown = Nothing
        Me.SetStartTimeOkBtn.MouMouseDownB = Nothing
        Me.SetStartTimeOkBtn.MouMouseOn = Nothing
        Me.SetStartTimeOkBtn.MouMouseOnB = Nothing
        Me.SetStartTimeOkBtn.MouNormal = Nothing
        Me.SetStartTimeOkBtn.MouNormalB = Nothing
        Me.SetStartTimeOkBtn.Name = "SetStartTimeOkBtn"
        Me.SetStartTimeOkBtn.Selected = False
        Me.SetStartTimeOkBtn.SelectedImage = Nothing
        Me.SetStartTimeOkBtn.SetTip = ""
        Me.SetStartTimeOkBtn.ShowCaption = True
        Me.SetStartTimeOkBtn.ShowIcon = False
        Me.SetStartTimeOkBtn.Size = New System.Drawing.Size(71, 37)
        Me.SetStartTimeOkBtn.TabIndex = 165
        Me.SetStartTimeOkBtn.TextMove = True
        '
        'SetEndTimeOkBtn
        '
        Me.SetEndTimeOkBtn.BackColor = System.Drawing.Color.Transparent
        Me.SetEndTimeOkBtn.ButtonIcon = Nothing
        Me.SetEndTimeOkBtn.Caption = "SetEndTimeOkBtn"
        Me.SetEndTimeOkBtn.LabHint = True
        Me.SetEndTimeOkBtn.Location = New System.Drawing.Point(778, 352)
        Me.SetEndTimeOkBtn.MouDisabled = Nothing
        Me.SetEndTimeOkBtn.MouDisabledB = Nothing
        Me.SetEndTimeOkBtn.MouMouseDown = Nothing
        Me.SetEndTimeOkBtn.MouMouseDownB = Nothing
        Me.SetEndTimeOkBtn.MouMouseOn = Nothing
        Me.SetEndTimeOkBtn.MouMouseOnB = Nothing
        Me.SetEndTimeOkBtn.MouNormal = Nothing
        Me.SetEndTimeOkBtn.MouNormalB = Nothing
        Me.SetEndTimeOkBtn.Name = "SetEndTimeOkBtn"
        Me.SetEndTimeOkBtn.Selected = False
        Me.SetEndTimeOkBtn.SelectedImage = Nothing
        Me.SetEndTimeOkBtn.SetTip = ""
        Me.SetEndTimeOkBtn.ShowCaption = True
        Me.SetEndTimeOkBtn.ShowIcon = False
        Me.SetEndTimeOkBtn.Size = New System.Drawing.Size(71, 37)
        Me.SetEndTimeOkBtn.TabIndex = 165
        Me.SetEndTimeOkBtn.TextMove = True
        '
        'ShowStartTimeLab
        '
        Me.ShowStartTimeLab.AutoSize = True
        Me.ShowStartTimeLab.BackColor = System.Drawing.Color.Transparent
        Me.ShowStartTimeLab.Location = New System.Drawing.Point(648, 309)
        Me.ShowStartTimeLab.Name = "ShowStartTimeLab"
        Me.ShowStartTimeLab.Size = New System.Drawing.Size(101, 12)
        Me.ShowStartTimeLab.TabIndex = 166
        Me.ShowStartTimeLab.Text = "ShowStartTimeLab"
        '
        'ShowEndTimeLab
        '
        Me.ShowEndTimeLab.AutoSize = True
        Me.ShowEndTimeLab.BackColor = System.Drawing.Color.Transparent
        Me.ShowEndTimeLab.Location = New System.Drawing.Point(647, 323)
        Me.ShowEndTimeLab.Name = "ShowEndTimeLab"
        Me.ShowEndTimeLab.Size = New System.Drawing.Size(89, 12)
        Me.ShowEndTimeLab.TabIndex = 166
        Me.ShowEndTimeLab.Text = "ShowEndTimeLab"
        '
        'TitleNameLab
        '
        Me.TitleNameLab.AutoSize = True
        Me.TitleNameLab.BackColor = System.Drawing.Color.Transparent
        Me.TitleNameLab.Location = New System.Drawing.Point(228, 396)
        Me.TitleNameLab.Name = "TitleNameLab"
        Me.TitleNameLab.Size = New System.Drawing.Size(77, 12)
        Me.TitleNameLab.TabIndex = 167
        Me.TitleNameLab.Text = "TitleNameLab"
        '
        'TitleStartTimeLab
        '
        Me.TitleStartTimeLab.AutoSize = True
        Me.TitleStartTimeLab.BackColor = System.Drawing.Color.Transparent
        Me.TitleStartTimeLab.Location = New System.Drawing.Point(311, 396)
        Me.TitleStartTimeLab.Name = "TitleStartTimeLab"
        Me.TitleStartTimeLab.Size = New System.Drawing.Size(107, 12)
        Me.TitleStartTimeLab.TabIndex = 167
        Me.TitleStartTimeLab.Text = "TitleStartTimeLab"
        '
        'TitleEndTimeLab
        '
        Me.TitleEndTimeLab.AutoSize = True
        Me.TitleEndTimeLab.BackColor = System.Drawing.Color.Transparent
        Me.TitleEndTimeLab.Location = New System.Drawing.Point(424, 396)
        Me.TitleEndTimeLab.Name = "TitleEndTimeLab"
        Me.TitleEndTimeLab.Size = New System.Drawing.Size(95, 12)
        Me.TitleEndTimeLab.TabIndex = 167
        Me.TitleEndTimeLab.Text = "TitleEndTimeLab"
        '
        'TitleTimeLangthLab
        '
        Me.TitleTimeLangthLab.AutoSize = True
        Me.TitleTimeLangthLab.BackColor = System.Drawing.Color.Transparent
        Me.TitleTimeLangthLab.Location = New System.Drawing.Point(525, 396)
        Me.TitleTimeLangthLab.Name = "TitleTimeLangthLab"
        Me.TitleTimeLangthLab.Size = New System.Drawing.Size(113, 12)
        Me.TitleTimeLangthLab.TabIndex = 167
        Me.TitleTimeLangthLab.Text = "TitleTimeLangthLab"
        '
        'TrimForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(914, 505)
        Me.Controls.Add(Me.TitleTimeLangthLab)
        Me.Controls.Add(Me.TitleStartTimeLab)
        Me.Controls.Add(Me.TitleEndTimeLab)
        Me.Controls.Add(Me.TitleNameLab)
        Me.Controls.Add(Me.ShowEndTimeLab)
        Me.Controls.Add(Me.ShowStartTimeLab)
        Me.Controls.Add(Me.SetEndTimeOkBtn)
        Me.Controls.Add(Me.SetStartTimeOkBtn)
        Me.Controls.Add(Me.SetEndTimeDownBtn)
        Me.Controls.Add(Me.SetEndTimeUpBtn)
        Me.Controls.Add(Me.SetStartTimeDownBtn)
        Me.Controls.Add(Me.SetStartTimeUpBtn)
        Me.Controls.Add(Me.ShowEndTimePic)
        Me.Controls.Add(Me.ShowStartTimePic)
        Me.Controls.Add(Me.SetEndTimeLab)
        Me.Controls.Add(Me.SetStartTimeLab)
        Me.Controls.Add(Me.TrimNumLab)
        Me.Controls.Add(Me.TrimItemsListView)
        Me.Controls.Add(Me.ImgPreList)
        Me.Controls.Add(Me.mergeFilesCheck)
        Me.Controls.Add(Me.play_Bar)
        Me.Controls.Add(Me.MoveEndTimeBtn)
        Me.Controls.Add(Me.MoveStartTimeBtn)
        Me.Controls.Add(Me.PlayPanel)
        Me.Controls.Add(Me.OkBtn)
        Me.Controls.Add(Me.DelClipBtn)
        Me.Controls.Add(Me.AddClipBtn)
        Me.Controls.Add(Me.SetEndTimeByPlayBtn)
        Me.Controls.Add(Me.SetStartTimeByPlayBtn)
        Me.Controls.Add(Me.StopBtn)
        Me.Controls.Add(Me.PlayClipBtn)
        Me.Controls.Add(Me.PlayBtn)
        Me.Controls.Add(Me.MinBtn)
        Me.Controls.Add(Me.MainImage)
        Me.Controls.Add(Me.TitleLab)
        Me.Controls.Add(Me.ExitBtn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "TrimForm"
        Me.Opacity = 0
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DrabeTo Video Converter"
        CType(Me.MainImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ShowStartTimePic, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ShowEndTimePic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
