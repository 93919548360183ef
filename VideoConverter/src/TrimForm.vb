' Lets the user cut each top-level playlist item into named time segments while previewing it,
' then returns those segments to the caller. ShowDialog builds two parallel lists, _items and
' _trimInfo, and the preview strip ImgPreList picks which entry is being edited while
' TrimItemsListView picks the span inside it. The drag handles, the step OK buttons and the
' take-from-playback buttons all go through SetTimespan, which checks, renames and stores the
' span. SetTimespan then calls UpdateControlData to move the handles and refresh the list row and
' the pending-time labels. The shared VideoPlay.VideoPlayer is bound to this form's progress bar
' on load, and its state changes decide which editing buttons are enabled.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.IO
Imports VideoConverter.CustContrls
Imports VideoConverter.Controls
Namespace VideoConverter
Public Class TrimForm
#Region "页面声明"
    ''' <summary>
    ''' Pending end time that the end up/down buttons edit and the end label shows; it is only
    ''' written into the span when the end OK button is pressed.
    ''' </summary>
    Private _endTimeForSetTemp As Long
    Private _isMouseDownSetTimeBtn As Boolean
    ''' <summary>
    ''' Parallel to _trimInfo: entry i of both lists belongs to preview image i, so both are always
    ''' indexed with ImgPreList.SelectedIndex.
    ''' </summary>
    Private _items As List(Of PlayListItem)
    ''' <summary>
    ''' Last time computed while a handle is dragged; on mouse up the player seeks there if it is
    ''' playing.
    ''' </summary>
    Private _lastTimeForDrag As Long
    ''' <summary>
    ''' X position of the cursor inside the pressed handle at mouse down, used as the reference for
    ''' the drag offset.
    ''' </summary>
    Private _mouseLocationXSetTimeBtn As Integer
    Private _startTimeForSetTemp As Long
    ''' <summary>
    ''' Each entry's ItemTimespans is indexed by TrimItemsListView.SelectedIndex, so the list view
    ''' rows and the spans must stay in the same order.
    ''' </summary>
    Private _trimInfo As List(Of TrimInfo)
    Private Const MSG_RENDER_END As Integer = &H7EA
    Private Const WM_SIZE As Integer = 5
#End Region

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        FormStyleFunc.LoadSkinInfo(Me)

        ' Controls are made children of MainImage so that their Transparent backgrounds show the
        ' image behind them rather than the form.
        Me.TitleLab.Parent = Me.MainImage
        Me.ExitBtn.Parent = Me.MainImage
        Me.ImgPreList.Parent = Me.MainImage
        Me.play_Bar.Parent = Me.MainImage
        Me.OkBtn.Parent = Me.MainImage

        Me.PlayBtn.Parent = Me.MainImage
        Me.StopBtn.Parent = Me.MainImage
        Me.PlayClipBtn.Parent = Me.MainImage
        Me.SetStartTimeByPlayBtn.Parent = Me.MainImage

        Me.SetEndTimeByPlayBtn.Parent = Me.MainImage
        Me.AddClipBtn.Parent = Me.MainImage
        Me.DelClipBtn.Parent = Me.MainImage
        Me.MoveStartTimeBtn.Parent = Me.MainImage

        Me.MoveEndTimeBtn.Parent = Me.MainImage
        Me.play_Bar.Parent = Me.MainImage
        Me.mergeFilesCheck.Parent = Me.MainImage
        Me.TrimNumLab.Parent = Me.MainImage

        Me.TrimItemsListView.Parent = Me.MainImage
        Me.SetStartTimeLab.Parent = Me.MainImage
        Me.SetEndTimeLab.Parent = Me.MainImage
        Me.ShowStartTimePic.Parent = Me.MainImage

        Me.ShowEndTimePic.Parent = Me.MainImage
        Me.SetStartTimeUpBtn.Parent = Me.MainImage
        Me.SetStartTimeDownBtn.Parent = Me.MainImage
        Me.SetEndTimeUpBtn.Parent = Me.MainImage

        Me.SetEndTimeDownBtn.Parent = Me.MainImage
        Me.SetStartTimeOkBtn.Parent = Me.MainImage
        Me.SetEndTimeOkBtn.Parent = Me.MainImage
        ' The time labels sit inside their own picture boxes, not directly on MainImage.
        Me.ShowStartTimeLab.Parent = Me.ShowStartTimePic

        Me.ShowEndTimeLab.Parent = Me.ShowEndTimePic
        Me.TitleNameLab.Parent = Me.MainImage
        Me.TitleStartTimeLab.Parent = Me.MainImage
        Me.TitleEndTimeLab.Parent = Me.MainImage

        Me.TitleTimeLangthLab.Parent = Me.MainImage

        Me.ImgPreList.BackColor = Color.Transparent

        AddHandler Me.TitleLab.TextChanged, New EventHandler(AddressOf Me.TitleLab_TextChanged)
        ' The title is centred again whenever its text, font, size or parent size changes;
        ' ParentChanged also hooks the SizeChanged event of the new parent.
        AddHandler Me.TitleLab.ParentChanged, New EventHandler(AddressOf Me.TitleLab_ParentChanged)
        AddHandler Me.TitleLab.Parent.SizeChanged, New EventHandler(AddressOf Me.TitleLab_TextChanged)
        AddHandler Me.TitleLab.FontChanged, New EventHandler(AddressOf Me.TitleLab_TextChanged)
        AddHandler Me.TitleLab.SizeChanged, New EventHandler(AddressOf Me.TitleLab_TextChanged)

        AddHandler ImgPreList.SelectedChanged, AddressOf ImgPreList_SelectedChanged
    End Sub

    Private Sub AddClipBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddClipBtn.Click
        Dim clipIndex As Integer = Me.TrimItemsListView.SelectedIndex
        Dim _startTime As Long = 0
        Dim _endTime As Long = Me.TrimItemsListView.MediaLength
        Dim _fileName As String = CreateLegitimateName()
        ' The new span covers the whole media length and is saved, and it is added to both the
        ' stored spans and the list view so their indices stay aligned.
        Me._trimInfo(ImgPreList.SelectedIndex).ItemTimespans.Add(New VideoTimespan(_startTime, _endTime, _fileName))
        Me.TrimItemsListView.AddItem(_fileName, _startTime, _endTime, True)
        Me.TrimNumLab.Text = "Clip:" & Me.TrimItemsListView.Count & " Segments(Total)"

    End Sub

    ''' <summary>
    ''' The end is accepted only if it is within MediaLength and more than 1,000,000 after the
    ''' pending start; with a start of 2,000,000, an end of 3,000,000 is rejected and 3,000,001 is
    ''' accepted.
    ''' </summary>
    Private Function CheckEndTime(ByVal endTime As Long) As Boolean
        If endTime > Me.TrimItemsListView.MediaLength Then
            Return False
        End If
        If endTime <= Me.StartTimeForSetTemp + 1000000 Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' The start is accepted only if it is not negative and is more than 1,000,000 before the
    ''' pending end; with an end of 10,000,000, the largest accepted start is 8,999,999.
    ''' </summary>
    Private Function CheckStartTime(ByVal startTime As Long) As Boolean
        If startTime < 0 Then
            Return False
        End If
        If startTime >= Me.EndTimeForSetTemp - 1000000 Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Tries VideoOutName plus "_segment01", then "_segment02" and so on, and returns the first
    ''' name that no span of the selected item already uses. The d2 format pads to two digits only,
    ''' so 100 gives "_segment100". The loop always ends because the number of spans is finite.
    ''' </summary>
    Private Function CreateLegitimateName() As String
        Dim i As Integer = 0
        Dim candidate As String = ""
        Dim flag As Boolean
        Do
            i += 1
            flag = False
            candidate = _items(Me.ImgPreList.SelectedIndex).VideoOutName & String.Format("_segment{0:d2}", i)
            For Each vt As VideoTimespan In _trimInfo(Me.ImgPreList.SelectedIndex).ItemTimespans
                If vt.OutName = candidate Then
                    flag = True
                    Exit For
                End If
            Next
        Loop Until Not flag
        Return candidate
    End Function

    Protected Overrides Sub DefWndProc(ByRef m As Message)
        Select Case m.Msg
            ' When WParam is 0 the form is hidden and StartTimer fades it back in.
            Case WM_SIZE
                If (m.WParam.ToInt32 = 0) Then
                    Me.Opacity = 0
                    Me.StartTimer.Enabled = True
                End If
            Case MSG_RENDER_END
                ' Marking the player Finished leads to the Finished case in
                ' VideoPlayer_PlayStateChanged, which seeks back to the start of the selected
                ' clip.
                VideoPlay.VideoPlayer.PlayState = VideoPlay.PlayerState.Finished
        End Select
        MyBase.DefWndProc(m)
    End Sub

    Private Sub DelClipBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DelClipBtn.Click
        ' The last remaining clip is never removed; it is reset to cover the whole media instead.
        If (Me.TrimItemsListView.Count = 1) Then
            Dim startTime As Long = 0
            Dim endTime As Long = Me.TrimItemsListView.MediaLength
            Me.SetTimespan(startTime, endTime)
        Else
            If (Me.TrimItemsListView.Count > 1) Then

                ' The span stays in ItemTimespans with IsSave cleared instead of being removed.
                ' Writing the copy back is what makes the change stick if VideoTimespan is a
                ' structure, because indexing a List returns a copy of a structure.
                Dim ts As VideoTimespan = Me._trimInfo(Me.ImgPreList.SelectedIndex).ItemTimespans(Me.TrimItemsListView.SelectedIndex)
                ts.IsSave = False
                Me._trimInfo(Me.ImgPreList.SelectedIndex).ItemTimespans(Me.TrimItemsListView.SelectedIndex) = ts

                Me.TrimItemsListView.DeleteItem()

            End If
        End If
        Me.TrimNumLab.Text = "Clip:" & Me.TrimItemsListView.Count & " Segments(Total)"
    End Sub

    Private Sub ExitBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExitBtn.Click
        Me.DialogResult = DialogResult.Cancel

    End Sub

    Private Sub ImgPreList_SelectedChanged(ByVal sender As Object, ByVal e As EventArgs)
        If ImgPreList.SelectedIndex < Me._items.Count AndAlso ImgPreList.SelectedIndex >= 0 Then
            ' Playback is stopped first, so PlayBtn_Click, with BtnState forced to True, starts
            ' the newly selected item rather than resuming the old one.
            StopBtn_Click(StopBtn, New EventArgs())
            PlayBtn.BtnState = True
            PlayBtn_Click(PlayBtn, New EventArgs())
            SetEditData()

            'chang title
            Dim str As String = TitleLab.Text
            ' Keeps whatever comes before the first ": " as a prefix; if there is none, the whole
            ' current text is the prefix. Either way the prefix gets ": " plus the item's output
            ' name.
            Dim index As Integer = str.IndexOf(": ")
            If index = -1 Then
                index = str.Length
            End If

            TitleLab.Text = str.Substring(0, index) + ": " + _items(ImgPreList.SelectedIndex).VideoOutName
            Dim g As Graphics = CreateGraphics
            Dim chopNum As Integer = 0
            ' Removes one character at a time from the end until the text measures at most 130
            ' pixels in the title font; ".." is added only if something was removed.
            Do While g.MeasureString(Me.TitleLab.Text.Substring(0, Me.TitleLab.Text.Length - chopNum), Me.TitleLab.Font).Width > 130
                chopNum += 1
            Loop
            g.Dispose()
            Me.TitleLab.Text = Me.TitleLab.Text.Substring(0, Me.TitleLab.Text.Length - chopNum) & If((chopNum > 0), "..", "")
        End If
    End Sub

    ''' <summary>
    ''' True only when exactly one span is still marked IsSave; no saved spans or several saved
    ''' spans both give False.
    ''' </summary>
    Private Function IsOnlyOne(ByVal lst As List(Of VideoTimespan)) As Boolean
        Dim numM As Integer = 0
        For Each line As VideoTimespan In lst
            If line.IsSave Then
                numM += 1
            End If
        Next
        Return (numM = 1)
    End Function

    ''' <summary>
    ''' Builds _items and _trimInfo as parallel lists, one entry per top-level item. A selected
    ''' group child only marks its parent selected and gets no entry of its own.
    ''' </summary>
    ''' <summary>
    ''' Shows the trim dialog for the top-level items of the list. Returns their spans, one
    ''' TrimInfo per item in list order, on OK and Nothing otherwise; selectIndex gets the item
    ''' shown last.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal items As List(Of PlayListItem), ByRef selectIndex As Integer) As List(Of TrimInfo)
        ' Rebuilds _items and _trimInfo on every call, so nothing from an earlier showing carries
        ' over.
        LoadVideoInfo(items)
        ' Load fills the preview list again each time the dialog is shown.
        ImgPreList.Clear()
        Dim result As DialogResult = MyBase.ShowDialog()
        selectIndex = ImgPreList.SelectedIndex
        ' On Cancel the edits are dropped and the caller gets Nothing.
        Return If(result = DialogResult.OK, _trimInfo, Nothing)
    End Function

    Private Sub LoadVideoInfo(ByVal items As List(Of PlayListItem))

        Me._items = New List(Of PlayListItem)
        Me._trimInfo = New List(Of TrimInfo)
        For Each item As PlayListItem In items
            ' Group children never get their own entry; the only effect of a selected child is
            ' that its parent is marked selected, so the parent becomes the initially shown item.
            If item.GroupParentItem IsNot Nothing Then
                If item.Selected Then
                    item.GroupParentItem.Selected = True
                End If
            Else
                Dim trimInfoItem As New TrimInfo() With {.ItemTimespans = New List(Of VideoTimespan), .IsMerge = item.IsMerge}
                ' An item without spans gets a default span from 0 to MediaEndPos named with
                ' "_segment01". That span is also added to the item's own MediaTimespans, so the
                ' caller's item is changed too.
                If item.MediaTimespans.Count = 0 Then
                    Dim __wait As VideoTimespan = New VideoTimespan(0, item.ItemConfigInfo.MediaItemInfo.MediaEndPos, item.VideoOutName & "_segment01")
                    item.MediaTimespans.Add(__wait)
                End If
                ' ItemTimespans is a new list, so adding or replacing spans in the dialog does not
                ' change the item's own MediaTimespans list.
                trimInfoItem.ItemTimespans.AddRange(item.MediaTimespans)
                Me._items.Add(item)
                Me._trimInfo.Add(trimInfoItem)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Handled for both the background image and the title label, and only for the left button.
    ''' </summary>
    Private Sub MainImage_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MainImage.MouseDown, TitleLab.MouseDown
        If (e.Button = MouseButtons.Left) Then
            UConut.ReleaseCapture()
            UConut.SendMessage(Me.Handle, &H112, 61458, 0)
        End If
    End Sub

    Private Sub mergeFilesCheck_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles mergeFilesCheck.CheckedChanged
        ' TrimInfo is a reference type (it is compared with IsNot Nothing), so setting IsMerge
        ' here changes the stored entry. SetEditData also fires this handler when it loads the
        ' checkbox from the stored value.
        Dim info As TrimInfo = Me._trimInfo(Me.ImgPreList.SelectedIndex)
        If (info IsNot Nothing) Then
            info.IsMerge = Me.mergeFilesCheck.Checked
        End If
    End Sub

    Private Sub MinBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MinBtn.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub MoveEndTimeBtn_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MoveEndTimeBtn.MouseDown, MoveStartTimeBtn.MouseDown
        ' This state is shared by both handles; MouseMove on each handle checks this flag before
        ' doing anything.
        Me._isMouseDownSetTimeBtn = True
        Me._mouseLocationXSetTimeBtn = e.X
    End Sub

    Private Sub MoveEndTimeBtn_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MoveEndTimeBtn.MouseMove
        If Me._isMouseDownSetTimeBtn Then
            Dim num As Integer = Me.TrimItemsListView.SelectedIndex
            ' Turns the pixel offset into time: MaxValue times offset divided by ProgressWidth.
            ' With MaxValue 60,000,000, ProgressWidth 600 and an offset of 10 px, the end moves by
            ' 1,000,000. Because UpdateControlData moves the handle after each store, the offset
            ' is measured against the handle's new position.
            Me._lastTimeForDrag = CLng(Me._trimInfo(Me.ImgPreList.SelectedIndex).ItemTimespans(num).EndTime + CDbl((Me.play_Bar.MaxValue * (e.X - Me._mouseLocationXSetTimeBtn)) / CLng(Fix(Me.play_Bar.ProgressWidth))))
            ' A negative start tells SetTimespan to keep the stored start.
            Me.SetTimespan(-1, Me._lastTimeForDrag)
        End If
    End Sub

    Private Sub MoveEndTimeBtn_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MoveEndTimeBtn.MouseUp, MoveStartTimeBtn.MouseUp
        Me._isMouseDownSetTimeBtn = False
        If (VideoPlay.VideoPlayer.PlayState = VideoPlay.PlayerState.IsPlaying) Then
            VideoPlay.VideoPlayer.SetPlayTime(Me._lastTimeForDrag)
        End If
    End Sub

    Private Sub MoveStartTimeBtn_LocationChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MoveEndTimeBtn.LocationChanged, MoveStartTimeBtn.LocationChanged
        Dim num As Integer = Me.MoveStartTimeBtn.Left
        Dim num2 As Integer = Me.MoveEndTimeBtn.Left
    End Sub

    Private Sub MoveStartTimeBtn_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MoveStartTimeBtn.MouseMove
        If Me._isMouseDownSetTimeBtn Then
            Dim num As Integer = Me.TrimItemsListView.SelectedIndex
            ' Uses the same pixel-to-time conversion as the end handle, but applies it to the
            ' stored start and leaves the end unchanged.
            Me._lastTimeForDrag = CLng(Me._trimInfo(Me.ImgPreList.SelectedIndex).ItemTimespans(num).StartTime + CDbl((Me.play_Bar.MaxValue * (e.X - Me._mouseLocationXSetTimeBtn)) / CLng(Fix(Me.play_Bar.ProgressWidth))))
            Me.SetTimespan(Me._lastTimeForDrag, -1)
        End If
    End Sub

    Private Sub OkBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OkBtn.Click
        Me.DialogResult = DialogResult.OK

    End Sub

    Private Sub PlayBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PlayBtn.Click
        ' A BtnState of True means play was requested: resume if paused, otherwise start the
        ' selected item from scratch; False pauses.
        If Me.PlayBtn.BtnState Then
            If (VideoPlay.VideoPlayer.PlayState = VideoPlay.PlayerState.IsPausing) Then
                VideoPlay.VideoPlayer.ResumePlay()
            Else
                If Me.ImgPreList.SelectedIndex < Me._items.Count AndAlso Me.ImgPreList.SelectedIndex >= 0 Then
                    Dim newarray As StructDLL.MediaItem()
                    Dim CurrentWord As StructDLL.MediaItem = New StructDLL.MediaItem()
                    With CurrentWord
                        .Cbsize = Me._items(Me.ImgPreList.SelectedIndex).ItemConfigInfo.MediaItemInfo.Cbsize
                        .FileName = Me._items(Me.ImgPreList.SelectedIndex).ItemConfigInfo.MediaItemInfo.FileName
                        .Info = Me._items(Me.ImgPreList.SelectedIndex).ItemConfigInfo.MediaItemInfo.Info
                        .MediaStartPos = Me._items(Me.ImgPreList.SelectedIndex).ItemConfigInfo.MediaItemInfo.MediaStartPos
                        .MediaEndPos = Me._items(Me.ImgPreList.SelectedIndex).ItemConfigInfo.MediaItemInfo.MediaEndPos
                        ' The crop is set to the full frame size, and volume and fades are reset,
                        ' so the preview shows the raw source.
                        .CropW = Me._items(Me.ImgPreList.SelectedIndex).ItemConfigInfo.MediaItemInfo.Info.m_Width
                        .CropH = Me._items(Me.ImgPreList.SelectedIndex).ItemConfigInfo.MediaItemInfo.Info.m_Height
                        .VideoDisable = Me._items(Me.ImgPreList.SelectedIndex).ItemConfigInfo.MediaItemInfo.VideoDisable
                        .AudioDisable = Me._items(Me.ImgPreList.SelectedIndex).ItemConfigInfo.MediaItemInfo.AudioDisable
                        .Volume = 1.0F
                        .FadeOut_length = 0
                        .FadeIn_length = 0
                    End With
                    newarray = {CurrentWord}
                    ' The progress bar range is set to the media length, End minus Start;
                    ' UpdateControlData and the drag conversion both scale by this MaxValue.
                    VideoPlay.VideoPlayer.PlayProgress.MaxValue = (Me._items(Me.ImgPreList.SelectedIndex).ItemConfigInfo.MediaItemInfo.MediaEndPos - Me._items(Me.ImgPreList.SelectedIndex).ItemConfigInfo.MediaItemInfo.MediaStartPos)
                    Dim result As Integer = VideoPlay.VideoPlayer.StartPlay(newarray, Me.PlayPanel, Nothing)
                    ' A non-zero result means playback did not start, so the button goes back to
                    ' its not-playing state; a message box appears only if the code maps to
                    ' non-empty text.
                    If (result <> 0) Then
                        Me.PlayBtn.BtnState = False
                        Dim msg As String = StructDLL.GetErrorString(CType(result, StructDLL.ResultCode))
                        If Not String.IsNullOrEmpty(msg) Then
                            ShowMessage.MsgBox.Show("Information", msg, ShowMessage.PicType.[error], MessageBoxButtons.OK, False)
                        End If
                    End If
                End If
            End If
        Else
            VideoPlay.VideoPlayer.PausePlay()
        End If
    End Sub

    Private Sub PlayClipBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PlayClipBtn.Click
        Dim num As Integer = Me.TrimItemsListView.SelectedIndex
        VideoPlay.VideoPlayer.SetPlayTime(Me._trimInfo(Me.ImgPreList.SelectedIndex).ItemTimespans(num).StartTime)
    End Sub

    Protected Overrides Sub SetBoundsCore(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal specified As BoundsSpecified)
        MyBase.SetBoundsCore(x, y, width, height, specified)
        ' Before the handle exists, only the stored bounds are updated. After that, SetWindowPos
        ' is called, with flag bits 2 and 1 added when the position or the size is unchanged.
        If Not Me.IsHandleCreated Then
            Me.UpdateBounds(x, y, width, height)
        Else
            Dim num As Integer = &H14
            If (Me.Location.X = x) AndAlso (Me.Location.Y = y) Then
                num = num Or 2
            End If
            If ((Me.Width = width) AndAlso (Me.Height = height)) Then
                num = num Or 1
            End If
            FuncDLL.SetWindowPos(New HandleRef(Me, Me.Handle), New HandleRef(), x, y, width, height, num)
        End If
    End Sub

    Private Sub SetEditData()
        Dim info As TrimInfo = Me._trimInfo(Me.ImgPreList.SelectedIndex)
        If (info IsNot Nothing) Then
            ' Rebuilds the list view from the stored spans in the same order, including spans with
            ' IsSave cleared, so list row i matches ItemTimespans(i).
            Me.TrimItemsListView.Clear()
            Dim i As Integer = 0
            Do While (i <= (info.ItemTimespans.Count - 1))
                Me.TrimItemsListView.AddItem(info.ItemTimespans(i).OutName, info.ItemTimespans(i).StartTime, info.ItemTimespans(i).EndTime, info.ItemTimespans(i).IsSave)
                i += 1
            Loop
            Me.mergeFilesCheck.Checked = info.IsMerge
            ' MediaLength is End minus Start. It is the upper limit for every end time set through
            ' CheckEndTime and SetTimespan.
            Me.TrimItemsListView.MediaLength = Me._items(Me.ImgPreList.SelectedIndex).ItemConfigInfo.MediaItemInfo.MediaEndPos - Me._items(Me.ImgPreList.SelectedIndex).ItemConfigInfo.MediaItemInfo.MediaStartPos
            Me.UpdateControlData(info)
        End If
    End Sub

    Private Sub SetEndTimeByPlayBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SetEndTimeByPlayBtn.Click

        ' Uses the current playback position as the new end and keeps the start.
        Me.SetTimespan(-1, VideoPlay.VideoPlayer.PlayProgress.Value)
    End Sub

    Private Sub SetEndTimeDownBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SetEndTimeDownBtn.Click
        ' Steps the pending end down by 1,000,000, but only if CheckEndTime allows the result; the
        ' span itself stays unchanged until OK is pressed.
        If Me.CheckEndTime(Me.EndTimeForSetTemp - 1000000) Then
            Me.EndTimeForSetTemp -= 1000000
        End If
    End Sub

    Private Sub SetEndTimeOkBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SetEndTimeOkBtn.Click
        ' Applies the pending end to the span and seeks the player to it so the cut point can be
        ' checked.
        Me.SetTimespan(-1, Me.EndTimeForSetTemp)
        VideoPlay.VideoPlayer.SetPlayTime(Me.EndTimeForSetTemp)
    End Sub

    Private Sub SetEndTimeUpBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SetEndTimeUpBtn.Click
        If Me.CheckEndTime(Me.EndTimeForSetTemp + 1000000) Then
            Me.EndTimeForSetTemp += 1000000
        End If
    End Sub

    Private Sub SetStartTimeByPlayBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SetStartTimeByPlayBtn.Click

        Me.SetTimespan(VideoPlay.VideoPlayer.PlayProgress.Value, -1)
    End Sub

    Private Sub SetStartTimeDownBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SetStartTimeDownBtn.Click
        If Me.CheckStartTime(Me.StartTimeForSetTemp - 1000000) Then
            Me.StartTimeForSetTemp -= 1000000
        End If
    End Sub

    Private Sub SetStartTimeOkBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SetStartTimeOkBtn.Click
        Me.SetTimespan(Me.StartTimeForSetTemp, -1)
        VideoPlay.VideoPlayer.SetPlayTime(Me.StartTimeForSetTemp)
    End Sub

    Private Sub SetStartTimeUpBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SetStartTimeUpBtn.Click
        If Me.CheckStartTime(Me.StartTimeForSetTemp + 1000000) Then
            Me.StartTimeForSetTemp += 1000000
        End If
    End Sub

    ''' <summary>
    ''' A negative argument means keep the stored value. The end is clamped to MediaLength. If the
    ''' two are then 1,000,000 or less apart, both go back to the stored span; for example, with a
    ''' stored span of 0 to 10,000,000, SetTimespan(9,500,000, -1) changes nothing.
    ''' </summary>
    Private Sub SetTimespan(ByVal startTime As Long, ByVal endTime As Long)
        Dim num As Integer = Me.TrimItemsListView.SelectedIndex
        If (startTime < 0) Then
            startTime = Me._trimInfo(Me.ImgPreList.SelectedIndex).ItemTimespans(num).StartTime
        End If
        If (endTime < 0) Then
            endTime = Me._trimInfo(Me.ImgPreList.SelectedIndex).ItemTimespans(num).EndTime
        End If
        If (endTime > Me.TrimItemsListView.MediaLength) Then
            endTime = Me.TrimItemsListView.MediaLength
        End If
        If (startTime >= (endTime - &HF4240)) Then
            startTime = Me._trimInfo(Me.ImgPreList.SelectedIndex).ItemTimespans(num).StartTime
            endTime = Me._trimInfo(Me.ImgPreList.SelectedIndex).ItemTimespans(num).EndTime
        End If
        ' The name is blanked first so that CreateLegitimateName does not count the span's own old
        ' name as taken and can hand out the lowest free segment number.
        Me._trimInfo(Me.ImgPreList.SelectedIndex).ItemTimespans(num) = New VideoTimespan(startTime, endTime, "")
        Me._trimInfo(Me.ImgPreList.SelectedIndex).ItemTimespans(num) = New VideoTimespan(startTime, endTime, Me.CreateLegitimateName)
        Me.UpdateControlData(Me._trimInfo(Me.ImgPreList.SelectedIndex))
    End Sub

    Private Sub StartTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles StartTimer.Tick
        ' Two ticks take the form from hidden to fully opaque, and then the timer stops itself.
        Me.Opacity += 0.5
        If (Me.Opacity >= 1) Then
            TryCast(sender, Timer).Enabled = False
        End If
    End Sub

    Private Sub StopBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StopBtn.Click
        VideoPlay.VideoPlayer.StopPlay()
    End Sub

    Private Sub TitleLab_ParentChanged(ByVal sender As Object, ByVal e As EventArgs)
        AddHandler Me.TitleLab.Parent.SizeChanged, New EventHandler(AddressOf Me.TitleLab_TextChanged)
        FormStyleFunc.SetLabelCenterInControl(Me.TitleLab, Me.MainImage)
    End Sub

    Private Sub TitleLab_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        FormStyleFunc.SetLabelCenterInControl(Me.TitleLab, Me.MainImage)
    End Sub

    Private Sub TrimForm_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' The player is shared beyond this form, so the state handler is detached here to stop
        ' events reaching a closed form.
        RemoveHandler VideoPlay.VideoPlayer.PlayStateChanged, New EventHandler(AddressOf Me.VideoPlayer_PlayStateChanged)
        VideoPlay.Display()
    End Sub

    Private Sub TrimForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.Text = AppInfo.ReleaseInfo.CompanyName & " " & AppInfo.ReleaseInfo.ProductName

        VideoPlay.Display()
        ' From here on the player drives play_Bar, whose MaxValue and ProgressWidth are used for
        ' all handle positioning.
        VideoPlay.VideoPlayer.PlayProgress = Me.play_Bar
        AddHandler VideoPlay.VideoPlayer.PlayStateChanged, New EventHandler(AddressOf Me.VideoPlayer_PlayStateChanged)
        For i As Integer = 0 To Me._items.Count - 1
            Dim thumbnailImagePath As String = Me._items(i).ThumbnailImagePath
            ' Uses the item's thumbnail file if it exists; otherwise a generic video or audio
            ' thumbnail is chosen by file type.
            If File.Exists(thumbnailImagePath) Then
                Me.ImgPreList.AddImage(thumbnailImagePath)
            Else
                Dim thumb As Image = If(VideoPlay.IsVideo(Me._items(i).ItemConfigInfo.MediaItemInfo.FileName), PlayListView.ListItemsThumbnailVideo, PlayListView.ListItemsThumbnailAudio)
                Me.ImgPreList.AddImage(thumb)
            End If
            ' If several items are marked selected, the last one wins; if none is, the first item
            ' is used.
            If Me._items(i).Selected Then
                Me.ImgPreList.SelectedIndex = i
            End If
        Next
        If (Me.ImgPreList.SelectedIndex = -1 AndAlso Me._items.Count > 0) Then
            Me.ImgPreList.SelectedIndex = 0
        End If
        Me.MinBtn.Visible = False


    End Sub

    Private Sub TrimItemsListView_SelectedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TrimItemsListView.SelectedChanged
        If Me.TrimItemsListView.SelectedIndex <> -1 Then
            Me.UpdateControlData(Me._trimInfo(Me.ImgPreList.SelectedIndex))
            ' Selecting a clip also seeks playback to its start.
            VideoPlay.VideoPlayer.SetPlayTime(Me._trimInfo(Me.ImgPreList.SelectedIndex).ItemTimespans(Me.TrimItemsListView.SelectedIndex).StartTime)
        End If
    End Sub

    Private Sub UpdateControlData(ByVal info As TrimInfo)
        Dim num As Integer = Me.TrimItemsListView.SelectedIndex
        If (num <> -1) Then
            ' Time is mapped to pixels as ProgressWidth times time divided by MaxValue, plus the
            ' bar's X and element offset. The start handle is shifted left by its own width so its
            ' right edge marks the start; the end handle's left edge marks the end.
            Me.MoveStartTimeBtn.Left = CInt(Fix((CDbl((Me.play_Bar.ProgressWidth * info.ItemTimespans(num).StartTime)) / CDbl(Me.play_Bar.MaxValue)))) + Me.play_Bar.Location.X + Me.play_Bar.ElementOffset_X - Me.MoveStartTimeBtn.Width
            Me.MoveEndTimeBtn.Left = CInt(Fix((CDbl((Me.play_Bar.ProgressWidth * info.ItemTimespans(num).EndTime)) / CDbl(Me.play_Bar.MaxValue)))) + Me.play_Bar.Location.X + Me.play_Bar.ElementOffset_X
            Me.TrimItemsListView.Invalidate()
            Me.TrimItemsListView.SelectedItem.StartTime = Me._trimInfo(Me.ImgPreList.SelectedIndex).ItemTimespans(num).StartTime
            Me.TrimItemsListView.SelectedItem.EndTime = Me._trimInfo(Me.ImgPreList.SelectedIndex).ItemTimespans(num).EndTime
            Me.TrimItemsListView.SelectedItem.ItemName = Me._trimInfo(Me.ImgPreList.SelectedIndex).ItemTimespans(num).OutName
            ' These go through the properties, so the pending-time labels are refreshed as well
            ' and the up/down steps start again from the stored span.
            Me.StartTimeForSetTemp = Me.TrimItemsListView.SelectedItem.StartTime
            Me.EndTimeForSetTemp = Me.TrimItemsListView.SelectedItem.EndTime
        End If
    End Sub

    Private Sub VideoPlayer_PlayStateChanged(ByVal sender As Object, ByVal e As EventArgs)
        Select Case VideoPlay.VideoPlayer.PlayState
            ' When idle, the playback-dependent controls are turned off; the handles are turned
            ' off too, because dragging them seeks the player.
            Case VideoPlay.PlayerState.Default
                Me.PlayBtn.Enabled = True
                Me.StopBtn.Enabled = False
                Me.PlayBtn.BtnState = False
                Me.PlayPanel.Visible = False
                Me.PlayClipBtn.Enabled = False
                Me.SetEndTimeByPlayBtn.Enabled = False
                Me.SetStartTimeByPlayBtn.Enabled = False
                Me.MoveEndTimeBtn.Enabled = False
                Me.MoveStartTimeBtn.Enabled = Me.MoveEndTimeBtn.Enabled
                Exit Select
            Case VideoPlay.PlayerState.IsPlaying
                Me.PlayPanel.Visible = True
                Me.StopBtn.Enabled = True
                Me.PlayBtn.BtnState = True
                Me.PlayClipBtn.Enabled = True
                Me.SetEndTimeByPlayBtn.Enabled = True
                Me.SetStartTimeByPlayBtn.Enabled = True
                Me.MoveEndTimeBtn.Enabled = True
                Me.MoveStartTimeBtn.Enabled = Me.MoveEndTimeBtn.Enabled
                Exit Select
            ' Pausing keeps every control as it is, so the clip can still be edited at the paused
            ' position.
            Case VideoPlay.PlayerState.IsPausing
                Exit Select
            Case VideoPlay.PlayerState.Finished
                ' When rendering ends, playback jumps back to the start of the selected clip.
                Me.PlayClipBtn_Click(Me.PlayClipBtn, New EventArgs)
                Exit Select
        End Select
    End Sub

    Public Property EndTimeForSetTemp() As Long
        Get
            Return Me._endTimeForSetTemp
        End Get
        Set(ByVal value As Long)
            If ((value > Me.TrimItemsListView.MediaLength) AndAlso (value <= Me._startTimeForSetTemp)) Then
                Return
            End If
            Me._endTimeForSetTemp = value
            ' Each accepted value is also formatted into the end label, so the label always shows
            ' the pending end.
            Me.ShowEndTimeLab.Text = VideoPlay.FormatTime(value)
        End Set
    End Property

    Public Property StartTimeForSetTemp() As Long
        Get
            Return Me._startTimeForSetTemp
        End Get
        Set(ByVal value As Long)
            If ((value < 0) AndAlso (value >= Me._endTimeForSetTemp)) Then
                Return
            End If
            Me._startTimeForSetTemp = value
            ' Each accepted value is also formatted into the start label, so the label always
            ' shows the pending start.
            Me.ShowStartTimeLab.Text = VideoPlay.FormatTime(value)
        End Set
    End Property
End Class
End Namespace
