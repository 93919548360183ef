Imports VideoConverter.Controls
Imports VideoConverter.CustContrls
Imports VideoConverter.StructDLL
Imports VideoConverter.VideoPlay

Namespace VideoConverter
Partial Public Class VideoEditForm

    ''' <summary>
    ''' Opens the editor on the visible list items, each edited on a copy of its media settings;
    ''' OkBtn writes the copies back. is3D opens on the 3D tab.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal items As List(Of PlayListItem), ByVal is3D As Boolean) As DialogResult
        _items = items.FindAll(Function(item) item.Visible)
        _itemOptions = _items.ConvertAll(Function(item) item.ItemConfigInfo.MediaItemInfo)
        _itemWaterSelect = _items.ConvertAll(Function(item) item.ItemConfigInfo.WatermarkSelect)
        If is3D Then
            SetTab(Tab3DEffectPanel, Tab3DEffectBtn)
        Else
            SetTab(TabEffectPanel, TabEffectBtn)
        End If
        ' Load fills the preview list again each time the dialog is shown.
        ImgPreList.Clear()
        Return MyBase.ShowDialog()
    End Function

    ''' <summary>
    ''' Stores the edited copy of the selected clip and hands it to the player while one plays.
    ''' The watermark and its change flag go with it only while isWater is set.
    ''' </summary>
    Private Sub SaveConfigTemp(ByVal mi As MediaItem)
        _itemOptions(ImgPreList.SelectedIndex) = mi
        If VideoPlayer.PlayState <> PlayerState.Default Then
            VideoPlayer.SetPlayStyle(mi, isWater)
        End If
    End Sub

    ''' <summary>
    ''' Stores the selected clip with its new watermark, which goes to the player with it.
    ''' </summary>
    Private Sub SaveWatermark(ByVal itm As MediaItem, ByVal info As WatermarkInfo)
        itm.WaterMarkInfo = info
        isWater = True
        SaveConfigTemp(itm)
        isWater = False
    End Sub

    ''' <summary>
    ''' Sets the field of the selected clip that tag names (the sending control's Tag).
    ''' </summary>
    Private Sub SaveConfigTempStr(ByVal tag As String, ByVal value As Object)
        If ImgPreList.SelectedIndex < 0 OrElse ImgPreList.SelectedIndex >= _itemOptions.Count Then
            Return
        End If
        ' Boxed as ValueType, not Object: VB copies a boxed structure at each Object assignment or
        ' argument, and SetValue would then set the field of a copy.
        Dim boxed As ValueType = _itemOptions(ImgPreList.SelectedIndex)
        Dim field As Reflection.FieldInfo = GetType(MediaItem).GetField(tag)
        field.SetValue(boxed, Convert.ChangeType(value, field.FieldType))
        SaveConfigTemp(DirectCast(boxed, MediaItem))
    End Sub

    ''' <summary>
    ''' Runs the timer that counts ShowVolumeValueTime down.
    ''' </summary>
    Private Property TimerRun As Boolean
        Get
            Return _timerRun
        End Get
        Set(ByVal value As Boolean)
            _timerRun = value
            _timerVolumeValue.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' Milliseconds the volume value stays on screen; at zero the label hides and the timer stops.
    ''' </summary>
    Private Property ShowVolumeValueTime As Integer
        Get
            Return _showVolumeValueTime
        End Get
        Set(ByVal value As Integer)
            _showVolumeValueTime = value
            VolumeValueLab.Visible = value > 0
            TimerRun = value > 0
        End Set
    End Property

    ''' <summary>
    ''' Shows one tab's panel and marks its button, hiding and unmarking the others.
    ''' </summary>
    Private Sub SetTab(ByVal panel As Panel, ByVal button As XuImageButton)
        For Each tabPanel As Panel In {TabCropPanel, TabEffectPanel, Tab3DEffectPanel, TabWatermarkPanel, TabAudioEffectPanel}
            tabPanel.Visible = tabPanel Is panel
        Next
        For Each tabButton As XuImageButton In {TabCropBtn, TabEffectBtn, Tab3DEffectBtn, TabWatermarkBtn, TabAudioEffectBtn}
            tabButton.Selected = tabButton Is button
        Next
    End Sub

    ''' <summary>
    ''' Plays the newly selected clip from its start, as the trim dialog does: the play bar then
    ''' holds the clip length that the fade tracks are capped by.
    ''' </summary>
    Private Sub ImgPreList_SelectedChanged(ByVal sender As Object, ByVal e As EventArgs)
        StopBtn_Click(StopBtn, EventArgs.Empty)
        PlayBtn.BtnState = True
        PlayBtn_Click(PlayBtn, EventArgs.Empty)
        SetEditData()
    End Sub

    Private Sub StopBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StopBtn.Click
        VideoPlayer.StopPlay()
    End Sub

    Private Sub VideoPlayer_PlayStateChanged(ByVal sender As Object, ByVal e As EventArgs)
        PlayBtn.BtnState = VideoPlayer.PlayState = PlayerState.IsPlaying
        StopBtn.Enabled = VideoPlayer.PlayState <> PlayerState.Default
        If VideoPlayer.PlayState = PlayerState.Finished Then
            VideoPlayer.SetPlayTime(0)
        End If
    End Sub

    ''' <summary>
    ''' Runs on MSG_WATERMARK_CHANGE, where lParam is the player's item index: the selected clip
    ''' takes the watermark as the player moved it, and the other playing items follow.
    ''' </summary>
    Private Sub SetWatermarkInfoByDll(ByVal wParam As Integer, ByVal lParam As Integer)
        Dim itm As MediaItem = _itemOptions(ImgPreList.SelectedIndex)
        itm.WaterMarkInfo = VideoPlayer.getItem(lParam).WaterMarkInfo
        _itemOptions(ImgPreList.SelectedIndex) = itm
        VideoPlayer.SetPlayStyle(itm, True, lParam)
    End Sub

    ''' <summary>
    ''' Picks the watermark kind of the selected clip: none (0), image (1) or text (2), the same
    ''' numbers as Water_Type and _itemWaterSelect.
    ''' </summary>
    Private Sub rbNone_Click(ByVal sender As Object, ByVal e As EventArgs) Handles rbNone.Click, rbImageType.Click, rbTextType.Click
        If ImgPreList.SelectedIndex < 0 OrElse ImgPreList.SelectedIndex >= _itemOptions.Count Then
            Return
        End If
        Dim kind As Integer = If(sender Is rbImageType, 1, If(sender Is rbTextType, 2, 0))
        _itemWaterSelect(ImgPreList.SelectedIndex) = kind
        ImageWaterBtn.Enabled = kind = 1
        WaterText.Enabled = kind = 2
        WaterFontBtn.Enabled = kind = 2
        Dim itm As MediaItem = _itemOptions(ImgPreList.SelectedIndex)
        Dim info As WatermarkInfo = itm.WaterMarkInfo
        info.watermartType = CType(kind, Water_Type)
        info.m_changed_flag = WATERMARK_FLAG.WATERMARK_FLAG_CHANGE_ALL
        SaveWatermark(itm, info)
    End Sub

    ''' <summary>
    ''' Fades the form in after a restore (DefWndProc sets Opacity to 0 and starts the timer).
    ''' </summary>
    Private Sub StartTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles StartTimer.Tick
        Opacity += 0.5
        If Opacity >= 1 Then
            StartTimer.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The crop tab back to the whole picture at its original aspect.
    ''' </summary>
    Private Sub CropResetBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CropResetBtn.Click
        Dim itm As MediaItem = _itemOptions(ImgPreList.SelectedIndex)
        itm.CropX = 0
        itm.CropY = 0
        itm.CropW = itm.Info.m_Width
        itm.CropH = itm.Info.m_Height
        itm.ViewType = ViewTypes.Original
        SaveConfigTemp(itm)
        VideoPlayer.SetCrop(itm.CropX, itm.CropY, itm.CropW, itm.CropH)
        SetEditData()
    End Sub

    ''' <summary>
    ''' The 3D tab back to no 3D effect (arg1 = NoneValue marks it off).
    ''' </summary>
    Private Sub btn_effectReset3D_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_effectReset3D.Click
        Dim itm As MediaItem = _itemOptions(ImgPreList.SelectedIndex)
        itm.EffectID_3d = Effects_3D.Turn_off_3D_Effect
        itm.PEffectArgs_3D = New EffectsArgs With {.arg1 = NoneValue}
        SaveConfigTemp(itm)
        SetEditData()
    End Sub

    ''' <summary>
    ''' The audio tab back to the original volume without fades.
    ''' </summary>
    Private Sub btn_audioReset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_audioReset.Click
        Dim itm As MediaItem = _itemOptions(ImgPreList.SelectedIndex)
        itm.Volume = 1
        itm.FadeIn_length = 0
        itm.FadeOut_length = 0
        SaveConfigTemp(itm)
        SetEditData()
    End Sub

    ''' <summary>
    ''' Picks the picture of an image watermark for the selected clip.
    ''' </summary>
    Private Sub ImageWaterBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ImageWaterBtn.Click
        Using dialog As New OpenFileDialog With {.Filter = "Image files|*.png;*.jpg;*.jpeg;*.bmp;*.gif"}
            If dialog.ShowDialog(Me) <> DialogResult.OK Then
                Return
            End If
            Dim itm As MediaItem = _itemOptions(ImgPreList.SelectedIndex)
            Dim info As WatermarkInfo = itm.WaterMarkInfo
            info.watermartType = Water_Type.WATERMARK_TYPE_IMAGE
            info.waterImage = dialog.FileName
            info.m_changed_flag = WATERMARK_FLAG.WATERMARK_FLAG_CHANGE_IMAGE
            SaveWatermark(itm, info)
        End Using
    End Sub

    ''' <summary>
    ''' Picks the font and colour of a text watermark for the selected clip.
    ''' </summary>
    Private Sub WaterFontBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles WaterFontBtn.Click
        Dim itm As MediaItem = _itemOptions(ImgPreList.SelectedIndex)
        Dim info As WatermarkInfo = itm.WaterMarkInfo
        Using dialog As New FontDialog With {.ShowColor = True, .Color = Color.FromArgb(info.fontInfo.fontColor),
                                             .Font = New Font(info.fontInfo.fontName, info.fontInfo.fontSize, CType(info.fontInfo.fontStyle, System.Drawing.FontStyle))}
            If dialog.ShowDialog(Me) <> DialogResult.OK Then
                Return
            End If
            info.fontInfo.fontName = dialog.Font.Name
            info.fontInfo.fontSize = CInt(dialog.Font.Size)
            info.fontInfo.fontStyle = CType(dialog.Font.Style, StructDLL.FontStyle)
            info.fontInfo.fontColor = dialog.Color.ToArgb()
            info.m_changed_flag = WATERMARK_FLAG.WATERMARK_FLAG_CHANGE_IMAGE
        End Using
        SaveWatermark(itm, info)
    End Sub

    ''' <summary>
    ''' Gives every clip the selected clip's watermark. The area keeps its place relative to
    ''' each clip's cropped picture, so it lands on the same spot of a smaller or larger video.
    ''' </summary>
    Private Sub ApplytoallBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ApplytoallBtn.Click
        Dim source As MediaItem = _itemOptions(ImgPreList.SelectedIndex)
        For i As Integer = 0 To _itemOptions.Count - 1
            If i = ImgPreList.SelectedIndex OrElse _itemOptions(i).VideoDisable = 1 Then
                Continue For
            End If
            Dim itm As MediaItem = _itemOptions(i)
            itm.WaterMarkInfo = ScaleWatermark(source.WaterMarkInfo, source.CropW, source.CropH, itm.CropW, itm.CropH)
            _itemOptions(i) = itm
            _itemWaterSelect(i) = _itemWaterSelect(ImgPreList.SelectedIndex)
        Next
    End Sub

    ''' <summary>
    ''' The watermark moved from a w x h picture onto a toW x toH one, area scaled in proportion.
    ''' </summary>
    Friend Shared Function ScaleWatermark(ByVal info As WatermarkInfo, ByVal w As Integer, ByVal h As Integer, ByVal toW As Integer, ByVal toH As Integer) As WatermarkInfo
        If w > 0 AndAlso h > 0 Then
            info.water_X = CInt(CLng(info.water_X) * toW \ w)
            info.water_W = CInt(CLng(info.water_W) * toW \ w)
            info.water_Y = CInt(CLng(info.water_Y) * toH \ h)
            info.water_H = CInt(CLng(info.water_H) * toH \ h)
        End If
        info.m_changed_flag = WATERMARK_FLAG.WATERMARK_FLAG_CHANGE_ALL
        Return info
    End Function
End Class
End Namespace
