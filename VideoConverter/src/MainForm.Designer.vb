Namespace VideoConverter
Partial Public Class MainForm

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If

        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

#Region "Windows Form Designer generated code"

    ''' <summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.StartTimer = New System.Windows.Forms.Timer(Me.components)
        Me.contextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.helpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.helpToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.supportToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.homepageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.updateProductToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.aboutToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.editToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.addFIlesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.trimToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.splitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.editToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.registToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TitleLab = New System.Windows.Forms.Label()
        Me.OutPathLab = New System.Windows.Forms.Label()
        Me.SelectPathDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.OpenVideoDialog = New System.Windows.Forms.OpenFileDialog()
        Me.MainPlayPanel = New System.Windows.Forms.Panel()
        Me.OutPahtTextLab = New System.Windows.Forms.Label()
        Me.EditConMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.deleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.deleteAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ClipMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditMenuItem_3d = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SplitMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.prepertiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConverterToLab = New System.Windows.Forms.Label()
        Me.PlayerTimeLab = New System.Windows.Forms.Label()
        Me.TutorialImg = New System.Windows.Forms.PictureBox()
        Me.MainImage = New System.Windows.Forms.PictureBox()
        Me.PlayingFileNameLab = New System.Windows.Forms.Label()
        Me.mergeFilesCheckPanel = New System.Windows.Forms.Panel()
        Me.mergeFilesCheck = New VideoConverter.Controls.NewCheckButton(Me.components)
        Me.StopConvertAllBtn = New VideoConverter.Controls.XuImageButton()
        Me.SplitBtn = New VideoConverter.Controls.XuImageButton()
        Me.applyToAllCheck = New VideoConverter.Controls.NewCheckButton(Me.components)
        Me.play_Bar = New VideoConverter.Controls.PlayProgressBar()
        Me.AddFileBtn = New VideoConverter.Controls.XuImageButton()
        Me.TrimBtn = New VideoConverter.Controls.XuImageButton()
        Me.MinBtn = New VideoConverter.Controls.XuImageButton()
        Me.EditBtn = New VideoConverter.Controls.XuImageButton()
        Me.ExitBtn = New VideoConverter.Controls.XuImageButton()
        Me.StopBtn = New VideoConverter.Controls.XuImageButton()
        Me.OpenOutPathBtn = New VideoConverter.Controls.XuImageButton()
        Me.StartConverterBtn = New VideoConverter.Controls.XuImageButton()
        Me.OptionBtn = New VideoConverter.Controls.XuImageButton()
        Me.Regist_Btn = New VideoConverter.Controls.XuImageButton()
        Me.PlayBtn = New VideoConverter.Controls.XuImageButton()
        Me.OpenPicBtn = New VideoConverter.Controls.XuImageButton()
        Me.Purchase_Btn = New VideoConverter.Controls.XuImageButton()
        Me.CaptureBtn = New VideoConverter.Controls.XuImageButton()
        Me.SelPahtBtn = New VideoConverter.Controls.XuImageButton()
        Me.HelpBtn = New VideoConverter.Controls.XuImageButton()
        Me.ConverterTypeBtn = New VideoConverter.Controls.XuImageButton()
        Me.playListView = New VideoConverter.CustContrls.PlayListView()
        Me.btn_3dEdit = New VideoConverter.Controls.XuImageButton()
        Me.contextMenuStrip1.SuspendLayout()
        Me.EditConMenu.SuspendLayout()
        CType(Me.TutorialImg, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MainImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mergeFilesCheckPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'StartTimer
        '
        Me.StartTimer.Enabled = True
        '
        'contextMenuStrip1
        '
        Me.contextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.helpToolStripMenuItem, Me.editToolStripMenuItem, Me.toolStripSeparator1, Me.toolStripMenuItem8, Me.registToolStripMenuItem})
        Me.contextMenuStrip1.Name = "contextMenuStrip1"
        Me.contextMenuStrip1.ShowImageMargin = False
        Me.contextMenuStrip1.Size = New System.Drawing.Size(104, 98)
        '
        'helpToolStripMenuItem
        '
        Me.helpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.helpToolStripMenuItem1, Me.supportToolStripMenuItem1, Me.toolStripSeparator3, Me.homepageToolStripMenuItem, Me.updateProductToolStripMenuItem1, Me.aboutToolStripMenuItem1})
        Me.helpToolStripMenuItem.Name = "helpToolStripMenuItem"
        Me.helpToolStripMenuItem.Size = New System.Drawing.Size(103, 22)
        Me.helpToolStripMenuItem.Text = "Help"
        '
        'helpToolStripMenuItem1
        '
        Me.helpToolStripMenuItem1.Name = "helpToolStripMenuItem1"
        Me.helpToolStripMenuItem1.Size = New System.Drawing.Size(157, 22)
        Me.helpToolStripMenuItem1.Text = "Help"
        '
        'supportToolStripMenuItem1
        '
        Me.supportToolStripMenuItem1.Name = "supportToolStripMenuItem1"
        Me.supportToolStripMenuItem1.Size = New System.Drawing.Size(157, 22)
        Me.supportToolStripMenuItem1.Text = "Support"
        '
        'toolStripSeparator3
        '
        Me.toolStripSeparator3.Name = "toolStripSeparator3"
        Me.toolStripSeparator3.Size = New System.Drawing.Size(154, 6)
        '
        'homepageToolStripMenuItem
        '
        Me.homepageToolStripMenuItem.Name = "homepageToolStripMenuItem"
        Me.homepageToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.homepageToolStripMenuItem.Text = "Homepage"
        '
        'updateProductToolStripMenuItem1
        '
        Me.updateProductToolStripMenuItem1.Name = "updateProductToolStripMenuItem1"
        Me.updateProductToolStripMenuItem1.Size = New System.Drawing.Size(157, 22)
        Me.updateProductToolStripMenuItem1.Text = "Update Product"
        '
        'aboutToolStripMenuItem1
        '
        Me.aboutToolStripMenuItem1.Name = "aboutToolStripMenuItem1"
        Me.aboutToolStripMenuItem1.Size = New System.Drawing.Size(157, 22)
        Me.aboutToolStripMenuItem1.Text = "About"
        '
        'editToolStripMenuItem
        '
        Me.editToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.addFIlesToolStripMenuItem, Me.trimToolStripMenuItem, Me.splitToolStripMenuItem, Me.editToolStripMenuItem1})
        Me.editToolStripMenuItem.Name = "editToolStripMenuItem"
        Me.editToolStripMenuItem.Size = New System.Drawing.Size(103, 22)
        Me.editToolStripMenuItem.Text = "Edit"
        '
        'addFIlesToolStripMenuItem
        '
        Me.addFIlesToolStripMenuItem.Name = "addFIlesToolStripMenuItem"
        Me.addFIlesToolStripMenuItem.Size = New System.Drawing.Size(125, 22)
        Me.addFIlesToolStripMenuItem.Text = "Add Files "
        '
        'trimToolStripMenuItem
        '
        Me.trimToolStripMenuItem.Enabled = False
        Me.trimToolStripMenuItem.Name = "trimToolStripMenuItem"
        Me.trimToolStripMenuItem.Size = New System.Drawing.Size(125, 22)
        Me.trimToolStripMenuItem.Text = "Trim"
        '
        'splitToolStripMenuItem
        '
        Me.splitToolStripMenuItem.Enabled = False
        Me.splitToolStripMenuItem.Name = "splitToolStripMenuItem"
        Me.splitToolStripMenuItem.Size = New System.Drawing.Size(125, 22)
        Me.splitToolStripMenuItem.Text = "Split"
        '
        'editToolStripMenuItem1
        '
        Me.editToolStripMenuItem1.Enabled = False
        Me.editToolStripMenuItem1.Name = "editToolStripMenuItem1"
        Me.editToolStripMenuItem1.Size = New System.Drawing.Size(125, 22)
        Me.editToolStripMenuItem1.Text = "Edit"
        '
        'toolStripSeparator1
        '
        Me.toolStripSeparator1.Name = "toolStripSeparator1"
        Me.toolStripSeparator1.Size = New System.Drawing.Size(100, 6)
        '
        'toolStripMenuItem8
        '
        Me.toolStripMenuItem8.Name = "toolStripMenuItem8"
        Me.toolStripMenuItem8.Size = New System.Drawing.Size(103, 22)
        Me.toolStripMenuItem8.Text = "Purchase"
        '
        'registToolStripMenuItem
        '
        Me.registToolStripMenuItem.Name = "registToolStripMenuItem"
        Me.registToolStripMenuItem.Size = New System.Drawing.Size(103, 22)
        Me.registToolStripMenuItem.Text = "Register"
        '
        'TitleLab
        '
        Me.TitleLab.AutoSize = True
        Me.TitleLab.BackColor = System.Drawing.Color.Transparent
        Me.TitleLab.Location = New System.Drawing.Point(12, 9)
        Me.TitleLab.Name = "TitleLab"
        Me.TitleLab.Size = New System.Drawing.Size(45, 13)
        Me.TitleLab.TabIndex = 133
        Me.TitleLab.Text = "TitleLab"
        Me.TitleLab.Visible = False
        '
        'OutPathLab
        '
        Me.OutPathLab.BackColor = System.Drawing.Color.Transparent
        Me.OutPathLab.Location = New System.Drawing.Point(12, 493)
        Me.OutPathLab.Name = "OutPathLab"
        Me.OutPathLab.Size = New System.Drawing.Size(58, 13)
        Me.OutPathLab.TabIndex = 134
        Me.OutPathLab.Text = "OutPathLab"
        Me.OutPathLab.Visible = False
        '
        'OpenVideoDialog
        '
        Me.OpenVideoDialog.FileName = "openFileDialog1"
        Me.OpenVideoDialog.Multiselect = True
        '
        'MainPlayPanel
        '
        Me.MainPlayPanel.Location = New System.Drawing.Point(603, 155)
        Me.MainPlayPanel.Name = "MainPlayPanel"
        Me.MainPlayPanel.Size = New System.Drawing.Size(100, 79)
        Me.MainPlayPanel.TabIndex = 154
        '
        'OutPahtTextLab
        '
        Me.OutPahtTextLab.BackColor = System.Drawing.Color.Transparent
        Me.OutPahtTextLab.Location = New System.Drawing.Point(67, 493)
        Me.OutPahtTextLab.Name = "OutPahtTextLab"
        Me.OutPahtTextLab.Size = New System.Drawing.Size(89, 15)
        Me.OutPahtTextLab.TabIndex = 156
        Me.OutPahtTextLab.Text = "OutPahtTextLab"
        '
        'EditConMenu
        '
        Me.EditConMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.deleteToolStripMenuItem, Me.deleteAllToolStripMenuItem, Me.toolStripMenuItem2, Me.ClipMenuItem, Me.EditMenuItem_3d, Me.EditMenuItem, Me.SplitMenuItem, Me.toolStripSeparator2, Me.prepertiesToolStripMenuItem})
        Me.EditConMenu.Name = "EditConMenu"
        Me.EditConMenu.Size = New System.Drawing.Size(137, 170)
        '
        'deleteToolStripMenuItem
        '
        Me.deleteToolStripMenuItem.Name = "deleteToolStripMenuItem"
        Me.deleteToolStripMenuItem.Size = New System.Drawing.Size(136, 22)
        Me.deleteToolStripMenuItem.Text = "Delete"
        '
        'deleteAllToolStripMenuItem
        '
        Me.deleteAllToolStripMenuItem.Name = "deleteAllToolStripMenuItem"
        Me.deleteAllToolStripMenuItem.Size = New System.Drawing.Size(136, 22)
        Me.deleteAllToolStripMenuItem.Text = "Delete all"
        '
        'toolStripMenuItem2
        '
        Me.toolStripMenuItem2.Name = "toolStripMenuItem2"
        Me.toolStripMenuItem2.Size = New System.Drawing.Size(133, 6)
        '
        'ClipMenuItem
        '
        Me.ClipMenuItem.Enabled = False
        Me.ClipMenuItem.Name = "ClipMenuItem"
        Me.ClipMenuItem.Size = New System.Drawing.Size(136, 22)
        Me.ClipMenuItem.Text = "Trim"
        '
        'EditMenuItem_3d
        '
        Me.EditMenuItem_3d.Enabled = False
        Me.EditMenuItem_3d.Name = "EditMenuItem_3d"
        Me.EditMenuItem_3d.Size = New System.Drawing.Size(136, 22)
        Me.EditMenuItem_3d.Text = "3D"
        '
        'EditMenuItem
        '
        Me.EditMenuItem.Enabled = False
        Me.EditMenuItem.Name = "EditMenuItem"
        Me.EditMenuItem.Size = New System.Drawing.Size(136, 22)
        Me.EditMenuItem.Text = "Edit"
        '
        'SplitMenuItem
        '
        Me.SplitMenuItem.Enabled = False
        Me.SplitMenuItem.Name = "SplitMenuItem"
        Me.SplitMenuItem.Size = New System.Drawing.Size(136, 22)
        Me.SplitMenuItem.Text = "Split"
        '
        'toolStripSeparator2
        '
        Me.toolStripSeparator2.Name = "toolStripSeparator2"
        Me.toolStripSeparator2.Size = New System.Drawing.Size(133, 6)
        '
        'prepertiesToolStripMenuItem
        '
        Me.prepertiesToolStripMenuItem.Name = "prepertiesToolStripMenuItem"
        Me.prepertiesToolStripMenuItem.Size = New System.Drawing.Size(136, 22)
        Me.prepertiesToolStripMenuItem.Text = "Properties"
        '
        'ConverterToLab
        '
        Me.ConverterToLab.AutoSize = True
        Me.ConverterToLab.BackColor = System.Drawing.Color.Transparent
        Me.ConverterToLab.Location = New System.Drawing.Point(12, 450)
        Me.ConverterToLab.Name = "ConverterToLab"
        Me.ConverterToLab.Size = New System.Drawing.Size(84, 13)
        Me.ConverterToLab.TabIndex = 159
        Me.ConverterToLab.Text = "ConverterToLab"
        '
        'PlayerTimeLab
        '
        Me.PlayerTimeLab.AutoSize = True
        Me.PlayerTimeLab.Location = New System.Drawing.Point(601, 306)
        Me.PlayerTimeLab.Name = "PlayerTimeLab"
        Me.PlayerTimeLab.Size = New System.Drawing.Size(77, 13)
        Me.PlayerTimeLab.TabIndex = 159
        Me.PlayerTimeLab.Text = "PlayerTimeLab"
        '
        'TutorialImg
        '
        Me.TutorialImg.BackColor = System.Drawing.Color.Transparent
        Me.TutorialImg.Location = New System.Drawing.Point(119, 3)
        Me.TutorialImg.Name = "TutorialImg"
        Me.TutorialImg.Size = New System.Drawing.Size(108, 30)
        Me.TutorialImg.TabIndex = 157
        Me.TutorialImg.TabStop = False
        '
        'MainImage
        '
        Me.MainImage.BackColor = System.Drawing.Color.Transparent
        Me.MainImage.Location = New System.Drawing.Point(233, 4)
        Me.MainImage.Name = "MainImage"
        Me.MainImage.Size = New System.Drawing.Size(121, 33)
        Me.MainImage.TabIndex = 0
        Me.MainImage.TabStop = False
        '
        'PlayingFileNameLab
        '
        Me.PlayingFileNameLab.AutoSize = True
        Me.PlayingFileNameLab.BackColor = System.Drawing.Color.Transparent
        Me.PlayingFileNameLab.Location = New System.Drawing.Point(503, 126)
        Me.PlayingFileNameLab.Name = "PlayingFileNameLab"
        Me.PlayingFileNameLab.Size = New System.Drawing.Size(103, 13)
        Me.PlayingFileNameLab.TabIndex = 163
        Me.PlayingFileNameLab.Text = "PlayingFileNameLab"
        '
        'mergeFilesCheckPanel
        '
        Me.mergeFilesCheckPanel.Controls.Add(Me.mergeFilesCheck)
        Me.Controls.Add(Me.StopConvertAllBtn)
        Me.mergeFilesCheckPanel.Location = New System.Drawing.Point(12, 376)
        Me.mergeFilesCheckPanel.Name = "mergeFilesCheckPanel"
        Me.mergeFilesCheckPanel.Size = New System.Drawing.Size(307, 51)
        Me.mergeFilesCheckPanel.TabIndex = 164
        '
        'mergeFilesCheck
        '
        Me.mergeFilesCheck.AutoSize = True
        Me.mergeFilesCheck.BackColor = System.Drawing.Color.Transparent
        Me.mergeFilesCheck.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.mergeFilesCheck.Location = New System.Drawing.Point(15, 18)
        Me.mergeFilesCheck.Name = "mergeFilesCheck"
        Me.mergeFilesCheck.NoBtnDisabled = Nothing
        Me.mergeFilesCheck.NoBtnMouseDown = Nothing
        Me.mergeFilesCheck.NoBtnMouseOn = Nothing
        Me.mergeFilesCheck.NoBtnNormal = Nothing
        Me.mergeFilesCheck.Size = New System.Drawing.Size(104, 17)
        Me.mergeFilesCheck.TabIndex = 160
        Me.mergeFilesCheck.Text = "mergeFilesCheck"
        Me.mergeFilesCheck.UseVisualStyleBackColor = False
        Me.mergeFilesCheck.YesBtnDisabled = Nothing
        Me.mergeFilesCheck.YesBtnMouseDown = Nothing
        Me.mergeFilesCheck.YesBtnMouseOn = Nothing
        Me.mergeFilesCheck.YesBtnNormal = Nothing
        '
        'StopConvertAllBtn
        '
        Me.StopConvertAllBtn.BackColor = System.Drawing.Color.Transparent
        Me.StopConvertAllBtn.ButtonIcon = Nothing
        Me.StopConvertAllBtn.Caption = "StopConvert"
        Me.StopConvertAllBtn.LabHint = True
        Me.StopConvertAllBtn.Location = New System.Drawing.Point(193, 18)
        Me.StopConvertAllBtn.MouDisabled = Nothing
        Me.StopConvertAllBtn.MouDisabledB = Nothing
        Me.StopConvertAllBtn.MouMouseDown = Nothing
        Me.StopConvertAllBtn.MouMouseDownB = Nothing
        Me.StopConvertAllBtn.MouMouseOn = Nothing
        Me.StopConvertAllBtn.MouMouseOnB = Nothing
        Me.StopConvertAllBtn.MouNormal = Nothing
        Me.StopConvertAllBtn.MouNormalB = Nothing
        Me.StopConvertAllBtn.Name = "StopConvertAllBtn"
        Me.StopConvertAllBtn.Selected = False
        Me.StopConvertAllBtn.SelectedImage = Nothing
        Me.StopConvertAllBtn.SetTip = ""
        Me.StopConvertAllBtn.ShowCaption = True
        Me.StopConvertAllBtn.ShowIcon = False
        Me.StopConvertAllBtn.Size = New System.Drawing.Size(77, 25)
        Me.StopConvertAllBtn.TabIndex = 129
        Me.StopConvertAllBtn.TextMove = True
        Me.StopConvertAllBtn.Visible = False
        '
        'SplitBtn
        '
        Me.SplitBtn.BackColor = System.Drawing.Color.Transparent
        Me.SplitBtn.ButtonIcon = Nothing
        Me.SplitBtn.Caption = "SplitBtn"
        Me.SplitBtn.LabHint = True
        Me.SplitBtn.Location = New System.Drawing.Point(158, 43)
        Me.SplitBtn.MouDisabled = Nothing
        Me.SplitBtn.MouDisabledB = Nothing
        Me.SplitBtn.MouMouseDown = Nothing
        Me.SplitBtn.MouMouseDownB = Nothing
        Me.SplitBtn.MouMouseOn = Nothing
        Me.SplitBtn.MouMouseOnB = Nothing
        Me.SplitBtn.MouNormal = Nothing
        Me.SplitBtn.MouNormalB = Nothing
        Me.SplitBtn.Name = "SplitBtn"
        Me.SplitBtn.Selected = False
        Me.SplitBtn.SelectedImage = Nothing
        Me.SplitBtn.SetTip = ""
        Me.SplitBtn.ShowCaption = True
        Me.SplitBtn.ShowIcon = False
        Me.SplitBtn.Size = New System.Drawing.Size(69, 41)
        Me.SplitBtn.TabIndex = 162
        Me.SplitBtn.TextMove = True
        '
        'applyToAllCheck
        '
        Me.applyToAllCheck.AutoSize = True
        Me.applyToAllCheck.BackColor = System.Drawing.Color.Transparent
        Me.applyToAllCheck.Checked = True
        Me.applyToAllCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.applyToAllCheck.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.applyToAllCheck.Location = New System.Drawing.Point(352, 447)
        Me.applyToAllCheck.Name = "applyToAllCheck"
        Me.applyToAllCheck.NoBtnDisabled = Nothing
        Me.applyToAllCheck.NoBtnMouseDown = Nothing
        Me.applyToAllCheck.NoBtnMouseOn = Nothing
        Me.applyToAllCheck.NoBtnNormal = Nothing
        Me.applyToAllCheck.Size = New System.Drawing.Size(103, 17)
        Me.applyToAllCheck.TabIndex = 161
        Me.applyToAllCheck.Text = "applyToAllCheck"
        Me.applyToAllCheck.UseVisualStyleBackColor = False
        Me.applyToAllCheck.YesBtnDisabled = Nothing
        Me.applyToAllCheck.YesBtnMouseDown = Nothing
        Me.applyToAllCheck.YesBtnMouseOn = Nothing
        Me.applyToAllCheck.YesBtnNormal = Nothing
        '
        'play_Bar
        '
        Me.play_Bar.AlwayChangeValue = False
        Me.play_Bar.AlwayShowProgressBtn = False
        Me.play_Bar.BackColor = System.Drawing.Color.Transparent
        Me.play_Bar.CanChangeProgressByMouse = True
        Me.play_Bar.ElementOffset_X = 6
        Me.play_Bar.ForeColor = System.Drawing.Color.Yellow
        Me.play_Bar.ForeImage = Nothing
        Me.play_Bar.Location = New System.Drawing.Point(603, 251)
        Me.play_Bar.MaxValue = 100L
        Me.play_Bar.Name = "play_Bar"
        Me.play_Bar.ProgressBackImage = Nothing
        Me.play_Bar.ProgressHeight = 5
        Me.play_Bar.ProgressWidth = 88
        Me.play_Bar.Size = New System.Drawing.Size(100, 14)
        Me.play_Bar.TabIndex = 155
        Me.play_Bar.Value = 0L
        Me.play_Bar.ValueBtnColor = System.Drawing.Color.Red
        Me.play_Bar.ValueBtnImage = Nothing
        Me.play_Bar.ValueBtnRectangle = New System.Drawing.Rectangle(-1, 0, 14, 14)
        Me.play_Bar.ValueImageBtnDefault = Nothing
        Me.play_Bar.ValueImageBtnDisabled = Nothing
        Me.play_Bar.ValueImageBtnDown = Nothing
        Me.play_Bar.ValueImageBtnOn = Nothing
        '
        'AddFileBtn
        '
        Me.AddFileBtn.BackColor = System.Drawing.Color.Transparent
        Me.AddFileBtn.ButtonIcon = Nothing
        Me.AddFileBtn.Caption = "AddFileBtn"
        Me.AddFileBtn.LabHint = True
        Me.AddFileBtn.Location = New System.Drawing.Point(12, 43)
        Me.AddFileBtn.MouDisabled = Nothing
        Me.AddFileBtn.MouDisabledB = Nothing
        Me.AddFileBtn.MouMouseDown = Nothing
        Me.AddFileBtn.MouMouseDownB = Nothing
        Me.AddFileBtn.MouMouseOn = Nothing
        Me.AddFileBtn.MouMouseOnB = Nothing
        Me.AddFileBtn.MouNormal = Nothing
        Me.AddFileBtn.MouNormalB = Nothing
        Me.AddFileBtn.Name = "AddFileBtn"
        Me.AddFileBtn.Selected = False
        Me.AddFileBtn.SelectedImage = Nothing
        Me.AddFileBtn.SetTip = ""
        Me.AddFileBtn.ShowCaption = True
        Me.AddFileBtn.ShowIcon = False
        Me.AddFileBtn.Size = New System.Drawing.Size(86, 41)
        Me.AddFileBtn.TabIndex = 130
        Me.AddFileBtn.TextMove = True
        '
        'TrimBtn
        '
        Me.TrimBtn.BackColor = System.Drawing.Color.Transparent
        Me.TrimBtn.ButtonIcon = Nothing
        Me.TrimBtn.Caption = "TrimBtn"
        Me.TrimBtn.LabHint = True
        Me.TrimBtn.Location = New System.Drawing.Point(104, 43)
        Me.TrimBtn.MouDisabled = Nothing
        Me.TrimBtn.MouDisabledB = Nothing
        Me.TrimBtn.MouMouseDown = Nothing
        Me.TrimBtn.MouMouseDownB = Nothing
        Me.TrimBtn.MouMouseOn = Nothing
        Me.TrimBtn.MouMouseOnB = Nothing
        Me.TrimBtn.MouNormal = Nothing
        Me.TrimBtn.MouNormalB = Nothing
        Me.TrimBtn.Name = "TrimBtn"
        Me.TrimBtn.Selected = False
        Me.TrimBtn.SelectedImage = Nothing
        Me.TrimBtn.SetTip = ""
        Me.TrimBtn.ShowCaption = True
        Me.TrimBtn.ShowIcon = False
        Me.TrimBtn.Size = New System.Drawing.Size(52, 41)
        Me.TrimBtn.TabIndex = 131
        Me.TrimBtn.TextMove = True
        '
        'MinBtn
        '
        Me.MinBtn.BackColor = System.Drawing.Color.Transparent
        Me.MinBtn.ButtonIcon = Nothing
        Me.MinBtn.Caption = "MinBtn"
        Me.MinBtn.LabHint = True
        Me.MinBtn.Location = New System.Drawing.Point(670, 13)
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
        Me.MinBtn.TabIndex = 128
        Me.MinBtn.TextMove = True
        '
        'EditBtn
        '
        Me.EditBtn.BackColor = System.Drawing.Color.Transparent
        Me.EditBtn.ButtonIcon = Nothing
        Me.EditBtn.Caption = "EditBtn"
        Me.EditBtn.LabHint = True
        Me.EditBtn.Location = New System.Drawing.Point(233, 43)
        Me.EditBtn.MouDisabled = Nothing
        Me.EditBtn.MouDisabledB = Nothing
        Me.EditBtn.MouMouseDown = Nothing
        Me.EditBtn.MouMouseDownB = Nothing
        Me.EditBtn.MouMouseOn = Nothing
        Me.EditBtn.MouMouseOnB = Nothing
        Me.EditBtn.MouNormal = Nothing
        Me.EditBtn.MouNormalB = Nothing
        Me.EditBtn.Name = "EditBtn"
        Me.EditBtn.Selected = False
        Me.EditBtn.SelectedImage = Nothing
        Me.EditBtn.SetTip = ""
        Me.EditBtn.ShowCaption = True
        Me.EditBtn.ShowIcon = False
        Me.EditBtn.Size = New System.Drawing.Size(86, 41)
        Me.EditBtn.TabIndex = 132
        Me.EditBtn.TextMove = True
        '
        'ExitBtn
        '
        Me.ExitBtn.BackColor = System.Drawing.Color.Transparent
        Me.ExitBtn.ButtonIcon = Nothing
        Me.ExitBtn.Caption = "ExitBtn"
        Me.ExitBtn.LabHint = True
        Me.ExitBtn.Location = New System.Drawing.Point(726, 13)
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
        Me.ExitBtn.TabIndex = 127
        Me.ExitBtn.TextMove = True
        '
        'StopBtn
        '
        Me.StopBtn.ButtonIcon = Nothing
        Me.StopBtn.Caption = "StopBtn"
        Me.StopBtn.LabHint = True
        Me.StopBtn.Location = New System.Drawing.Point(592, 272)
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
        Me.StopBtn.Size = New System.Drawing.Size(59, 30)
        Me.StopBtn.TabIndex = 140
        Me.StopBtn.TextMove = True
        '
        'OpenOutPathBtn
        '
        Me.OpenOutPathBtn.BackColor = System.Drawing.Color.Transparent
        Me.OpenOutPathBtn.ButtonIcon = Nothing
        Me.OpenOutPathBtn.Caption = "OpenPathBtn"
        Me.OpenOutPathBtn.LabHint = True
        Me.OpenOutPathBtn.Location = New System.Drawing.Point(250, 480)
        Me.OpenOutPathBtn.MouDisabled = Nothing
        Me.OpenOutPathBtn.MouDisabledB = Nothing
        Me.OpenOutPathBtn.MouMouseDown = Nothing
        Me.OpenOutPathBtn.MouMouseDownB = Nothing
        Me.OpenOutPathBtn.MouMouseOn = Nothing
        Me.OpenOutPathBtn.MouMouseOnB = Nothing
        Me.OpenOutPathBtn.MouNormal = Nothing
        Me.OpenOutPathBtn.MouNormalB = Nothing
        Me.OpenOutPathBtn.Name = "OpenOutPathBtn"
        Me.OpenOutPathBtn.Selected = False
        Me.OpenOutPathBtn.SelectedImage = Nothing
        Me.OpenOutPathBtn.SetTip = ""
        Me.OpenOutPathBtn.ShowCaption = True
        Me.OpenOutPathBtn.ShowIcon = False
        Me.OpenOutPathBtn.Size = New System.Drawing.Size(86, 31)
        Me.OpenOutPathBtn.TabIndex = 137
        Me.OpenOutPathBtn.TextMove = True
        '
        'StartConverterBtn
        '
        Me.StartConverterBtn.BackColor = System.Drawing.Color.Transparent
        Me.StartConverterBtn.ButtonIcon = Nothing
        Me.StartConverterBtn.Caption = "StartConverterBtn"
        Me.StartConverterBtn.LabHint = True
        Me.StartConverterBtn.Location = New System.Drawing.Point(595, 352)
        Me.StartConverterBtn.MouDisabled = Nothing
        Me.StartConverterBtn.MouDisabledB = Nothing
        Me.StartConverterBtn.MouMouseDown = Nothing
        Me.StartConverterBtn.MouMouseDownB = Nothing
        Me.StartConverterBtn.MouMouseOn = Nothing
        Me.StartConverterBtn.MouMouseOnB = Nothing
        Me.StartConverterBtn.MouNormal = Nothing
        Me.StartConverterBtn.MouNormalB = Nothing
        Me.StartConverterBtn.Name = "StartConverterBtn"
        Me.StartConverterBtn.Selected = False
        Me.StartConverterBtn.SelectedImage = Nothing
        Me.StartConverterBtn.SetTip = ""
        Me.StartConverterBtn.ShowCaption = True
        Me.StartConverterBtn.ShowIcon = False
        Me.StartConverterBtn.Size = New System.Drawing.Size(150, 86)
        Me.StartConverterBtn.TabIndex = 138
        Me.StartConverterBtn.TextMove = True
        '
        'OptionBtn
        '
        Me.OptionBtn.BackColor = System.Drawing.Color.Transparent
        Me.OptionBtn.ButtonIcon = Nothing
        Me.OptionBtn.Caption = "OptionBtn"
        Me.OptionBtn.LabHint = True
        Me.OptionBtn.Location = New System.Drawing.Point(262, 440)
        Me.OptionBtn.MouDisabled = Nothing
        Me.OptionBtn.MouDisabledB = Nothing
        Me.OptionBtn.MouMouseDown = Nothing
        Me.OptionBtn.MouMouseDownB = Nothing
        Me.OptionBtn.MouMouseOn = Nothing
        Me.OptionBtn.MouMouseOnB = Nothing
        Me.OptionBtn.MouNormal = Nothing
        Me.OptionBtn.MouNormalB = Nothing
        Me.OptionBtn.Name = "OptionBtn"
        Me.OptionBtn.Selected = False
        Me.OptionBtn.SelectedImage = Nothing
        Me.OptionBtn.SetTip = ""
        Me.OptionBtn.ShowCaption = True
        Me.OptionBtn.ShowIcon = False
        Me.OptionBtn.Size = New System.Drawing.Size(74, 34)
        Me.OptionBtn.TabIndex = 144
        Me.OptionBtn.TextMove = True
        '
        'Regist_Btn
        '
        Me.Regist_Btn.ButtonIcon = Nothing
        Me.Regist_Btn.Caption = "Regist_Btn"
        Me.Regist_Btn.LabHint = True
        Me.Regist_Btn.Location = New System.Drawing.Point(519, 43)
        Me.Regist_Btn.MouDisabled = Nothing
        Me.Regist_Btn.MouDisabledB = Nothing
        Me.Regist_Btn.MouMouseDown = Nothing
        Me.Regist_Btn.MouMouseDownB = Nothing
        Me.Regist_Btn.MouMouseOn = Nothing
        Me.Regist_Btn.MouMouseOnB = Nothing
        Me.Regist_Btn.MouNormal = Nothing
        Me.Regist_Btn.MouNormalB = Nothing
        Me.Regist_Btn.Name = "Regist_Btn"
        Me.Regist_Btn.Selected = False
        Me.Regist_Btn.SelectedImage = Nothing
        Me.Regist_Btn.SetTip = ""
        Me.Regist_Btn.ShowCaption = True
        Me.Regist_Btn.ShowIcon = False
        Me.Regist_Btn.Size = New System.Drawing.Size(86, 41)
        Me.Regist_Btn.TabIndex = 146
        Me.Regist_Btn.TextMove = True
        '
        'PlayBtn
        '
        Me.PlayBtn.BtnType = True
        Me.PlayBtn.ButtonIcon = Nothing
        Me.PlayBtn.Caption = "PlayBtn"
        Me.PlayBtn.LabHint = True
        Me.PlayBtn.Location = New System.Drawing.Point(537, 271)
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
        Me.PlayBtn.Size = New System.Drawing.Size(53, 31)
        Me.PlayBtn.TabIndex = 139
        Me.PlayBtn.TextMove = True
        '
        'OpenPicBtn
        '
        Me.OpenPicBtn.ButtonIcon = Nothing
        Me.OpenPicBtn.Caption = "OpenPicBtn"
        Me.OpenPicBtn.LabHint = True
        Me.OpenPicBtn.Location = New System.Drawing.Point(726, 271)
        Me.OpenPicBtn.MouDisabled = Nothing
        Me.OpenPicBtn.MouDisabledB = Nothing
        Me.OpenPicBtn.MouMouseDown = Nothing
        Me.OpenPicBtn.MouMouseDownB = Nothing
        Me.OpenPicBtn.MouMouseOn = Nothing
        Me.OpenPicBtn.MouMouseOnB = Nothing
        Me.OpenPicBtn.MouNormal = Nothing
        Me.OpenPicBtn.MouNormalB = Nothing
        Me.OpenPicBtn.Name = "OpenPicBtn"
        Me.OpenPicBtn.Selected = False
        Me.OpenPicBtn.SelectedImage = Nothing
        Me.OpenPicBtn.SetTip = ""
        Me.OpenPicBtn.ShowCaption = True
        Me.OpenPicBtn.ShowIcon = False
        Me.OpenPicBtn.Size = New System.Drawing.Size(67, 31)
        Me.OpenPicBtn.TabIndex = 142
        Me.OpenPicBtn.TextMove = True
        '
        'Purchase_Btn
        '
        Me.Purchase_Btn.ButtonIcon = Nothing
        Me.Purchase_Btn.Caption = "Purchase_Btn"
        Me.Purchase_Btn.LabHint = True
        Me.Purchase_Btn.Location = New System.Drawing.Point(619, 43)
        Me.Purchase_Btn.MouDisabled = Nothing
        Me.Purchase_Btn.MouDisabledB = Nothing
        Me.Purchase_Btn.MouMouseDown = Nothing
        Me.Purchase_Btn.MouMouseDownB = Nothing
        Me.Purchase_Btn.MouMouseOn = Nothing
        Me.Purchase_Btn.MouMouseOnB = Nothing
        Me.Purchase_Btn.MouNormal = Nothing
        Me.Purchase_Btn.MouNormalB = Nothing
        Me.Purchase_Btn.Name = "Purchase_Btn"
        Me.Purchase_Btn.Selected = False
        Me.Purchase_Btn.SelectedImage = Nothing
        Me.Purchase_Btn.SetTip = ""
        Me.Purchase_Btn.ShowCaption = True
        Me.Purchase_Btn.ShowIcon = False
        Me.Purchase_Btn.Size = New System.Drawing.Size(86, 41)
        Me.Purchase_Btn.TabIndex = 145
        Me.Purchase_Btn.TextMove = True
        '
        'CaptureBtn
        '
        Me.CaptureBtn.ButtonIcon = Nothing
        Me.CaptureBtn.Caption = "CaptureBtn"
        Me.CaptureBtn.LabHint = True
        Me.CaptureBtn.Location = New System.Drawing.Point(650, 271)
        Me.CaptureBtn.MouDisabled = Nothing
        Me.CaptureBtn.MouDisabledB = Nothing
        Me.CaptureBtn.MouMouseDown = Nothing
        Me.CaptureBtn.MouMouseDownB = Nothing
        Me.CaptureBtn.MouMouseOn = Nothing
        Me.CaptureBtn.MouMouseOnB = Nothing
        Me.CaptureBtn.MouNormal = Nothing
        Me.CaptureBtn.MouNormalB = Nothing
        Me.CaptureBtn.Name = "CaptureBtn"
        Me.CaptureBtn.Selected = False
        Me.CaptureBtn.SelectedImage = Nothing
        Me.CaptureBtn.SetTip = ""
        Me.CaptureBtn.ShowCaption = True
        Me.CaptureBtn.ShowIcon = False
        Me.CaptureBtn.Size = New System.Drawing.Size(70, 31)
        Me.CaptureBtn.TabIndex = 141
        Me.CaptureBtn.TextMove = True
        '
        'SelPahtBtn
        '
        Me.SelPahtBtn.ButtonIcon = Nothing
        Me.SelPahtBtn.Caption = "SelPahtBtn"
        Me.SelPahtBtn.LabHint = True
        Me.SelPahtBtn.Location = New System.Drawing.Point(162, 480)
        Me.SelPahtBtn.MouDisabled = Nothing
        Me.SelPahtBtn.MouDisabledB = Nothing
        Me.SelPahtBtn.MouMouseDown = Nothing
        Me.SelPahtBtn.MouMouseDownB = Nothing
        Me.SelPahtBtn.MouMouseOn = Nothing
        Me.SelPahtBtn.MouMouseOnB = Nothing
        Me.SelPahtBtn.MouNormal = Nothing
        Me.SelPahtBtn.MouNormalB = Nothing
        Me.SelPahtBtn.Name = "SelPahtBtn"
        Me.SelPahtBtn.Selected = False
        Me.SelPahtBtn.SelectedImage = Nothing
        Me.SelPahtBtn.SetTip = ""
        Me.SelPahtBtn.ShowCaption = True
        Me.SelPahtBtn.ShowIcon = False
        Me.SelPahtBtn.Size = New System.Drawing.Size(82, 31)
        Me.SelPahtBtn.TabIndex = 136
        Me.SelPahtBtn.TextMove = True
        '
        'HelpBtn
        '
        Me.HelpBtn.BackColor = System.Drawing.Color.Transparent
        Me.HelpBtn.ButtonIcon = Nothing
        Me.HelpBtn.Caption = "Help"
        Me.HelpBtn.LabHint = True
        Me.HelpBtn.Location = New System.Drawing.Point(603, 13)
        Me.HelpBtn.MouDisabled = Nothing
        Me.HelpBtn.MouDisabledB = Nothing
        Me.HelpBtn.MouMouseDown = Nothing
        Me.HelpBtn.MouMouseDownB = Nothing
        Me.HelpBtn.MouMouseOn = Nothing
        Me.HelpBtn.MouMouseOnB = Nothing
        Me.HelpBtn.MouNormal = Nothing
        Me.HelpBtn.MouNormalB = Nothing
        Me.HelpBtn.Name = "HelpBtn"
        Me.HelpBtn.Selected = False
        Me.HelpBtn.SelectedImage = Nothing
        Me.HelpBtn.SetTip = ""
        Me.HelpBtn.ShowCaption = True
        Me.HelpBtn.ShowIcon = False
        Me.HelpBtn.Size = New System.Drawing.Size(63, 25)
        Me.HelpBtn.TabIndex = 129
        Me.HelpBtn.TextMove = True
        '
        'ConverterTypeBtn
        '
        Me.ConverterTypeBtn.BackColor = System.Drawing.Color.Transparent
        Me.ConverterTypeBtn.ButtonIcon = Nothing
        Me.ConverterTypeBtn.Caption = "ConverterTypeBtn"
        Me.ConverterTypeBtn.LabHint = True
        Me.ConverterTypeBtn.Location = New System.Drawing.Point(137, 447)
        Me.ConverterTypeBtn.MouDisabled = Nothing
        Me.ConverterTypeBtn.MouDisabledB = Nothing
        Me.ConverterTypeBtn.MouMouseDown = Nothing
        Me.ConverterTypeBtn.MouMouseDownB = Nothing
        Me.ConverterTypeBtn.MouMouseOn = Nothing
        Me.ConverterTypeBtn.MouMouseOnB = Nothing
        Me.ConverterTypeBtn.MouNormal = Nothing
        Me.ConverterTypeBtn.MouNormalB = Nothing
        Me.ConverterTypeBtn.Name = "ConverterTypeBtn"
        Me.ConverterTypeBtn.Selected = False
        Me.ConverterTypeBtn.SelectedImage = Nothing
        Me.ConverterTypeBtn.SetTip = ""
        Me.ConverterTypeBtn.ShowCaption = True
        Me.ConverterTypeBtn.ShowIcon = True
        Me.ConverterTypeBtn.Size = New System.Drawing.Size(107, 23)
        Me.ConverterTypeBtn.TabIndex = 144
        Me.ConverterTypeBtn.TextMove = True
        '
        'playListView
        '
        Me.playListView.AllowDrop = True
        Me.playListView.AutoScroll = True
        Me.playListView.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.playListView.ContextMenuStrip = Me.EditConMenu
        Me.playListView.ElementColumnSpancing = 7
        Me.playListView.ElementLineSpacing = 1
        Me.playListView.ListItemsAudioInfoImage = Nothing
        Me.playListView.ListItemsAudioStreamBtnImage = Nothing
        Me.playListView.ListItemsAudioStreamImage = Nothing
        Me.playListView.ListItemsBackImage = Nothing
        Me.playListView.ListItemsConvertStateFailedImage = Nothing
        Me.playListView.ListItemsConvertStateSuccessImage = Nothing
        Me.playListView.ListItemsConvertTypeMouseDownImage = Nothing
        Me.playListView.ListItemsConvertTypeMouseOnImage = Nothing
        Me.playListView.ListItemsDeleteBtnImage = Nothing
        Me.playListView.ListItemsFileTimeImage = Nothing
        Me.playListView.ListItemsMoveDownBtnImage = Nothing
        Me.playListView.ListItemsMoveUpBtnImage = Nothing
        Me.playListView.ListItemsOperationPanelBackImage = Nothing
        Me.playListView.ListItemsOutNameImage = Nothing
        Me.playListView.ListItemsProgressBackImage = Nothing
        Me.playListView.ListItemsProgressForeImage = Nothing
        Me.playListView.ListItemsStopBtnImage = Nothing
        Me.playListView.ListItemsStopBtnImageB = Nothing
        Me.playListView.ListItemsSubTitleImage = Nothing
        Me.playListView.ListItemsViewSizeImage = Nothing
        Me.playListView.Location = New System.Drawing.Point(9, 88)
        Me.playListView.Margin = New System.Windows.Forms.Padding(0)
        Me.playListView.Name = "playListView"
        Me.playListView.SelectedItem = Nothing
        Me.playListView.Size = New System.Drawing.Size(297, 250)
        Me.playListView.TabIndex = 153
        '
        'btn_3dEdit
        '
        Me.btn_3dEdit.BackColor = System.Drawing.Color.Transparent
        Me.btn_3dEdit.ButtonIcon = Nothing
        Me.btn_3dEdit.Caption = "3D"
        Me.btn_3dEdit.LabHint = True
        Me.btn_3dEdit.Location = New System.Drawing.Point(316, 43)
        Me.btn_3dEdit.MouDisabled = Nothing
        Me.btn_3dEdit.MouDisabledB = Nothing
        Me.btn_3dEdit.MouMouseDown = Nothing
        Me.btn_3dEdit.MouMouseDownB = Nothing
        Me.btn_3dEdit.MouMouseOn = Nothing
        Me.btn_3dEdit.MouMouseOnB = Nothing
        Me.btn_3dEdit.MouNormal = Nothing
        Me.btn_3dEdit.MouNormalB = Nothing
        Me.btn_3dEdit.Name = "btn_3dEdit"
        Me.btn_3dEdit.Selected = False
        Me.btn_3dEdit.SelectedImage = Nothing
        Me.btn_3dEdit.SetTip = ""
        Me.btn_3dEdit.ShowCaption = True
        Me.btn_3dEdit.ShowIcon = False
        Me.btn_3dEdit.Size = New System.Drawing.Size(86, 41)
        Me.btn_3dEdit.TabIndex = 165
        Me.btn_3dEdit.TextMove = True
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(803, 509)
        Me.Controls.Add(Me.btn_3dEdit)
        Me.Controls.Add(Me.MainPlayPanel)
        Me.Controls.Add(Me.SplitBtn)
        Me.Controls.Add(Me.applyToAllCheck)
        Me.Controls.Add(Me.ConverterToLab)
        Me.Controls.Add(Me.mergeFilesCheckPanel)
        Me.Controls.Add(Me.PlayerTimeLab)
        Me.Controls.Add(Me.MainImage)
        Me.Controls.Add(Me.PlayingFileNameLab)
        Me.Controls.Add(Me.play_Bar)
        Me.Controls.Add(Me.AddFileBtn)
        Me.Controls.Add(Me.TrimBtn)
        Me.Controls.Add(Me.MinBtn)
        Me.Controls.Add(Me.OutPahtTextLab)
        Me.Controls.Add(Me.EditBtn)
        Me.Controls.Add(Me.TitleLab)
        Me.Controls.Add(Me.ExitBtn)
        Me.Controls.Add(Me.StopBtn)
        Me.Controls.Add(Me.OpenOutPathBtn)
        Me.Controls.Add(Me.StartConverterBtn)
        Me.Controls.Add(Me.TutorialImg)
        Me.Controls.Add(Me.OptionBtn)
        Me.Controls.Add(Me.OutPathLab)
        Me.Controls.Add(Me.Regist_Btn)
        Me.Controls.Add(Me.PlayBtn)
        Me.Controls.Add(Me.OpenPicBtn)
        Me.Controls.Add(Me.Purchase_Btn)
        Me.Controls.Add(Me.CaptureBtn)
        Me.Controls.Add(Me.SelPahtBtn)
        Me.Controls.Add(Me.HelpBtn)
        Me.Controls.Add(Me.ConverterTypeBtn)
        Me.Controls.Add(Me.playListView)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(2000, 1083)
        Me.Name = "MainForm"
        Me.Opacity = 0R
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.contextMenuStrip1.ResumeLayout(False)
        Me.EditConMenu.ResumeLayout(False)
        CType(Me.TutorialImg, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MainImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mergeFilesCheckPanel.ResumeLayout(False)
        Me.mergeFilesCheckPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

    Private WithEvents StartTimer As System.Windows.Forms.Timer
    Private contextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Private helpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents helpToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents supportToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Private toolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents homepageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents updateProductToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents aboutToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Private editToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents addFIlesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents trimToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents splitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Public toolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents toolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents registToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents TitleLab As System.Windows.Forms.Label
    Private OutPathLab As System.Windows.Forms.Label
    Private SelectPathDialog As System.Windows.Forms.FolderBrowserDialog
    Private OpenVideoDialog As System.Windows.Forms.OpenFileDialog
    Private MainPlayPanel As System.Windows.Forms.Panel
    Private WithEvents OutPahtTextLab As System.Windows.Forms.Label
    Private EditConMenu As System.Windows.Forms.ContextMenuStrip
    Private WithEvents deleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents deleteAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private toolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents ClipMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents EditMenuItem_3d As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents EditMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents SplitMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private toolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents prepertiesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private ConverterToLab As System.Windows.Forms.Label
    Private PlayerTimeLab As System.Windows.Forms.Label
    Private WithEvents TutorialImg As System.Windows.Forms.PictureBox
    Private WithEvents MainImage As System.Windows.Forms.PictureBox
    Private PlayingFileNameLab As System.Windows.Forms.Label
    Private mergeFilesCheckPanel As System.Windows.Forms.Panel
    Private WithEvents mergeFilesCheck As VideoConverter.Controls.NewCheckButton
    Private WithEvents StopConvertAllBtn As VideoConverter.Controls.XuImageButton
    Private WithEvents SplitBtn As VideoConverter.Controls.XuImageButton
    Private WithEvents applyToAllCheck As VideoConverter.Controls.NewCheckButton
    Private play_Bar As VideoConverter.Controls.PlayProgressBar
    Private WithEvents AddFileBtn As VideoConverter.Controls.XuImageButton
    Private WithEvents TrimBtn As VideoConverter.Controls.XuImageButton
    Private WithEvents MinBtn As VideoConverter.Controls.XuImageButton
    Private WithEvents EditBtn As VideoConverter.Controls.XuImageButton
    Private WithEvents ExitBtn As VideoConverter.Controls.XuImageButton
    Private WithEvents StopBtn As VideoConverter.Controls.XuImageButton
    Private WithEvents OpenOutPathBtn As VideoConverter.Controls.XuImageButton
    Private WithEvents StartConverterBtn As VideoConverter.Controls.XuImageButton
    Private WithEvents OptionBtn As VideoConverter.Controls.XuImageButton
    Public WithEvents Regist_Btn As VideoConverter.Controls.XuImageButton
    Private WithEvents PlayBtn As VideoConverter.Controls.XuImageButton
    Private WithEvents OpenPicBtn As VideoConverter.Controls.XuImageButton
    Public WithEvents Purchase_Btn As VideoConverter.Controls.XuImageButton
    Private WithEvents CaptureBtn As VideoConverter.Controls.XuImageButton
    Private WithEvents SelPahtBtn As VideoConverter.Controls.XuImageButton
    Private WithEvents HelpBtn As VideoConverter.Controls.XuImageButton
    Private WithEvents ConverterTypeBtn As VideoConverter.Controls.XuImageButton
    Public WithEvents playListView As VideoConverter.CustContrls.PlayListView
    Private WithEvents btn_3dEdit As VideoConverter.Controls.XuImageButton
End Class
End Namespace
