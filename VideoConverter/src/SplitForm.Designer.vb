Namespace VideoConverter
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SplitForm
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
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MainImage = New System.Windows.Forms.PictureBox()
        Me.TitleLab = New System.Windows.Forms.Label()
        Me.splitByTimeLab1 = New System.Windows.Forms.Label()
        Me.splitByTimeLab2 = New System.Windows.Forms.Label()
        Me.splitByNumLab2 = New System.Windows.Forms.Label()
        Me.splitByNumLab1 = New System.Windows.Forms.Label()
        Me.splitByTimeRadio = New VideoConverter.Controls.NewRadioButton()
        Me.splitByNumRadio = New VideoConverter.Controls.NewRadioButton()
        Me.splitByTimeText = New System.Windows.Forms.TextBox()
        Me.splitByNumText = New System.Windows.Forms.TextBox()
        Me.ImgPreList = New VideoConverter.CustContrls.ImagePreviewList()
        Me.MinBtn = New VideoConverter.Controls.XuImageButton()
        Me.ExitBtn = New VideoConverter.Controls.XuImageButton()
        Me.OkBtn = New VideoConverter.Controls.XuImageButton()
        Me.FileLengthLab = New System.Windows.Forms.Label()
        Me.FileLengthValueLab = New System.Windows.Forms.Label()
        Me.StartTimer = New System.Windows.Forms.Timer(Me.components)
        CType(Me.MainImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainImage
        '
        Me.MainImage.Location = New System.Drawing.Point(99, 2)
        Me.MainImage.Name = "MainImage"
        Me.MainImage.Size = New System.Drawing.Size(207, 19)
        Me.MainImage.TabIndex = 0
        Me.MainImage.TabStop = False
        '
        'TitleLab
        '
        Me.TitleLab.AutoSize = True
        Me.TitleLab.BackColor = System.Drawing.Color.Transparent
        Me.TitleLab.Location = New System.Drawing.Point(349, 9)
        Me.TitleLab.Name = "TitleLab"
        Me.TitleLab.Size = New System.Drawing.Size(53, 12)
        Me.TitleLab.TabIndex = 1
        Me.TitleLab.Text = "TitleLab"
        '
        'splitByTimeLab1
        '
        Me.splitByTimeLab1.AutoSize = True
        Me.splitByTimeLab1.BackColor = System.Drawing.Color.Transparent
        Me.splitByTimeLab1.Location = New System.Drawing.Point(169, 226)
        Me.splitByTimeLab1.Name = "splitByTimeLab1"
        Me.splitByTimeLab1.Size = New System.Drawing.Size(95, 12)
        Me.splitByTimeLab1.TabIndex = 7
        Me.splitByTimeLab1.Text = "splitByTimeLab1"
        '
        'splitByTimeLab2
        '
        Me.splitByTimeLab2.AutoSize = True
        Me.splitByTimeLab2.BackColor = System.Drawing.Color.Transparent
        Me.splitByTimeLab2.Location = New System.Drawing.Point(376, 226)
        Me.splitByTimeLab2.Name = "splitByTimeLab2"
        Me.splitByTimeLab2.Size = New System.Drawing.Size(95, 12)
        Me.splitByTimeLab2.TabIndex = 7
        Me.splitByTimeLab2.Text = "splitByTimeLab2"
        '
        'splitByNumLab2
        '
        Me.splitByNumLab2.AutoSize = True
        Me.splitByNumLab2.BackColor = System.Drawing.Color.Transparent
        Me.splitByNumLab2.Location = New System.Drawing.Point(370, 284)
        Me.splitByNumLab2.Name = "splitByNumLab2"
        Me.splitByNumLab2.Size = New System.Drawing.Size(89, 12)
        Me.splitByNumLab2.TabIndex = 7
        Me.splitByNumLab2.Text = "splitByNumLab2"
        '
        'splitByNumLab1
        '
        Me.splitByNumLab1.AutoSize = True
        Me.splitByNumLab1.BackColor = System.Drawing.Color.Transparent
        Me.splitByNumLab1.Location = New System.Drawing.Point(169, 284)
        Me.splitByNumLab1.Name = "splitByNumLab1"
        Me.splitByNumLab1.Size = New System.Drawing.Size(89, 12)
        Me.splitByNumLab1.TabIndex = 7
        Me.splitByNumLab1.Text = "splitByNumLab1"
        '
        'splitByTimeRadio
        '
        Me.splitByTimeRadio.AutoSize = True
        Me.splitByTimeRadio.BackColor = System.Drawing.Color.Transparent
        Me.splitByTimeRadio.Location = New System.Drawing.Point(51, 196)
        Me.splitByTimeRadio.Name = "splitByTimeRadio"
        Me.splitByTimeRadio.NoBtnDisabled = Nothing
        Me.splitByTimeRadio.NoBtnMouseDown = Nothing
        Me.splitByTimeRadio.NoBtnMouseOn = Nothing
        Me.splitByTimeRadio.NoBtnNormal = Nothing
        Me.splitByTimeRadio.Size = New System.Drawing.Size(119, 16)
        Me.splitByTimeRadio.TabIndex = 8
        Me.splitByTimeRadio.Text = "splitByTimeRadio"
        Me.splitByTimeRadio.UseVisualStyleBackColor = False
        Me.splitByTimeRadio.YesBtnDisabled = Nothing
        Me.splitByTimeRadio.YesBtnMouseDown = Nothing
        Me.splitByTimeRadio.YesBtnMouseOn = Nothing
        Me.splitByTimeRadio.YesBtnNormal = Nothing
        '
        'splitByNumRadio
        '
        Me.splitByNumRadio.AutoSize = True
        Me.splitByNumRadio.BackColor = System.Drawing.Color.Transparent
        Me.splitByNumRadio.Checked = True
        Me.splitByNumRadio.Location = New System.Drawing.Point(51, 267)
        Me.splitByNumRadio.Name = "splitByNumRadio"
        Me.splitByNumRadio.NoBtnDisabled = Nothing
        Me.splitByNumRadio.NoBtnMouseDown = Nothing
        Me.splitByNumRadio.NoBtnMouseOn = Nothing
        Me.splitByNumRadio.NoBtnNormal = Nothing
        Me.splitByNumRadio.Size = New System.Drawing.Size(113, 16)
        Me.splitByNumRadio.TabIndex = 8
        Me.splitByNumRadio.TabStop = True
        Me.splitByNumRadio.Text = "splitByNumRadio"
        Me.splitByNumRadio.UseVisualStyleBackColor = False
        Me.splitByNumRadio.YesBtnDisabled = Nothing
        Me.splitByNumRadio.YesBtnMouseDown = Nothing
        Me.splitByNumRadio.YesBtnMouseOn = Nothing
        Me.splitByNumRadio.YesBtnNormal = Nothing
        '
        'splitByTimeText
        '
        Me.splitByTimeText.BackColor = System.Drawing.SystemColors.Window
        Me.splitByTimeText.Enabled = False
        Me.splitByTimeText.ForeColor = System.Drawing.SystemColors.Control
        Me.splitByTimeText.Location = New System.Drawing.Point(270, 223)
        Me.splitByTimeText.MaxLength = 3
        Me.splitByTimeText.Name = "splitByTimeText"
        Me.splitByTimeText.Size = New System.Drawing.Size(100, 21)
        Me.splitByTimeText.TabIndex = 138
        '
        'splitByNumText
        '
        Me.splitByNumText.ForeColor = System.Drawing.SystemColors.Control
        Me.splitByNumText.Location = New System.Drawing.Point(264, 281)
        Me.splitByNumText.MaxLength = 3
        Me.splitByNumText.Name = "splitByNumText"
        Me.splitByNumText.Size = New System.Drawing.Size(100, 21)
        Me.splitByNumText.TabIndex = 139
        '
        'ImgPreList
        '
        Me.ImgPreList.BackColor = System.Drawing.Color.Maroon
        Me.ImgPreList.CanDelete = False
        Me.ImgPreList.ElementImgSize = New System.Drawing.Size(0, 0)
        Me.ImgPreList.ElementSpacing = 5
        Me.ImgPreList.Location = New System.Drawing.Point(65, 39)
        Me.ImgPreList.Name = "ImgPreList"
        Me.ImgPreList.PictureBoxBorderColorStr = Nothing
        Me.ImgPreList.Size = New System.Drawing.Size(583, 138)
        Me.ImgPreList.TabIndex = 136
        '
        'MinBtn
        '
        Me.MinBtn.BackColor = System.Drawing.Color.Transparent
        Me.MinBtn.ButtonIcon = Nothing
        Me.MinBtn.Caption = "MinBtn"
        Me.MinBtn.LabHint = True
        Me.MinBtn.Location = New System.Drawing.Point(654, 39)
        Me.MinBtn.MouDisabled = Nothing
        Me.MinBtn.MouDisabledB = Nothing
        Me.MinBtn.MouMouseDown = Nothing
        Me.MinBtn.MouMouseDownB = Nothing
        Me.MinBtn.MouMouseOn = Nothing
        Me.MinBtn.MouMouseOnB = Nothing
        Me.MinBtn.MouNormal = Nothing
        Me.MinBtn.MouNormalB = Nothing
        Me.MinBtn.Name = "MinBtn"
        Me.MinBtn.SetTip = ""
        Me.MinBtn.ShowCaption = True
        Me.MinBtn.ShowIcon = False
        Me.MinBtn.Size = New System.Drawing.Size(74, 37)
        Me.MinBtn.TabIndex = 135
        '
        'ExitBtn
        '
        Me.ExitBtn.BackColor = System.Drawing.Color.Transparent
        Me.ExitBtn.ButtonIcon = Nothing
        Me.ExitBtn.Caption = "ExitBtn"
        Me.ExitBtn.LabHint = True
        Me.ExitBtn.Location = New System.Drawing.Point(654, 9)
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
        Me.ExitBtn.Size = New System.Drawing.Size(74, 37)
        Me.ExitBtn.TabIndex = 134
        '
        'OkBtn
        '
        Me.OkBtn.BackColor = System.Drawing.Color.Transparent
        Me.OkBtn.ButtonIcon = Nothing
        Me.OkBtn.Caption = "OkBtn"
        Me.OkBtn.LabHint = True
        Me.OkBtn.Location = New System.Drawing.Point(570, 379)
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
        Me.OkBtn.Size = New System.Drawing.Size(55, 37)
        Me.OkBtn.TabIndex = 132
        '
        'FileLengthLab
        '
        Me.FileLengthLab.AutoSize = True
        Me.FileLengthLab.BackColor = System.Drawing.Color.Transparent
        Me.FileLengthLab.Location = New System.Drawing.Point(223, 196)
        Me.FileLengthLab.Name = "FileLengthLab"
        Me.FileLengthLab.Size = New System.Drawing.Size(41, 12)
        Me.FileLengthLab.TabIndex = 140
        Me.FileLengthLab.Text = "label1"
        '
        'FileLengthValueLab
        '
        Me.FileLengthValueLab.AutoSize = True
        Me.FileLengthValueLab.BackColor = System.Drawing.Color.Transparent
        Me.FileLengthValueLab.Location = New System.Drawing.Point(288, 198)
        Me.FileLengthValueLab.Name = "FileLengthValueLab"
        Me.FileLengthValueLab.Size = New System.Drawing.Size(41, 12)
        Me.FileLengthValueLab.TabIndex = 140
        Me.FileLengthValueLab.Text = "label1"
        '
        'StartTimer
        '
        Me.StartTimer.Enabled = True
        '
        'SplitForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(730, 442)
        Me.Controls.Add(Me.FileLengthValueLab)
        Me.Controls.Add(Me.FileLengthLab)
        Me.Controls.Add(Me.splitByNumText)
        Me.Controls.Add(Me.splitByTimeText)
        Me.Controls.Add(Me.ImgPreList)
        Me.Controls.Add(Me.MinBtn)
        Me.Controls.Add(Me.ExitBtn)
        Me.Controls.Add(Me.OkBtn)
        Me.Controls.Add(Me.splitByNumRadio)
        Me.Controls.Add(Me.splitByTimeRadio)
        Me.Controls.Add(Me.splitByNumLab1)
        Me.Controls.Add(Me.splitByNumLab2)
        Me.Controls.Add(Me.splitByTimeLab2)
        Me.Controls.Add(Me.splitByTimeLab1)
        Me.Controls.Add(Me.TitleLab)
        Me.Controls.Add(Me.MainImage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "SplitForm"
        Me.Opacity = 0R
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DrabeTo Video Converter"
        CType(Me.MainImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents MainImage As System.Windows.Forms.PictureBox
    Private WithEvents TitleLab As System.Windows.Forms.Label
    Private splitByTimeLab1 As System.Windows.Forms.Label
    Private splitByTimeLab2 As System.Windows.Forms.Label
    Private splitByNumLab2 As System.Windows.Forms.Label
    Private splitByNumLab1 As System.Windows.Forms.Label
    Private WithEvents splitByTimeRadio As VideoConverter.Controls.NewRadioButton
    Private splitByNumRadio As VideoConverter.Controls.NewRadioButton
    Private WithEvents splitByTimeText As System.Windows.Forms.TextBox
    Private WithEvents splitByNumText As System.Windows.Forms.TextBox
    Private WithEvents ImgPreList As VideoConverter.CustContrls.ImagePreviewList
    Private WithEvents MinBtn As VideoConverter.Controls.XuImageButton
    Private WithEvents ExitBtn As VideoConverter.Controls.XuImageButton
    Private WithEvents OkBtn As VideoConverter.Controls.XuImageButton
    Private FileLengthLab As System.Windows.Forms.Label
    Private FileLengthValueLab As System.Windows.Forms.Label
    Private WithEvents StartTimer As System.Windows.Forms.Timer
End Class
End Namespace
