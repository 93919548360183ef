' Implements one row of the conversion list as a skinned user control: its layout comes from a
' skin XML file, its images from the parent PlayListView, and its conversion settings from a
' profile looked up through ConverterManager. Profile values flow through GetOptionsById into
' ItemConfigInfo, whose change events feed _itemConfigInfo_Changed to refresh the duration and
' resolution labels. The ConvertState property drives the row's appearance: DefWndProc messages,
' the stop button and outside callers set it, and PlayListItem_ConvertStateChanged swaps visible
' controls, starts or stops the progress timer and shows status images. Renaming uses an overlaid
' text box that a low-level mouse hook hides on a left or right press outside it, which commits
' the name and removes the hook. Hover is tracked as a counter of child enter and leave events
' that shows the reorder and delete buttons, and the audio track menu writes the chosen stream
' back into the media item info.
Imports System.Threading
Imports System.Timers
Imports VideoConverter.Convercer
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports VideoConverter.ProFile.Controls
Imports VideoConverter.Controls
Imports VideoConverter.HelpClass
Imports System.IO

Namespace VideoConverter.CustContrls


    ''' <summary>
    ''' 视频转换列表中的子项
    ''' </summary>
    <Serializable()> _
    Partial Public Class PlayListItem
        Inherits UserControl

        ''' <summary>
        ''' Width in pixels of the left and right end caps of the row background, read from the skin
        ''' layout XML and used by GetBackImage to split the row into caps and a tiled middle.
        ''' </summary>
        Private _backSideWidth As Integer
        Private _videoName As String
        Private _selected As Boolean

        ''' <summary>
        ''' One tooltip instance shared by every row; the first constructed row creates it and later
        ''' rows reuse it.
        ''' </summary>
        Private Shared toolTip As ToolTip
        Private _thumbnailImagePath As String
        Private _convertState As ConvertStates
        ''' <summary>
        ''' Message numbers handled in DefWndProc; MSG_CONVERTER_CHANGE is public and carries the
        ''' new ConvertStates value in WParam.
        ''' </summary>
        Public Const MSG_CONVERTER_CHANGE As Integer = &H7EA
        Private Const MSG_CONVERTER_END As Integer = &H7E9
        ''' <summary>
        ''' Conversion options and media info for this row; its change events are wired to
        ''' _itemConfigInfo_Changed in the constructor.
        ''' </summary>
        Private _itemConfigInfo As ItemConfigInfo
        ''' <summary>
        ''' Polls conversion progress while the row is CONVERTING; it is created on entering that
        ''' state and stopped on DEFAULT, FORBIDDEN (from CONVERTING), SUCCESS and FAILED.
        ''' </summary>
        Private timerConverter As System.Timers.Timer
        ''' <summary>
        ''' Count of child controls the pointer is currently over, raised on enter and lowered 50 ms
        ''' after leave, so values above zero mean the pointer is inside the row.
        ''' </summary>
        Private _isMouseEntered As Integer

        Private _convertTypeImage As Image
        ''' <summary>
        ''' Set while _itemConfigInfo_Changed writes a corrected size back, so a change event raised
        ''' by that write returns at once instead of re-running the check.
        ''' </summary>
        Private isCheckingWH As Boolean
        Private _converterTypeId As Integer
        ''' <summary>
        ''' Handle of the low-level mouse hook installed while the name box is open; zero means no
        ''' hook is installed.
        ''' </summary>
        Private _hMouseHook As Integer

        ''' <summary>
        ''' Time ranges kept in this row; when IsMerge is true GetTotalTime sums their lengths, and
        ''' a split sub-item writes its output name into the entry at its own index in
        ''' GroupSubItems.
        ''' </summary>
        Private _mediaTimespans As List(Of VideoTimespan)
        Private _isMerge As Boolean = True
        ' 指示是否合并

        Private _groupParentItem As PlayListItem
        ' 该节点是分割
        Private _groupSubItems As New List(Of PlayListItem)

        ''' <summary>
        ''' Shared so the delegate passed to SetWindowsHookEx stays referenced while native code
        ''' holds it; a collected delegate would make the hook call into freed memory.
        ''' </summary>
        Private Shared _mouseHookProcedure As FuncDLL.HookProc
        ''' <summary>
        ''' Standard Win32 values for left and right button down and for the low-level mouse hook
        ''' type used by SetHook.
        ''' </summary>
        Private Const WM_LBUTTONDOWN As Integer = &H201
        Private Const WM_RBUTTONDOWN As Integer = &H204
        Private Const WH_MOUSE_LL As Integer = 14

        '分割质量
        Public Property SplitByNumber() As Integer

        Public Property SplitByTime() As Integer

        ''' <summary>
        ''' 获取或设置是否合并
        ''' </summary>
        Public Property IsMerge As Boolean
            Set(value As Boolean)
                ' Merging and visibility are tied: turning merge off hides this row, and
                ' GetTotalTime falls back to the media start and end positions.
                _isMerge = value
                Me.Visible = value
            End Set
            Get
                Return _isMerge
            End Get
        End Property

        ''' <summary>
        ''' 获取或设置媒体时间轴
        ''' </summary>
        Friend Property MediaTimespans As List(Of VideoTimespan)
            Set(value As List(Of VideoTimespan))
                ' Calling the change handler directly refreshes the duration label, since the sum
                ' of the ranges is what GetTotalTime shows while merged.
                _mediaTimespans = value
                _itemConfigInfo_Changed(Me, New EventArgs)
            End Set
            Get
                Return _mediaTimespans
            End Get
        End Property

        ''' <summary>
        ''' 创建子项
        ''' </summary>
        Public Sub New()
            ' 此调用是设计器必需的。
            InitializeComponent()
            ' 在 InitializeComponent() 调用之后添加任何初始化。
            Me.SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint, True)

            ' Layout is loaded before anything else, so a missing or malformed skin XML file makes
            ' the constructor throw.
            LoadControlRectangle()
            _itemConfigInfo = New ItemConfigInfo
            AddHandler _itemConfigInfo.ConvertOptionInfoChanged, AddressOf _itemConfigInfo_Changed
            AddHandler _itemConfigInfo.MediaItemInfoChanged, AddressOf _itemConfigInfo_Changed

            _mediaTimespans = New List(Of VideoTimespan)
            ' ConvertState changes raised by this row are handled by the row itself to switch its
            ' visible controls.
            AddHandler ConvertStateChanged, AddressOf PlayListItem_ConvertStateChanged

            AddHandler ConvertTypeBtn.MouseDown, AddressOf ConvertTypeBtn_MouseDown
            AddHandler ConvertTypeBtn.MouseClick, AddressOf ConvertTypeBtn_MouseClick
            ' Only the first row creates and tunes the shared tooltip: 1 second before showing, 3
            ' seconds on screen, 0.5 seconds between tips.
            If toolTip Is Nothing Then
                toolTip = New ToolTip
                toolTip.AutoPopDelay = 3000
                toolTip.InitialDelay = 1000
                toolTip.ReshowDelay = 500
                toolTip.ShowAlways = True
            End If
        End Sub

        ''' <summary>
        ''' Refreshes the duration and resolution labels whenever options, media info or the time
        ''' ranges change, correcting the stored output size on the way.
        ''' </summary>
        Private Sub _itemConfigInfo_Changed(ByVal sender As Object, ByVal e As EventArgs)
            ' Re-entry guard: the write-back below assigns ConvertOptionInfo, and this handler
            ' listens to that object's change events.
            If isCheckingWH Then
                Return
            End If

            '更新总时长
            Dim totalTempTime = GetTotalTime()
            FileTimeLab.Text = VideoPlay.FormatTime(totalTempTime)

            ' Resolution is only shown when video output is enabled; an audio-only profile
            ' (video_disable = 1) hides both the size icon and label.
            If Me.ItemConfigInfo.ConvertOptionInfo.video_disable <> 1 Then
                Dim w = 0, h = 0
                ' A zero width or height means no fixed size (GetOptionsById sets both to 0 for
                ' Smart-Fit), so the checked size is shown but not stored.
                If _itemConfigInfo.ConvertOptionInfo.Width = 0 OrElse _itemConfigInfo.ConvertOptionInfo.Height = 0 Then
                    ConverterManager.CheckResolution(w, h, Me)
                Else
                    w = _itemConfigInfo.ConvertOptionInfo.Width
                    h = _itemConfigInfo.ConvertOptionInfo.Height
                    ConverterManager.CheckResolution(w, h, Me)

                    '如果修正之后的值和存储的值不一致，存储新值
                    If w <> _itemConfigInfo.ConvertOptionInfo.Width OrElse h <> _itemConfigInfo.ConvertOptionInfo.Height Then
                        ' When CheckResolution changed a stored size, for example 641*480 becoming
                        ' a different pair, the corrected pair is written back once, with the
                        ' guard set so the resulting event is ignored.
                        isCheckingWH = True
                        Dim temp As StructDLL.ConvertOption = _itemConfigInfo.ConvertOptionInfo
                        temp.Width = w
                        temp.Height = h
                        _itemConfigInfo.ConvertOptionInfo = temp
                        isCheckingWH = False
                    End If
                End If
                ' The label shows the size as width*height, for example 640*480.
                ViewSizeLab.Text = w & "*" & h
                ViewSizePic.Visible = True
                ViewSizeLab.Visible = ViewSizePic.Visible
            Else
                ViewSizePic.Visible = False
                ViewSizeLab.Visible = ViewSizePic.Visible
            End If
        End Sub

#Region "音轨选择按钮"
        ''' <summary>
        ''' 添加菜单项目
        ''' </summary>
        ''' <param name="text">按钮标题</param>
        ''' <param name="selectedIndex">当前选择的索引</param>
        ''' <param name="item">当前添加的索引</param>
        Private Sub AddToolStripMenuItem(ByVal text As String, ByVal selectedIndex As Integer, ByVal item As Integer)
            ' Builds one entry of the audio track menu; Tag holds the stream key, with -1 meaning
            ' mute.
            Dim temp As New ToolStripMenuItem(text)
            temp.Tag = item
            With temp
                AddHandler .Click, AddressOf tsmiTemp_Click
                AddHandler .CheckedChanged, AddressOf tsmiTemp_CheckedChanged
                ' Checked is set after the handlers are attached, so the preselected entry runs
                ' tsmiTemp_CheckedChanged immediately and pushes its stream into the media info
                ' before it is added to the menu.
                If item = selectedIndex Then
                    .Checked = True
                End If
            End With
            cmsAudioStreamSelect.Items.Add(temp)
        End Sub

        ''' <summary>
        ''' 更改索引
        ''' </summary>
        Private Sub tsmiTemp_CheckedChanged(sender As Object, e As EventArgs)
            ' Makes the menu behave like radio buttons and applies the checked entry; only the
            ' transition to checked does any work.
            Dim temp = TryCast(sender, ToolStripMenuItem)
            If temp IsNot Nothing AndAlso temp.Checked Then
                Dim id As Integer = Fix(temp.Tag)
                Dim mediaItem = ItemConfigInfo.MediaItemInfo
                ' A real stream key re-enables audio and selects that stream index.
                If id <> -1 Then
                    mediaItem.AudioDisable = 0
                    mediaItem.AudioStreamIndex = id
                Else
                    ' Mute is accepted only for video files; for anything else the entry is
                    ' unchecked again and nothing is saved.
                    If VideoPlay.IsVideo(Me.ItemConfigInfo.MediaItemInfo.FileName) Then
                        mediaItem.AudioDisable = 1
                    Else
                        temp.Checked = False
                        Return
                    End If
                End If
                ' The edited media info is assigned back through the property.
                ItemConfigInfo.MediaItemInfo = mediaItem

                '更新选择
                For Each item As ToolStripMenuItem In cmsAudioStreamSelect.Items
                    If item IsNot sender Then
                        item.Checked = False
                    End If
                Next

                AudioStreamBtn.Caption = temp.Text
            End If
        End Sub

        ''' <summary>
        ''' Clicking an unchecked entry checks it, which triggers the CheckedChanged logic; clicking
        ''' the checked entry does nothing, so a click never leaves the menu with no selection.
        ''' </summary>
        Private Sub tsmiTemp_Click(sender As Object, e As EventArgs)
            Dim temp = TryCast(sender, ToolStripMenuItem)
            If temp IsNot Nothing AndAlso temp.Checked = False Then
                temp.Checked = True
            End If
        End Sub

        Private Sub AudioStreamBtn_Click(sender As Object, e As EventArgs) Handles AudioStreamBtn.Click
            Dim btn = TryCast(sender, Control)
            ' The menu opens just below the button and is not reopened while already visible.
            If btn IsNot Nothing AndAlso Not cmsAudioStreamSelect.Visible Then
                cmsAudioStreamSelect.Show(btn, New Point(0, btn.Height))
            End If
        End Sub

        Private Sub AudioStreamBtn_MouseDown(sender As Object, e As MouseEventArgs) Handles AudioStreamBtn.MouseDown
            ' Pressing the button also selects this row in the parent list; the cast assumes the
            ' parent is a PlayListView.
            TryCast(Parent, PlayListView).listItem_Click(Me, e)
        End Sub
#End Region

        ''' <summary>
        ''' Opens the profile chooser beside the convert type button, on the right when the button
        ''' is in the left half of the primary screen and 430 pixels to its left otherwise.
        ''' </summary>
        Private Sub ConvertTypeBtn_MouseClick(sender As Object, e As MouseEventArgs)
            Dim showPoint = Me.PointToScreen(ConvertTypeBtn.Location)

            Dim marginX As Integer
            ' Example: on a 1920 pixel wide work area a button at screen x 700 is left of 960, so
            ' the chooser opens at 700 plus the button width; at x 1200 it opens at 770.
            If showPoint.X < Screen.PrimaryScreen.WorkingArea.Width \ 2 Then
                marginX = ConvertTypeBtn.Width
            Else
                marginX = -430
            End If
            ConverterManager.ConvertProFile.Show(New Point(showPoint.X + marginX, showPoint.Y), ConverterTypeId)

        End Sub

        Private Sub ConvertTypeBtn_MouseDown(sender As Object, e As MouseEventArgs)
            TryCast(Parent, PlayListView).listItem_Click(Me, e)
        End Sub

        ''' <summary>
        ''' Handles the two custom messages before default processing, translating them into
        ''' ConvertState changes so the state change handler updates the row.
        ''' </summary>
        Protected Overrides Sub DefWndProc(ByRef m As Message)
            Select Case m.Msg
                Case MSG_CONVERTER_END
                    '转换完成
                    If ConvertState = ConvertStates.CONVERTING Then
                        ConvertState = ConvertStates.SUCCESS
                    End If
                    ConverterManager.FunctionIdens = 2
                    Exit Select
                Case MSG_CONVERTER_CHANGE
                    ' WParam is cast straight to ConvertStates; sending the current state has no
                    ' effect because the setter ignores unchanged values.
                    ConvertState = CType(CInt(m.WParam), ConvertStates)
                    Exit Select
            End Select
            ' Both custom messages still reach the base DefWndProc after handling.
            MyBase.DefWndProc(m)
        End Sub

        Private Sub DeleteBtn_Click(sender As Object, e As EventArgs) Handles DeleteBtn.Click
            ' Deletion is left to whoever handles DeleteItem; the row does not remove itself.
            RaiseEvent DeleteItem(Me, New EventArgs)
        End Sub

        ''' <summary>
        ''' 显示状态改变
        ''' </summary>
        Public Sub DisplayStatusChange(ByVal isShow As Boolean)
            ' When showing, MoveUp is disabled on the first visible row of the parent's list and
            ' MoveDown on the last, so hidden rows are skipped. With one visible row both are
            ' disabled.
            If isShow Then
                Dim temp As PlayListView = TryCast(Parent, PlayListView)

                If temp IsNot Nothing Then
                    Dim firstItem As PlayListItem = Nothing
                    Dim lastItem As PlayListItem = Nothing
                    For Each item As PlayListItem In temp.ItemsList
                        If item.Visible AndAlso firstItem Is Nothing Then
                            firstItem = item
                        End If
                        If item.Visible Then
                            lastItem = item
                        End If
                    Next
                    MoveUpBtn.Enabled = Not firstItem Is Me
                    MoveDownBtn.Enabled = Not lastItem Is Me
                End If
            End If
            ' The three buttons are toggled together, and only when their visibility actually
            ' changes, which avoids repeated layout work on every hover count change.
            If DeleteBtn.Visible <> isShow Then
                MoveDownBtn.Visible = isShow
                MoveUpBtn.Visible = MoveDownBtn.Visible
                DeleteBtn.Visible = MoveUpBtn.Visible
            End If

        End Sub

        ''' <summary>
        ''' 获取子项的背景图片
        ''' </summary>
        Private Function GetBackImage() As Image
            ' Composes the row background from the parent's skin images; returns Nothing when the
            ' parent is not a PlayListView or either skin image is missing.
            Dim parentView As PlayListView = TryCast(Me.Parent, PlayListView)
            If parentView Is Nothing OrElse parentView.ListItemsBackImage Is Nothing OrElse parentView.ListItemsOperationPanelBackImage Is Nothing Then
                Return Nothing
            End If

            Dim back As New Bitmap(Me.Width, Me.Height)
            Dim g = Graphics.FromImage(back)

            '计算绘制区域
            Dim leftRect = New Rectangle(0, 0, _backSideWidth, Me.Height)
            ' The row is split into a left cap, a right cap and a middle strip; for a 500 pixel
            ' wide row with 10 pixel caps that is 0 to 10, 490 to 500, and a 480 pixel middle
            ' starting at 10.
            Dim rightRect = New Rectangle(Me.Width - _backSideWidth, 0, _backSideWidth, Me.Height)
            Dim temp = New Rectangle(leftRect.Width, 0, Me.Width - leftRect.Width - rightRect.Width, Me.Height)

            '缩小背景图片
            Dim tempBack As New Bitmap(parentView.ListItemsBackImage.Width, parentView.ListItemsBackImage.Height \ 2)
            Dim tempG As Graphics = Graphics.FromImage(tempBack)
            Dim tempOperation As New Bitmap(parentView.ListItemsOperationPanelBackImage.Width, parentView.ListItemsOperationPanelBackImage.Height \ 2)
            Dim tempO = Graphics.FromImage(tempOperation)
            ' Each skin image holds two states stacked vertically: the top half is used when not
            ' selected and the bottom half when selected. A 400 pixel tall image gives two 200
            ' pixel halves.
            If Not Selected Then
                tempG.DrawImage(parentView.ListItemsBackImage, New Rectangle(0, 0, tempBack.Width, tempBack.Height), _
                    0, 0, parentView.ListItemsBackImage.Width, parentView.ListItemsBackImage.Height \ 2, GraphicsUnit.Pixel)
                tempO.DrawImage(parentView.ListItemsOperationPanelBackImage, New Rectangle(0, 0, tempOperation.Width, tempOperation.Height), _
                    0, 0, parentView.ListItemsOperationPanelBackImage.Width, parentView.ListItemsOperationPanelBackImage.Height \ 2, GraphicsUnit.Pixel)
            Else
                tempG.DrawImage(parentView.ListItemsBackImage, New Rectangle(0, 0, tempBack.Width, tempBack.Height), _
                    0, parentView.ListItemsBackImage.Height \ 2, parentView.ListItemsBackImage.Width, parentView.ListItemsBackImage.Height \ 2, GraphicsUnit.Pixel)
                tempO.DrawImage(parentView.ListItemsOperationPanelBackImage, New Rectangle(0, 0, tempOperation.Width, tempOperation.Height), _
                    0, parentView.ListItemsOperationPanelBackImage.Height \ 2, parentView.ListItemsOperationPanelBackImage.Width, parentView.ListItemsOperationPanelBackImage.Height \ 2, GraphicsUnit.Pixel)
            End If

            ' The left cap is copied unscaled from the left edge of the chosen half.
            g.DrawImage(tempBack, leftRect, 0, 0, _backSideWidth, Me.Height, GraphicsUnit.Pixel)

            ' The middle is filled by tiling a single pixel column taken at x = _backSideWidth +
            ' 1, so the skin image can be narrower than the row.
            Dim tempPartialImage As New Bitmap(1, Me.Height)
            Dim tempPartialimageG As Graphics = Graphics.FromImage(tempPartialImage)
            tempPartialimageG.DrawImage(tempBack, New Rectangle(0, 0, tempPartialImage.Width, tempPartialImage.Height), _backSideWidth + 1, 0, 1, Me.Height, GraphicsUnit.Pixel)
            Dim tempbrush = New TextureBrush(tempPartialImage)
            g.FillRectangle(tempbrush, temp)

            ' The right cap is copied from the right edge of the half, keeping its corners
            ' unscaled whatever the row width.
            g.DrawImage(tempBack, rightRect, tempBack.Width - _backSideWidth, 0, _backSideWidth, Me.Height, GraphicsUnit.Pixel)
            ' The operation panel background is drawn at the right edge only while no conversion
            ' is running.
            If Not ConverterManager.IsConverting Then
                g.DrawImage(tempOperation, New Rectangle(Me.Width - tempOperation.Width, 0, tempOperation.Width, Me.Height), 0, 0, tempOperation.Width, Me.Height, GraphicsUnit.Pixel)
            End If

            ' All intermediate images, graphics and the brush are released here; only the composed
            ' bitmap is returned, and callers that replace MainImage.Image are responsible for it.
            tempG.Dispose()
            tempBack.Dispose()
            tempO.Dispose()
            tempOperation.Dispose()
            tempbrush.Dispose()
            tempPartialimageG.Dispose()
            tempPartialImage.Dispose()

            g.Dispose()
            Return back
        End Function

        ''' <summary>
        ''' 通过id获取设置转换参数
        ''' </summary>
        Private Sub GetOptionsById(ByVal _id As Integer)
            ' Builds a complete ConvertOption from the profile with the given id: each setting is
            ' found by tag name in CusConfigList, and its defaultValue is an index into that tag's
            ' ListItems whose StrValue supplies the value.
            Dim ptag As TagConfigItem
            Dim pfi As ProfileInfo = ConverterManager.ConvertProFile.GetProfileInfo(_id)
            '获取设置
            Dim setOption As New StructDLL.ConvertOption With {.outfile = "." & pfi.ExtName, .format = pfi.Format}
            ' The device code is stored only when the profile text is all digits.
            If IsNumber(pfi.Device) Then
                setOption.device = Convert.ToInt32(pfi.Device)
            End If

            ' Profile type 1 means audio only (video disabled) and type 2 means video only (audio
            ' disabled); other values leave both enabled, and the video settings below run only
            ' when video is enabled.
            If IsNumber(pfi.Type) Then
                Select Case Convert.ToInt32(pfi.Type)
                    Case 1
                        setOption.video_disable = 1
                    Case 2
                        setOption.audio_disable = 1
                End Select
            End If

            '判断是否禁用视频
            If setOption.video_disable = 0 Then


                '-s
                ptag = pfi.CusConfigList.Find(Function(tci) tci.name = "s")
                ' Resolution entries are width and height text such as 640x480, the word Custom,
                ' or Smart-Fit; the pixel aspect is reset to 1:1 in every case.
                If IsNumber(ptag.defaultValue) Then
                    Dim resolutionRatio As String, widthHeight As String()
                    resolutionRatio = ptag.ListItems.Item(Convert.ToInt32(ptag.defaultValue)).StrValue

                    setOption.aspect_height = 1
                    setOption.aspect_width = 1

                    ' Example: 1280x720 splits on x into 1280 and 720.
                    If resolutionRatio.Contains("x") Then
                        widthHeight = resolutionRatio.Split("x"c)
                        setOption.Width = Convert.ToInt32(widthHeight(0))
                        setOption.Height = Convert.ToInt32(widthHeight(1))
                    ElseIf resolutionRatio = "Custom" Then
                        ' Custom takes the crop size already stored in the media item info.
                        setOption.Width = Me.ItemConfigInfo.MediaItemInfo.CropW
                        setOption.Height = Me.ItemConfigInfo.MediaItemInfo.CropH
                    ElseIf resolutionRatio = "Smart-Fit" Then
                        ' Smart-Fit stores 0 by 0, which _itemConfigInfo_Changed treats as unset
                        ' and resolves with CheckResolution without storing.
                        setOption.Height = 0
                        setOption.Width = setOption.Height
                    End If
                End If

                '-r
                ptag = pfi.CusConfigList.Find(Function(tci) tci.name = "r")
                ' Frame rate entries map to a numerator and denominator pair; the text is also
                ' kept in FrameRateSected.
                If IsNumber(ptag.defaultValue) Then
                    Dim DEFRATIO = ptag.ListItems.Item(Convert.ToInt32(ptag.defaultValue)).StrValue
                    Me.ItemConfigInfo.FrameRateSected = DEFRATIO.Trim
                    ' Tests use Contains and run in order, so the first match wins: 29.97 gives
                    ' 30000 over 1001, about 29.97 frames per second, and any text containing 0.0
                    ' takes the 24000 over 1001 branch before the later tests.
                    If DEFRATIO.Trim.Contains("29.97") Then
                        setOption.frame_den = 30000
                        setOption.frame_num = 1001
                    ElseIf DEFRATIO.Trim.Contains("23.97") Then
                        setOption.frame_den = 24000
                        setOption.frame_num = 1001
                    ElseIf DEFRATIO.Trim.Contains("14.98") Then
                        setOption.frame_den = 15000
                        setOption.frame_num = 1001
                    ElseIf DEFRATIO.Trim.Contains("0.0") Then
                        setOption.frame_den = 24000
                        setOption.frame_num = 1001
                    ElseIf DEFRATIO.Trim.Contains("59.94") Then
                        setOption.frame_den = 60000
                        setOption.frame_num = 1001
                        ' For 59.94 the stored selection text is replaced with 29.97 while the
                        ' option keeps 60000 over 1001.
                        Me.ItemConfigInfo.FrameRateSected = "29.97"
                    Else
                        ' Any other entry must be a whole number, for example 25 giving 25 over 1;
                        ' a decimal value not caught above makes Convert.ToInt32 throw.
                        setOption.frame_den = Convert.ToInt32(DEFRATIO.Trim)
                        setOption.frame_num = 1
                    End If
                End If

                '-vcodec
                '视频编码
                ptag = pfi.CusConfigList.Find(Function(tci) tci.name = "vcodec")
                ' VCode keeps the list index while vcodec keeps the codec text from the chosen
                ' entry.
                If IsNumber(ptag.defaultValue) Then
                    Me.ItemConfigInfo.VCode = Convert.ToInt32(ptag.defaultValue)
                    setOption.vcodec = ptag.ListItems.Item(Convert.ToInt32(ptag.defaultValue)).StrValue
                End If
                '-b
                '视频码率
                ptag = pfi.CusConfigList.Find(Function(tci) tci.name = "b")
                ' Bitrate is set only when the chosen entry is all digits, so a text entry leaves
                ' the default.
                If IsNumber(ptag.defaultValue) Then
                    Dim index = Convert.ToInt32(ptag.defaultValue)
                    If IsNumber(ptag.ListItems.Item(index).StrValue) Then
                        setOption.video_bitrate = Convert.ToInt32(ptag.ListItems.Item(index).StrValue)
                    End If
                End If
            End If

            '-acodec
            '音频编码
            ptag = pfi.CusConfigList.Find(Function(tci) tci.name = "acodec")
            ' Audio settings are read even when audio is disabled by the profile type.
            If IsNumber(ptag.defaultValue) Then
                setOption.acodec = ptag.ListItems.Item(Convert.ToInt32(ptag.defaultValue)).StrValue
            End If

            '-ab
            '音频码率
            ptag = pfi.CusConfigList.Find(Function(tci) tci.name = "ab")
            ' Audio bitrate, channel count and sample rate follow the same pattern: index from
            ' defaultValue, value used only when it is all digits.
            If IsNumber(ptag.defaultValue) Then
                Dim defStr As String
                Dim audioIndex As Integer = Convert.ToInt32(ptag.defaultValue)
                defStr = ptag.ListItems.Item(audioIndex).StrValue
                If IsNumber(defStr) Then
                    setOption.audio_bitrate = Convert.ToInt32(defStr)
                End If
            End If

            '-ac
            '音频通道个数
            ptag = pfi.CusConfigList.Find(Function(tci) tci.name = "ac")
            If IsNumber(ptag.defaultValue) Then
                Dim defStr As String
                Dim acIndex As Integer = Convert.ToInt32(ptag.defaultValue)
                defStr = ptag.ListItems.Item(acIndex).StrValue
                If IsNumber(defStr) Then
                    setOption.audio_channels = Convert.ToInt32(defStr)
                End If
            End If

            '-ar
            '音频采样率
            ptag = pfi.CusConfigList.Find(Function(tci) tci.name = "ar")
            If IsNumber(ptag.defaultValue) Then
                Dim defStr As String
                Dim arIndex As Integer = Convert.ToInt32(ptag.defaultValue)
                defStr = ptag.ListItems.Item(arIndex).StrValue
                If IsNumber(defStr) Then
                    setOption.audio_sample_rate = Convert.ToInt32(defStr)
                End If
            End If

            ' Sample size is fixed at 16 bits regardless of profile.
            setOption.audio_sample_bits = 16

            ' cbSize carries the marshalled size of the structure for the native converter.
            setOption.cbSize = Marshal.SizeOf(setOption)
            ' Assigning the option raises the change handlers, which refresh the duration and
            ' resolution labels.
            Me.ItemConfigInfo.ConvertOptionInfo = setOption

            '获取设置的图标
            _convertTypeImage = ConverterManager.ConvertProFile.GetThumbnails(pfi.IconName)
            ' The profile icon is rendered onto the convert type button and the row repainted.
            SetConvertTypeSelectBtnImage()
            Me.Invalidate()
        End Sub

        ''' <summary>
        ''' 获取总时间
        ''' </summary>
        Public Function GetTotalTime() As Long
            ' Example: merged ranges 0 to 1000 and 5000 to 7000 give 1000 + 2000 = 3000; with no
            ' ranges or merge off, the result is MediaEndPos minus MediaStartPos.
            Dim totalTime As Long
            If MediaTimespans IsNot Nothing AndAlso MediaTimespans.Count > 0 AndAlso IsMerge Then
                totalTime = 0
                For quIndex As Integer = 0 To MediaTimespans.Count - 1
                    totalTime += MediaTimespans(quIndex).EndTime - MediaTimespans(quIndex).StartTime
                Next
                Return totalTime
            Else
                Dim mediaItem = _itemConfigInfo.MediaItemInfo
                Return mediaItem.MediaEndPos - _itemConfigInfo.MediaItemInfo.MediaStartPos
            End If
        End Function

        ''' <summary>
        ''' 判断是否为数字
        ''' </summary>
        Private Function IsNumber(ByVal str As String) As Boolean
            ' Returns True only for a non-empty string of ASCII digits: 25 passes, while 29.97,
            ' -1, empty and Nothing all fail.
            Dim result As Boolean = False
            If Not String.IsNullOrEmpty(str) Then
                result = True
                For Each c In str

                    If c < "0"c OrElse c > "9"c Then
                        Return False
                    End If
                Next
            End If
            Return result
        End Function

        ''' <summary>
        ''' 加载控件结构
        ''' </summary>
        Public Sub LoadControlRectangle()

            ' The layout file sits under the skins folder of the application directory in a
            ' subfolder named by the current skin setting.
            Dim xmlFileName = Application.StartupPath & "\skins\" & AppInfo.SysSetInfo.SysUserSetInfo.Options.SkinStr & "\PlayListItemLayout.xml"
            Dim controlRectangles As Xml.XmlNodeList
            Dim xmlDoc As New Xml.XmlDocument
            ' XmlDocument.Load throws if the file is missing or not well formed, and this runs
            ' from the constructor.
            xmlDoc.Load(xmlFileName)

            ' Every child of the Rect root is cast to XmlElement, so a comment or text node there
            ' would throw; only elements named Item are applied.
            controlRectangles = xmlDoc.SelectSingleNode("Rect").ChildNodes
            For i As Integer = 0 To controlRectangles.Count - 1
                Dim element As Xml.XmlElement = DirectCast(controlRectangles.Item(i), Xml.XmlElement)
                If element.LocalName = "Item" Then
                    '获取元素的高度
                    MainImage.Height = Convert.ToInt32(element.GetAttribute("Height").ToString())
                    ' The row height follows the main image height from the file.
                    Me.Height = MainImage.Height

                    '获取背景的宽度
                    _backSideWidth = Convert.ToInt32(element.GetAttribute("_backSideWidth").ToString())

                    '获取个控件的位置, 大小
                    Dim controlNodeList As Xml.XmlNodeList = controlRectangles.Item(i).ChildNodes
                    ' Each child of Item describes one control by Id with Left, Top, Width and
                    ' Height attributes; a missing attribute makes the conversion throw.
                    For j As Integer = 0 To controlNodeList.Count - 1
                        '控件Id
                        Dim controlName = controlNodeList.Item(j).Attributes("Id").Value
                        Dim rect As New Rectangle With {.X = Convert.ToInt32(controlNodeList.Item(j).Attributes("Left").Value), _
                                                        .Y = Convert.ToInt32(controlNodeList.Item(j).Attributes("Top").Value), _
                                                        .Width = Convert.ToInt32(controlNodeList.Item(j).Attributes("Width").Value), _
                                                        .Height = Convert.ToInt32(controlNodeList.Item(j).Attributes("Height").Value)}

                        '循环所有控件
                        Dim matchedControl As Control = Nothing
                        ' Ids are matched to named controls; an unknown Id leaves matchedControl
                        ' as Nothing and the entry is skipped.
                        Select Case controlName
                            Case "ThumbnailPic"
                                matchedControl = ThumbnailPic
                            Case "OutNamePic"
                                matchedControl = OutNamePic
                            Case "OutNameLab"
                                matchedControl = OutNameLab
                            Case "FileTimePic"
                                matchedControl = FileTimePic
                            Case "FileTimeLab"
                                matchedControl = FileTimeLab
                            Case "ViewSizePic"
                                matchedControl = ViewSizePic
                            Case "ViewSizeLab"
                                matchedControl = ViewSizeLab
                            Case "ConvertTypeBtn"
                                matchedControl = ConvertTypeBtn
                            Case "StopBtn"
                                matchedControl = StopBtn
                            Case "MoveUpBtn"
                                matchedControl = MoveUpBtn
                            Case "MoveDownBtn"
                                matchedControl = MoveDownBtn
                            Case "DeleteBtn"
                                matchedControl = DeleteBtn
                            Case "ConvertProgressBar"
                                matchedControl = ConvertProgressBar
                            Case "MainImage"
                                matchedControl = MainImage
                            Case "SubTitleLab"
                                matchedControl = SubTitleLab
                            Case "SubTitlePic"
                                matchedControl = SubTitlePic
                            Case "AudioInfoLab"
                                matchedControl = AudioInfoLab
                            Case "AudioInfoPic"
                                matchedControl = AudioInfoPic
                            Case "OutNameText"
                                matchedControl = OutNameText
                            Case "ConvertStatePic"
                                matchedControl = ConvertStatePic
                            Case "AudioStreamBtn"
                                matchedControl = AudioStreamBtn
                            Case "AudioStreamPic"
                                matchedControl = AudioStreamPic
                            Case "pan_operation"
                                matchedControl = pan_operation
                            Case "labProgress"
                                matchedControl = labProgress
                        End Select

                        If matchedControl IsNot Nothing Then
                            '测试 

                            matchedControl.Location = New Point(rect.X, rect.Y)
                            matchedControl.Size = New Size(rect.Width, rect.Height)

                            ' The operation panel is right-aligned to the current row width
                            ' instead of using its Left from the file.
                            If matchedControl Is pan_operation Then
                                Dim temp As Integer = pan_operation.Left
                                pan_operation.Left = Me.Width - pan_operation.Width
                                Debug.WriteLine(String.Format("pan_operation Old:{0} New:{1}", temp, pan_operation.Left))
                            End If
                        End If
                    Next
                End If
            Next
        End Sub

        ''' <summary>
        ''' 鼠标消息钩子钩取处理
        ''' </summary>
        ''' <param name="nCode">钩子代码</param>
        ''' <param name="wParam">消息</param>
        ''' <param name="lParam">鼠标事件的结构体指针</param>
        Public Function MouseHookProc(ByVal nCode As Integer, ByVal wParam As Integer, ByVal lParam As IntPtr) As Integer
            ' Low-level mouse callback: closes the name box when a left or right press lands
            ' outside it, then passes the event along the hook chain.
            Try
                If nCode >= 0 Then
                    If wParam = WM_LBUTTONDOWN OrElse wParam = WM_RBUTTONDOWN Then
                        ' lParam points to the native mouse structure; its point is in screen
                        ' coordinates, so the text box bounds are converted to screen coordinates
                        ' before the test.
                        Dim mouseHookStruct As FuncDLL.MouseLLHookStruct = DirectCast(Marshal.PtrToStructure(lParam, GetType(FuncDLL.MouseLLHookStruct)), FuncDLL.MouseLLHookStruct)
                        Dim pt As New Point(mouseHookStruct.pt.x, mouseHookStruct.pt.y)
                        Dim region As New Rectangle(Me.PointToScreen(OutNameText.Location), OutNameText.Size)
                        ' Hiding the box fires NameText_VisibleChanged, which commits the name and
                        ' removes this hook.
                        If Not region.Contains(pt) AndAlso OutNameText.Visible Then
                            OutNameText.Visible = False
                            Thread.Sleep(10)
                        End If
                    End If
                End If

                ' The event is forwarded only while a hook handle exists and nCode is
                ' non-negative; otherwise, and after any exception, 0 is returned.
                If _hMouseHook > 0 AndAlso nCode >= 0 Then
                    Return FuncDLL.CallNextHookEx(_hMouseHook, nCode, wParam, lParam)
                Else
                    Return 0
                End If
            Catch ex As Exception
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' Reordering is done by whoever handles MoveDownItem and MoveUpItem.
        ''' </summary>
        Private Sub MoveDownBtn_Click(sender As Object, e As EventArgs) Handles MoveDownBtn.Click
            RaiseEvent MoveDownItem(Me, New EventArgs)
        End Sub

        Private Sub MoveUpBtn_Click(sender As Object, e As EventArgs) Handles MoveUpBtn.Click
            RaiseEvent MoveUpItem(Me, New EventArgs)
        End Sub

        Private Sub NameText_TextChanged(sender As Object, e As EventArgs) Handles OutNameText.TextChanged
            ' Rejects any edit that contains a character listed in invalidFileNameChars by
            ' restoring the committed name and reopening the editor.
            Dim cyc = 0
            Dim isContinue As Boolean = True
            Try
                Dim invalidFileNameChars As Char() = {Chr(92), _
                Chr(47), _
                Chr(58), _
                Chr(42), _
                Chr(63), _
                Chr(34), _
                Chr(60), _
                Chr(62), _
                Chr(124)}
                Dim tempStr = OutNameText.Text
                Dim j As Integer = 0
                ' Each character of the name is compared with every entry of the list in turn.
                While j < tempStr.Length
                    For Each c As Char In invalidFileNameChars
                        If tempStr(j) = c Then
                            Dim s = tempStr.Substring(j + 1)
                            tempStr = tempStr.Remove(j)
                            tempStr += s
                            ' Decrementing j here cancels the increment below, so the character
                            ' that slid into position j is checked next.
                            j -= 1
                            ' One hit is enough to reject the whole edit.
                            isContinue = False
                            Exit For
                        End If
                        cyc += 1
                        ' cyc counts inner and outer steps and stops the scan once it passes the
                        ' most a full pass over the name can take, so this handler cannot keep looping.
                        If cyc > (invalidFileNameChars.Length + 1) * OutNameText.Text.Length Then
                            Exit For
                        End If
                    Next
                    j += 1
                    cyc += 1
                    ' With a 10 character name the limit is (9 + 1) * 10 = 100 steps.
                    If cyc > (invalidFileNameChars.Length + 1) * OutNameText.Text.Length Then
                        Exit Try
                    End If
                End While
            Catch ex As Exception
            End Try
            If Not isContinue Then
                ' Restoring the text raises TextChanged again with the committed name before the
                ' message box appears.
                OutNameText.Text = VideoOutName
                ShowMessage.MsgBox.Show("Information", "Illegal filename.", ShowMessage.PicType.error, MessageBoxButtons.OK, False)
                OutNameText.Visible = True
                OutNameText.Focus()
                OutNameText.SelectAll()
                ' The box is reopened with the text selected and the hook reinstalled so an
                ' outside click can close it again.
                SetHook()
            End If
        End Sub

        Private Sub NameText_VisibleChanged(sender As Object, e As EventArgs) Handles OutNameText.VisibleChanged
            ' Committing happens only when the box becomes hidden, whether by the mouse hook,
            ' Enter or losing focus.
            If Not OutNameText.Visible Then
                Try
                    If TypeOf Me.Parent Is PlayListView Then
                        Dim result As Boolean = True

                        ' A blank or whitespace-only name is discarded and the old name kept.
                        If result AndAlso Not String.IsNullOrEmpty(OutNameText.Text.Trim()) Then
                            VideoOutName = OutNameText.Text
                            ' For a split sub-item, the parent's time range at the same index as
                            ' this item in GroupSubItems receives the new output name, so both
                            ' lists must stay in the same order.
                            If Me.GroupParentItem IsNot Nothing Then
                                Dim indexP As Integer = Me.GroupParentItem.GroupSubItems.IndexOf(Me)
                                Dim ct As VideoTimespan = Me.GroupParentItem._mediaTimespans(indexP)
                                ct.OutName = _videoName
                                Me.GroupParentItem._mediaTimespans(indexP) = ct
                            End If
                        End If
                    End If
                    Me.Focus()
                Finally
                    ' The hook is removed in every case, even if committing threw.
                    If _hMouseHook <> 0 Then
                        FuncDLL.UnhookWindowsHookEx(_hMouseHook)
                        _hMouseHook = 0
                    End If
                End Try
            End If
        End Sub

        Private Sub OutNameLab_MouseDown(sender As Object, e As MouseEventArgs) Handles OutNameLab.MouseDown
            ' Renaming is allowed only in the DEFAULT state, so names cannot change while queued
            ' or converting.
            If ConvertState = ConvertStates.DEFAULT Then
                ' The row first receives a left-button-down message, the same as a click on its
                ' background.
                FuncDLL.SendMessage(Me.Handle, PlayListItem.WM_LBUTTONDOWN, 1, IntPtr.Zero)
                OutNameText.Text = VideoOutName
                OutNameText.Visible = True
                OutNameText.Focus()
                OutNameText.SelectAll()
                SetHook()
            End If
        End Sub

        Private Sub OutNameText_KeyDown(sender As Object, e As KeyEventArgs)
            ' Enter moves focus to the main image so the box loses focus and the Leave fallback
            ' can close it.
            If e.KeyCode = Keys.Enter Then
                MainImage.Focus()
            End If
        End Sub

        Private Sub OutNameText_Leave(sender As Object, e As EventArgs)
            ' Leave closes the box only when no hook is active; it is attached by SetHook when
            ' hooking fails.
            If OutNameText.Visible AndAlso _hMouseHook <= 0 Then
                OutNameText.Visible = False
            End If
        End Sub

        ''' <summary>
        ''' Switches the row's controls for the new state; oldState lets some cases behave
        ''' differently when leaving CONVERTING.
        ''' </summary>
        Private Sub PlayListItem_ConvertStateChanged(sender As Object, oldState As ConvertStates)
            Select Case ConvertState
                Case ConvertStates.DEFAULT
                    FileTimePic.Visible = True
                    ' Back to DEFAULT restores the info labels, hides progress and status, stops
                    ' polling and redraws the background, which now includes the operation panel
                    ' if no conversion is running.
                    ViewSizePic.Visible = (Not (_itemConfigInfo.ConvertOptionInfo.video_disable = 1))
                    ViewSizeLab.Visible = ViewSizePic.Visible
                    FileTimeLab.Visible = True
                    ConvertTypeBtn.Visible = True

                    AudioStreamBtn.Visible = True
                    AudioStreamPic.Visible = AudioStreamBtn.Visible

                    StopBtn.Visible = False
                    StopBtn.BtnState = False
                    ConvertProgressBar.Visible = False
                    labProgress.Visible = False
                    ConvertStatePic.Visible = False
                    If timerConverter IsNot Nothing Then
                        timerConverter.Stop()
                    End If
                    MainImage.Image = GetBackImage()
                    Exit Select
                Case ConvertStates.ALLOWCONVERT
                    ' Queuing hides the info labels and shows stop and progress, unless the row
                    ' comes back from CONVERTING where that layout is already in place; the bar is
                    ' reset to zero either way.
                    If oldState <> ConvertStates.CONVERTING Then
                        ConvertTypeBtn.Visible = False
                        SubTitleLab.Visible = ConvertTypeBtn.Visible
                        ViewSizeLab.Visible = SubTitleLab.Visible
                        FileTimeLab.Visible = ViewSizeLab.Visible
                        SubTitlePic.Visible = FileTimeLab.Visible
                        ViewSizePic.Visible = SubTitlePic.Visible
                        FileTimePic.Visible = ViewSizePic.Visible

                        AudioStreamBtn.Visible = FileTimePic.Visible
                        AudioStreamPic.Visible = AudioStreamBtn.Visible

                        StopBtn.Visible = True
                        ConvertProgressBar.Visible = True

                        DisplayStatusChange(False)
                        MainImage.Image = GetBackImage()
                    End If
                    ConvertProgressBar.Value = 0
                    labProgress.Visible = False
                    Exit Select
                Case ConvertStates.CONVERTING
                    labProgress.Text = "0%"
                    labProgress.Visible = True
                    ' Entering CONVERTING sets the bar maximum and starts a fresh timer that polls
                    ' progress every 1200 ms.
                    ConvertProgressBar.MaxValue = ConverterManager.GetConvertProgressMax()
                    timerConverter = New System.Timers.Timer
                    AddHandler timerConverter.Elapsed, AddressOf timerConverter_Elapsed
                    timerConverter.Interval = 1200
                    timerConverter.Start()
                    Exit Select
                Case ConvertStates.FORBIDDEN
                    ' Stopping a running row sets ConverterManager.FunctionIdens to 0 and stops
                    ' polling; stopping a queued row only hides the percentage.
                    If oldState = ConvertStates.CONVERTING Then
                        ConverterManager.FunctionIdens = 0
                        If timerConverter IsNot Nothing Then
                            timerConverter.Stop()
                        End If
                    End If
                    labProgress.Visible = False
                    Exit Select
                Case ConvertStates.SUCCESS
                    ' Success fills the bar to its maximum and shows the parent's success image if
                    ' one is set.
                    ConvertProgressBar.Value = ConvertProgressBar.MaxValue
                    StopBtn.Visible = False
                    If timerConverter IsNot Nothing Then
                        timerConverter.Stop()
                    End If

                    Dim parentView = TryCast(Me.Parent, PlayListView)
                    If parentView IsNot Nothing AndAlso parentView.ListItemsConvertStateSuccessImage IsNot Nothing Then
                        ConvertStatePic.Image = parentView.ListItemsConvertStateSuccessImage
                        ConvertStatePic.Visible = True
                    End If
                    labProgress.Visible = False
                    Exit Select
                ' Failure stops polling and shows the parent's failure image if one is set.
                Case ConvertStates.FAILED
                    StopBtn.Visible = False
                    If timerConverter IsNot Nothing Then
                        timerConverter.Stop()
                    End If

                    Dim parentView = TryCast(Me.Parent, PlayListView)
                    If parentView IsNot Nothing AndAlso parentView.ListItemsConvertStateFailedImage IsNot Nothing Then
                        ConvertStatePic.Image = parentView.ListItemsConvertStateFailedImage
                        ConvertStatePic.Visible = True
                    End If
                    labProgress.Visible = False
                    Exit Select
            End Select
        End Sub

        Private Sub PlayListItem_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            MainImage.ImeMode = ImeMode.Inherit

            ' The info controls are moved onto MainImage so their transparent backgrounds show the
            ' composed row image instead of the user control.
            OutNamePic.Parent = MainImage
            OutNameLab.Parent = MainImage
            FileTimePic.Parent = MainImage
            FileTimeLab.Parent = MainImage
            ViewSizePic.Parent = MainImage
            ViewSizeLab.Parent = MainImage
            AudioInfoLab.Parent = MainImage
            AudioInfoPic.Parent = MainImage
            AudioInfoLab.Parent = MainImage
            SubTitleLab.Parent = MainImage
            labProgress.Parent = MainImage
            SubTitlePic.Parent = MainImage
            ThumbnailPic.Parent = MainImage
            AudioStreamPic.Parent = MainImage

            AudioStreamPic.BackColor = Color.Transparent
            AudioStreamBtn.Parent = MainImage
            AudioStreamBtn.BackColor = Color.Transparent
            ConvertTypeBtn.Visible = True
            ConvertTypeBtn.BackColor = Color.Transparent

            ' The progress bar, label and name box are also placed on MainImage and brought to the
            ' front so they draw over the other info controls.
            ConvertProgressBar.Parent = MainImage
            OutNameText.Parent = MainImage
            OutNameText.BringToFront()
            MainImage.Width = Me.Width
            pan_operation.Parent = MainImage
            ConvertProgressBar.BringToFront()
            labProgress.BringToFront()

            ' Mouse handlers are registered after reparenting so the recursion reaches the
            ' controls now under MainImage.
            RegistMouseDownEvent(Me)
        End Sub


        Private Sub PlayListItem_ParentChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.ParentChanged
            ' Runs on every parent change; skin colours and images are copied only when the new
            ' parent is a PlayListView.
            Dim parentView = TryCast(Me.Parent, PlayListView)
            '跟随父窗体更新颜色
            If parentView IsNot Nothing Then
                toolTip.SetToolTip(ThumbnailPic, VideoOutName)
                Me.BackgroundImage = parentView.BackgroundImage
                MainImage.BackColor = Color.Transparent
                ViewSizeLab.ForeColor = parentView.ForeColor
                FileTimeLab.ForeColor = ViewSizeLab.ForeColor
                OutNameLab.ForeColor = FileTimeLab.ForeColor
                labProgress.ForeColor = OutNameLab.ForeColor

                AudioStreamPic.Image = parentView.ListItemsAudioStreamImage
                OutNamePic.Image = parentView.ListItemsOutNameImage
                FileTimePic.Image = parentView.ListItemsFileTimeImage
                ViewSizePic.Image = parentView.ListItemsViewSizeImage
                AudioInfoPic.Image = parentView.ListItemsAudioInfoImage
                SubTitlePic.Image = parentView.ListItemsSubTitleImage
                ConvertProgressBar.ProgressBackImage = parentView.ListItemsProgressBackImage
                ConvertProgressBar.ForeImage = parentView.ListItemsProgressForeImage

                ' Each skinned button takes its normal, hover, pressed and disabled images from
                ' the matching set on the parent; StopBtn also gets a second set for its other
                ' state.
                AudioStreamBtn.MouNormal = parentView.ListItemsAudioStreamBtnImage.Normal
                AudioStreamBtn.MouMouseOn = parentView.ListItemsAudioStreamBtnImage.MouseOn
                AudioStreamBtn.MouMouseDown = parentView.ListItemsAudioStreamBtnImage.MouseDown
                AudioStreamBtn.MouDisabled = parentView.ListItemsAudioStreamBtnImage.Disabled
                AudioStreamBtn.ShowCaption = True

                MoveDownBtn.MouNormal = parentView.ListItemsMoveDownBtnImage.Normal
                MoveDownBtn.MouMouseOn = parentView.ListItemsMoveDownBtnImage.MouseOn
                MoveDownBtn.MouMouseDown = parentView.ListItemsMoveDownBtnImage.MouseDown
                MoveDownBtn.MouDisabled = parentView.ListItemsMoveDownBtnImage.Disabled
                MoveDownBtn.ShowCaption = False

                MoveUpBtn.MouNormal = parentView.ListItemsMoveUpBtnImage.Normal
                MoveUpBtn.MouMouseOn = parentView.ListItemsMoveUpBtnImage.MouseOn
                MoveUpBtn.MouMouseDown = parentView.ListItemsMoveUpBtnImage.MouseDown
                MoveUpBtn.MouDisabled = parentView.ListItemsMoveUpBtnImage.Disabled
                MoveUpBtn.ShowCaption = False

                DeleteBtn.MouNormal = parentView.ListItemsDeleteBtnImage.Normal
                DeleteBtn.MouMouseOn = parentView.ListItemsDeleteBtnImage.MouseOn
                DeleteBtn.MouMouseDown = parentView.ListItemsDeleteBtnImage.MouseDown
                DeleteBtn.MouDisabled = parentView.ListItemsDeleteBtnImage.Disabled
                DeleteBtn.ShowCaption = False

                StopBtn.MouNormal = parentView.ListItemsStopBtnImage.Normal
                StopBtn.MouMouseOn = parentView.ListItemsStopBtnImage.MouseOn
                StopBtn.MouMouseDown = parentView.ListItemsStopBtnImage.MouseDown
                StopBtn.MouDisabled = parentView.ListItemsStopBtnImage.Disabled
                StopBtn.MouNormalB = parentView.ListItemsStopBtnImageB.Normal
                StopBtn.MouMouseOnB = parentView.ListItemsStopBtnImageB.MouseOn
                StopBtn.MouMouseDownB = parentView.ListItemsStopBtnImageB.MouseDown
                StopBtn.MouDisabledB = parentView.ListItemsStopBtnImageB.Disabled
                StopBtn.ShowCaption = False

                ' A default video or audio thumbnail is used only when no thumbnail was loaded
                ' yet.
                If ThumbnailPic.Image Is Nothing Then
                    ThumbnailPic.Image = If(VideoPlay.IsVideo(Me.ItemConfigInfo.MediaItemInfo.FileName), PlayListView.ListItemsThumbnailVideo, PlayListView.ListItemsThumbnailAudio)
                End If
                SetConvertTypeSelectBtnImage()

                ' Keeps the convert type button at a fixed distance from the delete button: with
                ' DeleteBtn at 400 and ConvertTypeBtn at 300, moving DeleteBtn to 450 puts
                ' ConvertTypeBtn at 350.
                Dim offset As Integer = DeleteBtn.Left - ConvertTypeBtn.Left
                AddHandler DeleteBtn.LocationChanged, Sub(sender1, e1)
                                                          ConvertTypeBtn.Left = DeleteBtn.Left - offset
                                                      End Sub
            End If
        End Sub

        Private Sub PlayListItem_SizeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.SizeChanged
            '测试
            Me.Height = MainImage.Height
            ' The previous background is disposed only after the new one is assigned, so MainImage
            ' never points at a disposed image.
            Dim oldBackImage = MainImage.Image
            MainImage.Image = GetBackImage()
            If oldBackImage IsNot Nothing Then
                oldBackImage.Dispose()
            End If
            ' The operation panel stays pinned to the right edge after a resize.
            pan_operation.Left = Me.Width - pan_operation.Width
        End Sub

        ''' <summary>
        ''' 将显示的控件都设置单击事件触发前端消片, 使用户不能播放视频的情况下, 可响应鼠标点击
        ''' </summary>
        Private Sub RegistMouseDownEvent(ByVal con As Control)
            ' Child presses are forwarded to the row, except on the name label and the buttons,
            ' which keep their own behaviour; recursion only continues into forwarded controls.
            For Each c As Control In con.Controls
                If c.Name <> "OutNameLab" AndAlso c.Name <> "StopBtn" AndAlso _
                    c.Name <> "ConvertTypeBtn" AndAlso c.Name <> "MoveDownBtn" AndAlso _
                    c.Name <> "MoveUpBtn" AndAlso c.Name <> "DeleteBtn" AndAlso c.Name <> "AudioStreamBtn" Then

                    AddHandler c.MouseDown, AddressOf ChildControl_MouseDown

                    If c.Controls.Count > 0 Then
                        RegistMouseDownEvent(c)
                    End If
                End If
                ' Enter and leave counting is attached to every child visited, including the
                ' excluded buttons, so hovering a button still counts as inside the row.
                AddHandler c.MouseEnter, AddressOf ChildControl_MouseEnter

                AddHandler c.MouseLeave, AddressOf ChildControl_MouseLeave
            Next
        End Sub

        Private Sub ChildControl_MouseDown(sender As Object, e As MouseEventArgs)
            ' Posts a left-button-down to the row itself so a press on a child is treated like a
            ' press on the row.
            FuncDLL.SendMessage(Me.Handle, PlayListItem.WM_LBUTTONDOWN, 1, IntPtr.Zero)
        End Sub

        Private Sub ChildControl_MouseEnter(sender As Object, e As EventArgs)
            ' Enter raises the hover count at once, while leave lowers it later, so moving between
            ' children never drops it to zero.
            IsMouseEntered += 1
        End Sub

        Private Sub ChildControl_MouseLeave(sender As Object, e As EventArgs)
            ' Each leave gets its own one-shot 50 ms timer: moving from A to B gives 1, then 2 on
            ' entering B, then 1 when A's timer fires, so the buttons stay shown.
            Dim temp As New System.Windows.Forms.Timer
            AddHandler temp.Tick, Sub(senderTemp, eTemp)
                                      LeaveTimer_Tick(senderTemp, eTemp, temp)
                                  End Sub
            temp.Interval = 50
            temp.Start()
        End Sub

        Private Sub LeaveTimer_Tick(senderTemp As Object, eTemp As EventArgs, leaveTimer As System.Windows.Forms.Timer)
            Dim temp As System.Windows.Forms.Timer = TryCast(senderTemp, System.Windows.Forms.Timer)
            ' The timer is stopped and disposed on its first tick, so every leave lowers the count
            ' exactly once.
            If leaveTimer IsNot Nothing Then
                leaveTimer.Stop()
                leaveTimer.Dispose()
            End If
            IsMouseEntered -= 1
        End Sub

        ''' <summary>
        ''' 设置多音轨
        ''' </summary>
        ''' <param name="streams">音轨信息集合, key:索引;value:信息</param>
        ''' <param name="selectedIndex">选中的索引(从0开始)</param>
        Public Sub SetAudioStreamArr(ByVal streams As Dictionary(Of Integer, String), ByVal selectedIndex As Integer)
            ' Fills the audio track menu from stream key and description pairs; an empty or
            ' Nothing dictionary adds no entries.
            If streams IsNot Nothing AndAlso streams.Count > 0 Then
                ' If audio is already disabled the mute entry is preselected instead of
                ' selectedIndex.
                If ItemConfigInfo.MediaItemInfo.AudioDisable = 1 Then
                    selectedIndex = -1
                End If

                ' The mute entry with key -1 exists only for video files and is listed first.
                If VideoPlay.IsVideo(ItemConfigInfo.MediaItemInfo.FileName) Then
                    ''选项静音
                    AddToolStripMenuItem("mute", selectedIndex, -1)
                End If

                For Each item As Integer In streams.Keys
                    AddToolStripMenuItem(streams(item), selectedIndex, item)
                Next
            End If
        End Sub


        ''' <summary>
        ''' 设置转换type选择按钮图片
        ''' </summary>
        Private Sub SetConvertTypeSelectBtnImage()
            ' Builds the three convert type button images from the profile icon; nothing changes
            ' until an icon has been loaded.
            If _convertTypeImage IsNot Nothing Then
                Dim mouNormal As New Bitmap(ConvertTypeBtn.Width, ConvertTypeBtn.Height)
                Dim mouOn As New Bitmap(ConvertTypeBtn.Width, ConvertTypeBtn.Height)
                Dim mouDown As New Bitmap(ConvertTypeBtn.Width, ConvertTypeBtn.Height)

                ' The icon is centred: a 40 by 30 button with a 24 by 24 icon draws at (8, 3).
                Dim g As Graphics = Graphics.FromImage(mouNormal)
                ' 居中绘制
                g.DrawImage(_convertTypeImage, (mouNormal.Width - _convertTypeImage.Width) \ 2, (mouNormal.Height - _convertTypeImage.Height) \ 2)
                g.Dispose()
                ConvertTypeBtn.MouNormal = mouNormal

                Dim g1 As Graphics = Graphics.FromImage(mouOn)
                Dim g2 As Graphics = Graphics.FromImage(mouDown)
                Dim parentView = TryCast(Me.Parent, PlayListView)

                ' Hover and pressed backgrounds come from the parent and are drawn only when both
                ' images exist; otherwise those states show the icon on a blank bitmap.
                If parentView IsNot Nothing AndAlso parentView.ListItemsConvertTypeMouseDownImage IsNot Nothing AndAlso _
                    parentView.ListItemsConvertTypeMouseOnImage IsNot Nothing Then
                    g1.DrawImage(parentView.ListItemsConvertTypeMouseOnImage, 0, 0)
                    g2.DrawImage(parentView.ListItemsConvertTypeMouseDownImage, 0, 0)
                End If
                g1.DrawImage(_convertTypeImage, (mouOn.Width - _convertTypeImage.Width) \ 2, (mouOn.Height - _convertTypeImage.Height) \ 2)
                ' The pressed image shifts the icon one pixel right and down, giving (9, 4) in the
                ' same example.
                g2.DrawImage(_convertTypeImage, (mouDown.Width - _convertTypeImage.Width) \ 2 + 1, (mouDown.Height - _convertTypeImage.Height) \ 2 + 1)
                g1.Dispose()
                g2.Dispose()

                ConvertTypeBtn.MouMouseOn = mouOn
                ConvertTypeBtn.MouMouseDown = mouDown
            End If
        End Sub

        Private Sub SetHook()
            ' Installing twice is avoided; a positive handle means the hook is already active.
            If _hMouseHook > 0 Then
                Return
            End If
            _mouseHookProcedure = AddressOf MouseHookProc
            ' A global low-level mouse hook is requested; a zero or negative handle means it
            ' failed.
            _hMouseHook = FuncDLL.SetWindowsHookEx(PlayListItem.WH_MOUSE_LL, PlayListItem._mouseHookProcedure, IntPtr.Zero, 0)

            ' Without a hook, Enter and focus loss are used instead to close the name box.
            If _hMouseHook <= 0 Then
                AddHandler OutNameText.KeyDown, AddressOf OutNameText_KeyDown
                AddHandler OutNameText.Leave, AddressOf OutNameText_Leave
            End If
        End Sub

        Private Sub setProgress(ByVal now As Long, ByVal sum As Long)
            ' Called from the System.Timers thread pool, so the update is posted to the UI thread
            ' with BeginInvoke.
            If Me.InvokeRequired Then
                Dim cb As New System.Action(Of Long, Long)(AddressOf setProgress)
                Me.BeginInvoke(cb, now, sum)
            Else
                ' Integer percentage: now 450 of 1200 gives 45000 \ 1200 = 37%; sum must not be
                ' zero since integer division by zero throws.
                labProgress.Text = String.Format("{0}%", now * 100L \ sum)
                ConvertProgressBar.Value = now
            End If
        End Sub

        Private Sub StopBtn_Click(sender As Object, e As EventArgs) Handles StopBtn.Click
            ' The stop button toggles between not converting (FORBIDDEN) and queued (ALLOWCONVERT)
            ' based on its current state.
            If StopBtn.BtnState Then
                ConvertState = ConvertStates.FORBIDDEN
            Else
                ConvertState = ConvertStates.ALLOWCONVERT
            End If
        End Sub

        ''' <summary>
        ''' 定时刷新进度
        ''' </summary>
        Private Sub timerConverter_Elapsed(ByVal sender As Object, ByVal e As ElapsedEventArgs)
            ' Progress and maximum are both read from ConverterManager on every tick.
            Dim now = ConverterManager.GetConvertProgress()
            Dim sum = ConverterManager.GetConvertProgressMax()
            setProgress(now, sum)
        End Sub

        Public Property ConverterTypeId() As Integer

            Get
                Return _converterTypeId
            End Get

            Set(ByVal value As Integer)
                ' Options are rebuilt only when the id changes; the new id is kept even if loading
                ' fails, and the error is shown in a message box.
                If value <> _converterTypeId Then
                    _converterTypeId = value
                    Try
                        GetOptionsById(_converterTypeId)
                    Catch ex As Exception
                        MessageBox.Show("Failed to obtain information." & vbLf & ex.Message)
                    End Try
                End If
            End Set
        End Property

        Public Property ConvertState() As ConvertStates
            Get
                Return Me._convertState
            End Get

            Set(value As ConvertStates)
                ' The event fires only on a real change and passes the previous state, so handlers
                ' compare old and new.
                If value <> _convertState Then
                    Dim oldState = _convertState
                    _convertState = value
                    RaiseEvent ConvertStateChanged(Me, oldState)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Split relationship: a sub-item points to its parent here, and its position in the
        ''' parent's GroupSubItems selects the matching entry of the parent's time ranges.
        ''' </summary>
        Public Property GroupParentItem() As PlayListItem
            Get
                Return _groupParentItem
            End Get

            Set(value As PlayListItem)
                _groupParentItem = value
            End Set
        End Property

        Public Property GroupSubItems() As List(Of PlayListItem)
            Get
                Return _groupSubItems
            End Get

            Set(value As List(Of PlayListItem))
                _groupSubItems = value
            End Set
        End Property

        ''' <summary>
        ''' 获取或设置是否被鼠标进入准
        ''' </summary>
        Public Property IsMouseEntered() As Integer
            Get
                Return _isMouseEntered
            End Get

            Set(value As Integer)
                ' Buttons follow the hover count only in DEFAULT state; during conversion the
                ' count still changes but the buttons stay as they are.
                _isMouseEntered = value
                Dim _display As Boolean = (_isMouseEntered > 0)
                If Me.ConvertState = ConvertStates.DEFAULT Then
                    DisplayStatusChange(_display)
                End If
            End Set
        End Property

        Public Property ItemConfigInfo() As ItemConfigInfo
            Get
                Return _itemConfigInfo
            End Get
            Set(value As ItemConfigInfo)
                ' Handlers attached in the constructor remain on the original object; this setter
                ' attaches none to the new value.
                _itemConfigInfo = value
            End Set
        End Property

        Public Property Selected() As Boolean
            Get
                Return _selected
            End Get

            Set(value As Boolean)
                ' Becoming selected notifies the parent with a synthetic left click; both
                ' selecting and deselecting redraw the background to switch between the two halves
                ' of the skin image.
                If value <> _selected Then
                    _selected = value
                    Dim parentView As PlayListView = TryCast(Me.Parent, PlayListView)
                    If parentView IsNot Nothing Then
                        If value Then
                            parentView.listItem_Click(Me, New MouseEventArgs(MouseButtons.Left, 0, 0, 0, 0))
                        End If
                        MainImage.Image = GetBackImage()
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' 缩略图路径
        ''' </summary>
        Public Property ThumbnailImagePath() As String
            Get
                Return _thumbnailImagePath
            End Get

            Set(value As String)
                ' The path is stored even when the file is missing or cannot be loaded; the
                ' thumbnail then stays unchanged.
                Me._thumbnailImagePath = value
                Dim bmp As Bitmap = Nothing
                Try
                    If File.Exists(ThumbnailImagePath) Then
                        ' Backslashes are normalised to the platform directory separator before
                        ' loading.
                        bmp = New Bitmap(ThumbnailImagePath.Replace("\"c, IO.Path.DirectorySeparatorChar))
                    End If
                Catch ex As Exception
                    MessageBox.Show("Failed to create image." & vbLf & ex.Message)
                End Try

                If bmp IsNot Nothing Then
                    Dim GetThumbnailImageAbort As New Image.GetThumbnailImageAbort(AddressOf StopGet)
                    ' The thumbnail is scaled to the picture box size, and the full-size bitmap is
                    ' disposed once the copy is made.
                    Dim img = CType(bmp.GetThumbnailImage(ThumbnailPic.Width, ThumbnailPic.Height, GetThumbnailImageAbort, IntPtr.Zero), Image)
                    ' The previous thumbnail is disposed before being replaced.
                    If ThumbnailPic.Image IsNot Nothing Then
                        ThumbnailPic.Image.Dispose()
                    End If
                    ThumbnailPic.Image = img

                    bmp.Dispose()
                    bmp = Nothing
                End If
            End Set
        End Property

        ''' <summary>
        ''' Abort callback required by GetThumbnailImage; returning False never cancels.
        ''' </summary>
        Private Function StopGet() As Boolean
            Return False
        End Function

        ''' <summary>
        ''' 文件名
        ''' </summary>
        Public Property VideoOutName() As String
            Get
                Return _videoName
            End Get

            Set(value As String)
                ' Sets the full name, then cuts the label text one character at a time until the
                ' label is no wider than the name box minus 20 pixels; this relies on the label
                ' resizing with its text.
                _videoName = value
                OutNameLab.Text = _videoName

                While OutNameLab.Width > OutNameText.Width - 20
                    OutNameLab.Text = OutNameLab.Text.Substring(0, OutNameLab.Text.Length - 1)
                End While
            End Set
        End Property

#Region "事件"
        ''' <summary>
        ''' Carries the previous state; the new one is read from the sender's ConvertState.
        ''' </summary>
        Public Delegate Sub StateChangeHandler(sender As Object, oldState As ConvertStates)

        Public Event ConvertStateChanged As StateChangeHandler

        Public Event DeleteItem As EventHandler

        Public Event MoveDownItem As EventHandler
        Public Event MoveUpItem As EventHandler
#End Region
    End Class

End Namespace
