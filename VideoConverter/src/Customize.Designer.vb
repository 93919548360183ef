Namespace VideoConverter
Partial Public Class Customize
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso (components IsNot Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region "Windows 窗体设计器生成的代码"

    '''<summary>
    '''为"控件"分配事件处理程序所需的设计器变量。
    '''</summary>
    Private components As System.ComponentModel.IContainer

    '''<summary>
    '''设计器支持所需的方法 - 不要
    '''使用代码编辑器修改此方法的内容。
    '''</summary>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim treeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("节点4")
        Dim treeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("节点7")
        Dim treeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("节点8")
        Dim treeNode4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("节点9")
        Dim treeNode5 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("节点10")
        Dim treeNode6 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("节点11")
        Dim treeNode7 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("节点13")
        Dim treeNode8 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("节点12", New System.Windows.Forms.TreeNode() {treeNode7})
        Dim treeNode9 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("节点0", New System.Windows.Forms.TreeNode() {treeNode1, treeNode2, treeNode3, treeNode4, treeNode5, treeNode6, treeNode8})
        Dim treeNode10 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("节点1")
        Dim treeNode11 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("节点2")
        Dim treeNode12 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("节点3")
        Dim treeNode13 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("节点0")
        Dim treeNode14 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("节点1", -2, -2)
        Dim treeNode15 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("节点2")
        Dim treeNode16 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("节点3")
        Dim treeNode17 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("节点4")
        Dim treeNode18 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("节点5")
        Dim treeNode19 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("节点14")
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Customize))
        Me.TitleLab = New System.Windows.Forms.Label
        Me.MainImgae = New System.Windows.Forms.PictureBox
        Me.ExitBtn = New VideoConverter.Controls.XuImageButton
        Me.CheckAllBtn = New VideoConverter.Controls.XuImageButton
        Me.UncheckAllBtn = New VideoConverter.Controls.XuImageButton
        Me.OkBtn = New VideoConverter.Controls.XuImageButton
        Me.CancelBtn = New VideoConverter.Controls.XuImageButton
        Me.treeView1 = New System.Windows.Forms.TreeView
        Me.imageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.imageList1 = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.MainImgae, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TitleLab
        '
        Me.TitleLab.BackColor = System.Drawing.Color.Transparent
        Me.TitleLab.Location = New System.Drawing.Point(19, 18)
        Me.TitleLab.Name = "TitleLab"
        Me.TitleLab.Size = New System.Drawing.Size(58, 12)
        Me.TitleLab.TabIndex = 148
        Me.TitleLab.Text = "Option"
        Me.TitleLab.Visible = False
        '
        'MainImgae
        '
        Me.MainImgae.BackColor = System.Drawing.Color.Transparent
        Me.MainImgae.Location = New System.Drawing.Point(22, 58)
        Me.MainImgae.Name = "MainImgae"
        Me.MainImgae.Size = New System.Drawing.Size(100, 46)
        Me.MainImgae.TabIndex = 149
        Me.MainImgae.TabStop = False
        '
        'ExitBtn
        '
        Me.ExitBtn.ButtonIcon = Nothing
        Me.ExitBtn.Caption = "ExitBtn"
        Me.ExitBtn.LabHint = True
        Me.ExitBtn.Location = New System.Drawing.Point(393, 18)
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
        Me.ExitBtn.Size = New System.Drawing.Size(56, 40)
        Me.ExitBtn.TabIndex = 150
        '
        'CheckAllBtn
        '
        Me.CheckAllBtn.ButtonIcon = Nothing
        Me.CheckAllBtn.Caption = "CheckAllBtn"
        Me.CheckAllBtn.LabHint = True
        Me.CheckAllBtn.Location = New System.Drawing.Point(40, 314)
        Me.CheckAllBtn.MouDisabled = Nothing
        Me.CheckAllBtn.MouDisabledB = Nothing
        Me.CheckAllBtn.MouMouseDown = Nothing
        Me.CheckAllBtn.MouMouseDownB = Nothing
        Me.CheckAllBtn.MouMouseOn = Nothing
        Me.CheckAllBtn.MouMouseOnB = Nothing
        Me.CheckAllBtn.MouNormal = Nothing
        Me.CheckAllBtn.MouNormalB = Nothing
        Me.CheckAllBtn.Name = "CheckAllBtn"
        Me.CheckAllBtn.Selected = False
        Me.CheckAllBtn.SelectedImage = Nothing
        Me.CheckAllBtn.SetTip = ""
        Me.CheckAllBtn.ShowCaption = True
        Me.CheckAllBtn.ShowIcon = False
        Me.CheckAllBtn.Size = New System.Drawing.Size(56, 40)
        Me.CheckAllBtn.TabIndex = 151
        '
        'UncheckAllBtn
        '
        Me.UncheckAllBtn.ButtonIcon = Nothing
        Me.UncheckAllBtn.Caption = "UncheckAllBtn"
        Me.UncheckAllBtn.LabHint = True
        Me.UncheckAllBtn.Location = New System.Drawing.Point(124, 314)
        Me.UncheckAllBtn.MouDisabled = Nothing
        Me.UncheckAllBtn.MouDisabledB = Nothing
        Me.UncheckAllBtn.MouMouseDown = Nothing
        Me.UncheckAllBtn.MouMouseDownB = Nothing
        Me.UncheckAllBtn.MouMouseOn = Nothing
        Me.UncheckAllBtn.MouMouseOnB = Nothing
        Me.UncheckAllBtn.MouNormal = Nothing
        Me.UncheckAllBtn.MouNormalB = Nothing
        Me.UncheckAllBtn.Name = "UncheckAllBtn"
        Me.UncheckAllBtn.Selected = False
        Me.UncheckAllBtn.SelectedImage = Nothing
        Me.UncheckAllBtn.SetTip = ""
        Me.UncheckAllBtn.ShowCaption = True
        Me.UncheckAllBtn.ShowIcon = False
        Me.UncheckAllBtn.Size = New System.Drawing.Size(56, 40)
        Me.UncheckAllBtn.TabIndex = 152
        '
        'OkBtn
        '
        Me.OkBtn.ButtonIcon = Nothing
        Me.OkBtn.Caption = "OkBtn"
        Me.OkBtn.LabHint = True
        Me.OkBtn.Location = New System.Drawing.Point(297, 314)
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
        Me.OkBtn.Size = New System.Drawing.Size(56, 40)
        Me.OkBtn.TabIndex = 153
        '
        'CancelBtn
        '
        Me.CancelBtn.ButtonIcon = Nothing
        Me.CancelBtn.Caption = "CancelBtn"
        Me.CancelBtn.LabHint = True
        Me.CancelBtn.Location = New System.Drawing.Point(415, 314)
        Me.CancelBtn.MouDisabled = Nothing
        Me.CancelBtn.MouDisabledB = Nothing
        Me.CancelBtn.MouMouseDown = Nothing
        Me.CancelBtn.MouMouseDownB = Nothing
        Me.CancelBtn.MouMouseOn = Nothing
        Me.CancelBtn.MouMouseOnB = Nothing
        Me.CancelBtn.MouNormal = Nothing
        Me.CancelBtn.MouNormalB = Nothing
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Selected = False
        Me.CancelBtn.SelectedImage = Nothing
        Me.CancelBtn.SetTip = ""
        Me.CancelBtn.ShowCaption = True
        Me.CancelBtn.ShowIcon = False
        Me.CancelBtn.Size = New System.Drawing.Size(56, 40)
        Me.CancelBtn.TabIndex = 154
        '
        'treeView1
        '
        Me.treeView1.ImageIndex = 0
        Me.treeView1.ImageList = Me.imageList1
        Me.treeView1.Location = New System.Drawing.Point(148, 58)
        Me.treeView1.Name = "treeView1"
        treeNode1.Name = "节点4"
        treeNode1.Text = "节点4"
        treeNode2.Name = "节点7"
        treeNode2.Text = "节点7"
        treeNode3.Name = "节点8"
        treeNode3.Text = "节点8"
        treeNode4.ImageIndex = 0
        treeNode4.Name = "节点9"
        treeNode4.Text = "节点9"
        treeNode5.Name = "节点10"
        treeNode5.Text = "节点10"
        treeNode6.Name = "节点11"
        treeNode6.Text = "节点11"
        treeNode7.Name = "节点13"
        treeNode7.Text = "节点13"
        treeNode8.ImageKey = "(默认值)"
        treeNode8.Name = "节点12"
        treeNode8.SelectedImageIndex = -2
        treeNode8.Text = "节点12"
        treeNode9.ImageIndex = -2
        treeNode9.Name = "节点0"
        treeNode9.Text = "节点0"
        treeNode10.Name = "节点1"
        treeNode10.Text = "节点1"
        treeNode11.Name = "节点2"
        treeNode11.Text = "节点2"
        treeNode12.Name = "节点3"
        treeNode12.Text = "节点3"
        treeNode13.Name = "节点0"
        treeNode13.Text = "节点0"
        treeNode14.ImageIndex = -2
        treeNode14.Name = "节点1"
        treeNode14.SelectedImageIndex = -2
        treeNode14.Text = "节点1"
        treeNode15.Name = "节点2"
        treeNode15.Text = "节点2"
        treeNode16.Name = "节点3"
        treeNode16.Text = "节点3"
        treeNode17.Name = "节点4"
        treeNode17.Text = "节点4"
        treeNode18.Name = "节点5"
        treeNode18.Text = "节点5"
        treeNode19.Name = "节点15"
        treeNode19.Text = "节点14"
        Me.treeView1.Nodes.AddRange(New System.Windows.Forms.TreeNode() {treeNode9, treeNode10, treeNode11, treeNode12, treeNode13, treeNode14, treeNode15, treeNode16, treeNode17, treeNode18, treeNode19})
        Me.treeView1.SelectedImageIndex = 0
        Me.treeView1.Size = New System.Drawing.Size(301, 226)
        Me.treeView1.StateImageList = Me.imageList2
        Me.treeView1.TabIndex = 155
        '
        'imageList1
        '
        Me.imageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.imageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.imageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'imageList2
        '
        Me.imageList2.ImageStream = CType(resources.GetObject("imageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imageList2.TransparentColor = System.Drawing.Color.Transparent
        Me.imageList2.Images.SetKeyName(0, "UnCheck.png")
        Me.imageList2.Images.SetKeyName(1, "Check.png")
        '
        'Customize
        '
        Me.ClientSize = New System.Drawing.Size(563, 391)
        Me.Controls.Add(Me.ExitBtn)
        Me.Controls.Add(Me.treeView1)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.OkBtn)
        Me.Controls.Add(Me.UncheckAllBtn)
        Me.Controls.Add(Me.CheckAllBtn)
        Me.Controls.Add(Me.TitleLab)
        Me.Controls.Add(Me.MainImgae)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "Customize"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Customize"
        CType(Me.MainImgae, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

    Private WithEvents CancelBtn As VideoConverter.Controls.XuImageButton
    Private WithEvents CheckAllBtn As VideoConverter.Controls.XuImageButton
    Private WithEvents ExitBtn As VideoConverter.Controls.XuImageButton
    Private WithEvents MainImgae As System.Windows.Forms.PictureBox
    Private WithEvents OkBtn As VideoConverter.Controls.XuImageButton
    Private WithEvents TitleLab As System.Windows.Forms.Label
    Public WithEvents treeView1 As System.Windows.Forms.TreeView
    Public WithEvents imageList2 As System.Windows.Forms.ImageList
    Public WithEvents imageList1 As System.Windows.Forms.ImageList
    Private WithEvents UncheckAllBtn As VideoConverter.Controls.XuImageButton
End Class
End Namespace
