' Drives MainForm as a user would through a UserSession: files are dropped into the list, settings
' and profiles are chosen, and conversions are started, stopped or merged. Each test builds its
' steps as an array of Func(Of Boolean) and hands them to _s.Run, often joined with the steps from
' _s.Convert(). It then checks the files left in _s.OutDir with Probe and Duration. A step that
' returns False is one whose form or state is not there yet. The last tests build a PlayListItem
' directly, without MainForm, to check profile loading and the end-of-conversion message.
Imports System.Runtime.InteropServices
Imports VideoConverter.Controls
Imports VideoConverter.Convercer
Imports VideoConverter.CustContrls
Imports VideoConverter.ProFile.Controls
Imports VB.Tests.UserSession

''' <summary>
''' The VB program's conversion jobs, run from MainForm on inputs made with ffmpeg, with the
''' EncoderDLL stand-in doing the work; outputs are checked with ffprobe.
''' </summary>
Public Class ConversionTests
    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets its own session and its own
    ''' output folder.
    ''' </summary>
    Private ReadOnly _s As New UserSession()
    ''' <summary>
    ''' A 4-second video and a 3-second audio file; their lengths reappear below as 00:00:04 and
    ''' 00:00:03 and in the duration checks.
    ''' </summary>
    Private ReadOnly _clip As String = Media.Video("clip.mp4", 4)
    Private ReadOnly _tone As String = Media.Audio("tone.mp3", 3)

    ''' <summary>
    ''' Indexes the list in its current order, so after a move or delete the same index can name
    ''' another item.
    ''' </summary>
    Private Function Item(ByVal index As Integer) As PlayListItem
        Return _s.List.ItemsList(index)
    End Function

    <Fact>
    Public Sub AddFiles_ByDrop_ListsEachWithItsThumbnailAndDuration_AndRefusesJunk()
        Dim junk As String = Path.Combine(_s.OutDir, "junk.mp4")
        ' New Byte(9999) has 10000 elements, all zero, so the file has an .mp4 name but nothing to
        ' decode.
        File.WriteAllBytes(junk, New Byte(9999) {})
        ' Three files are dropped while the count given is 2: only clip and tone are expected to
        ' be listed, and the junk file is refused.
        _s.Run(_s.Drop(2, _clip, _tone, junk),
               Function()
                   Assert.Equal({"clip", "tone"}, _s.List.ItemsList.Select(Function(i) i.VideoOutName).ToArray())
                   Assert.Equal({"00:00:04", "00:00:03"}, _s.List.ItemsList.Select(Function(i) Find(Of Label)(i, "FileTimeLab").Text).ToArray())
                   ' The stored thumbnail path uses backslashes; they are turned into slashes so
                   ' that Image.FromFile finds the file where the separator is a slash.
                   Using thumbnail As Image = Image.FromFile(Item(0).ThumbnailImagePath.Replace("\"c, "/"c))
                       Assert.Equal(New Size(320, 240), thumbnail.Size)
                   End Using
                   ' The audio item gets no thumbnail file, and its media info is marked with
                   ' VideoDisable = 1.
                   Assert.False(File.Exists(Item(1).ThumbnailImagePath))
                   Assert.Equal(1, Item(1).ItemConfigInfo.MediaItemInfo.VideoDisable)
                   Return True
               End Function)
        ' The refusal is shown as a message whose text ends with the rejected path on its own
        ' line.
        Assert.Contains("File add fail:" & vbCrLf & junk, _s.Messages)
    End Sub

    <Fact>
    Public Sub Profile_ForOneItem_ThenForAll_MakesTheOutputs()
        ' First round: with apply-to-all off, profile 201 goes only to the selected tone item, and
        ' clip keeps its default. Second round: with apply-to-all on, profile 122 goes to both
        ' items.
        _s.Run({_s.Drop(2, _clip, _tone),
                Function()
                    Find(Of NewCheckButton)(_s.Main, "applyToAllCheck").Checked = False
                    _s.List.SelectedItem = Item(1)
                    _s.ChooseProfile(201)
                    Return True
                End Function}.Concat(_s.Convert()).Concat({
                Function()
                    _s.List.SelectedItem = Item(0)
                    Find(Of NewCheckButton)(_s.Main, "applyToAllCheck").Checked = True
                    _s.ChooseProfile(122)
                    Return True
                End Function}).Concat(_s.Convert()).ToArray())
        ' The first conversion yields clip.mp4 in H.264 and tone.mp3 in MP3.
        Assert.Contains("codec_name=h264", Probe(_s.OutFile("clip.mp4")))
        Assert.Contains("codec_name=mp3", Probe(_s.OutFile("tone.mp3")))
        ' No width= line means the MP3 output carries no video stream.
        Assert.DoesNotContain("width=", Probe(_s.OutFile("tone.mp3")))
        Assert.Contains("codec_name=mpeg4", Probe(_s.OutFile("clip.avi")))
        ' tone.avi has no video stream to check a codec on, so only its container is checked.
        Assert.Contains("format_name=avi", Probe(_s.OutFile("tone.avi")))
    End Sub

    <Fact>
    Public Sub Settings_ChosenInSettingForm_ReachTheOutput()
        _s.Run({_s.Drop(1, _clip),
                _s.Act(Sub() Click(Find(Of Control)(_s.Main, "OptionBtn"))),
                Function()
                    Dim form As SettingForm = Application.OpenForms.OfType(Of SettingForm)().FirstOrDefault()
                    ' SettingForm opens from the click a moment later, so the step returns False
                    ' until the form is found.
                    If form Is Nothing Then Return False
                    Find(Of ComboBox)(form, "Resolution_SuiCom").SelectedValue = "640x480"
                    Find(Of ComboBox)(form, "FrameRate_SuiCom").SelectedValue = "30"
                    Find(Of ComboBox)(form, "VideoEncoder_SuiCom").SelectedValue = "mpeg4"
                    Find(Of ComboBox)(form, "AudioChannel_SuiCom").SelectedValue = "1"
                    Click(Find(Of Control)(form, "SetOk_Btn"))
                    Return True
                End Function}.Concat(_s.Convert()).ToArray())
        Dim probed As String = Probe(_s.OutFile("clip.mp4"))
        ' Each expected value mirrors one choice made above: the encoder, 640x480, 30 fps shown as
        ' 30/1, and one audio channel.
        For Each expected As String In {"codec_name=mpeg4", "width=640", "height=480", "r_frame_rate=30/1", "channels=1"}
            Assert.Contains(expected, probed)
        Next
    End Sub

    <Fact>
    Public Sub ConvertSeveral_ProgressMoves_AndEachItemEndsConverted()
        ' A 20-second 1280x720 clip converts slowly enough that the progress bar can be sampled
        ' mid-way.
        Dim longer As String = Media.Video("long.mp4", 20, "1280x720")
        Dim progress As New List(Of Long)
        _s.Run(_s.Drop(2, _clip, longer), _s.Start(),
               Function()
                   Dim bar As PlayProgressBar = Find(Of PlayProgressBar)(Item(1), "ConvertProgressBar")
                   ' The bar is read as a whole percentage: for example, Value 37 of MaxValue 200
                   ' gives 3700 \ 200 = 18.
                   If Item(1).ConvertState = ConvertStates.CONVERTING Then progress.Add(bar.Value * 100 \ bar.MaxValue)
                   ' _s.Ended() gives a step; calling it at once makes this sampling step finish
                   ' only when the session has ended.
                   Return _s.Ended()()
               End Function)
        ' Each output must keep its source length to within 0.2 s.
        Assert.InRange(Duration(_s.OutFile("clip.mp4")), 4.0 - 0.2, 4.0 + 0.2)
        Assert.InRange(Duration(_s.OutFile("long.mp4")), 20.0 - 0.2, 20.0 + 0.2)
        ' At least one sample strictly between 0 and 100 shows that the bar moved during the
        ' conversion rather than jumping to its end.
        Assert.Contains(progress, Function(percent) percent > 0 AndAlso percent < 100)
        ' Every item must pass through exactly these four states in this order, with nothing in
        ' between.
        Assert.All(_s.States.Values, Sub(states) Assert.Equal({ConvertStates.ALLOWCONVERT, ConvertStates.CONVERTING, ConvertStates.SUCCESS, ConvertStates.DEFAULT}, states.ToArray()))
        Assert.Contains("Conversion finished! Open the folder now?", _s.Messages)
    End Sub

    <Fact>
    Public Sub Merge_JoinsTheItemsIntoOneFile_AndGivesTheListBack()
        _s.Run({_s.Drop(2, _clip, _tone),
                Function()
                    Find(Of NewCheckButton)(_s.Main, "mergeFilesCheck").Checked = True
                    Return True
                End Function}.Concat(_s.Convert()).Concat({
                Function() _s.List.Controls.OfType(Of PlayListItem)().Count() = 2}).ToArray())
        ' The merged length is the sum of the parts: 4 s + 3 s = 7 s.
        Assert.InRange(Duration(_s.OutFile("Merge Video.mp4")), 7.0 - 0.2, 7.0 + 0.2)
        ' Only the merged file is written; no per-item outputs are left beside it.
        Assert.Equal({"Merge Video.mp4"}, Directory.GetFiles(_s.OutDir).Select(AddressOf Path.GetFileName).ToArray())
    End Sub

    <Fact>
    Public Sub StopOne_ThenStopAll_LeaveNoOutputs()
        Dim longer As String = Media.Video("long.mp4", 20, "1280x720")
        ' Three copies of the 20-second clip ensure that item 2 is still waiting when stop-all is
        ' pressed.
        _s.Run(_s.Drop(3, longer, longer, longer), _s.Start(),
               Function()
                   ' Item 0 is stopped only once it is converting, and the next step then waits
                   ' for item 1 to start.
                   If Item(0).ConvertState <> ConvertStates.CONVERTING Then Return False
                   Click(Item(0).StopBtn)
                   Return True
               End Function,
               Function() Item(1).ConvertState = ConvertStates.CONVERTING,
               _s.Act(Sub() Click(Find(Of Control)(_s.Main, "StopConvertAllBtn"))),
               _s.Ended())
        Assert.Empty(Directory.GetFiles(_s.OutDir))
        ' The item stopped on its own is recorded as FORBIDDEN.
        Assert.Contains(ConvertStates.FORBIDDEN, _s.States(Item(0)))
        ' Item 2 never reaches CONVERTING because stop-all comes while item 1 is still running.
        Assert.DoesNotContain(ConvertStates.CONVERTING, _s.States(Item(2)))
        Assert.Contains("Are you sure you want to stop all the conversion?", _s.Messages)
        ' A stopped run must not end with the finished prompt.
        Assert.DoesNotContain("Conversion finished! Open the folder now?", _s.Messages)
    End Sub

    <Fact>
    Public Sub FilesThatCannotBeConverted_EndFailed_AndTheRestConverts()
        Dim gone As String = Path.Combine(_s.OutDir, "gone.mp4")
        ' The copy lies in the output folder and is deleted after it is listed, so at conversion
        ' time its source is gone.
        File.Copy(_clip, gone)
        _s.Run({_s.Drop(3, gone, _tone, _clip),
                Function()
                    Find(Of NewCheckButton)(_s.Main, "applyToAllCheck").Checked = False
                    File.Delete(gone)
                    ' With apply-to-all off, only item 1 gets a video codec name that no encoder
                    ' has.
                    Dim options As StructDLL.ConvertOption = Item(1).ItemConfigInfo.ConvertOptionInfo
                    options.vcodec = "no-such-codec"
                    Item(1).ItemConfigInfo.ConvertOptionInfo = options
                    Return True
                End Function}.Concat(_s.Convert()).ToArray())
        Assert.Contains(ConvertStates.FAILED, _s.States(Item(0)))
        Assert.Contains(ConvertStates.FAILED, _s.States(Item(1)))
        Assert.Contains(ConvertStates.SUCCESS, _s.States(Item(2)))
        ' Only the third item converts; gone.mp4 was deleted, so it is not left in the folder
        ' either.
        Assert.Equal({"clip.mp4"}, Directory.GetFiles(_s.OutDir).Select(AddressOf Path.GetFileName).ToArray())
    End Sub

    <Fact>
    Public Sub Properties_ShowTheSelectedItem()
        Dim shown As String() = Nothing
        _s.Run(_s.Drop(1, _clip),
               _s.Act(Sub() _s.List.ContextMenuStrip.Items("prepertiesToolStripMenuItem").PerformClick()),
               Function()
                   Dim form As PropertForm = Application.OpenForms.OfType(Of PropertForm)().FirstOrDefault()
                   If form Is Nothing Then Return False
                   ' Controls.Find with True searches the whole form, and the first match for each
                   ' name is read.
                   shown = {"NameVal_Lab", "LengthVal_Lab", "Resolution_Edt", "Frame_Edt", "VideoEncoderText", "Audio_Bitrate_Edt"}.Select(Function(name) form.Controls.Find(name, True)(0).Text).ToArray()
                   Click(Find(Of Control)(form, "Ok_Btn"))
                   Return True
               End Function)
        ' These are the values of the 4-second 320x240 clip at 25 fps, as PropertForm formats
        ' them.
        Assert.Equal({"clip", "00:00:04", "320*240", "25.00 fps", "libx264", "128 kbps"}, shown)
    End Sub

    <Fact>
    Public Sub Preview_PlaysPausesSeeksAndRewindsAtTheEnd()
        ' Times here are in microseconds: 300000 is 0.3 s and 3500000 is 3.5 s of the 4-second
        ' clip.
        Dim player As VideoPlay = VideoPlay.VideoPlayer
        Dim states As New List(Of VideoPlay.PlayerState)
        Dim pausedAt As Long
        ' Every change of PlayState is recorded, so the later step can see that Finished happened.
        AddHandler player.PlayStateChanged, Sub() states.Add(player.PlayState)
        Dim playButton As Func(Of Control) = Function() Find(Of Control)(_s.Main, "PlayBtn")
        _s.Run(_s.Drop(1, _clip),
               Function()
                   Click(playButton())
                   Return True
               End Function,
               Function() player.GetCurrentTime() > 300000,
               Function()
                   Click(playButton())
                   pausedAt = player.GetCurrentTime()
                   Return True
               End Function,
               Function()
                   ' After 300 ms in pause, the position must not have moved from where the pause
                   ' was taken.
                   Threading.Thread.Sleep(300)
                   Assert.Equal(VideoPlay.PlayerState.IsPausing, player.PlayState)
                   Assert.Equal(pausedAt, player.GetCurrentTime())
                   Assert.True(player.ClipPicture())
                   Click(playButton())
                   ' Resumes and seeks to 3.5 s, half a second before the end, so the end comes
                   ' soon.
                   Return player.SetPlayTime(3500000) AndAlso player.GetCurrentTime() >= 3500000
               End Function,
               Function() states.Contains(VideoPlay.PlayerState.Finished) AndAlso player.PlayState = VideoPlay.PlayerState.IsPlaying,
               Function()
                   ' After the rewind, the position must be between 1 s and 3 s.
                   Assert.InRange(player.GetCurrentTime(), 1000000, 3000000)
                   ' Several controls are named StopBtn; the player's own is the one inside
                   ' MainImage.
                   Click(_s.Main.Controls.Find("StopBtn", True).First(Function(c) c.Parent.Name = "MainImage"))
                   Return True
               End Function)
        Assert.Equal(VideoPlay.PlayerState.Default, player.PlayState)
    End Sub

    <Fact>
    Public Sub Snapshots_WhileAClipPlays_AreItsFramesNumberedInThePictureFolder()
        ' Snapshots go to a Picture folder inside the output folder.
        Dim pictures As String = _s.OutFile("Picture")
        _s.Run(_s.Drop(1, _clip),
               Function()
                   Click(Find(Of Control)(_s.Main, "PlayBtn"))
                   Return True
               End Function,
               Function()
                   Click(Find(Of Control)(_s.Main, "CaptureBtn"))
                   Click(Find(Of Control)(_s.Main, "CaptureBtn"))
                   Return True
               End Function)
        ' Two captures are numbered from zero with five digits, and each has the 320x240 size of
        ' the source.
        Assert.Equal({"00000.jpg", "00001.jpg"}, Directory.GetFiles(pictures).Select(AddressOf Path.GetFileName).OrderBy(Function(name) name).ToArray())
        For Each picture As String In Directory.GetFiles(pictures)
            Using image As Image = Image.FromFile(picture)
                Assert.Equal(New Size(320, 240), image.Size)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub OpenButton_ShowsTheOutputFolder_EvenTheDefaultOneEndingInASeparator()
        ' The file named by Recorder is expected to receive the folder the button opens.
        Dim shown As String = Recorder("explorer.exe")
        _s.Run(Function()
                   ' The path is given a trailing backslash, yet the folder recorded must equal
                   ' OutDir without it.
                   SysSetInfo.SysUserSetInfo.Options.OutPutPath = _s.OutDir & "\"
                   Click(Find(Of Control)(_s.Main, "OpenOutPathBtn"))
                   Return True
               End Function,
               Function() File.Exists(shown))
        Assert.Equal(_s.OutDir, File.ReadAllText(shown).Trim())
    End Sub

    <Fact>
    Public Sub DeleteMoveRename_ShapeTheList_AndTheOutputNames()
        _s.Run({_s.Drop(3, _clip, _tone, Media.Video("third.mp4", 2)),
                Function()
                    ' Moving tone up gives tone, clip, third, so the clip item is now at index 1.
                    Click(Find(Of Control)(Item(1), "MoveUpBtn"))
                    Dim clip As PlayListItem = Item(1)
                    ' Raise calls the protected OnMouseDown so that the name label opens its edit
                    ' box.
                    Raise(Find(Of Control)(clip, "OutNameLab"), "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                    Dim box As TextBox = Find(Of TextBox)(clip, "OutNameText")
                    box.Text = "renamed"
                    ' Hiding the box ends the edit; the assertion below shows that the new name
                    ' has been taken.
                    box.Visible = False
                    ' Index 2 is now the third file, which is deleted, leaving tone and renamed.
                    Click(Find(Of Control)(Item(2), "DeleteBtn"))
                    Assert.Equal({"tone", "renamed"}, _s.List.ItemsList.Select(Function(i) i.VideoOutName).ToArray())
                    Return True
                End Function}.Concat(_s.Convert()).Concat(_s.Convert()).ToArray())
        ' Converting twice into the same folder adds (1) to the second set of names rather than
        ' overwriting the first.
        Assert.Equal({"renamed(1).mp4", "renamed.mp4", "tone(1).mp4", "tone.mp4"}, Directory.GetFiles(_s.OutDir).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n).ToArray())
    End Sub

    <Fact>
    Public Sub EditsOnTheItem_CropAndTrimSpans_ShapeTheOutput()
        _s.Run({_s.Drop(1, _clip),
                Function()
                    Dim media As StructDLL.MediaItem = Item(0).ItemConfigInfo.MediaItemInfo
                    ' A 160x120 crop at (80,60) is the centred quarter of the 320x240 picture.
                    media.CropX = 80
                    media.CropY = 60
                    media.CropW = 160
                    media.CropH = 120
                    Item(0).ItemConfigInfo.MediaItemInfo = media
                    ' As the trim dialog's result is stored (MainForm.TrimBtn_Click).
                    Dim spans As New List(Of VideoTimespan) From {New VideoTimespan(0, 1000000), New VideoTimespan(2000000, 3500000)}
                    ' The spans are set on the non-public MediaTimespans property through
                    ' reflection; 1 s + 1.5 s gives the 2.5 s expected below.
                    GetType(PlayListItem).GetProperty("MediaTimespans", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(Item(0), spans)
                    Return True
                End Function}.Concat(_s.Convert()).ToArray())
        Assert.Contains("width=160" & vbLf & "height=120", Probe(_s.OutFile("clip.mp4")))
        Assert.InRange(Duration(_s.OutFile("clip.mp4")), 2.5 - 0.2, 2.5 + 0.2)
    End Sub

    <Fact>
    Public Sub ProfileFile_GivesTheConvertOptions()
        ' The profile manager is set up in order: settings, controls, icons, groups, then the
        ' profile folder.
        SysSetInfo.LoadSysSetInfo()
        ConverterManager.ConvertProFile = New ProfileManager()
        ConverterManager.ConvertProFile.InitControl()
        ConverterManager.ConvertProFile.InitImage(PathOf("skins/ProfileIcons.xml"))
        ConverterManager.ConvertProFile.InitGroup(PathOf("Group.xml"))
        ConverterManager.ConvertProFile.InitInfo(PathOf("profile"))
        Using listItem As New PlayListItem()
            ' Setting ConverterTypeId fills ItemConfigInfo.ConvertOptionInfo from that profile;
            ' 121 gives MP4 with H.264 and AAC.
            listItem.ConverterTypeId = 121
            Dim mp4 As StructDLL.ConvertOption = listItem.ItemConfigInfo.ConvertOptionInfo
            Assert.Equal({".mp4", "mp4", "libx264", "aac"}, {mp4.outfile, mp4.format, mp4.vcodec, mp4.acodec})
            Assert.Equal({0, 0, 25, 1, 2000000, 128000, 44100, 2, 16, 0}, {mp4.Width, mp4.Height, mp4.frame_den, mp4.frame_num, mp4.video_bitrate, mp4.audio_bitrate, mp4.audio_sample_rate, mp4.audio_channels, mp4.audio_sample_bits, mp4.video_disable})
            ' cbSize must equal the marshalled size of the structure.
            Assert.Equal(Marshal.SizeOf(GetType(StructDLL.ConvertOption)), mp4.cbSize)
            listItem.ConverterTypeId = 201
            Dim mp3 As StructDLL.ConvertOption = listItem.ItemConfigInfo.ConvertOptionInfo
            ' Profile 201 gives MP3 with video disabled and no video codec.
            Assert.Equal({".mp3", "libmp3lame", "1", Nothing}, {mp3.outfile, mp3.acodec, mp3.video_disable.ToString(), mp3.vcodec})
        End Using
    End Sub

    <Fact>
    Public Sub EndMessage_FinishesOnlyAnItemThatIsConverting()
        SysSetInfo.LoadSysSetInfo()
        Using listItem As New PlayListItem()
            listItem.ConvertState = ConvertStates.CONVERTING
            ' The state is read right after the send returns: CONVERTING becomes SUCCESS, while
            ' FORBIDDEN is left as it is.
            FuncDLL.SendMessage(listItem.Handle, &H7E9, 0, IntPtr.Zero)
            Assert.Equal(ConvertStates.SUCCESS, listItem.ConvertState)
            listItem.ConvertState = ConvertStates.FORBIDDEN
            FuncDLL.SendMessage(listItem.Handle, &H7E9, 0, IntPtr.Zero)
            Assert.Equal(ConvertStates.FORBIDDEN, listItem.ConvertState)
        End Using
    End Sub
End Class
