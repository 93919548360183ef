' Holds the per-clip editing handlers of the video edit dialog: cropping, colour adjustment, 2D
' and 3D effects, flipping, rotation and volume steps. Nearly every handler follows the same path.
' It takes the MediaItem at ImgPreList.SelectedIndex from _itemOptions, changes one setting on it,
' and passes it to SaveConfigTemp. The crop handler also sends the new crop straight to
' VideoPlay.VideoPlayer. The isWater flag is shared state that several handlers raise only for the
' length of their SaveConfigTemp call. The constructor must run InitializeComponent before the
' reparenting and handler wiring, because those lines use the controls it creates.
Imports VideoConverter.StructDLL
Imports FormSkin
Namespace VideoConverter
    Partial Public Class VideoEditForm
        Inherits Form
#Region "Fields"
        Private _pMediaItemsArray As IntPtr = IntPtr.Zero
        Private WithEvents SetFadeOutDownBtn As Controls.XuImageButton
        Private WithEvents SetFadeOutUpBtn As Controls.XuImageButton
        Private WithEvents StartTimer As Timer
        Private WithEvents StopBtn As Controls.XuImageButton
        Private WithEvents Tab3DEffectBtn As Controls.XuImageButton
        Private WithEvents TabAudioEffectBtn As Controls.XuImageButton
        Private WithEvents TabCropBtn As Controls.XuImageButton
        Private WithEvents TabEffectBtn As Controls.XuImageButton
        Private WithEvents TabWatermarkBtn As Controls.XuImageButton
        Private WithEvents TitleLab As Label
        Private WithEvents TopNum As NumericUpDown
        Private WithEvents Transparency_Track As Controls.PlayProgressBar
        Private WithEvents VerticalVideoBtn As Controls.XuImageButton
        Private WithEvents ViewTypesBox As ComboBox
        Private WithEvents Volume_Track As Controls.PlayProgressBar
        Private WithEvents VolumeFadeIn_Track As Controls.PlayProgressBar
        Private WithEvents VolumeFadeOut_Track As Controls.PlayProgressBar
        Private WithEvents WaterFontBtn As Controls.XuImageButton
        Private WithEvents WaterText As TextBox
        ''' <summary>
        ''' Volume-label timer; the constructor wires it to timerVolumeValue_Tick at 100 ms but does
        ''' not start it here.
        ''' </summary>
        Private _timerVolumeValue As New Timer
#End Region
        Public Sub New()
            Me.InitializeComponent()
            FormStyleFunc.LoadSkinInfo(Me)
            ' Controls are moved onto MainImage so that their transparent backgrounds, set below,
            ' show the image rather than the form, since WinForms paints a transparent control
            ' with its parent's background.
            Me.TitleLab.Parent = Me.MainImage
            Me.ExitBtn.Parent = Me.MainImage
            Me.MinBtn.Parent = Me.MainImage
            Me.ImgPreList.Parent = Me.MainImage
            Me.PlayBtn.Parent = Me.MainImage
            Me.StopBtn.Parent = Me.MainImage
            Me.HorizontalVideoBtn.Parent = Me.MainImage
            Me.VerticalVideoBtn.Parent = Me.MainImage
            Me.VideoTrack_TBar.Parent = Me.MainImage
            Me.TabCropBtn.Parent = Me.MainImage
            Me.TabEffectBtn.Parent = Me.MainImage
            Me.Tab3DEffectBtn.Parent = Me.MainImage
            Me.TabWatermarkBtn.Parent = Me.MainImage
            Me.TabAudioEffectBtn.Parent = Me.MainImage
            Me.TabEffectPanel.Parent = Me.MainImage
            Me.TabAudioEffectPanel.Parent = Me.MainImage
            Me.Tab3DEffectPanel.Parent = Me.MainImage
            Me.TabCropPanel.Parent = Me.MainImage
            Me.TabWatermarkPanel.Parent = Me.MainImage
            Me.OkBtn.Parent = Me.MainImage
            Me.PlayerTimeLab.Parent = Me.MainImage
            Me.ClockwiseVideoBtn.Parent = Me.MainImage
            Me.AntiClockwiseVideoBtn.Parent = Me.MainImage
            Me.OutputPanel.Parent = Me.MainImage
            Me.OriginalPanel.Parent = Me.MainImage
            Me.VolumeValueLab.BackColor = Color.Transparent
            Me.PlayerTimeLab.BackColor = Color.Transparent
            Me.ImgPreList.BackColor = Color.Transparent
            Me.VideoTrack_TBar.BackColor = Color.Transparent
            Me.EffectSaturation_Track.BackColor = Color.Transparent
            Me.EffectDepth_Track.BackColor = Color.Transparent
            Me.EffectContrast_Track.BackColor = Color.Transparent
            Me.EffectBright_Track.BackColor = Color.Transparent
            Me.Volume_Track.BackColor = Color.Transparent
            Me.VolumeFadeIn_Track.BackColor = Color.Transparent
            Me.VolumeFadeOut_Track.BackColor = Color.Transparent
            Me.Transparency_Track.BackColor = Color.Transparent
            Me.EffectSaturation_Track.ForeColor = Color.Transparent
            Me.EffectDepth_Track.ForeColor = Color.Transparent
            Me.EffectContrast_Track.ForeColor = Color.Transparent
            Me.EffectBright_Track.ForeColor = Color.Transparent
            Me.Volume_Track.ForeColor = Color.Transparent
            Me.VolumeFadeIn_Track.ForeColor = Color.Transparent
            Me.VolumeFadeOut_Track.ForeColor = Color.Transparent
            Me.Transparency_Track.ForeColor = Color.Transparent
            ' The fade labels sit on their preview pictures for the same transparency reason.
            Me.ShowFadeInLab.Parent = Me.ShowFadeInPic
            Me.ShowFadeOutLab.Parent = Me.ShowFadeOutPic

            AddHandler Me.ImgPreList.SelectedChanged, AddressOf Me.ImgPreList_SelectedChanged
            AddHandler Me.TitleLab.TextChanged, AddressOf Me.TitleLab_TextChanged
            AddHandler Me.TitleLab.ParentChanged, AddressOf Me.TitleLab_ParentChanged
            ' This must follow the reparenting above: it subscribes to MainImage's SizeChanged,
            ' and that subscription stays on MainImage even if TitleLab is moved later.
            AddHandler Me.TitleLab.Parent.SizeChanged, AddressOf Me.TitleLab_TextChanged
            AddHandler Me.TitleLab.FontChanged, AddressOf Me.TitleLab_TextChanged
            AddHandler Me.TitleLab.SizeChanged, AddressOf Me.TitleLab_TextChanged

            AddHandler _timerVolumeValue.Tick, AddressOf Me.timerVolumeValue_Tick
            _timerVolumeValue.Interval = 100
            Me.TimerRun = False
            Me.VolumeValueLab.Visible = False
        End Sub

        Private Sub AdjustmentForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
            ' Detaching these handlers stops the shared player and progress bar from calling back
            ' into this closed form.
            RemoveHandler VideoPlay.VideoPlayer.PlayStateChanged, AddressOf VideoPlayer_PlayStateChanged
            RemoveHandler VideoTrack_TBar.ValueChanged, AddressOf PlayProgress_ValueChanged
            VideoPlay.Display()
        End Sub

        Private Sub BottomNum_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles BottomNum.ValueChanged
            ' _notNumValueChanged suppresses this handler while the value is being set from code
            ' rather than by the user.
            If Me._notNumValueChanged Then
                Return
            End If
            ' The top and bottom crop must differ by an even amount. If they don't, Bottom is
            ' nudged one step toward zero, and that assignment re-enters this handler, which then
            ' takes the Else branch. Example: Top 10, Bottom 5 gives a difference of 5, so Bottom
            ' becomes 4 and the difference becomes 6.
            If ((Me.TopNum.Value - Me.BottomNum.Value) Mod 2) <> 0 Then
                Me.BottomNum.Value = If((Me.BottomNum.Value > 0), (Me.BottomNum.Value - 1), (Me.BottomNum.Value + 1))
            Else
                Dim mi As MediaItem = Me._itemOptions(Me.ImgPreList.SelectedIndex)
                ' Example: height 480, Top 10, Bottom 4 gives Maximum 450 (at least 20 rows kept)
                ' and CropH 466.
                Me.BottomNum.Maximum = mi.Info.m_Height - Me.TopNum.Value - 20
                mi.CropH = mi.Info.m_Height - Me.TopNum.Value - Me.BottomNum.Value
                Me.SaveConfigTemp(mi)
                ' The crop is applied to the live preview immediately, not only to the saved
                ' settings.
                VideoPlay.VideoPlayer.SetCrop(mi.CropX, mi.CropY, mi.CropW, mi.CropH)
            End If
        End Sub
        Private Sub btn_addVol_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_addVol.Click
            ' Each button steps the volume slider by 10; any limit on the result is left to the
            ' slider itself.
            Me.Volume_Track.Value += 10
        End Sub

        Private Sub btn_subVol_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_subVol.Click
            Me.Volume_Track.Value -= 10
        End Sub

        Private Sub ComboBoxConfig_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ViewTypesBox.SelectedIndexChanged
            ' The selection must be inside _itemOptions and the combo must have a value, so events
            ' raised while the list or combo is still being filled do nothing.
            If ((Me.ImgPreList.SelectedIndex >= 0) AndAlso (Me.ImgPreList.SelectedIndex < Me._itemOptions.Count)) AndAlso (Not Me.ViewTypesBox.SelectedValue Is Nothing) Then
                Dim mi As MediaItem = Me._itemOptions(Me.ImgPreList.SelectedIndex)
                mi.ViewType = Me.ViewTypesBox.SelectedValue
                ' The watermark info is read into a local, flagged and assigned back through the
                ' property so the change is stored on mi. CHANGE_AREA marks that the watermark
                ' area must be recomputed for the new view type.
                Dim wm As WatermarkInfo = mi.WaterMarkInfo
                wm.m_changed_flag = WATERMARK_FLAG.WATERMARK_FLAG_CHANGE_AREA
                mi.WaterMarkInfo = wm
                Me.isWater = True
                Me.SaveConfigTemp(mi)
                Me.isWater = False
            End If
        End Sub

        Private Sub EffectBox_3d_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles EffectBox_3d.SelectedValueChanged
            If ((Me.ImgPreList.SelectedIndex >= 0) AndAlso (Me.ImgPreList.SelectedIndex < Me._itemOptions.Count)) AndAlso (Not Me.EffectBox_3d.SelectedValue Is Nothing) Then
                Dim mi As MediaItem = Me._itemOptions(Me.ImgPreList.SelectedIndex)
                mi.EffectID_3d = Me.EffectBox_3d.SelectedValue
                ' arg1 doubles as the on/off marker for 3D: NoneValue means no depth is stored,
                ' and EffectDepth_Track_ValueChanged ignores the slider while it holds that value.
                If mi.EffectID_3d <> Effects_3D.Turn_off_3D_Effect Then
                    If mi.PEffectArgs_3D.arg1 = NoneValue Then
                        Dim ch As New EffectsArgs()
                        ' &HAL is 10, so the slider maps to depth as value/10 − 20. Example:
                        ' slider 250 gives depth 5, and slider 0 gives −20.
                        ch.arg1 = CInt(Fix(Me.EffectDepth_Track.Value / &HAL)) + -20
                        mi.PEffectArgs_3D = ch
                    Else
                        ' For an item that already has a depth, the slider is moved to match it,
                        ' using the inverse mapping. Example: depth 5 gives (5 + 20) × 10 = 250.
                        Me.EffectDepth_Track.Value = (mi.PEffectArgs_3D.arg1 - -20) * 10
                    End If
                    Dim dd As EffectsArgs = mi.PEffectArgs_3D
                    ' arg6 carries the chosen 3D effect ID inside the argument block alongside the
                    ' depth.
                    dd.arg6 = Fix(CInt(mi.EffectID_3d))
                    mi.PEffectArgs_3D = dd
                    Me.EffectDepth_Track.Enabled = True
                Else
                    Dim ch3 As EffectsArgs = mi.PEffectArgs_3D
                    ' Setting arg1 back to NoneValue turns 3D off and makes the depth slider's
                    ' handler skip this item.
                    ch3.arg1 = NoneValue
                    mi.PEffectArgs_3D = ch3
                    Me.EffectDepth_Track.Enabled = False
                End If
                Me.SaveConfigTemp(mi)
            End If
        End Sub

        ''' <summary>
        ''' Click is handled too, so choosing the already selected effect saves it again.
        ''' </summary>
        Private Sub EffectBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles EffectBox.SelectedIndexChanged, EffectBox.Click
            If ((Me.ImgPreList.SelectedIndex >= 0) AndAlso (Me.ImgPreList.SelectedIndex < Me._itemOptions.Count)) AndAlso (Not Me.EffectBox.SelectedValue Is Nothing) Then
                Dim mi As MediaItem = Me._itemOptions(Me.ImgPreList.SelectedIndex)
                mi.EffectID = Me.EffectBox.SelectedValue
                Me.SaveConfigTemp(mi)
            End If
        End Sub

        Private Sub EffectDepth_Track_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles EffectDepth_Track.ValueChanged
            ' Slider moves are ignored when nothing is selected or when 3D is off for the item,
            ' that is, when arg1 is NoneValue.
            If (Me.ImgPreList.SelectedIndex > -1) AndAlso (Me.ImgPreList.SelectedIndex < Me._itemOptions.Count) AndAlso (Me._itemOptions(Me.ImgPreList.SelectedIndex).PEffectArgs_3D.arg1 <> NoneValue) Then
                Dim dd As MediaItem = Me._itemOptions(Me.ImgPreList.SelectedIndex)
                Dim ch As EffectsArgs = dd.PEffectArgs_3D '获取当前活动的 3d 特效参数
                ' This uses the same mapping as EffectBox_3d_SelectedValueChanged: slider 400
                ' gives depth 20.
                ch.arg1 = CInt(Fix(Me.EffectDepth_Track.Value / &HAL)) + -20
                dd.PEffectArgs_3D = ch '将修改的 3d 特效设回
                Me.SaveConfigTemp(dd)
            End If
        End Sub
        Private Sub EffectResetBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles EffectResetBtn.Click
            ' Unlike the combo handlers, this has no check on the selection index.
            Dim mi As MediaItem = Me._itemOptions.Item(Me.ImgPreList.SelectedIndex)
            mi.RotateFlip_X = 0
            mi.RotateFlip_Y = 0
            mi.RotateAngle = RotateAngles.ROTATE_ANGLE_0
            mi.Brightness = 0
            mi.Satruation = 0
            mi.Contrast = 0
            ' Only the flips, rotation, colour values and 2D effect are reset; 3D, crop and
            ' watermark settings are left as they are.
            mi.EffectID = Effects.No_Effect

            Me.SaveConfigTemp(mi)
            Me.SetEditData()
        End Sub

        Private Sub EffectValue_Track_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles EffectSaturation_Track.ValueChanged, EffectContrast_Track.ValueChanged, EffectBright_Track.ValueChanged
            ' With On Error Resume Next, any failing statement, such as indexing with no
            ' selection, is skipped and execution continues with the next one.
            On Error Resume Next
            Dim mi As MediaItem = Me._itemOptions(Me.ImgPreList.SelectedIndex)
            ' The sender's Tag chooses which colour value to set. The strings must match the
            ' Designer tags exactly, including the spelling "Satruation"; an unmatched tag changes
            ' nothing but still saves.
            Dim str As String = DirectCast(sender, Control).Tag.ToString
            If (str = "Brightness") Then
                ' The slider is offset by 200, so a slider value of 200 is neutral (0), 250 gives
                ' +50 and 150 gives −50.
                mi.Brightness = CInt(Fix(DirectCast(sender, Controls.PlayProgressBar).Value)) + -200
            ElseIf (str = "Contrast") Then
                mi.Contrast = CInt(Fix(DirectCast(sender, Controls.PlayProgressBar).Value)) + -200
            ElseIf (str = "Satruation") Then
                mi.Satruation = CInt(Fix(DirectCast(sender, Controls.PlayProgressBar).Value)) + -200
            End If
            ' isWater is True only during this save and is cleared at once, so saves made by
            ' handlers that don't set it see False.
            Me.isWater = True
            Me.SaveConfigTemp(mi)
            Me.isWater = False
        End Sub

        Private Sub ExitBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExitBtn.Click
            ' On a form shown with ShowDialog, setting DialogResult closes it and returns Cancel
            ' to the caller.
            Me.DialogResult = DialogResult.Cancel
        End Sub

        Private Sub HorizontalVideoBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles HorizontalVideoBtn.Click
            Dim mi As MediaItem = Me._itemOptions(Me.ImgPreList.SelectedIndex)
            ' Xor 1 toggles the horizontal flip between 0 and 1 on each click.
            mi.RotateFlip_X = mi.RotateFlip_X Xor 1
            Me.isWater = True
            Me.SaveConfigTemp(mi)
            Me.isWater = False
        End Sub

        Private Sub VerticalVideoBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles VerticalVideoBtn.Click
            Dim mi As MediaItem = Me._itemOptions(Me.ImgPreList.SelectedIndex)
            ' Xor 1 toggles the vertical flip between 0 and 1 on each click.
            mi.RotateFlip_Y = mi.RotateFlip_Y Xor 1
            Me.isWater = True
            Me.SaveConfigTemp(mi)
            Me.isWater = False
        End Sub
        Private Sub ClockwiseVideoBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ClockwiseVideoBtn.Click
            Dim mi As MediaItem = Me._itemOptions(Me.ImgPreList.SelectedIndex)
            ' RotateAngles values are treated as degrees. Adding 270 modulo 360 steps 0 → 270 →
            ' 180 → 90 → 0, which keeps the angle a multiple of 90 in the range 0 to 270.
            mi.RotateAngle = CType(((mi.RotateAngle + 270) Mod 360), RotateAngles)
            Me.isWater = True
            Me.SaveConfigTemp(mi)
            Me.isWater = False
        End Sub

        Private Sub AntiClockwiseVideoBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AntiClockwiseVideoBtn.Click
            Dim mi As MediaItem = Me._itemOptions(Me.ImgPreList.SelectedIndex)
            ' Adding 90 modulo 360 steps 0 → 90 → 180 → 270 → 0, the reverse order of the
            ' clockwise button.
            mi.RotateAngle = CType(((mi.RotateAngle + 90) Mod 360), RotateAngles)
            Me.isWater = True
            Me.SaveConfigTemp(mi)
            Me.isWater = False
        End Sub
    End Class
End Namespace
