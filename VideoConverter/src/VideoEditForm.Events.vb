' Event handlers for a video edit dialog that keeps one MediaItem per clip in _itemOptions,
' indexed by the selection in ImgPreList, and lets the user change crop, colour effects, 3D
' settings, volume fades and watermark. EditForm_Load fills the track bars and combo boxes, loads
' thumbnails and picks the starting clip. SetEditData copies the chosen item's values into the
' controls, with _notNumValueChanged raised so the crop handlers don't write back. Each control
' handler changes the selected item, passes it to SaveConfigTemp or SaveConfigTempStr, and for
' crop also calls VideoPlayer.SetCrop; DefWndProc takes player messages back into the same state.
' OkBtn_Click writes every item into _items before closing.
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports VideoConverter.Controls
Imports VideoConverter.CustContrls
Imports VideoConverter.StructDLL
Imports VideoConverter.VideoPlay

Namespace VideoConverter
Partial Public Class VideoEditForm
    Inherits System.Windows.Forms.Form

    Private Sub LeftNum_ValueChanged(sender As Object, e As EventArgs) Handles LeftNum.ValueChanged
        ' _notNumValueChanged is raised while SetEditData or SetCropInfoByDll load values, so
        ' those loads don't save or re-crop.
        If _notNumValueChanged Then
            Exit Sub
        End If

        ' (Left - Right) is even exactly when Left + Right is even, so CropW keeps the parity of
        ' the source width. For example, Left 5 and Right 2 gives 3, so Left steps to 4; setting
        ' Value raises ValueChanged again, and that call sees 2 and goes on. A value of 0 steps up
        ' to 1 instead of down.
        If (LeftNum.Value - RightNum.Value) Mod 2 <> 0 Then
            LeftNum.Value = If(LeftNum.Value > 0, LeftNum.Value - 1, LeftNum.Value + 1)
            Exit Sub
        End If

        Dim itm As MediaItem = _itemOptions(ImgPreList.SelectedIndex)
        Dim width As Integer = itm.Info.m_Width
        ' The maximum leaves at least _minWidthHeight pixels of crop width beside the current
        ' right margin.
        LeftNum.Maximum = width - CDec(RightNum.Value) - _minWidthHeight
        itm.CropX = CInt(LeftNum.Value)
        ' With width 1920, Left 4 and Right 2, CropW is 1914.
        itm.CropW = width - CDec(RightNum.Value + LeftNum.Value)
        Me.SaveConfigTemp(itm)

        Call VideoPlayer.SetCrop(itm.CropX, itm.CropY, itm.CropW, itm.CropH)
    End Sub

    Private Sub NumericUpDownEmpty(sender As Object, e As EventArgs) _
        Handles TopNum.Leave, BottomNum.Leave, LeftNum.Leave, RightNum.Leave
        ' Shared by all four crop spinners on Leave: a box the user cleared gets its current Value
        ' shown again rather than staying blank.
        Dim n As NumericUpDown = CType(sender, NumericUpDown)
        If n.Text.Trim().Length = 0 Then
            n.Text = n.Value.ToString()
        End If
    End Sub

    Private Sub PlayProgress_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Wired in EditForm_Load to VideoPlayer.PlayProgress, which is VideoTrack_TBar, and shows
        ' elapsed and total time.
        PlayerTimeLab.Text = VideoPlay.FormatTime(VideoTrack_TBar.Value) & "/" & VideoPlay.FormatTime(VideoTrack_TBar.MaxValue)
    End Sub

    Private Sub RightNum_ValueChanged(sender As Object, e As EventArgs) Handles RightNum.ValueChanged
        If _notNumValueChanged Then
            Exit Sub
        End If

        ' Same even-sum rule as LeftNum_ValueChanged, tested from the right side.
        If (RightNum.Value - LeftNum.Value) Mod 2 <> 0 Then
            RightNum.Value = If(RightNum.Value > 0, RightNum.Value - 1, RightNum.Value + 1)
            Exit Sub
        End If

        Dim itm As MediaItem = _itemOptions(ImgPreList.SelectedIndex)
        Dim width As Integer = itm.Info.m_Width
        RightNum.Maximum = width - CDec(LeftNum.Value) - _minWidthHeight
        ' Only CropW changes here, because the right margin doesn't move the crop's left edge,
        ' CropX.
        itm.CropW = width - CDec(RightNum.Value + LeftNum.Value)
        Me.SaveConfigTemp(itm)

        Call VideoPlayer.SetCrop(itm.CropX, itm.CropY, itm.CropW, itm.CropH)
    End Sub

    Private Sub SetFadeInDownBtn_Click(sender As Object, e As EventArgs) _
        Handles SetFadeInDownBtn.Click
        ' One step of 100 is one second, because the fade handlers divide the track value by 100.
        VolumeFadeIn_Track.Value -= 100
    End Sub

    Private Sub SetFadeInUpBtn_Click(sender As Object, e As EventArgs) _
        Handles SetFadeInUpBtn.Click
        VolumeFadeIn_Track.Value += 100
    End Sub

    Private Sub SetFadeOutDownBtn_Click(sender As Object, e As EventArgs) _
        Handles SetFadeOutDownBtn.Click
        VolumeFadeOut_Track.Value -= 100
    End Sub

    Private Sub SetFadeOutUpBtn_Click(sender As Object, e As EventArgs) _
        Handles SetFadeOutUpBtn.Click
        VolumeFadeOut_Track.Value += 100
    End Sub

    Private Sub Tab3DEffectBtn_Click(sender As Object, e As EventArgs) Handles Tab3DEffectBtn.Click
        SetTab(Tab3DEffectPanel, Tab3DEffectBtn)
    End Sub

    Private Sub Tab3DEffectBtn_VisibleChanged(sender As Object, e As EventArgs) Handles Tab3DEffectBtn.VisibleChanged

    End Sub

    Private Sub TabAudioEffectBtn_Click(sender As Object, e As EventArgs) _
        Handles TabAudioEffectBtn.Click
        ' Unlike the other tab buttons, this one returns early when its tab is already selected.
        If TabAudioEffectBtn.Selected Then
            Exit Sub
        End If
        SetTab(TabAudioEffectPanel, TabAudioEffectBtn)
    End Sub

    Private Sub TabCropBtn_Click(sender As Object, e As EventArgs) Handles TabCropBtn.Click
        SetTab(TabCropPanel, TabCropBtn)
    End Sub

    Private Sub TabEffectBtn_Click(sender As Object, e As EventArgs) Handles TabEffectBtn.Click
        SetTab(TabEffectPanel, TabEffectBtn)
    End Sub

    Private Sub TabWatermarkBtn_Click(sender As Object, e As EventArgs) _
        Handles TabWatermarkBtn.Click
        SetTab(TabWatermarkPanel, TabWatermarkBtn)
    End Sub

    Private Sub timerVolumeValue_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Counts down the 1200 that Volume_Track_ValueChanged sets, 100 per tick.
        ShowVolumeValueTime -= 100
    End Sub

    Private Sub TitleLab_ParentChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Listening to the new parent's SizeChanged keeps the label centred over MainImage when
        ' that parent is resized.
        AddHandler TitleLab.Parent.SizeChanged, AddressOf TitleLab_TextChanged
        FormStyleFunc.SetLabelCenterInControl(TitleLab, MainImage)
    End Sub

    Private Sub TitleLab_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        FormStyleFunc.SetLabelCenterInControl(TitleLab, MainImage)
    End Sub

    Private Sub TopNum_ValueChanged(sender As Object, e As EventArgs) Handles TopNum.ValueChanged
        If _notNumValueChanged Then
            Exit Sub
        End If

        ' Same even-sum rule as the left and right spinners, applied to top and bottom so CropH
        ' keeps the parity of the source height.
        If (TopNum.Value - BottomNum.Value) Mod 2 <> 0 Then
            TopNum.Value = If(TopNum.Value > 0, TopNum.Value - 1, TopNum.Value + 1)
            Exit Sub
        End If

        Dim itm As MediaItem = _itemOptions(Me.ImgPreList.SelectedIndex)
        Dim height As Integer = itm.Info.m_Height
        TopNum.Maximum = height - CDec(BottomNum.Value) - _minWidthHeight
        itm.CropY = CDec(Me.TopNum.Value)
        itm.CropH = height - CDec(TopNum.Value + BottomNum.Value)

        Me.SaveConfigTemp(itm)
        Call VideoPlayer.SetCrop(itm.CropX, itm.CropY, itm.CropW, itm.CropH)
    End Sub

    Private Sub Transparency_Track_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) _
        Handles Transparency_Track.ValueChanged
        Dim pv As PlayProgressBar = TryCast(sender, PlayProgressBar)
        ' The handler stops if the sender is not a PlayProgressBar or no valid item is selected.
        If pv Is Nothing OrElse ImgPreList.SelectedIndex < 0 OrElse
           ImgPreList.SelectedIndex >= _itemOptions.Count Then
            Exit Sub
        End If

        Dim itm As MediaItem = _itemOptions(ImgPreList.SelectedIndex)
        Dim info As WatermarkInfo = itm.WaterMarkInfo
        With info
            .transparency = Fix(Transparency_Track.Value)
            ' The watermark info is changed on a local copy and then assigned back to
            ' itm.WaterMarkInfo.
            .m_changed_flag = WATERMARK_FLAG.WATERMARK_FLAG_CHANGE_ALL
        End With
        itm.WaterMarkInfo = info
        ' isWater is True only while SaveConfigTemp runs.
        isWater = True
        Call Me.SaveConfigTemp(itm)
        isWater = False
        ' The track value is shown as a share of 255: 128 gives Fix(12800 / 255) = 50, shown as
        ' "50%".
        Dim value As String = Fix((pv.Value * 100) / 255).ToString()
        TransparencyNumLab.Text = value & "%"
    End Sub

    Private Sub Volume_Track_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) _
        Handles Volume_Track.ValueChanged
        Dim pv As PlayProgressBar = TryCast(sender, PlayProgressBar)
        If pv Is Nothing Then
            Exit Sub
        End If

        ' The Tag string ("Volume", set in EditForm_Load) is the key, and the value is stored as a
        ' factor: 150 becomes 1.5.
        Me.SaveConfigTempStr(pv.Tag.ToString, CInt(Fix(pv.Value)) / 100.0F)
        If TabAudioEffectPanel.Visible Then
            Dim volumeText As String = CStr(pv.Value) & "%"
            ' Above 100 the display rises at half speed: 150 shows 125% and the maximum 300 shows
            ' 200%; the stored factor is still value / 100.
            If pv.Value > 100 Then
                volumeText = CStr((pv.Value - 100) / 2 + 100) & "%"
            End If
            VolumeValueLab.Text = volumeText
            ' Centres the label over the thumb by shifting it left by half the difference between
            ' label width and thumb width.
            VolumeValueLab.Left = pv.Left + pv.ValueBtnRectangle.Left - ((VolumeValueLab.Width - pv.ValueBtnRectangle.Width) >> 1)
            ' Keeps the label shown for 1200, which timerVolumeValue_Tick counts down by 100 per
            ' tick.
            ShowVolumeValueTime = 1200
        End If
    End Sub

    Private Sub VolumeFadeIn_Track_ValueChanged(sender As Object, e As EventArgs) _
        Handles VolumeFadeIn_Track.ValueChanged
        If ImgPreList.SelectedIndex < 0 OrElse
           ImgPreList.SelectedIndex >= _itemOptions.Count Then
            Exit Sub
        End If

        ' Need to forbid fade out and fade in time sum longer than video length 
        Dim fade_out_length As Integer = Fix(VolumeFadeOut_Track.Value / 100)
        ' Fade lengths are whole seconds: a track value of 750 gives Fix(7.5) = 7.
        Dim fade_in_length As Integer = Fix(VolumeFadeIn_Track.Value / 100)
        ' The length is the selected item's MediaEndPos - MediaStartPos. Dividing by 1,000,000
        ' treats it as whole seconds.
        Dim video_length As Integer = Fix((_itemOptions(ImgPreList.SelectedIndex).MediaEndPos - _itemOptions(ImgPreList.SelectedIndex).MediaStartPos) / (1000 * 1000))
        ' The fade-in may use only what the fade-out leaves. With an 8 s clip and a 3 s fade-out,
        ' left_len is 5; a fade-in of 7 is cut to 5, and the track is set to 500.
        Dim left_len As Integer = video_length - fade_out_length

        If fade_in_length > left_len Then
            fade_in_length = left_len
            ' Setting the track raises this handler again; that call finds 5 within the limit and
            ' saves it.
            VolumeFadeIn_Track.Value = fade_in_length * 100
        End If

        ' The saved value is in seconds under the Tag "FadeIn_length"; SetEditData multiplies it
        ' by 100 to get back to the track scale.
        Call Me.SaveConfigTempStr(VolumeFadeIn_Track.Tag.ToString, fade_in_length)
        ShowFadeInLab.Text = fade_in_length & "s"
    End Sub

    Private Sub VolumeFadeOut_Track_ValueChanged_1(sender As Object, e As EventArgs) Handles _
        VolumeFadeOut_Track.ValueChanged
        If ImgPreList.SelectedIndex < 0 OrElse
           ImgPreList.SelectedIndex >= _itemOptions.Count Then
            Exit Sub
        End If

        ' Need to forbid fade out and fade in time sum longer than video length 
        Dim fade_out_length As Integer = Fix(VolumeFadeOut_Track.Value / 100)
        Dim fade_in_length As Integer = Fix(VolumeFadeIn_Track.Value / 100)
        ' Mirror of the fade-in check: the fade-out is capped at the clip length minus the current
        ' fade-in.
        Dim video_length As Integer = Fix((_itemOptions(ImgPreList.SelectedIndex).MediaEndPos - _itemOptions(ImgPreList.SelectedIndex).MediaStartPos) / (1000 * 1000))
        Dim left_len As Integer = video_length - fade_in_length

        If fade_out_length > left_len Then
            fade_out_length = left_len
            ' This assignment re-enters the handler, which then saves the capped length.
            VolumeFadeOut_Track.Value = fade_out_length * 100
        End If

        Me.SaveConfigTempStr(VolumeFadeOut_Track.Tag.ToString, fade_out_length)
        ShowFadeOutLab.Text = fade_out_length & "s"
    End Sub

    Private Sub WaterText_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles WaterText.TextChanged
        Dim result As String = WaterText.ImeMode.ToString
        Dim itm As MediaItem = _itemOptions(ImgPreList.SelectedIndex)
        Dim info As WatermarkInfo = itm.WaterMarkInfo

        With info
            .watermartType = Water_Type.WATERMARK_TYPE_TEXT
            .m_changed_flag = WATERMARK_FLAG.WATERMARK_FLAG_CHANGE_IMAGE
            Dim strText As String = WaterText.Text.Trim
            ' Blank or whitespace-only text is stored as Nothing instead of an empty string.
            .waterText = If(String.IsNullOrEmpty(strText), Nothing, strText)
        End With
        itm.WaterMarkInfo = info
        isWater = True
        Call Me.SaveConfigTemp(itm)
        isWater = False
    End Sub

    Private Sub EditForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        WaterText.ImeMode = ImeMode.On
        ' The title comes from AppInfo.ReleaseInfo.
        Me.Text = AppInfo.ReleaseInfo.CompanyName & " " & AppInfo.ReleaseInfo.ProductName
        VideoPlay.Display()
        VideoPlayer.PlayProgress = VideoTrack_TBar
        AddHandler VideoPlayer.PlayStateChanged, AddressOf VideoPlayer_PlayStateChanged
        ' PlayProgress must be assigned before this line, because the handler is added to its
        ' ValueChanged.
        AddHandler VideoPlayer.PlayProgress.ValueChanged, AddressOf PlayProgress_ValueChanged

        'Init effect 
        EffectBright_Track.Tag = "Brightness"
        ' Tags are the keys used when the tracks' values are saved. The colour tracks run 0–400,
        ' and SetEditData maps a stored value v to v + 200, so 0 sits at 200.
        EffectContrast_Track.Tag = "Contrast"
        EffectSaturation_Track.Tag = "Satruation"
        EffectBright_Track.MaxValue = 400
        EffectContrast_Track.MaxValue = 400
        EffectSaturation_Track.MaxValue = 400

        'Init volume
        Volume_Track.Tag = "Volume"
        ' Volume runs 0–300 on the track, which Volume_Track_ValueChanged stores as 0 to 3.0.
        Volume_Track.MaxValue = 300
        Volume_Track.Value = 100

        'init volume
        VolumeFadeIn_Track.Tag = "FadeIn_length"
        ' 1000 on the fade tracks is 10 seconds.
        VolumeFadeIn_Track.MaxValue = 1000
        VolumeFadeIn_Track.Value = 0
        'init volume
        VolumeFadeOut_Track.Tag = "FadeOut_length"
        VolumeFadeOut_Track.MaxValue = 1000
        VolumeFadeOut_Track.Value = 0

        'Init Transparency
        Transparency_Track.Value = 128

        'Init 3D depth
        EffectDepth_Track.MaxValue = 400
        ' SetEditData maps a depth arg1 to (arg1 + 20) * 10, so 400 matches +20.
        EffectDepth_Track.Value = DefaultDepthValue * 10

        'Init ViewType
        ViewTypesBox.Tag = "ViewType"
        ' Combo entries are built from the ViewTypes enum's public static fields, which are its
        ' members, using each member's integer value.
        Dim TypeList As FieldInfo() = GetType(ViewTypes).GetFields(BindingFlags.Static Or BindingFlags.Public)
        Dim ViewTypeArr(0 To TypeList.Length - 1) As NewComboboxItem
        For i As Integer = 0 To TypeList.Length - 1
            ViewTypeArr(i) = New NewComboboxItem
            ViewTypeArr(i).Value = Convert.ToInt32(TypeList(i).GetValue(Nothing))
            ' "__" becomes ":" and any other "_" is removed, so a member named X__Y shows as "X:Y"
            ' and X_Y shows as "XY".
            ViewTypeArr(i).Text = TypeList(i).Name.Replace("__", ":").Replace("_", "")
        Next
        ViewTypesBox.DisplayMember = "Text"
        ViewTypesBox.ValueMember = "Value"
        ViewTypesBox.DataSource = ViewTypeArr
        ' Starting selections come from the first item; SetEditData later sets them from the
        ' selected item.
        ViewTypesBox.SelectedValue = Fix(_items(0).ItemConfigInfo.MediaItemInfo.ViewType)

        'Init Effect
        EffectBox.Tag = "EffectID"
        ' Same reflection approach as ViewTypes, but underscores become spaces.
        Dim Effects As FieldInfo() = GetType(Effects).GetFields(BindingFlags.Static Or BindingFlags.Public)
        Dim EffectBoxArr(0 To Effects.Length - 1) As NewComboboxItem
        Dim it2 As NewComboboxItem
        Dim i2 As Integer
        For i2 = 0 To Effects.Length - 1
            EffectBoxArr(i2) = New NewComboboxItem
            EffectBoxArr(i2).Value = Convert.ToInt32(Effects(i2).GetValue(Nothing))
            EffectBoxArr(i2).Text = Effects(i2).Name.Replace("_", " ")
        Next
        EffectBox.DataSource = EffectBoxArr
        EffectBox.DisplayMember = "Text"
        EffectBox.ValueMember = "Value"
        EffectBox.SelectedValue = Fix(_items(0).ItemConfigInfo.MediaItemInfo.EffectID)

        'Init Effect 3D
        If IMG_Glasses.ImageList.Count > 0 Then
            EffectBox_3d.ShowImage = True
        End If
        EffectBox_3d.Tag = "EffectID_3d"
        Dim Effects_3ds As FieldInfo() = GetType(Effects_3D).GetFields(BindingFlags.Static Or BindingFlags.Public)
        Dim EffectBox3dArr(0 To Effects_3ds.Length - 1) As NewComboboxItem
        Dim ibox As NewComboboxItem
        For i = 0 To Effects_3ds.Length - 1
            ibox = New NewComboboxItem
            ibox.Value = Convert.ToInt32(Effects_3ds(i).GetValue(Nothing))
            ibox.Text = Effects_3ds(i).Name.Replace("_", " ")
            it2 = ibox
            ' Glasses images are matched to entries by position, and entry 0 never gets one.
            If i <> 0 AndAlso
               i < IMG_Glasses.ImageList.Count AndAlso
               IMG_Glasses.ImageList(i) IsNot Nothing Then
                it2.Image = IMG_Glasses.ImageList(i)
            End If
            EffectBox3dArr(i) = it2
        Next
        EffectBox_3d.DataSource = EffectBox3dArr
        EffectBox_3d.DisplayMember = "Text"
        EffectBox_3d.ValueMember = "Value"
        EffectBox_3d.SelectedValue = Fix(_items(0).ItemConfigInfo.MediaItemInfo.EffectID_3d)

        'Set bimap in ImgPreList
        Dim i4 As Integer
        ' A missing thumbnail file falls back to a generic video or audio image, depending on
        ' VideoPlay.IsVideo for the item's file.
        For i4 = 0 To _items.Count - 1
            Dim iString As String = _items(i4).ThumbnailImagePath
            If IO.File.Exists(iString) Then
                ImgPreList.AddImage(iString)
            Else

                Dim Image As Image = If(VideoPlay.IsVideo(_items(i4).ItemConfigInfo.MediaItemInfo.FileName), CustContrls.PlayListView.ListItemsThumbnailVideo, CustContrls.PlayListView.ListItemsThumbnailAudio)
                ImgPreList.AddImage(Image)
            End If
            ' If several items are marked Selected, the last one wins.
            If _items(i4).Selected Then
                ImgPreList.SelectedIndex = i4
            End If
        Next ' Try to set edit form last edit item and the PlayListBox's selected is the first 
        ' With no marked item, the first is selected, as long as there is one.
        If (ImgPreList.SelectedIndex = -1 AndAlso _items.Count > 0) Then
            ImgPreList.SelectedIndex = 0
        End If

        ' Each tab button shows its pressed image while selected.
        TabEffectBtn.SelectedImage = TabEffectBtn.MouMouseDown
        TabCropBtn.SelectedImage = TabCropBtn.MouMouseDown
        Tab3DEffectBtn.SelectedImage = Tab3DEffectBtn.MouMouseDown
        TabAudioEffectBtn.SelectedImage = TabAudioEffectBtn.MouMouseDown
        TabWatermarkBtn.SelectedImage = TabWatermarkBtn.MouMouseDown
        TabWatermarkBtn.Visible = True
        Tab3DEffectBtn.Visible = True
        TabAudioEffectPanel.Visible = False
        MinBtn.Visible = False
    End Sub

    Private Sub MainImage_MouseDown(ByVal sender As Object, ByVal e As system.Windows.Forms.MouseEventArgs) _
        Handles MainImage.MouseDown, TitleLab.MouseDown
        ' Only the left button acts, on both MainImage and TitleLab. Mouse capture is released
        ' before the message is sent to the form's own handle.
        If (e.Button = MouseButtons.Left) Then
            UConut.ReleaseCapture()
            UConut.SendMessage(Me.Handle, &H112&, &HF012&, 0)
        End If
    End Sub

    Private Sub MinBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MinBtn.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub SetEditData()
        Try
            ' Any exception in this method is caught and ignored, so later assignments are skipped
            ' without notice.
            If ImgPreList.SelectedIndex < 0 OrElse
               ImgPreList.SelectedIndex >= _itemOptions.Count Then
                Exit Sub
            End If
            Dim itm As MediaItem = _itemOptions(ImgPreList.SelectedIndex)
            ' When VideoDisable is 1, only volume and fades are loaded, and the audio tab is
            ' forced. The picture tabs and rotate/flip buttons are disabled, and the method
            ' returns before crop, effect and watermark values are touched.
            If itm.VideoDisable = 1 Then
                Volume_Track.Value = Fix(itm.Volume * 100)
                VolumeFadeIn_Track.Value = itm.FadeIn_length * 100
                VolumeFadeOut_Track.Value = itm.FadeOut_length * 100
                SetTab(TabAudioEffectPanel, TabAudioEffectBtn)
                TabEffectBtn.Enabled = False
                TabCropBtn.Enabled = False
                Tab3DEffectBtn.Enabled = False
                TabWatermarkBtn.Enabled = False
                AntiClockwiseVideoBtn.Enabled = False
                ClockwiseVideoBtn.Enabled = AntiClockwiseVideoBtn.Enabled
                VerticalVideoBtn.Enabled = ClockwiseVideoBtn.Enabled
                HorizontalVideoBtn.Enabled = VerticalVideoBtn.Enabled

                Return
            ElseIf (Not TabEffectBtn.Enabled) AndAlso (Not TabCropBtn.Enabled) AndAlso
                    (Not Tab3DEffectBtn.Enabled) AndAlso (Not TabWatermarkBtn.Enabled) Then
                AntiClockwiseVideoBtn.Enabled = True
                ClockwiseVideoBtn.Enabled = AntiClockwiseVideoBtn.Enabled
                VerticalVideoBtn.Enabled = ClockwiseVideoBtn.Enabled
                HorizontalVideoBtn.Enabled = VerticalVideoBtn.Enabled
                TabEffectBtn.Enabled = True
                TabCropBtn.Enabled = True
                Tab3DEffectBtn.Enabled = True
                TabWatermarkBtn.Enabled = True
            End If

            Volume_Track.Value = Fix(itm.Volume * 100)

            VolumeFadeIn_Track.Value = itm.FadeIn_length * 100
            VolumeFadeOut_Track.Value = itm.FadeOut_length * 100

            ' The spinner maxima are set before the values, because NumericUpDown rejects a Value
            ' above Maximum.
            _notNumValueChanged = True
            LeftNum.Maximum = itm.CropX + itm.CropW - _minWidthHeight
            RightNum.Maximum = itm.Info.m_Width - itm.CropX - _minWidthHeight
            BottomNum.Maximum = itm.Info.m_Height - itm.CropY - _minWidthHeight
            TopNum.Maximum = itm.CropY + itm.CropH - _minWidthHeight

            LeftNum.Value = itm.CropX
            TopNum.Value = itm.CropY
            ' Right and bottom margins are derived: width 1920, CropX 10 and CropW 1900 give
            ' RightNum 10.
            RightNum.Value = itm.Info.m_Width - itm.CropX - itm.CropW
            BottomNum.Value = itm.Info.m_Height - itm.CropY - itm.CropH
            _notNumValueChanged = False

            ' Subtracting -200 turns a stored value of -200..200 into the 0..400 track range.
            EffectBright_Track.Value = itm.Brightness - (-200)
            EffectContrast_Track.Value = itm.Contrast - (-200)
            EffectSaturation_Track.Value = itm.Satruation - (-200)
            If itm.PeffectArgs_3D.arg1 <> NoneValue Then
                EffectDepth_Track.Value = (itm.PeffectArgs_3D.arg1 - (-20)) * 10
            Else
                EffectDepth_Track.Value = DefaultDepthValue * 10
            End If
            ViewTypesBox.SelectedValue = Fix(itm.ViewType)
            EffectBox.SelectedValue = Fix(itm.EffectID)
            EffectBox_3d.SelectedValue = Fix(itm.EffectID_3d)
            ' The depth track is only usable when a 3D effect is chosen.
            EffectDepth_Track.Enabled = itm.EffectID_3d <> Effects_3D.Turn_off_3D_Effect

            Transparency_Track.Value = itm.WaterMarkInfo.transparency
            WaterText.Text = itm.WaterMarkInfo.waterText

            ' _itemWaterSelect holds 0 for no watermark, 1 for image and 2 for text; rbNone_Click
            ' is called with the matching button as sender.
            Select Case _itemWaterSelect(ImgPreList.SelectedIndex)
                Case 0
                    rbNone.Checked = True
                    Me.rbNone_Click(rbNone, EventArgs.Empty)
                Case 1
                    rbImageType.Checked = True
                    Me.rbNone_Click(rbImageType, EventArgs.Empty)
                Case 2
                    rbTextType.Checked = True
                    Me.rbNone_Click(rbTextType, EventArgs.Empty)
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs on MSG_CROP_CHANGE. lParam is the player's item index; wParam is not read.
    ''' </summary>
    Private Sub SetCropInfoByDll(ByVal wParam As Integer, ByVal lParam As Integer)
        Dim index As Integer = lParam
        Dim itm As MediaItem = VideoPlayer.getItem(index)
        ' Fades and start/end positions are copied from the form's item, so they keep the dialog's
        ' values while the player's item supplies the rest, including crop.
        itm.FadeIn_length = _itemOptions(ImgPreList.SelectedIndex).FadeIn_length
        itm.FadeOut_length = _itemOptions(ImgPreList.SelectedIndex).FadeOut_length
        itm.MediaStartPos = _itemOptions(ImgPreList.SelectedIndex).MediaStartPos
        itm.MediaEndPos = _itemOptions(ImgPreList.SelectedIndex).MediaEndPos
        ' The result replaces the item at the list's selected index, not at lParam.
        _itemOptions(ImgPreList.SelectedIndex) = itm
        VideoPlayer.SetPlayStyle(itm, False, index)
        Me.Invalidate()

        ' The spinners are refreshed under the same guard and in the same order as in SetEditData.
        _notNumValueChanged = True
        LeftNum.Maximum = itm.CropX + itm.CropW - _minWidthHeight
        RightNum.Maximum = itm.Info.m_Width - itm.CropX - _minWidthHeight
        BottomNum.Maximum = itm.Info.m_Height - itm.CropY - _minWidthHeight
        TopNum.Maximum = itm.CropY + itm.CropH - _minWidthHeight

        LeftNum.Value = itm.CropX
        TopNum.Value = itm.CropY
        RightNum.Value = itm.Info.m_Width - itm.CropX - itm.CropW
        BottomNum.Value = itm.Info.m_Height - itm.CropY - itm.CropH
        _notNumValueChanged = False
    End Sub

    Protected Overrides Sub SetBoundsCore(x As Integer, y As Integer, width As Integer, height As Integer, specified As BoundsSpecified)
        MyBase.SetBoundsCore(x, y, width, height, specified)
        ' Before the handle exists, only the stored bounds are updated.
        If Not IsHandleCreated Then
            Call UpdateBounds(x, y, width, height)
        Else
            Dim num As Integer = _minWidthHeight
            If Me.Location.X = x Then
                If Me.Location.Y = y Then
                    ' Bit 2 and bit 1 match the Win32 SetWindowPos flags for keeping the position
                    ' and the size, set when that part is unchanged.
                    num = (num Or 2)
                End If
            End If
            If Me.Width = width AndAlso Me.Height = height Then
                num = (num Or 1)
            End If
            FuncDLL.SetWindowPos(New HandleRef(Me, Handle), Nothing, x, y, width, height, num)
        End If
    End Sub

    Private Sub PlayBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PlayBtn.Click
        ' BtnState True is a play request and False is a pause request.
        If PlayBtn.BtnState Then
            If VideoPlayer.PlayState = PlayerState.IsPausing Then
                VideoPlayer.ResumePlay()
                Return
            End If
            If ImgPreList.SelectedIndex >= _items.Count OrElse
               ImgPreList.SelectedIndex < 0 Then
                Exit Sub
            End If

            'play video 
            VideoPlayer.PlayProgress.MaxValue = _items(ImgPreList.SelectedIndex).ItemConfigInfo.MediaItemInfo.MediaEndPos -
                                                _items(ImgPreList.SelectedIndex).ItemConfigInfo.MediaItemInfo.MediaStartPos
            ' Each part returned for the list item is replaced by the edited options, keeping only
            ' that part's own start, end and fade values.
            Dim mediaItemArray As MediaItem() = GetMediaItemInfoByListItem(_items(ImgPreList.SelectedIndex))
            Dim j As Integer
            For j = 0 To mediaItemArray.Length - 1
                Dim item As MediaItem = _itemOptions(ImgPreList.SelectedIndex)
                item.MediaStartPos = mediaItemArray(j).MediaStartPos
                item.MediaEndPos = mediaItemArray(j).MediaEndPos
                item.FadeIn_length = mediaItemArray(j).FadeIn_length
                item.FadeOut_length = mediaItemArray(j).FadeOut_length
                mediaItemArray(j) = item
            Next

            Dim itemParent As Panel = Nothing
            Dim i As Integer
            Dim itm As MediaItem = _itemOptions(Me.ImgPreList.SelectedIndex)
            ' Output is shown in OutputPanel only when video is enabled; otherwise Nothing is
            ' passed.
            If itm.VideoDisable = 0 Then
                itemParent = Me.OutputPanel
            End If

            i = VideoPlayer.StartPlay(mediaItemArray, Me.OriginalPanel, itemParent)

            ' StartPlay returns 0 on success. Any other code resets the button and may show a
            ' message from GetErrorString.
            If i = 0 Then
                Return
            End If

            Me.PlayBtn.BtnState = False
            Dim msg As String = GetErrorString(CType(i, ResultCode))
            If Not String.IsNullOrEmpty(msg) Then
                ShowMessage.MsgBox.Show("Information", msg, ShowMessage.PicType.error, MessageBoxButtons.OK, False)
            End If
        Else
            VideoPlayer.PausePlay()
        End If
    End Sub

    Private Sub OkBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkBtn.Click
        ' Playback is stopped before the items are written back.
        StopBtn_Click(Me.StopBtn, EventArgs.Empty)
        Dim i As Integer
        For i = 0 To _itemOptions.Count - 1
            Dim itm As MediaItem = _itemOptions(i)
            Dim itm1 As MediaItem = _itemOptions(i)
            Dim itm2 As MediaItem = _itemOptions(i)
            ' Shifting right and then left clears the lowest bit, so an odd CropW like 1915
            ' compares as 1914 and is reduced by one; the same holds for CropH.
            If ((itm1.CropW >> 1) << 1) <> itm2.CropW Then
                itm.CropW = itm.CropW - 1
            End If

            Dim itm3 As MediaItem = _itemOptions(i)
            Dim itm4 As MediaItem = _itemOptions(i)
            If ((itm3.CropH >> 1) << 1) <> itm4.CropH Then
                itm.CropH = itm.CropH - 1
            End If
            ' The even-sized item and the watermark choice are written into the item's
            ' ItemConfigInfo in _items.
            _items(i).ItemConfigInfo.MediaItemInfo = itm
            _items(i).ItemConfigInfo.WatermarkSelect = _itemWaterSelect(i)
        Next
        ' The item selected in ImgPreList is marked Selected, so EditForm_Load picks it again next
        ' time.
        _items(ImgPreList.SelectedIndex).selected = True
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Protected Overrides Sub DefWndProc(ByRef m As System.Windows.Forms.Message)
        Select Case m.Msg
            ' Messages sent to the form by the player: end of rendering, crop changes and
            ' watermark changes.
            Case MSG_RENDER_END
                VideoPlayer.PlayState = PlayerState.Finished
            Case MSG_CROP_CHANGE
                SetCropInfoByDll(m.WParam.ToInt32, m.LParam.ToInt32)
            Case MSG_WATERMARK_CHANGE
                SetWatermarkInfoByDll(m.WParam.ToInt32, m.LParam.ToInt32)
            Case 5
                ' For message 5 with WParam 0, the form is made fully transparent and StartTimer
                ' is started.
                If m.WParam.ToInt32 = 0 Then
                    Me.Opacity = 0
                    StartTimer.Enabled = True
                End If
        End Select
        ' Every message, handled or not, still goes to the base DefWndProc.
        MyBase.DefWndProc(m)
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)

        ' The designer's component container is disposed only on an explicit Dispose.
        If disposing AndAlso (Not components Is Nothing) Then
            components.Dispose()
        End If

        MyBase.Dispose(disposing)
    End Sub

End Class
End Namespace
