' Runs a skinned dialog that edits one playlist item's video and audio conversion options. The
' constructor places the controls on the skin image and disables any panel the item's options
' switch off. Load fills each combo box from the item's converter profile and selects the item's
' stored values, with _loaded keeping the resolution handler quiet while lists are bound. Picking
' the Custom resolution shows two text boxes whose handlers share the last and old width and
' height fields. OK validates the choices, writes them back into the item's options and sets
' DialogResult; Default reapplies the profile's default indexes.
Imports VideoConverter.CustContrls
Imports VideoConverter.Convercer
Imports VideoConverter.ProFile.Controls
Imports VideoConverter.Controls

Namespace VideoConverter
Public Class SettingForm

    ''' <summary>
    ''' Takes the item whose ConvertOptionInfo is read at Load and overwritten on OK; pli must be
    ''' set before Load runs, because Load and every handler dereference it.
    ''' </summary>
    Public Sub New(ByVal playListItem As PlayListItem)

        InitializeComponent()

        FormStyleFunc.LoadSkinInfo(Me)
        ' Each control is moved onto MainImage through the chain, so all of them sit and draw on
        ' the skin image rather than on the form.
        SetOk_Btn.Parent = MainImage
        SetCancel_Btn.Parent = SetOk_Btn.Parent
        Default_Btn.Parent = SetCancel_Btn.Parent
        TitleLab.Parent = Default_Btn.Parent
        ExitBtn.Parent = TitleLab.Parent
        AudioPan.Parent = ExitBtn.Parent
        VideoPan.Parent = AudioPan.Parent

        ' Any change to the title's text, font, size, parent or parent size re-centres it over
        ' MainImage.
        AddHandler TitleLab.TextChanged, AddressOf TitleLab_TextChanged
        AddHandler TitleLab.ParentChanged, AddressOf TitleLab_ParentChanged
        AddHandler TitleLab.Parent.SizeChanged, AddressOf TitleLab_TextChanged
        AddHandler TitleLab.FontChanged, AddressOf TitleLab_TextChanged
        AddHandler TitleLab.SizeChanged, AddressOf TitleLab_TextChanged

        pli = playListItem
        ' A flag value of 1 disables the panel, and SetOk_Btn_Click then skips writing that
        ' section, so its old values are kept.
        If playListItem.ItemConfigInfo.ConvertOptionInfo.video_disable = 1 Then
            VideoPan.Enabled = False
        End If
        If playListItem.ItemConfigInfo.ConvertOptionInfo.audio_disable = 1 Then
            AudioPan.Enabled = False
        End If
    End Sub

    Private Sub Default_Btn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Default_Btn.Click


        ' Each profile entry name picks the combo box it drives; "vcodec" is included here, unlike
        ' in Load, so the encoder combo is reset too.
        For Each tagcfgitem As TagConfigItem In ConverterManager.ConvertProFile.GetProfileInfo(pli.ConverterTypeId).CusConfigList
            Dim target As System.Windows.Forms.ComboBox = Nothing
            Select Case tagcfgitem.name
                Case "s" : target = Resolution_SuiCom
                Case "r" : target = FrameRate_SuiCom
                Case "vcodec" : target = VideoEncoder_SuiCom
                Case "b" : target = VideoBitrate_SuiCom
                Case "acodec" : target = AudioEncoder_SuiCom
                Case "ab" : target = AudioBitrate_SuiCom
                Case "ar" : target = SampleRate_SuiCom
                Case "ac" : target = AudioChannel_SuiCom
            End Select
            If target IsNot Nothing Then
                Try
                    ' The default value is treated as a list index, not a value; text that is not
                    ' numeric or an index outside the list throws and is ignored, leaving that
                    ' combo unchanged.
                    target.SelectedIndex = Convert.ToInt32(tagcfgitem.defaultValue)
                Catch
                End Try
            End If
        Next

    End Sub

    Private Sub ExitBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExitBtn.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Lets the borderless form be dragged by its image or title: a left press releases mouse
    ''' capture and sends the window a system command through UConut.
    ''' </summary>
    Private Sub MainImage_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MainImage.MouseDown, TitleLab.MouseDown
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            UConut.ReleaseCapture()
            UConut.SendMessage(Me.Handle, 274, 61458, 0)
        End If
    End Sub

    ''' <summary>
    ''' The new state comes from the Resolution_lock getter, and the current box values are stored
    ''' as the old size only when that getter then reads True.
    ''' </summary>
    Private Sub pic_Resolution_lock_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_Resolution_lock.Click
        Resolution_lock = Not Resolution_lock
        If Resolution_lock Then
            Try
                Dim x As Integer = Convert.ToInt32(txt_Resolution_x.Text)
                Dim y As Integer = Convert.ToInt32(txt_Resolution_y.Text)
                _old_resolution_x = x
                _old_resolution_y = y
            Catch
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Ignores changes while _loaded is False, which Load uses to bind lists silently, and when
    ''' nothing is selected.
    ''' </summary>
    Private Sub Resolution_SuiCom_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Resolution_SuiCom.SelectedValueChanged
        If Resolution_SuiCom.SelectedValue IsNot Nothing AndAlso _loaded Then
            If Resolution_SuiCom.SelectedValue.ToString = CustomValue Then
                ' On the first switch to Custom, if the stored size matched a preset, the boxes
                ' are filled with the media's crop size after ConverterManager.CheckResolution
                ' sees it.
                If Not _already_custom Then
                    Dim cropW As Integer = pli.ItemConfigInfo.MediaItemInfo.CropW
                    Dim cropH As Integer = pli.ItemConfigInfo.MediaItemInfo.CropH
                    ConverterManager.CheckResolution(cropW, cropH, pli)
                    _last_resolution_x = cropW
                    _old_resolution_x = cropW
                    SetResolutionText(txt_Resolution_x, cropW)
                    _last_resolution_y = cropH
                    _old_resolution_y = cropH
                    SetResolutionText(txt_Resolution_y, cropH)
                ElseIf _isFirstCustom Then
                    _last_resolution_x = pli.ItemConfigInfo.ConvertOptionInfo.Width
                    _old_resolution_x = _last_resolution_x
                    SetResolutionText(txt_Resolution_x, _last_resolution_x)
                    _last_resolution_y = pli.ItemConfigInfo.ConvertOptionInfo.Height
                    _old_resolution_y = _last_resolution_y
                    SetResolutionText(txt_Resolution_y, _last_resolution_y)
                Else
                    SetResolutionText(txt_Resolution_x, _last_resolution_x)
                    SetResolutionText(txt_Resolution_y, _last_resolution_y)
                End If
                _isFirstCustom = False
                txt_Resolution_y.Visible = True
                txt_Resolution_x.Visible = txt_Resolution_y.Visible
                lab_Resolution_.Visible = txt_Resolution_x.Visible
                txt_Resolution_y.Enabled = True
                txt_Resolution_x.Enabled = txt_Resolution_y.Enabled
                _already_custom = True
            Else
                pic_Resolution_lock.Visible = False
                txt_Resolution_y.Visible = pic_Resolution_lock.Visible
                txt_Resolution_x.Visible = txt_Resolution_y.Visible
                lab_Resolution_.Visible = txt_Resolution_x.Visible
                pic_Resolution_lock.Enabled = False
                txt_Resolution_y.Enabled = pic_Resolution_lock.Enabled
                txt_Resolution_x.Enabled = txt_Resolution_y.Enabled
                ' The getter returns False, so this passes False through the setter, which stores
                ' it and shows the unlocked icon and tooltip.
                Resolution_lock = Resolution_lock
            End If
        End If
    End Sub

#Region "Private"

#Region "Private Const"

    Private ReadOnly Property CustomValue() As String
        Get
            Return "Custom"
        End Get
    End Property

    Private ReadOnly Property MessageResolution() As String
        Get
            ' Built from the current limits, so once Load copies the profile's values the message
            ' quotes them, for example "128x80" to "2000x2000" with the starting fields.
            Return String.Format("Please input an appropriate resolution (Both values must be multiples of 4 and range from {0} to {1})", RESOLUTION_MIN_X & "x" & RESOLUTION_MIN_Y, RESOLUTION_MAX_X & "x" & RESOLUTION_MAX_Y)
        End Get
    End Property

#End Region

#Region "Private Property"

    ''' <summary>
    ''' The setter stores the flag and swaps the icon (image 0 when set, image 1 when cleared, each
    ''' only if the list holds it) and the tooltip; the getter returns False whatever
    ''' _resolution_lock holds.
    ''' </summary>
    Private Property Resolution_lock() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            _resolution_lock = value
            If _resolution_lock Then
                If drmImageList1.ImageList.Count >= 1 Then
                    pic_Resolution_lock.Image = drmImageList1.ImageList(0)
                End If
                tip_pic_lock.SetToolTip(pic_Resolution_lock, "Do not keep the aspect ratio")
            Else
                If drmImageList1.ImageList.Count >= 2 Then
                    pic_Resolution_lock.Image = drmImageList1.ImageList(1)
                End If
                tip_pic_lock.SetToolTip(pic_Resolution_lock, "click here to keep current aspect ratio")
            End If
        End Set
    End Property

#End Region

#Region "Private Variable"

    ''' <summary>
    ''' Set once the Custom path has been taken, or by SetResolution when the stored size is not a
    ''' preset.
    ''' </summary>
    Private _already_custom As Boolean
    Private _isFirstCustom As Boolean
    ''' <summary>
    ''' Latest numbers parsed from the boxes; used to restore them after bad input or on a later
    ''' return to Custom.
    ''' </summary>
    Private _last_resolution_x As Int32
    Private _last_resolution_y As Int32
    Private _loaded As Boolean
    ''' <summary>
    ''' Reference size for the aspect-ratio scaling in the TextChanged handlers.
    ''' </summary>
    Private _old_resolution_x As Int32
    Private _old_resolution_y As Int32
    Private _resolution_lock As Boolean
    ''' <summary>
    ''' True while SetResolutionText writes a box, so the TextChanged handlers record the value but
    ''' do not rescale.
    ''' </summary>
    Private _set_resolution As Boolean
    ''' <summary>
    ''' Starting limits, replaced by the profile's values in Load when the item belongs to a
    ''' PlayListView.
    ''' </summary>
    Private RESOLUTION_MAX_X As Integer = 2000
    Private RESOLUTION_MAX_Y As Integer = 2000
    Private RESOLUTION_MIN_X As Integer = 128
    Private RESOLUTION_MIN_Y As Integer = 80
    Dim pli As PlayListItem

#End Region

#Region "Private Function"

    Private Sub SetCancel_Btn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SetCancel_Btn.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Failed validation shows a message, focuses the bad box and exits before anything is written,
    ''' leaving the dialog open.
    ''' </summary>
    Private Sub SetOk_Btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetOk_Btn.Click

        Dim coption As StructDLL.ConvertOption
        coption = pli.ItemConfigInfo.ConvertOptionInfo
        If pli.ItemConfigInfo.ConvertOptionInfo.video_disable <> 1 Then
            ' Custom requires both boxes to hold a multiple of 4 inside the limits; with the
            ' starting limits, 640 passes and 130 fails (130 Mod 4 = 2), and height 60 fails for
            ' being under 80.
            If Resolution_SuiCom.SelectedValue.ToString = CustomValue Then
                Dim s As String = txt_Resolution_x.Text.Trim
                Dim n As Integer = 0
                If Not String.IsNullOrEmpty(s) Then n = Convert.ToInt32(s)
                If String.IsNullOrEmpty(s) OrElse n < 4 OrElse n > RESOLUTION_MAX_X OrElse n < RESOLUTION_MIN_X OrElse n Mod 4 <> 0 Then
                    ShowMessage.MsgBox.Show("Information", MessageResolution, ShowMessage.PicType.error, MessageBoxButtons.OK, False)
                    txt_Resolution_x.Focus()
                    txt_Resolution_x.SelectAll()
                    Exit Sub
                End If
                s = txt_Resolution_y.Text.Trim
                n = 0
                If Not String.IsNullOrEmpty(s) Then n = Convert.ToInt32(s)
                If String.IsNullOrEmpty(s) OrElse n < 4 OrElse n > RESOLUTION_MAX_Y OrElse n < RESOLUTION_MIN_Y OrElse n Mod 4 <> 0 Then
                    ShowMessage.MsgBox.Show("Information", MessageResolution, ShowMessage.PicType.error, MessageBoxButtons.OK, False)
                    txt_Resolution_y.Focus()
                    txt_Resolution_y.SelectAll()
                    Exit Sub
                End If
                coption.Width = Convert.ToInt32(txt_Resolution_x.Text)
                coption.Height = Convert.ToInt32(txt_Resolution_y.Text)
            ElseIf Resolution_SuiCom.SelectedValue.ToString = "Smart-Fit" Then
                coption.Width = 0
                coption.Height = 0
            Else
                ' Preset values have the form "WxH", so "1280x720" splits into width 1280 and
                ' height 720.
                Dim xy() As String = Resolution_SuiCom.SelectedValue.ToString.Split("x"c)
                coption.Width = Convert.ToInt32(xy(0))
                coption.Height = Convert.ToInt32(xy(1))
            End If

            Dim fd As String = FrameRate_SuiCom.SelectedValue.ToString
            pli.ItemConfigInfo.FrameRateSected = fd.Trim
            ' NTSC-style rates are stored as a fraction over 1001; 30000/1001 is about 29.97.
            ' "0.0" is stored like 23.97.
            If fd.Trim = "29.97" Then
                coption.frame_den = 30000
                coption.frame_num = 1001
            ElseIf fd.Trim = "23.97" Then
                coption.frame_den = 24000
                coption.frame_num = 1001
            ElseIf fd.Trim = "14.98" Then
                coption.frame_den = 15000
                coption.frame_num = 1001
            ElseIf fd.Trim = "0.0" Then
                coption.frame_den = 24000
                coption.frame_num = 1001
            Else
                ' Whole rates such as "25" become 25/1; any other text with a decimal point throws
                ' here.
                coption.frame_den = Convert.ToInt32(fd.Trim)
                coption.frame_num = 1
            End If
            coption.vcodec = VideoEncoder_SuiCom.SelectedValue.ToString
            ' The encoder is kept by index as well, because Load restores that combo from VCode
            ' rather than from the value.
            pli.ItemConfigInfo.VCode = VideoEncoder_SuiCom.SelectedIndex

            coption.video_bitrate = Convert.ToInt32(VideoBitrate_SuiCom.SelectedValue)
        End If

        If pli.ItemConfigInfo.ConvertOptionInfo.audio_disable <> 1 Then
            coption.acodec = AudioEncoder_SuiCom.SelectedValue.ToString
            coption.audio_bitrate = Convert.ToInt32(AudioBitrate_SuiCom.SelectedValue)
            coption.audio_sample_rate = Convert.ToInt32(SampleRate_SuiCom.SelectedValue)
            coption.audio_channels = Convert.ToInt32(AudioChannel_SuiCom.SelectedValue)
        End If


        ' All edits are gathered in coption and assigned back to the item's ConvertOptionInfo as
        ' one step before the dialog closes with OK.
        pli.ItemConfigInfo.ConvertOptionInfo = coption
        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Maps a stored size to a resolution combo value: 0 in either dimension gives "Smart-Fit", a
    ''' size found in the list gives "WxH", and any other size gives Custom and sets
    ''' _already_custom. For example, 720x480 missing from the list yields Custom.
    ''' </summary>
    Private Function SetResolution(ByVal width As Integer, ByVal height As Integer, ByVal lstItem As List(Of TListItem)) As String
        Dim resolution As String = ""
        If width = 0 OrElse height = 0 Then
            resolution = "Smart-Fit"
        Else
            resolution = width & "x" & height
            If lstItem.Find(Function(item) item.StrValue = resolution) Is Nothing Then
                resolution = CustomValue
                _already_custom = True
            End If
        End If
        Return resolution
    End Function

    ''' <summary>
    ''' Integers passed here are converted to text implicitly; the flag around the write stops the
    ''' TextChanged handler from rescaling the other box.
    ''' </summary>
    Private Sub SetResolutionText(ByVal tb As System.Windows.Forms.TextBox, ByVal text As String)
        _set_resolution = True
        tb.Text = text
        _set_resolution = False
    End Sub

    ''' <summary>
    ''' Starts with the custom boxes and lock icon hidden and disabled; they appear only once Custom
    ''' is chosen.
    ''' </summary>
    Private Sub SettingForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        _isFirstCustom = True
        _resolution_lock = True
        pic_Resolution_lock.Enabled = False
        txt_Resolution_y.Enabled = pic_Resolution_lock.Enabled
        txt_Resolution_x.Enabled = txt_Resolution_y.Enabled
        pic_Resolution_lock.Visible = False
        txt_Resolution_y.Visible = pic_Resolution_lock.Visible
        txt_Resolution_x.Visible = txt_Resolution_y.Visible
        lab_Resolution_.Visible = txt_Resolution_x.Visible
        pic_Resolution_lock.Visible = False

        ' Profile limits and lists are loaded only for items whose parent is a PlayListView;
        ' otherwise the combos stay unbound.
        If TypeOf pli.Parent Is PlayListView Then
            Dim pi As ProfileInfo = ConverterManager.ConvertProFile.GetProfileInfo(pli.ConverterTypeId)
            RESOLUTION_MAX_X = pi.MaxResolution.Width
            RESOLUTION_MAX_Y = pi.MaxResolution.Height
            RESOLUTION_MIN_X = pi.MinResolution.Width
            RESOLUTION_MIN_Y = pi.MinResolution.Height
            For Each tagcfgitem As TagConfigItem In pi.CusConfigList
                Dim target As System.Windows.Forms.ComboBox = Nothing
                Dim value As String = Nothing
                Select Case tagcfgitem.name
                    Case "s"
                        target = Resolution_SuiCom
                        ' The item's stored size is turned into a combo value through
                        ' SetResolution, so an unknown size selects Custom.
                        value = SetResolution(pli.ItemConfigInfo.ConvertOptionInfo.Width, pli.ItemConfigInfo.ConvertOptionInfo.Height, tagcfgitem.ListItems)
                    Case "r"
                        target = FrameRate_SuiCom
                        value = pli.ItemConfigInfo.FrameRateSected
                    Case "vcodec"
                        ' The encoder combo is bound here and selected by the stored VCode index
                        ' only when it is in range; target stays Nothing, so the generic block
                        ' below skips it.
                        VideoEncoder_SuiCom.ValueMember = "StrValue"
                        VideoEncoder_SuiCom.DisplayMember = "StrName"
                        VideoEncoder_SuiCom.DataSource = tagcfgitem.ListItems
                        If pli.ItemConfigInfo.VCode > -1 AndAlso pli.ItemConfigInfo.VCode < VideoEncoder_SuiCom.Items.Count Then VideoEncoder_SuiCom.SelectedIndex = pli.ItemConfigInfo.VCode
                    Case "b"
                        target = VideoBitrate_SuiCom
                        value = pli.ItemConfigInfo.ConvertOptionInfo.video_bitrate
                    Case "acodec"
                        target = AudioEncoder_SuiCom
                        value = pli.ItemConfigInfo.ConvertOptionInfo.acodec
                    Case "ab"
                        target = AudioBitrate_SuiCom
                        value = pli.ItemConfigInfo.ConvertOptionInfo.audio_bitrate
                    Case "ar"
                        target = SampleRate_SuiCom
                        value = pli.ItemConfigInfo.ConvertOptionInfo.audio_sample_rate
                    Case "ac"
                        target = AudioChannel_SuiCom
                        value = pli.ItemConfigInfo.ConvertOptionInfo.audio_channels
                End Select
                If target IsNot Nothing Then
                    Try
                        ' _loaded is False while the DataSource is set, so the resolution handler
                        ' ignores the selection change that binding raises.
                        _loaded = False
                        target.ValueMember = "StrValue"
                        target.DisplayMember = "StrName"
                        target.DataSource = tagcfgitem.ListItems
                        _loaded = True
                        ' The last item is selected first, then the stored value; once _loaded is
                        ' True, setting Custom here runs the resolution handler and fills the
                        ' boxes.
                        target.SelectedIndex = target.Items.Count - 1
                        target.SelectedValue = value
                    Catch ex As Exception
                        Dim err As String = ex.Message
                    End Try
                End If
            Next

        End If
    End Sub


    ''' <summary>
    ''' Hooks SizeChanged on the new parent so the title keeps centring after it is moved.
    ''' </summary>
    Private Sub TitleLab_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        AddHandler TitleLab.Parent.SizeChanged, AddressOf TitleLab_TextChanged
        FormStyleFunc.SetLabelCenterInControl(TitleLab, MainImage)
    End Sub

    Private Sub TitleLab_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        FormStyleFunc.SetLabelCenterInControl(TitleLab, MainImage)
    End Sub

    ''' <summary>
    ''' Empty text is left alone so the user can clear the box and retype; text that is not a number
    ''' reverts to _last_resolution_x.
    ''' </summary>
    Private Sub txt_Resolution_x_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Resolution_x.TextChanged
        Dim input As Int32 = _old_resolution_x
        Dim ok As Boolean = True
        Try
            If txt_Resolution_x.Text.Trim <> "" Then
                input = Convert.ToInt32(txt_Resolution_x.Text)
            Else
                Return
            End If
        Catch
            ok = False
        End Try
        If Not ok Then
            SetResolutionText(txt_Resolution_x, _last_resolution_x)
            Return
        End If
        ' The last value is recorded before the _set_resolution check, so programmatic writes also
        ' update it.
        _last_resolution_x = input
        If _set_resolution Then Return
        If Resolution_lock Then
            SetResolutionText(txt_Resolution_x, input)
            ' When the lock reads True, height follows the old ratio; with an old size of 640x480
            ' and 800 typed, the height becomes Fix(480 / 640 * 800) = 600.
            SetResolutionText(txt_Resolution_y, CInt(Fix((_old_resolution_y + 0.0) / _old_resolution_x * input)))
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the width handler: empty input is ignored, bad input reverts to _last_resolution_y,
    ''' and when the lock reads True the width is scaled from the old ratio.
    ''' </summary>
    Private Sub txt_Resolution_y_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Resolution_y.TextChanged
        Dim input As Int32 = _old_resolution_y
        Dim ok As Boolean = True
        Try
            If txt_Resolution_y.Text.Trim <> "" Then
                input = Convert.ToInt32(txt_Resolution_y.Text)
            Else
                Return
            End If
        Catch
            ok = False
        End Try
        If Not ok Then
            SetResolutionText(txt_Resolution_y, _last_resolution_y)
            Return
        End If
        _last_resolution_y = input
        If _set_resolution Then Return
        If Resolution_lock Then
            SetResolutionText(txt_Resolution_y, input)
            SetResolutionText(txt_Resolution_x, CInt(Fix((_old_resolution_x + 0.0) / _old_resolution_y * input)))
        End If
    End Sub

#End Region

#End Region
End Class
End Namespace
