' Runs a dialog where the user checks or unchecks entries in a tree, one node at a time through
' its check-box strip or all at once through the check-all and uncheck-all buttons. A node click
' toggles that node, pushes its state down to its direct children, then recomputes the parent from
' its siblings. Ok and Cancel close the dialog with the matching DialogResult, and a left drag on
' the background image or title moves the form.
Namespace VideoConverter
Partial Public Class Customize

    Public Sub New()

        InitializeComponent()

        '加载皮肤
        FormStyleFunc.LoadSkinInfo(Me)
        ' The background image goes behind the other controls so the buttons and title stay
        ' visible on top of it.
        MainImgae.SendToBack()

        ' Each line copies the previous control's color, so all five controls end up transparent.
        CancelBtn.BackColor = Color.Transparent
        OkBtn.BackColor = CancelBtn.BackColor
        UncheckAllBtn.BackColor = OkBtn.BackColor
        CheckAllBtn.BackColor = UncheckAllBtn.BackColor
        TitleLab.BackColor = CheckAllBtn.BackColor

        ' With the image as their parent, the transparent controls show the image behind them
        ' instead of the form's background.
        CancelBtn.Parent = MainImgae
        OkBtn.Parent = CancelBtn.Parent
        UncheckAllBtn.Parent = OkBtn.Parent
        CheckAllBtn.Parent = UncheckAllBtn.Parent
        TitleLab.Parent = CheckAllBtn.Parent

        '按钮透明
        ExitBtn.ShowCaption = False
        ExitBtn.Parent = MainImgae
    End Sub

    Private Sub CancelBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CancelBtn.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub CheckAllBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CheckAllBtn.Click
        SelAll(treeView1.Nodes, True)
    End Sub

    ''' <summary>
    ''' Children take the clicked node's state, and then the parent's state is derived from its
    ''' children. If none are checked the parent is cleared, and if all are checked it is set. A mix
    ''' only sets StateImageIndex to 2 and leaves Checked alone, so 2 of 3 checked gives a count of
    ''' 2 and state image 2. Only one level above the node is updated.
    ''' </summary>
    Public Sub CheckNodes(ByVal checkRoot As TreeNode)
        For Each subNode As TreeNode In checkRoot.Nodes
            subNode.Checked = checkRoot.Checked
        Next

        Dim parentNode As TreeNode = checkRoot.Parent
        If parentNode IsNot Nothing Then
            Dim parentNodeCheck As Integer = 0

            For Each subNode As TreeNode In parentNode.Nodes
                If subNode.Checked Then
                    parentNodeCheck += 1
                End If
            Next

            If parentNodeCheck = 0 Then
                parentNode.Checked = False
            End If

            If parentNodeCheck = parentNode.Nodes.Count Then
                parentNode.Checked = True
            End If

            If parentNodeCheck > 0 AndAlso parentNodeCheck < parentNode.Nodes.Count Then
                parentNode.StateImageIndex = 2
            End If
        End If
    End Sub

    Private Sub ExitBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExitBtn.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' A left press releases mouse capture and sends the form a system-command message, so the drag
    ''' moves the window.
    ''' </summary>
    Private Sub MainImgae_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MainImgae.MouseDown, TitleLab.MouseDown
        If e.Button = MouseButtons.Left Then
            UConut.ReleaseCapture()
            UConut.SendMessage(Me.Handle, &H112&, &HF012&, 0)
        End If
    End Sub

    Private Sub OkBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OkBtn.Click


        Me.DialogResult = DialogResult.OK
        Me.Close()

    End Sub

    ''' <summary>
    ''' Walks every node depth-first. With the default Check of False it clears the whole tree.
    ''' </summary>
    Public Sub SelAll(ByVal Tp As TreeNodeCollection, Optional ByVal Check As [Boolean] = False)

        For Each tnod As TreeNode In Tp
            tnod.Checked = Check

            SelAll(tnod.Nodes, Check)
        Next

    End Sub

    Private Sub treeView1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles treeView1.Click

    End Sub

    Private Sub treeView1_NodeMouseClick(ByVal sender As Object, ByVal e As TreeNodeMouseClickEventArgs) Handles treeView1.NodeMouseClick
        '得到节点的矩形区域
        Dim rect As Rectangle = e.Node.Bounds
        '因为 Bounds 不包括 CheckBox, 须增加其范围
        '即由于添加了CheckBox，TreeView认为CheckBox也属于一个TreeNode的范围, 所以要适当修改一下范围
        rect.Width = 16
        ' Bounds covers only the label, so a 16-pixel strip 34 pixels to its left is tested
        ' instead. A label at X=60 gives a hit area from 26 to 41.
        rect.X = rect.X - 34
        '在该CheckBox的绘制范围内点击
        '添加完CheckBox后，如果点击CheckBox，不激发AfterCheck事件

        Dim point As Point = New Point(e.X, e.Y)
        If rect.Contains(point) Then
            '这个时候应该选中 CheckBox

            If e.Node.Checked Then
                e.Node.Checked = False
            Else
                e.Node.Checked = True
            End If

            CheckNodes(e.Node) 'to check or uncheck child nodes
        End If
    End Sub

    Private Sub UncheckAllBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles UncheckAllBtn.Click
        MessageBox.Show("The profile you have set as output profile cannot be hidden.")
        ' Check is omitted here, so its default of False unchecks every node.
        SelAll(treeView1.Nodes)
    End Sub
End Class
End Namespace
