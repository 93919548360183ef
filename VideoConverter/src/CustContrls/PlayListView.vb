' A scrolling list control that stacks PlayListItem children top to bottom, one per row, and keeps
' a single selected item. ItemsList holds the display order, while _controlItems tracks the same
' children in the order they joined Controls and is used only for width and height sums. Adding or
' removing a child raises ControlAdded or ControlRemoved, which resizes the items and calls
' SortItems to recompute every Top from ItemsList order. Each item's delete, move, click and
' convert-state events are routed back into DeleteItem, MoveItems and the SelectedItem setter.
' Every selection change scrolls the chosen item into view through ShowSelectedItem.
Imports System.Runtime.InteropServices
Imports AppInfo
Imports VideoConverter.CustContrls.PlayListItem
Imports VideoConverter.Convercer
Imports System.IO
Namespace VideoConverter.CustContrls
Public Class PlayListView
    ''' <summary>
    ''' Holds one bitmap per button state, for the button image properties such as
    ''' ListItemsDeleteBtnImage.
    ''' </summary>
    Public Class BtnBmp
        Public Disabled As Bitmap
        Public MouseDown As Bitmap
        Public MouseOn As Bitmap
        Public Normal As Bitmap
    End Class

#Region "事件"
    ''' <summary>
    ''' 当有列表项的媒体信息发生改变时
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Description("当有列表项的媒体信息发生改变时")> _
    Event MediaInfoChanged As EventHandler

    ''' <summary>
    ''' 控件选择项发生改变时
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Description("控件选择项发生改变时")> _
    Event SelectedItemChanged As EventHandler
#End Region

#Region "属性"
    ''' <summary>
    ''' Both default to 2 pixels. Column spacing is the left margin and is taken from both sides of
    ''' the item width; line spacing goes above the first item and between items.
    ''' </summary>
    Dim _elementColumnSpancing As Integer = 2, _elementLineSpacing As Integer = 2
    ''' <summary>
    ''' 每列元素一列的间隔（左右两边） 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ElementColumnSpancing() As Integer '每列元素一列的间隔（左右两边） 
        Get
            Return _elementColumnSpancing
        End Get
        Set(ByVal value As Integer)
            _elementColumnSpancing = value
            ' Calls the Resize handler directly so the two cached widths are recomputed; items
            ' pick them up at the next ChangeWidth, which runs when an item is added or removed.
            PlayListView_Resize(Me, EventArgs.Empty)
        End Set
    End Property
    Public Property ElementLineSpacing() As Integer '每列元素一列上下 间隔
        Get
            ' Nothing is laid out again here; the new value is read the next time AddItem,
            ' SortItems or _itemsHeight runs.
            Return _elementLineSpacing
        End Get
        Set(ByVal value As Integer)
            _elementLineSpacing = value
        End Set
    End Property
    ''' <summary>
    ''' The order of this list is the on-screen order, and ItemsList returns this same instance, so
    ''' callers change the list directly.
    ''' </summary>
    Dim _items As List(Of PlayListItem) = New List(Of PlayListItem)
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.Description("当前所有listItem的集合")> _
    Public ReadOnly Property ItemsList() As List(Of PlayListItem)
        Get
            Return _items
        End Get
    End Property

    Public Property ListItemsAudioInfoImage() As System.Drawing.Bitmap
    Public Property ListItemsAudioStreamBtnImage() As BtnBmp
    Public Property ListItemsAudioStreamImage() As System.Drawing.Bitmap
    Public Property ListItemsBackImage() As System.Drawing.Bitmap
    Public Property ListItemsConvertStateFailedImage() As System.Drawing.Bitmap
    Public Property ListItemsConvertStateSuccessImage() As System.Drawing.Bitmap
    Public Property ListItemsConvertTypeMouseDownImage() As System.Drawing.Bitmap
    Public Property ListItemsConvertTypeMouseOnImage() As System.Drawing.Bitmap
    Public Property ListItemsDeleteBtnImage() As BtnBmp
    Public Property ListItemsFileTimeImage() As System.Drawing.Bitmap
    Public Property ListItemsMoveDownBtnImage() As BtnBmp
    Public Property ListItemsMoveUpBtnImage() As BtnBmp
    Public Property ListItemsOperationPanelBackImage() As System.Drawing.Bitmap
    Public Property ListItemsOutNameImage() As System.Drawing.Bitmap
    Public Property ListItemsProgressBackImage() As System.Drawing.Bitmap
    Public Property ListItemsProgressForeImage() As System.Drawing.Bitmap
    Public Property ListItemsStopBtnImage() As BtnBmp
    Public Property ListItemsStopBtnImageB() As BtnBmp
    Public Property ListItemsSubTitleImage() As System.Drawing.Bitmap
    ''' <summary>
    ''' Shared, so these two thumbnails are common to every PlayListView instance.
    ''' </summary>
    Public Shared Property ListItemsThumbnailAudio() As System.Drawing.Bitmap
    Public Shared Property ListItemsThumbnailVideo() As System.Drawing.Bitmap
    Public Property ListItemsViewSizeImage() As System.Drawing.Bitmap
    Dim _selectedItem As PlayListItem

    Public Property SelectedItem() As PlayListItem
        Get
            Return _selectedItem
        End Get
        Set(ByVal value As PlayListItem)
            ' Acts only when the reference changes, so selecting the current item again raises no
            ' event and causes no scroll. Setting Nothing still raises the event; ShowSelectedItem
            ' ignores Nothing.
            If _selectedItem IsNot value Then
                If _selectedItem IsNot Nothing Then
                    _selectedItem.Selected = False
                End If
                _selectedItem = value
                If _selectedItem IsNot Nothing Then
                    _selectedItem.Selected = True
                End If
                RaiseEvent SelectedItemChanged(Me, New EventArgs)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Filled and emptied only by the ControlAdded and ControlRemoved handlers, so it holds exactly
    ''' the PlayListItem children.
    ''' </summary>
    Private _controlItems As New List(Of Control)

    Private ReadOnly Property _itemsCount() As Integer
        Get
            Dim cnt As Integer = 0
            For Each ctr As Control In _controlItems
                If ctr.Visible Then
                    cnt += 1
                End If
            Next
            Return cnt
        End Get
    End Property
    ''' <summary>
    ''' Sum of ElementLineSpacing plus Height over the visible items; three 60-pixel items with
    ''' spacing 2 give 186. ChangeWidth compares this with the control height.
    ''' </summary>
    Private ReadOnly Property _itemsHeight() As Integer
        Get
            Dim cnt As Integer = 0
            For Each ctr As Control In _controlItems
                If ctr.Visible Then
                    cnt = cnt + ElementLineSpacing + ctr.Height
                End If
            Next
            Return cnt
        End Get
    End Property
    ''' <summary>
    ''' Cached by the Resize handler: the item width with room left for a vertical scrollbar, and
    ''' the width without it.
    ''' </summary>
    Dim _itemsWidth_scrollVisible As Integer
    Dim _itemsWidth_scrollHide As Integer
    ''' <summary>
    ''' Pixels reserved for the vertical scrollbar when items overflow.
    ''' </summary>
    Dim _scrollWidth As Integer = 17
    ''' <summary>
    ''' True only while ClearItems runs, so ControlRemoved skips relayout for each child being
    ''' removed.
    ''' </summary>
    Dim _isClear As Boolean
#End Region

    Public Sub New()
        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Me.BackgroundImageLayout = ImageLayout.Tile
        ' Every selection change, including the ones made by AddItem, DeleteItem and MoveItems,
        ' scrolls the item into view.
        AddHandler SelectedItemChanged, AddressOf PlayListView_SelectedItemChanged
        Me.DoubleBuffered = True
    End Sub
#Region "方法"
    ''' <summary>
    ''' 添加列表项（一、由STXX开始的音视频列表可用以有的信息创建列表，暂未知格式）
    ''' </summary>
    ''' <param name="pli"></param>
    ''' <param name="index"></param>
    ''' <remarks></remarks>
    Public Sub AddItem(ByVal pli As PlayListItem, Optional ByVal index As Integer = -1)
        AddHandler pli.MouseDown, AddressOf listItem_Click
        AddHandler pli.DeleteItem, AddressOf listItem_DeleteItem
        AddHandler pli.MoveUpItem, AddressOf listItem_MoveUpItem
        AddHandler pli.MoveDownItem, AddressOf listItem_MoveDownItem
        AddHandler pli.ConvertStateChanged, AddressOf listItem_ConvertStateChanged
        Dim numberOfVisible As Integer = 0
        For Each item As PlayListItem In ItemsList()
            If item.Visible Then
                numberOfVisible += 1
            End If
        Next
        ' Provisional position below the visible items, shifted by the scroll offset. With 3
        ' visible items of height 60, spacing 2 and no scroll, this gives 3*62+2 = 188. SortItems
        ' sets Top again when Controls.Add fires ControlAdded.
        Dim topTmp As Integer = numberOfVisible * (pli.Height + ElementLineSpacing) + ElementLineSpacing - Me.VerticalScroll.Value
        pli.Location = New Point(ElementColumnSpancing, topTmp)
        pli.Width = If(Me.VerticalScroll.Visible, Me.Width - ElementColumnSpancing * 2 - _scrollWidth, Me.Width - ElementColumnSpancing * 2)
        ' Assigns the property to itself so its setter runs again with the current value.
        pli.VideoOutName = pli.VideoOutName

        ' The lambda captures pli, so MediaInfoChanged reports the item as sender rather than its
        ' config object.
        AddHandler pli.ItemConfigInfo.MediaItemInfoChanged, Sub(senderInfo As System.Object, eInfo As System.EventArgs) RaiseEvent MediaInfoChanged(pli, EventArgs.Empty)
        ' The default of -1, or any index past the end, appends the item. Otherwise the item is
        ' inserted, and the later SortItems places it at that row.
        If index < 0 OrElse index >= ItemsList.Count Then
            ItemsList.Add(pli)
        Else
            ItemsList.Insert(index, pli)
        End If
        SetItemAudioStreams(pli)
        ' Must come after the ItemsList change: ControlAdded calls SortItems, which lays out from
        ' ItemsList.
        Me.Controls.Add(pli)
        ' Selecting the new item raises SelectedItemChanged, which scrolls it into view.
        SelectedItem = pli
        Me.Invalidate(True)
    End Sub

    ''' <summary>
    ''' 添加列表项（二、SVC格式的列表中添加）
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AddItem(ByVal TypeId As Integer, ByVal fileName As String, ByVal PFileInfo As IntPtr, thumbnailImagePath As String)
        Dim listItem As New PlayListItem
        AddHandler listItem.MouseDown, AddressOf listItem_Click
        AddHandler listItem.DeleteItem, AddressOf listItem_DeleteItem
        AddHandler listItem.MoveUpItem, AddressOf listItem_MoveUpItem
        AddHandler listItem.MoveDownItem, AddressOf listItem_MoveDownItem
        AddHandler listItem.ConvertStateChanged, AddressOf listItem_ConvertStateChanged
        Dim numberOfVisible As Integer = 0
        For Each item As PlayListItem In ItemsList()
            If item.Visible Then
                numberOfVisible += 1
            End If
        Next
        Dim topTmp As Integer = numberOfVisible * (listItem.Height + ElementLineSpacing) + ElementLineSpacing - Me.VerticalScroll.Value
        listItem.Location = New Point(ElementColumnSpancing, topTmp)
        listItem.Width = If(Me.VerticalScroll.Visible, Me.Width - ElementColumnSpancing * 2 - _scrollWidth, Me.Width - ElementColumnSpancing * 2)


        ' Copies the unmanaged MediaInfo structure at PFileInfo into a managed value. The pointer
        ' must address a valid MediaInfo.
        Dim pinfo As StructDLL.MediaInfo = CType(Marshal.PtrToStructure(PFileInfo, GetType(StructDLL.MediaInfo)), StructDLL.MediaInfo)
        ' Defaults: full duration, no rotation, crop equal to the source size, full volume, and no
        ' fades or effect. VideoDisable is 0 only when VideoPlay.IsVideo accepts the file.
        ' AudioDisable flips the default stream's m_bAudioStream flag, so a flag of 1 gives 0 and
        ' audio stays enabled.
        Dim media As New StructDLL.MediaItem() With {.FileName = fileName, .MediaType = StructDLL.ViewoMediaTypes.VIDEO_MEDIA_TYPE_NORMAL, .Info = pinfo, .MediaEndPos = pinfo.m_Duration, .RotateAngle = StructDLL.RotateAngles.ROTATE_ANGLE_0, .CropW = pinfo.m_Width, .CropH = pinfo.m_Height, .ViewType = StructDLL.ViewTypes.Original, .Volume = 1, .FadeOut_length = 0, .FadeIn_length = 0, .VideoDisable = If(VideoPlay.IsVideo(fileName), 0, 1), .AudioDisable = pinfo.m_AudioStreamInfo(pinfo.m_defaultAudioStream).m_bAudioStream Xor 1, .AudioStreamIndex = pinfo.m_defaultAudioStream, .EffectID = StructDLL.Effects.No_Effect, .Cbsize = Marshal.SizeOf(media)}
        ' The watermark is off, but a quarter-size centred box is prepared; a 1920x1080 crop gives
        ' W 480, H 270, X 720, Y 405.
        With media.WaterMarkInfo
            .watermartType = StructDLL.Water_Type.WATERMARK_TYPE_NONE
            .water_H = media.CropH / 4
            .water_W = media.CropW / 4
            .water_X = (media.CropW - .water_W) / 2
            .water_Y = (media.CropH - .water_H) / 2
            .transparency = 128
            With .fontInfo
                .fontColor = Color.White.ToArgb()
                .fontName = "Arial"
                .fontSize = 72
                .fontStyle = StructDLL.FontStyle.FONTSTYLE_NONE
            End With
        End With
        media.PEffectArgs_3D.arg1 = StructDLL.NoneValue
        listItem.ItemConfigInfo.MediaItemInfo = media
        listItem.ItemConfigInfo.ConvertOptionInfo = New StructDLL.ConvertOption
        ' Must follow the MediaItemInfo assignment, because SetItemAudioStreams reads the stream
        ' list from it.
        SetItemAudioStreams(listItem)
        ' The output name is the source file name without its extension.
        listItem.VideoOutName = Path.GetFileNameWithoutExtension(fileName)
        listItem.ThumbnailImagePath = thumbnailImagePath
        listItem.ConverterTypeId = TypeId
        AddHandler listItem.ItemConfigInfo.MediaItemInfoChanged, Sub(senderInfo As System.Object, eInfo As System.EventArgs) RaiseEvent MediaInfoChanged(listItem, EventArgs.Empty)
        ' This overload always appends; Controls.Add then triggers width adjustment and SortItems.
        ItemsList.Add(listItem)
        Me.Controls.Add(listItem)
        SelectedItem = listItem
        ' Refresh repaints at once, unlike the Invalidate used by the other overload.
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' 更改元素的宽
    ''' </summary>
    ''' <param name="contrls"></param>
    ''' <remarks></remarks>
    Private Sub ChangeWidth(ByVal contrls As List(Of Control))
        ' The narrower width is used once the stacked items reach the control height. With a
        ' height of 300 and items totalling 310, items get _itemsWidth_scrollVisible. Hidden items
        ' keep their width.
        Dim width As Integer = If(_itemsHeight >= Me.Height, _itemsWidth_scrollVisible, _itemsWidth_scrollHide)
        For Each contrl As Control In contrls
            If contrl.Visible Then
                If contrl.Width <> width Then
                    contrl.Width = width
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' 清空所有列表项
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClearItems()
        _isClear = True
        ' The control stays hidden after this method returns.
        Me.Hide() '加快删除控件集合的速度
        ' Clearing the selection first deselects the old item and raises SelectedItemChanged while
        ' the items still exist.
        SelectedItem = Nothing
        ItemsList.Clear()
        Me.Controls.Clear()
        _isClear = False
    End Sub

    ''' <summary>
    ''' 删除所有子item
    ''' </summary>
    ''' <param name="pli"></param>
    ''' <remarks></remarks>
    Public Sub ClearSubItemsByItem(pli As PlayListItem)
        ' Removes every item whose GroupParentItem is pli from both ItemsList and Controls. pli
        ' itself, its GroupSubItems and its MediaTimespans are not changed.
        ItemsList.RemoveAll(Function(pliTemp As PlayListItem) As Boolean
                                If pliTemp.GroupParentItem Is pli Then
                                    Me.Controls.Remove(pliTemp)
                                    Return True
                                Else
                                    Return False
                                End If
                            End Function)
    End Sub
    ''' <summary>
    ''' 删除列表项（主动）
    ''' </summary>
    ''' <param name="pli">需要删除的列表项</param>
    ''' <remarks></remarks>
    Public Sub DeleteItem(ByVal pli As PlayListItem)
        If pli.GroupParentItem IsNot Nothing Then
            Dim pliMain As PlayListItem = pli.GroupParentItem
            ' When a hidden group parent loses its last sub item, the parent is deleted too.
            If pliMain.GroupSubItems.Count = 1 AndAlso Not pliMain.Visible Then
                DeleteItem(pliMain)
            Else
                ' MediaTimespans is kept parallel to GroupSubItems, so the entry at the sub item's
                ' position is removed first, while IndexOf can still find it.
                pliMain.MediaTimespans.RemoveAt(pliMain.GroupSubItems.IndexOf(pli))
                pliMain.GroupSubItems.Remove(pli)
            End If
        End If
        ' After removal, index points to the item that followed the deleted one. If pli was not in
        ' the list, index is -1, the search below never runs and nothing stays selected.
        Dim index As Integer = ItemsList.IndexOf(pli)
        ItemsList.Remove(pli)
        Me.Controls.Remove(pli)
        SelectedItem = Nothing
        If ItemsList.Count > 0 Then
            Dim selectedIndex As Integer = index
            ' Search forward from that position unless the deleted item was last. Example:
            ' deleting B from A,B,C leaves A,C and tries C first; deleting C tries B, then A. If
            ' no item is visible, the selection stays Nothing.
            Dim changeIndex As Integer = If(selectedIndex = ItemsList.Count, -1, 1)
            ' Stops at the first visible item found; a forward search that reaches the end
            ' continues backwards from the deleted position.
            Do While SelectedItem Is Nothing AndAlso selectedIndex >= 0
                If selectedIndex = ItemsList.Count Then
                    selectedIndex = index - 1
                    changeIndex = -1
                End If
                If selectedIndex >= 0 AndAlso ItemsList.Item(selectedIndex).Visible Then
                    SelectedItem = ItemsList.Item(selectedIndex)
                End If
                selectedIndex += changeIndex
            Loop
        End If
    End Sub

#End Region
#Region "事件处理"

    Public Sub listItem_Click(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' Clicks do not change the selection while any conversion is running.
        If ConverterManager.IsConverting Then
            Return
        End If
        Dim listItem As PlayListItem = TryCast(sender, PlayListItem)
        If listItem IsNot Nothing AndAlso Not SelectedItem Is listItem Then
            SelectedItem = listItem
        End If
    End Sub
    Private Sub listItem_ConvertStateChanged(ByVal sender As Object, ByVal oldState As ConvertStates)
        Dim listItem As PlayListItem = TryCast(sender, PlayListItem)
        ' Scrolls an item into view when it enters CONVERTING; oldState is not used.
        If listItem IsNot Nothing AndAlso listItem.ConvertState = ConvertStates.CONVERTING Then
            ShowSelectedItem(listItem)
        End If
    End Sub
    Private Sub listItem_DeleteItem(ByVal sender As Object, ByVal e As EventArgs)
        Dim listItem As PlayListItem = TryCast(sender, PlayListItem)
        If listItem IsNot Nothing Then
            DeleteItem(listItem)
        End If
    End Sub

    Private Sub listItem_MoveDownItem(ByVal sender As Object, ByVal e As EventArgs)
        Dim listItem As PlayListItem = TryCast(sender, PlayListItem)
        ' Moving the last item down gives index Count, and moving the first item up gives -1;
        ' MoveItems ignores both.
        MoveItems(ItemsList.IndexOf(listItem) + 1, listItem)
    End Sub
    Private Sub listItem_MoveUpItem(ByVal sender As Object, ByVal e As EventArgs)
        Dim listItem As PlayListItem = TryCast(sender, PlayListItem)
        MoveItems(ItemsList.IndexOf(listItem) - 1, listItem)
    End Sub

    Private Sub MoveItems(ByVal index As Integer, ByVal pli As PlayListItem)
        ' Removing and inserting at the neighbouring index swaps the two items. Moving B down in
        ' A,B,C uses index 2: after removal the list is A,C, and insertion gives A,C,B.
        If index < ItemsList.Count AndAlso index > -1 Then
            ItemsList.Remove(pli)
            ItemsList.Insert(index, pli)
            SortItems()
            ' Assigns the property to itself so its setter runs again with the current value.
            pli.IsMouseEntered = pli.IsMouseEntered
            ' If pli was already selected, no event is raised, so no scrolling happens.
            SelectedItem = pli
        End If
    End Sub

    Private Sub PlayListView_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        ' Only PlayListItem children are tracked and laid out; other controls are ignored.
        If TypeOf e.Control Is PlayListItem Then
            _controlItems.Add(e.Control)
            If _controlItems.Count > 0 Then
                ChangeWidth(_controlItems)
                SortItems()
            End If
        End If
    End Sub

    Private Sub PlayListView_ControlRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlRemoved
        If TypeOf e.Control Is PlayListItem Then
            _controlItems.Remove(e.Control)
            ' With no items left, there is nothing to resize or sort.
            If Not _isClear Then
                If _controlItems.Count > 0 Then
                    ChangeWidth(_controlItems)
                    SortItems()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' 载入视图时
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub PlayListView_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' ItemsList returns this field, which is created with the control; Load keeps an
        ' existing list.
        If _items Is Nothing Then
            _items = New List(Of PlayListItem)
        End If
    End Sub
    ''' <summary>
    ''' 当控件大小改变时，
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub PlayListView_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        ' Example: a width of 400 with spacing 2 gives 379 with the scrollbar and 396 without it.
        _itemsWidth_scrollVisible = Me.Width - ElementColumnSpancing * 2 - _scrollWidth
        _itemsWidth_scrollHide = Me.Width - ElementColumnSpancing * 2
    End Sub

    Private Sub PlayListView_SelectedItemChanged(ByVal sender As Object, ByVal e As EventArgs)
        ShowSelectedItem(SelectedItem)
    End Sub
    Private Sub SetItemAudioStreams(listItem As PlayListItem)
        Dim index As Integer
        Dim audiostreams As New Dictionary(Of Integer, String)
        index = 0
        ' Both bounds are checked, so a stream count larger than the info array cannot index past
        ' its end.
        While index < listItem.ItemConfigInfo.MediaItemInfo.Info.m_AudioSteamCnt AndAlso index < listItem.ItemConfigInfo.MediaItemInfo.Info.m_AudioStreamInfo.Length
            audiostreams.Add(index, listItem.ItemConfigInfo.MediaItemInfo.Info.m_AudioStreamInfo(index).m_audioStreamName)
            index += 1
        End While
        ' The map is stream index to stream name; the default stream index is passed along with
        ' it.
        listItem.SetAudioStreamArr(audiostreams, listItem.ItemConfigInfo.MediaItemInfo.Info.m_defaultAudioStream)
    End Sub
    ''' <summary>
    ''' 修改项名称
    ''' </summary>
    ''' <param name="name"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetItemName(ByVal name As String, Optional ByVal pli As PlayListItem = Nothing) As String
        ' While the current candidate equals another item's name, it becomes name_n. Example:
        ' items "a","a_1" with name "a" give "a_1", then "a_2". The
        ' item passed in is skipped so it does not clash with itself.
        Dim n As Integer = 1, tName As String = name
        ' With an empty list, or no clash, the name comes back unchanged. The result is only
        ' returned; the caller assigns it.
        Do While ItemsList.Exists(Function(pliTmp As PlayListItem) pliTmp.VideoOutName = tName AndAlso pliTmp IsNot pli)
            tName = name & "_" & n
            n += 1
        Loop
        Return tName
    End Function
    ''' <summary>
    ''' 显示选定的列表项目（滚动条）
    ''' </summary>
    ''' <param name="item"></param>
    ''' <remarks></remarks>
    Public Sub ShowSelectedItem(ByVal item As PlayListItem)
        If item IsNot Nothing Then
            Dim scrollBarLocation As Integer = -1
            ' Item Top is relative to the visible area, so a negative Top means the item is above
            ' the view. Adding Top to the scroll value puts the item at the top edge.
            If item.Top < 0 Then
                scrollBarLocation = Me.VerticalScroll.Value + item.Top
            ElseIf item.Top + item.Height > Me.Height Then
                ' DisplayRectangle.Top is minus the scroll offset, so this scrolls just enough to
                ' align the item's bottom with the control's bottom. With height 300, scroll 100,
                ' Top 280 and item height 60: 280+60+100-300 = 140.
                scrollBarLocation = item.Top + item.Height - Me.DisplayRectangle.Top - Me.Height
            Else
                Return
            End If
            ' Clamped to the scrollbar range before the scroll position is applied.
            If scrollBarLocation > Me.VerticalScroll.Maximum Then
                scrollBarLocation = Me.VerticalScroll.Maximum
            ElseIf scrollBarLocation < Me.VerticalScroll.Minimum Then
                scrollBarLocation = Me.VerticalScroll.Minimum
            End If
            ' The AutoScrollPosition setter takes a positive offset, even though its getter
            ' reports negative values.
            Me.AutoScrollPosition = New Point(0, scrollBarLocation)
        End If
    End Sub

    ''' <summary>
    ''' 排序单个元素或者该集合中所有的元素
    ''' </summary>
    ''' <param name="control">执行排序后所排序的元素，、如果为空，则排序所有</param>
    ''' <remarks></remarks>
    Public Sub SortItems(Optional ByVal control As Control = Nothing)

        ' Every visible item is repositioned, whatever is passed as control. Hidden items keep
        ' their Top and take no row.
        Dim numberOfVisible As Integer = 0
        For index As Integer = 0 To ItemsList.Count - 1
            If ItemsList(index).Visible Then
                ' Adding DisplayRectangle.Top, which is minus the scroll offset, keeps rows
                ' aligned while scrolled. With height 60 and spacing 2, tops are 2, 64, 126 at no
                ' scroll, or -98, -36, 26 at scroll 100.
                ItemsList(index).Top = numberOfVisible * (ItemsList(index).Height + ElementLineSpacing) + ElementLineSpacing + Me.DisplayRectangle.Top
                numberOfVisible += 1
            End If
        Next
    End Sub
#End Region
End Class
End Namespace
