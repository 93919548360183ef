Imports VideoConverter.Controls

Namespace VideoConverter.CustContrls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImagePreviewList
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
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
        Me.RollPic = New System.Windows.Forms.PictureBox()
        Me.ShowPicPanel = New DoubleBufferedPanel()
        Me.DeleteBtn = New VideoConverter.Controls.XuImageButton()
        Me.ImageMoveTimer = New System.Windows.Forms.Timer(Me.components)
        Me.RightBtn = New VideoConverter.Controls.XuImageButton()
        Me.LeftBtn = New VideoConverter.Controls.XuImageButton()
        Me.ImageBorderPan = New DoubleBufferedPanel()
        CType(Me.RollPic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ImageBorderPan.SuspendLayout()
        Me.SuspendLayout()
        '
        'RollPic
        '
        Me.RollPic.BackColor = System.Drawing.Color.Transparent
        Me.RollPic.Location = New System.Drawing.Point(58, 122)
        Me.RollPic.Name = "RollPic"
        Me.RollPic.Size = New System.Drawing.Size(101, 13)
        Me.RollPic.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.RollPic.TabIndex = 135
        Me.RollPic.TabStop = False
        Me.RollPic.Visible = False
        '
        'ShowPicPanel
        '
        Me.ShowPicPanel.BackColor = System.Drawing.Color.Transparent
        Me.ShowPicPanel.Location = New System.Drawing.Point(32, 12)
        Me.ShowPicPanel.Name = "ShowPicPanel"
        Me.ShowPicPanel.Size = New System.Drawing.Size(82, 62)
        Me.ShowPicPanel.TabIndex = 136
        '
        'DeleteBtn
        '
        Me.DeleteBtn.BackColor = System.Drawing.Color.Transparent
        Me.DeleteBtn.ButtonIcon = Nothing
        Me.DeleteBtn.Caption = "DeleteBtn"
        Me.DeleteBtn.LabHint = True
        Me.DeleteBtn.Location = New System.Drawing.Point(248, 3)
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
        Me.DeleteBtn.Size = New System.Drawing.Size(65, 24)
        Me.DeleteBtn.TabIndex = 134
        Me.DeleteBtn.TextMove = True
        Me.DeleteBtn.Visible = False
        '
        'ImageMoveTimer
        '
        Me.ImageMoveTimer.Interval = 50
        '
        'RightBtn
        '
        Me.RightBtn.BackColor = System.Drawing.Color.Transparent
        Me.RightBtn.ButtonIcon = Nothing
        Me.RightBtn.Caption = "RightBtn"
        Me.RightBtn.LabHint = True
        Me.RightBtn.Location = New System.Drawing.Point(522, 17)
        Me.RightBtn.MouDisabled = Nothing
        Me.RightBtn.MouDisabledB = Nothing
        Me.RightBtn.MouMouseDown = Nothing
        Me.RightBtn.MouMouseDownB = Nothing
        Me.RightBtn.MouMouseOn = Nothing
        Me.RightBtn.MouMouseOnB = Nothing
        Me.RightBtn.MouNormal = Nothing
        Me.RightBtn.MouNormalB = Nothing
        Me.RightBtn.Name = "RightBtn"
        Me.RightBtn.Selected = False
        Me.RightBtn.SelectedImage = Nothing
        Me.RightBtn.SetTip = ""
        Me.RightBtn.ShowCaption = False
        Me.RightBtn.ShowIcon = False
        Me.RightBtn.Size = New System.Drawing.Size(58, 97)
        Me.RightBtn.TabIndex = 133
        Me.RightBtn.TextMove = True
        '
        'LeftBtn
        '
        Me.LeftBtn.BackColor = System.Drawing.Color.Transparent
        Me.LeftBtn.ButtonIcon = Nothing
        Me.LeftBtn.Caption = "LeftBtn"
        Me.LeftBtn.LabHint = True
        Me.LeftBtn.Location = New System.Drawing.Point(3, 17)
        Me.LeftBtn.MouDisabled = Nothing
        Me.LeftBtn.MouDisabledB = Nothing
        Me.LeftBtn.MouMouseDown = Nothing
        Me.LeftBtn.MouMouseDownB = Nothing
        Me.LeftBtn.MouMouseOn = Nothing
        Me.LeftBtn.MouMouseOnB = Nothing
        Me.LeftBtn.MouNormal = Nothing
        Me.LeftBtn.MouNormalB = Nothing
        Me.LeftBtn.Name = "LeftBtn"
        Me.LeftBtn.Selected = False
        Me.LeftBtn.SelectedImage = Nothing
        Me.LeftBtn.SetTip = ""
        Me.LeftBtn.ShowCaption = False
        Me.LeftBtn.ShowIcon = False
        Me.LeftBtn.Size = New System.Drawing.Size(49, 97)
        Me.LeftBtn.TabIndex = 132
        Me.LeftBtn.TextMove = True
        '
        'ImageBorderPan
        '
        Me.ImageBorderPan.BackColor = System.Drawing.Color.Transparent
        Me.ImageBorderPan.Controls.Add(Me.DeleteBtn)
        Me.ImageBorderPan.Controls.Add(Me.ShowPicPanel)
        Me.ImageBorderPan.Location = New System.Drawing.Point(80, 17)
        Me.ImageBorderPan.Name = "ImageBorderPan"
        Me.ImageBorderPan.Size = New System.Drawing.Size(347, 86)
        Me.ImageBorderPan.TabIndex = 137
        '
        'ImagePreviewList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ImageBorderPan)
        Me.Controls.Add(Me.RollPic)
        Me.Controls.Add(Me.RightBtn)
        Me.Controls.Add(Me.LeftBtn)
        Me.Name = "ImagePreviewList"
        Me.Size = New System.Drawing.Size(583, 138)
        CType(Me.RollPic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ImageBorderPan.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents RollPic As System.Windows.Forms.PictureBox
    Public ShowPicPanel As DoubleBufferedPanel
    Public WithEvents DeleteBtn As VideoConverter.Controls.XuImageButton
    Private WithEvents ImageMoveTimer As System.Windows.Forms.Timer
    Public WithEvents RightBtn As VideoConverter.Controls.XuImageButton
    Public WithEvents LeftBtn As VideoConverter.Controls.XuImageButton
    Public ImageBorderPan As DoubleBufferedPanel
End Class
End Namespace
