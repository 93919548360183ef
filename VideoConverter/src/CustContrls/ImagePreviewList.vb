' Implements a horizontal thumbnail strip. Each image becomes a PictureBox laid out in a row
' inside ShowPicPanel, which is clipped by ImageBorderPan and scrolled by moving its Left. The
' RollPic scroll thumb drives that offset: RollPicLocationX maps the thumb position to a panel
' offset through rollProportion, which ChangeRollPic recomputes after every add or delete. The
' thumb can be dragged, or the arrow buttons can give it a speed that ImageMoveTimer lowers on
' each tick. Clicking a thumbnail sets SelectedItem, which moves the highlight box, updates
' SelectedIndex and raises SelectedChanged; the handler then attaches the delete button and
' scrolls the selection into view.
Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports VideoConverter.Controls.XuImageButton

Namespace VideoConverter.CustContrls
Partial Public Class ImagePreviewList

#Region "自定义事件"

    Public Delegate Sub DeletedEventHandler(sender As Object, index As Integer)

    Public Event DeletedFile As DeletedEventHandler

#End Region

    Public Sub New()
        MyBase.New
        Me.InitializeComponent
        ' Wired before anything can be selected, so that every selection change, including the one
        ' made by Clear or a delete, repositions the delete button and the scroll thumb.
        AddHandler Me.SelectedChanged, AddressOf Me.ImagePreviewList_SelectedChanged
        Me.DoubleBuffered = True
        Dim resources As ComponentResourceManager = New ComponentResourceManager(GetType(ImagePreviewList))
        ' The highlight box is created without a parent. It only becomes visible once the
        ' SelectedItem setter makes it a child of the selected thumbnail.
        Me._btPicBorderBox = New PictureBox
        Me._btPicBorderBox.Location = New Point(0, 0)
        Me._btPicBorderBox.SizeMode = PictureBoxSizeMode.StretchImage
        Me._btPicBorderBox.BackColor = Color.Transparent
        Me.ShowPicPanel.Height = Me.ImageBorderPan.Height
        Me.ShowPicPanel.Location = New Point(0, 0)
    End Sub

    Public Sub AddImage(img As Image)
        Dim item As PictureBox = New PictureBox
        item.Size = Me.ElementImgSize
        Dim num As Integer = 0
        Dim box2 As PictureBox
        For Each box2 In Me._imageList
            num += 1
        Next
        ' Slots are spaced one image width plus one spacing apart, with a leading gap. For
        ' example, with width 80 and spacing 2, the third image (num = 2) goes to X = 2 * 82 + 2 =
        ' 166.
        item.Location = New Point(((num * (item.Width + Me.ElementSpacing)) + Me.ElementSpacing), 0)
        AddHandler item.Click, New EventHandler(AddressOf Me.pbTemp_Click)
        item.BackColor = Color.Black
        item.Image = img
        item.SizeMode = PictureBoxSizeMode.StretchImage
        item.BorderStyle = BorderStyle.None
        Me.ShowPicPanel.Controls.Add(item)
        Me._imageList.Add(item)
        Me.ChangeRollPic
    End Sub

    Public Sub AddImage(fileName As String)
        ' Backslashes are converted to the platform separator so Windows-style paths still
        ' resolve.
        Dim bitmap As Bitmap = New Bitmap(fileName.Replace("\"c, IO.Path.DirectorySeparatorChar))
        ' The thumbnail is a separate image at the element size, so the full-size bitmap can be
        ' disposed right after this call.
        Dim img As Image = bitmap.GetThumbnailImage(Me.ElementImgSize.Width, Me.ElementImgSize.Height, Function() False, IntPtr.Zero)
        bitmap.Dispose
        Me.AddImage(img)
    End Sub

    Private Sub ChangeRollPic()
        If (Me._imageList.Count <= 0) Then
            Me.ShowPicPanel.Width = 0
        Else
            ' Assumes all items share the first item's width. For example, 5 items of width 80
            ' with spacing 2 give (82 * 5) + 2 = 412.
            Me.ShowPicPanel.Width = (((Me._imageList.Item(0)).Width + Me.ElementSpacing) * Me._imageList.Count) + Me.ElementSpacing
        End If
        If (Me.ShowPicPanel.Width <= Me.ImageBorderPan.Width) Then
            Me.RollPic.Left = Me.ImageBorderPan.Left
            Me.ShowPicPanel.Left = 0
            Me.RollPic.Visible = False
        Else
            ' Pixels of panel travel per pixel of thumb travel. For example, a 412-wide panel, a
            ' 300-wide border and a 50-wide thumb give (412 - 300) / (300 - 50) = 0.448.
            Me.rollProportion = (Me.ShowPicPanel.Width - Me.ImageBorderPan.Width) / (Me.ImageBorderPan.Width - Me.RollPic.Width)
            Me.RollPic.Visible = True
        End If
    End Sub

    Public Sub Clear()
        ' Clearing the selection first detaches the highlight box and raises SelectedChanged with
        ' index -1. The delete button is then detached so that neither is removed or disposed
        ' together with the panel's children.
        Me.SelectedItem = Nothing
        Me.DeleteBtn.Parent = Nothing
        Me.ShowPicPanel.Controls.Clear
        Do While Not (Me._imageList.Count = 0)
            Me._imageList.Item(0).Dispose
            Me._imageList.RemoveAt(0)
        Loop
    End Sub

#Region "事件函数"

    Private Sub DeleteBtn_Click(sender As Object, e As EventArgs) Handles DeleteBtn.Click
        If Me.CanDelete Then
            Dim parent As PictureBox = (TryCast((DeleteBtn.Parent), PictureBox))
            If (Not (parent Is Nothing)) Then
                ' The index is captured before removal, because it is both the start of the
                ' re-layout loop and the value reported by DeletedFile.
                Dim value As Integer = Me._imageList.IndexOf(parent)
                ' Detached first so disposing the item does not dispose the button or the border box with it.
                Me.DeleteBtn.Parent = Nothing
                Me._btPicBorderBox.Parent = Nothing
                Me.ShowPicPanel.Controls.Remove(parent)
                Me._imageList.Remove(parent)
                parent.Dispose
                Dim i As Integer
                For i = value To (Me._imageList.Count - 1)
                    ' Each later item moves left by one slot (item width plus spacing), closing
                    ' the gap left by the deleted item.
                    Me._imageList.Item(i).Location = New Point((Me._imageList.Item(i).Location.X - Me._imageList.Item(0).Width) - Me.ElementSpacing, Me._imageList.Item(i).Location.Y)
                Next i
                Me.ChangeRollPic
                RaiseEvent DeletedFile(Me, value)
                If (Me._imageList.Count > 0) Then
                    ' After a delete, the selection always falls back to the first item, not to
                    ' the neighbour of the removed one.
                    Me.SelectedItem = Me._imageList.Item(0)
                Else
                    Me.SelectedItem = Nothing
                    Me.SelectedIndex = -1
                End If
            End If
        End If
    End Sub

    Public Function GetItemByIndex(index As Integer) As PictureBox
        Return Me._imageList.Item(index)
    End Function

    Private Sub ImageMoveTimer_Tick(sender As Object, e As EventArgs) Handles ImageMoveTimer.Tick
        If (Me.MoveSpeed > 0) Then
            ' The speed decays toward zero by 2 per tick from either direction. Starting at 20,
            ' the thumb moves 18 + 16 + ... + 2 = 90 pixels over the following ticks before the
            ' timer stops.
            Me.MoveSpeed = (Me.MoveSpeed - 2)
            If (Me.MoveSpeed < 0) Then
                Me.MoveSpeed = 0
            End If
        Else
            Me.MoveSpeed = (Me.MoveSpeed + 2)
            If (Me.MoveSpeed > 0) Then
                Me.MoveSpeed = 0
            End If
        End If
        Me.RollPicLocationX = (Me.RollPicLocationX + Me.MoveSpeed)
    End Sub

    Private Sub ImagePreviewList_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Keeps the strip at least as wide as its visible area, even when ChangeRollPic sets its
        ' Width to 0 for an empty list.
        Me.ShowPicPanel.MinimumSize = New Size(Me.ShowPicPanel.Parent.Width, 0)
    End Sub

    Private Sub ImagePreviewList_SelectedChanged(sender As Object, e As EventArgs)
        If (Me.CanDelete AndAlso Not (Me.SelectedItem Is Nothing)) Then
            ' Pins the delete button to the top-right corner of the selected thumbnail.
            Me.DeleteBtn.Location = New Point((Me.SelectedItem.Width - Me.DeleteBtn.Width), 0)
            Me.DeleteBtn.Visible = True
            Me.DeleteBtn.Parent = Me.SelectedItem
        End If

        ' ReSharper disable once InconsistentNaming
        If Not SelectedItem Is Nothing Then
            Dim SelectOriginalX As Integer = SelectedItem.Left                  '选中项的绝对偏移
            Dim PanelOriginalX As Integer = ShowPicPanel.Left                   '容器的绝对偏移
            Dim BorderPanAbsoluteWidith As Integer = ImageBorderPan.Width       '边框的绝对宽度
            Dim TargetRelativeX As Integer = 0                                  '选中项的相对移动距离
            ' Scrolls only when the item's left edge lies past the rightmost position at which it
            ' would still be fully visible. For example, with border width 300, panel Left 0 and
            ' item width 80, the threshold is 220; an item at 330 overshoots by 110, giving
            ' Fix(110 / 0.448 + 0.5) = 246 pixels of thumb movement.
            If (SelectOriginalX >= -1 * PanelOriginalX) AndAlso (SelectOriginalX > BorderPanAbsoluteWidith - PanelOriginalX - SelectedItem.Width) Then
                TargetRelativeX = CInt(Fix((SelectOriginalX - (BorderPanAbsoluteWidith - PanelOriginalX - SelectedItem.Width)) / rollProportion + 0.5))
            End If

            RollPicLocationX += TargetRelativeX
            Me.Refresh()
        End If
    End Sub

    Private Sub LeftBtn_MouseDown(sender As Object, e As MouseEventArgs) Handles LeftBtn.MouseDown
        ' Each press adds momentum. The MoveSpeed setter clamps it to -20, so repeated presses
        ' cannot exceed full speed.
        Me.MoveSpeed = (Me.MoveSpeed - MaxSpeed)
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        Dim item As PictureBox = Me.SelectedItem
        MyBase.OnPaint(e)
    End Sub

    Private Sub pbTemp_Click(sender As Object, e As EventArgs)
        Dim box As PictureBox = (TryCast(sender, PictureBox))
        If (Not (box Is Nothing)) Then
            Me.SelectedItem = box
        End If
    End Sub

    Private Sub RightBtn_MouseDown(sender As Object, e As MouseEventArgs) Handles RightBtn.MouseDown
        Me.MoveSpeed = (Me.MoveSpeed + MaxSpeed)
    End Sub

    Private Sub RollPic_BackgroundImageChanged(sender As Object, e As EventArgs)
    End Sub

    Private Sub RollPic_MouseDown(sender As Object, e As MouseEventArgs) Handles RollPic.MouseDown
        If (e.Button = MouseButtons.Left) Then
            Me.RollPicIsMouseDown = True
            ' e.X is relative to RollPic, which moves with the drag. The grab point therefore
            ' stays valid, and each move applies only the drift from it.
            Me.MouseOldX = e.X
        End If
    End Sub

    Private Sub RollPic_MouseMove(sender As Object, e As MouseEventArgs) Handles RollPic.MouseMove
        If (Me.RollPicIsMouseDown = True) Then
            Dim offsetX As Integer = (e.X - Me.MouseOldX)
            Me.RollPicLocationX = (Me.RollPicLocationX + offsetX)
        End If
    End Sub

    Private Sub RollPic_MouseUp(sender As Object, e As MouseEventArgs) Handles RollPic.MouseUp
        Me.RollPicIsMouseDown = False
    End Sub

#End Region

#Region "自定义属性"

    ''' <summary>
    ''' 自定义突出显示边框图片
    ''' </summary>
    Public Property BtPicBorderBox() As PictureBox
        Get
            Return _btPicBorderBox
        End Get
        Set
            _btPicBorderBox = Value
        End Set
    End Property

    Public Property CanDelete As Boolean
        Get
            Return Me.privateCanDelete
        End Get
        Set
            Me.privateCanDelete = Value
        End Set
    End Property

    Public Property ElementImgSize As Size
        Get
            Return Me._elementImgSize
        End Get
        Set
            Me._elementImgSize = Value
            Me.ShowPicPanel.Height = Me._elementImgSize.Height
            ' Centres the strip vertically in its parent; >> 1 halves the leftover height. This
            ' requires ShowPicPanel to already have a parent.
            Me.ShowPicPanel.Top = CInt((Me.ShowPicPanel.Parent.Height - Me.ShowPicPanel.Height) >> 1)
        End Set
    End Property

    Public Property ElementSpacing As Integer
        Get
            Return Me._elementSpacing
        End Get
        Set
            Me._elementSpacing = Value
        End Set
    End Property

    Private Property MoveSpeed As Integer
        Get
            Return Me.moveSpeed_Renamed
        End Get
        Set
            ' Speed is kept within -20 to MaxSpeed. It is forced to 0 while the thumb is hidden,
            ' because there is nothing to scroll, and the timer runs only while the speed is
            ' nonzero.
            If (Value > MaxSpeed) Then
                Value = MaxSpeed
            End If
            If (Value < -20) Then
                Value = -20
            End If
            If Not Me.RollPic.Visible Then
                Value = 0
            End If
            Me.moveSpeed_Renamed = Value
            Me.ImageMoveTimer.Enabled = Not (Me.moveSpeed_Renamed = 0)
        End Set
    End Property

    Public Property PictureBoxBorderColorStr As String
        Get
            Return Me.privatePictureBoxBorderColorStr
        End Get
        Set
            Me.privatePictureBoxBorderColorStr = Value
        End Set
    End Property

    Private Property RollPicLocationX As Integer
        Get
            Return Me.RollPic.Location.X
        End Get
        Set
            ' The thumb is clamped between the left and right edges of ImageBorderPan.
            If (Value <= Me.ImageBorderPan.Left) Then
                Value = Me.ImageBorderPan.Left
            ElseIf (Value >= ((Me.ImageBorderPan.Left + Me.ImageBorderPan.Width) - Me.RollPic.Width)) Then
                Value = ((Me.ImageBorderPan.Left + Me.ImageBorderPan.Width) - Me.RollPic.Width)
            End If
            If (Not (Me.RollPic.Left = Value)) Then
                ' Thumb offset times rollProportion gives the panel shift. For example, a thumb
                ' moved 250 pixels with ratio 0.448 shifts the panel to Left = -112, bringing the
                ' strip's right end into view.
                Dim num As Integer = Convert.ToInt32(CDbl((Value - Me.ImageBorderPan.Left) * Me.rollProportion))
                Me.ShowPicPanel.Left = -num
                Me.RollPic.Left = Value
            End If
        End Set
    End Property

    <DefaultValue(-1)>
    <Browsable(False)>
    Public Property SelectedIndex As Integer
        Get
            Return Me._selectedIndex
        End Get
        Set
            ' Values that are out of range, or equal to the current index, are ignored. Setting -1
            ' never clears the selection.
            If ((Not (Me._selectedIndex = Value) AndAlso (Value < Me._imageList.Count)) AndAlso (Value >= 0)) Then
                Me.SelectedItem = Me._imageList.Item(Value)
            End If
        End Set
    End Property

    Private Property SelectedItem As PictureBox
        Get
            Return Me._selectedItem
        End Get
        Set
            If (Me._selectedItem IsNot Value) Then
                Me._selectedItem = Value
                Me._btPicBorderBox.Parent = Me._selectedItem
                If ((Not (Me._selectedItem Is Nothing) AndAlso (Me._btPicBorderBox.Size <> Me._selectedItem.Size))) Then
                    Me._btPicBorderBox.Size = Me._selectedItem.Size
                End If
                ' IndexOf returns -1 when the selection is Nothing, so clearing the item also
                ' resets the index.
                Me._selectedIndex = Me._imageList.IndexOf(Me._selectedItem)
                RaiseEvent SelectedChanged(Me, New EventArgs)
            End If
        End Set
    End Property

    Public Event SelectedChanged As EventHandler

    ''' <summary>
    ''' 图片选中边框
    ''' </summary>
    Private _btPicBorderBox As PictureBox

    ''' <summary>
    ''' 元素间距
    ''' </summary>
    Private _elementSpacing As Integer = 2

    ''' <summary>
    ''' 元素缩略图大小
    ''' </summary>
    Private _elementImgSize As Size

    ''' <summary>
    ''' 图片列表
    ''' </summary>
    Private _imageList As List(Of PictureBox) = New List(Of PictureBox)

    ''' <summary>
    ''' 当前选择的元素（不能直接修改，修改Me的时候会自动添加选择边框以及触发SelectedChanged事件）
    ''' </summary>
    Private _selectedIndex As Integer = -1
    Private moveSpeed_Renamed As Integer
    Private _selectedItem As PictureBox

#End Region

    Private Const MaxSpeed As Integer = 20
    Private MouseOldX As Integer = 1
    Private RollPicIsMouseDown As Boolean
    Private rollProportion As Double
    Private privateCanDelete As Boolean
    Private privatePictureBoxBorderColorStr As String
End Class
End Namespace
