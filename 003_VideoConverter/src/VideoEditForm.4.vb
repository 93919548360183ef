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
    ''' Sets the field of the selected clip that tag names (the sending control's Tag).
    ''' </summary>
    Private Sub SaveConfigTempStr(ByVal tag As String, ByVal value As Object)
        If ImgPreList.SelectedIndex < 0 OrElse ImgPreList.SelectedIndex >= _itemOptions.Count Then
            Return
        End If
        Dim boxed As Object = _itemOptions(ImgPreList.SelectedIndex)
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

    Private Sub ImgPreList_SelectedChanged(ByVal sender As Object, ByVal e As EventArgs)
        StopBtn_Click(StopBtn, EventArgs.Empty)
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
        itm.WaterMarkInfo = info
        isWater = True
        SaveConfigTemp(itm)
        isWater = False
    End Sub
End Class
End Namespace
