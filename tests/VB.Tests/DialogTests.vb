' Opens each of MainForm's dialogs through its button or menu item and plays steps on it through
' _s.Run. OnDialog turns an action on a dialog into a step that waits for the dialog to be
' visible, while Opening and Press click buttons by name. Dialogs created by the test itself
' (Regist, ShowMessage) are shown through Drive instead, which plays steps from a timer inside the
' modal loop. Results are checked in the item's stored settings or, after a conversion, in the
' output files through the Pixel and MeanVolume helpers, which both run the Ffmpeg helper.
Imports System.Reflection
Imports VideoConverter.Controls
Imports VideoConverter.Convercer
Imports VideoConverter.CustContrls
Imports VideoConverter.ProFile.Controls
Imports VB.Tests.UserSession

''' <summary>
''' The editing dialogs that MainForm opens (trim, split, edit, 3D edit, customize, register,
''' message box), each opened as the user opens it and driven through its own controls; where the
''' job ends in a file, the list is converted and the output checked with ffmpeg.
''' </summary>
Public Class DialogTests
    ''' <summary>
    ''' Each test instance gets its own session and output folder, so Outputs sees only that test's
    ''' files.
    ''' </summary>
    Private ReadOnly _s As New UserSession()

    ''' <summary>A step that waits for a dialog of type T, then acts on it.</summary>
    Private Shared Function OnDialog(Of T As Form)(ByVal act As Action(Of T)) As Func(Of Boolean)
        Return Function()
                   Dim form As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
                   If form Is Nothing Then Return False
                   act(form)
                   Return True
               End Function
    End Function

    Private Function Opening(ByVal button As String) As Func(Of Boolean)
        ' The click goes through _s.Act, so the step succeeds even if the button opens a modal
        ' dialog.
        Return _s.Act(Sub() Click(Find(Of Control)(_s.Main, button)))
    End Function

    ''' <summary>
    ''' Clicks the named button times times; each click of an up or down button moves its value by
    ''' one step.
    ''' </summary>
    Private Shared Sub Press(ByVal form As Control, ByVal button As String, Optional ByVal times As Integer = 1)
        For i As Integer = 1 To times
            Click(Find(Of Control)(form, button))
        Next
    End Sub

    Private Function Outputs() As String()
        ' Names are sorted so tests can compare them with a fixed array.
        Return Directory.GetFiles(_s.OutDir).Select(AddressOf Path.GetFileName).OrderBy(Function(name) name).ToArray()
    End Function

    <Fact>
    Public Sub Trim_FromTheListMenu_KeepsTheSpansSet_MergedIntoOneOutput()
        Dim clip As String = Media.Video("trim12.mp4", 12)
        ' The menu item is a non-public property of MainForm, read through reflection.
        Dim menuItem As PropertyInfo = GetType(MainForm).GetProperty("ClipMenuItem", BindingFlags.NonPublic Or BindingFlags.Instance)
        _s.Run({_s.Drop(1, clip),
                _s.Act(Sub() DirectCast(menuItem.GetValue(_s.Main), ToolStripItem).PerformClick()),
                OnDialog(Of TrimForm)(
                    Sub(trim)
                        ' 3 s to the end, then a second span from the start to 2 s.
                        Press(trim, "SetStartTimeUpBtn", 3)
                        ' Three presses on the start move it from 0 s to 3 s, giving a span of 3 s
                        ' to 12 s.
                        Press(trim, "SetStartTimeOkBtn")
                        Press(trim, "AddClipBtn")
                        Dim spans As TrimListView = Find(Of TrimListView)(trim, "TrimItemsListView")
                        ' Controls(1) is the span just added by AddClipBtn.
                        spans.SelectedItem = DirectCast(spans.Controls(1), TrimItem)
                        ' Ten presses bring the end down from 12 s to 2 s.
                        Press(trim, "SetEndTimeDownBtn", 10)
                        Press(trim, "SetEndTimeOkBtn")
                        Find(Of NewCheckButton)(trim, "mergeFilesCheck").Checked = True
                        Press(trim, "OkBtn")
                    End Sub)}.Concat(_s.Convert()).ToArray())
        Assert.Equal({"trim12.mp4"}, Outputs())
        ' The merged output is 9 s + 2 s = 11 s, give or take 0.1 s.
        Assert.InRange(Duration(_s.OutFile("trim12.mp4")), 10.9, 11.1)
    End Sub

    <Fact>
    Public Sub TrimSpans_KeepOverASecond_AndTheLastOneCannotBeDeleted()
        _s.Run(_s.Drop(1, Media.Video("trim12.mp4", 12)),
               Opening("TrimBtn"),
               OnDialog(Of TrimForm)(
                   Sub(trim)
                       Dim spans As TrimListView = Find(Of TrimListView)(trim, "TrimItemsListView")
                       ' Twenty presses each way would make the span's start and end cross.
                       ' Instead, the end stops at 2 s and the start stays at 0 s, so the span
                       ' stays longer than a second.
                       Press(trim, "SetEndTimeDownBtn", 20)
                       Press(trim, "SetStartTimeUpBtn", 20)
                       Assert.Equal("00:00:02", Find(Of Label)(Find(Of Control)(trim, "ShowEndTimePic"), "ShowEndTimeLab").Text)
                       Assert.Equal("00:00:00", Find(Of Label)(Find(Of Control)(trim, "ShowStartTimePic"), "ShowStartTimeLab").Text)
                       Press(trim, "SetEndTimeOkBtn")
                       ' The span's end is in microseconds: 2 s is 2000000.
                       Assert.Equal(2000000L, spans.SelectedItem.EndTime)
                       ' Deleting the only span still leaves one span, whose end reads the full 12
                       ' s again.
                       Press(trim, "DelClipBtn")
                       Assert.Equal(1, spans.Count)
                       Assert.Equal(12000000L, spans.SelectedItem.EndTime)
                       Press(trim, "ExitBtn")
                   End Sub),
               Function()
                   ' Leaving through ExitBtn keeps the item's total time at the full 12 s.
                   Assert.Equal(12000000L, _s.List.ItemsList(0).GetTotalTime())
                   Return True
               End Function)
    End Sub

    <Fact>
    Public Sub TrimSegments_OfANameWithBraces_AreAdded()
        _s.Run(_s.Drop(1, Media.Video("trim{1}.mp4", 4)),
               Opening("TrimBtn"),
               OnDialog(Of TrimForm)(
                   Sub(trim)
                       Press(trim, "AddClipBtn")
                       ' A name holding braces still lets a span be added: the list grows from one
                       ' span to two.
                       Assert.Equal(2, Find(Of TrimListView)(trim, "TrimItemsListView").Count)
                       Press(trim, "ExitBtn")
                   End Sub))
    End Sub

    <Fact>
    Public Sub Split_ByNumber_CutsTheOutputIntoThatManyEqualParts()
        _s.Run({_s.Drop(1, Media.Video("split12.mp4", 12)),
                Opening("SplitBtn"),
                OnDialog(Of SplitForm)(
                    Sub(split)
                        Find(Of RadioButton)(split, "splitByNumRadio").Checked = True
                        Find(Of TextBox)(split, "splitByNumText").Text = "3"
                        Press(split, "OkBtn")
                    End Sub)}.Concat(_s.Convert()).ToArray())
        ' Three equal parts of 12 s are 4 s each, named with _1 to _3 after the source name.
        Assert.Equal({"split12_1.mp4", "split12_2.mp4", "split12_3.mp4"}, Outputs())
        For Each part As String In Outputs()
            Assert.InRange(Duration(_s.OutFile(part)), 3.9, 4.1)
        Next
    End Sub

    <Fact>
    Public Sub Split_ByMinutes_CutsEveryMinute_AndRefusesMorePartsOrMinutesThanTheLength()
        Dim split As SplitForm = Nothing
        ' The 65-second source is small, 160x120, so cutting it stays quick.
        _s.Run({_s.Drop(1, Media.Video("split65.mp4", 65, "160x120")),
                Opening("SplitBtn"),
                OnDialog(Of SplitForm)(
                    Sub(form)
                        split = form
                        Dim parts As TextBox = Find(Of TextBox)(split, "splitByNumText")
                        parts.Text = "66"
                        ' 66 parts is more than the 65 seconds of video, so the box refuses the
                        ' text and stays empty.
                        Assert.Equal("", parts.Text)
                        Find(Of RadioButton)(split, "splitByTimeRadio").Checked = True
                    End Sub),
                _s.Act(Sub() Find(Of TextBox)(split, "splitByTimeText").Text = "2"),
                Function()
                    ' Once the message is answered, the box is emptied.
                    If _s.Messages.Count = 0 OrElse Find(Of TextBox)(split, "splitByTimeText").Text <> "" Then Return False
                    ' Exactly one message must have been shown.
                    Assert.Equal("The durations should not be more " & vbCrLf & "than the original length of video.", _s.Messages.Single())
                    Find(Of TextBox)(split, "splitByTimeText").Text = "1"
                    Press(split, "OkBtn")
                    Return True
                End Function}.Concat(_s.Convert()).ToArray())
        ' One-minute parts of 65 s give a 60 s part and a 5 s part.
        Assert.Equal({"split65_1.mp4", "split65_2.mp4"}, Outputs())
        Assert.InRange(Duration(_s.OutFile("split65_1.mp4")), 59.9, 60.2)
        Assert.InRange(Duration(_s.OutFile("split65_2.mp4")), 4.8, 5.1)
    End Sub

    <Fact>
    Public Sub Edit_CropRotationColourVolumeAndFadeIn_ReachTheOutput()
        Dim clip As String = Media.Video("edit6.mp4", 6)
        _s.Run({_s.Drop(1, clip),
                Opening("EditBtn"),
                OnDialog(Of VideoEditForm)(
                    Sub(edit)
                        ' 240x200 of the 320x240 picture, turned clockwise, grey, at half volume,
                        ' fading in over 2 s.
                        Find(Of NumericUpDown)(edit, "LeftNum").Value = 40
                        ' 40 from each side and 20 from top and bottom leave 320 - 80 = 240 by 240
                        ' - 40 = 200.
                        Find(Of NumericUpDown)(edit, "RightNum").Value = 40
                        Find(Of NumericUpDown)(edit, "TopNum").Value = 20
                        Find(Of NumericUpDown)(edit, "BottomNum").Value = 20
                        Press(edit, "ClockwiseVideoBtn")
                        Find(Of ComboBox)(edit, "EffectBox").SelectedValue = CInt(StructDLL.Effects.Gray)
                        Press(edit, "btn_subVol", 5)
                        Press(edit, "SetFadeInUpBtn", 2)
                        Press(edit, "OkBtn")
                    End Sub)}.Concat(_s.Convert()).ToArray())
        Dim output As String = _s.OutFile("edit6.mp4")
        Assert.Contains("width=240" & vbLf & "height=200", Probe(output))
        ' The turned picture, 200x240, stands between black bars in the 240x200 frame.
        Assert.True(Pixel(output, 3, 100).All(Function(c) c < 20))
        ' A grey pixel has nearly equal red, green and blue, here within 10 of each other along
        ' row 50.
        For Each x As Integer In {50, 80, 110, 140, 170}
            Dim grey As Byte() = Pixel(output, x, 50)
            Assert.True(grey.Max() - grey.Min() < 10, x & ": " & String.Join(",", grey))
        Next
        ' Five presses of the volume-down button must lower the mean level at 3 s by more than 5
        ' dB.
        Assert.True(MeanVolume(output, 3) < MeanVolume(clip, 3) - 5)
        ' Over the first 0.3 s of the fade-in, the level must be more than 10 dB below the level
        ' at 3 s.
        Assert.True(MeanVolume(output, 0, 0.3) < MeanVolume(output, 3) - 10)
    End Sub

    <Fact>
    Public Sub Watermark_ImageAppliedToAll_LandsOnTheSamePlaceOfEachOutput()
        ' The logo is written beside the output folder, not inside it, and named after that folder
        ' so sessions do not share it.
        Dim logo As String = Path.Combine(_s.OutDir, "..", "blue-" & Path.GetFileName(_s.OutDir) & ".png")
        ' ffmpeg's lavfi colour source writes one 64x64 frame of pure blue.
        Ffmpeg("-f lavfi -i color=c=blue:s=64x64 -frames:v 1 """ & logo & """")
        Dim edit As VideoEditForm = Nothing
        Dim answered As Boolean = False
        Dim thumbnailsStopping As Threading.Tasks.Task = Nothing
        _s.Run({_s.Drop(2, Media.Video("wm320.mp4", 3), Media.Video("wm160.mp4", 3, "160x120")),
                Opening("EditBtn"),
                OnDialog(Of VideoEditForm)(
                    Sub(form)
                        edit = form
                        Find(Of CustContrls.ImagePreviewList)(edit, "ImgPreList").SelectedIndex = 0
                        Find(Of RadioButton)(edit, "rbImageType").Checked = True
                        Press(edit, "rbImageType")
                        Find(Of PlayProgressBar)(edit, "Transparency_Track").Value = 255
                    End Sub),
                _s.Act(Sub() Press(edit, "ImageWaterBtn")),
                Function()
                    ' Mono's file dialog, wherever it is stacked: its file name box and Open
                    ' button, pressed again until the dialog has closed.
                    Dim dialog As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.GetType().Assembly Is GetType(Form).Assembly AndAlso AllControls(f).OfType(Of Button)().Any(Function(b) b.Text = "Open"))
                    ' Before the dialog opens this returns False; after Open has been pressed and
                    ' the dialog is gone, it returns True.
                    If dialog Is Nothing Then Return answered
                    ' It draws the pictures of each folder it lists on a thread that waits for this
                    ' one under a lock that Open takes here: that drawing is stopped from another
                    ' thread first.
                    Dim view As Control = AllControls(dialog).First(Function(c) c.GetType().Name = "MWFFileView")
                    Dim thumbnails As Object = view.GetType().GetField("thumbCreator", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(view)
                    If thumbnails Is Nothing Then Return False
                    ' A stop task is started once for each thumbnail creator; a new creator, told
                    ' apart by AsyncState, gets its own task.
                    If thumbnailsStopping Is Nothing OrElse thumbnailsStopping.AsyncState IsNot thumbnails Then
                        thumbnailsStopping = Threading.Tasks.Task.Factory.StartNew(Sub(creator) creator.GetType().GetMethod("Stop").Invoke(creator, Nothing), thumbnails)
                    End If
                    If Not thumbnailsStopping.IsCompleted Then Return False
                    ' The editable combo box is the dialog's file name box.
                    AllControls(dialog).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = logo
                    AllControls(dialog).OfType(Of Button)().First(Function(b) b.Text = "Open").PerformClick()
                    answered = True
                    ' False keeps this step running, so the next tick either presses Open again or
                    ' finds the dialog closed.
                    Return False
                End Function,
                OnDialog(Of VideoEditForm)(
                    Sub(form)
                        Press(edit, "ApplytoallBtn")
                        Press(edit, "OkBtn")
                    End Sub)}.Concat(_s.Convert()).ToArray())
        ' The default area is a quarter of the picture, centred: 80x60 at (120,90) of 320x240.
        For Each output As String In {"wm320.mp4", "wm160.mp4"}
            ' The width and height are read from the probe lines in the order they come, width
            ' first.
            Dim size As String() = Probe(_s.OutFile(output)).Split({vbLf}, StringSplitOptions.None).Where(Function(l) l.StartsWith("width=") OrElse l.StartsWith("height=")).Select(Function(l) l.Split("="c)(1)).ToArray()
            ' The point lies 5 pixels inside the top-left corner of the area, scaled to each
            ' picture: (125,95) on 320x240 and (62,47) on 160x120.
            Dim blue As Byte() = Pixel(_s.OutFile(output), CInt(size(0)) * 125 \ 320, CInt(size(1)) * 95 \ 240)
            ' In rgb24 the bytes are red, green, blue, so blue must be high and the other two low.
            Assert.True(blue(2) > 180 AndAlso blue(0) < 60 AndAlso blue(1) < 60, output & ": " & String.Join(",", blue))
        Next
    End Sub

    <Fact>
    Public Sub WatermarkApplyToAll_ScalesTheAreaToEachPicture_AndLeavesAudioAlone()
        _s.Run(_s.Drop(3, Media.Video("wm320.mp4", 3), Media.Video("wm160.mp4", 3, "160x120"), Media.Audio("wm.mp3", 3)),
               Opening("EditBtn"),
               OnDialog(Of VideoEditForm)(
                   Sub(edit)
                       Find(Of CustContrls.ImagePreviewList)(edit, "ImgPreList").SelectedIndex = 0
                       Find(Of RadioButton)(edit, "rbTextType").Checked = True
                       Press(edit, "rbTextType")
                       Find(Of TextBox)(edit, "WaterText").Text = "Mine"
                       Find(Of PlayProgressBar)(edit, "Transparency_Track").Value = 200
                       Press(edit, "ApplytoallBtn")
                       Press(edit, "OkBtn")
                   End Sub),
               Function()
                   Dim marks As StructDLL.WatermarkInfo() = _s.List.ItemsList.Select(Function(i) i.ItemConfigInfo.MediaItemInfo.WaterMarkInfo).ToArray()
                   ' The 320x240 item gets the default centred quarter: 80x60 at (120,90).
                   Assert.Equal({120, 90, 80, 60}, {marks(0).water_X, marks(0).water_Y, marks(0).water_W, marks(0).water_H})
                   ' The 160x120 item gets the same area scaled by one half: 40x30 at (60,45).
                   Assert.Equal({60, 45, 40, 30}, {marks(1).water_X, marks(1).water_Y, marks(1).water_W, marks(1).water_H})
                   Assert.Equal({"Mine", "Mine"}, {marks(0).waterText, marks(1).waterText})
                   Assert.Equal({200, 200}, {marks(0).transparency, marks(1).transparency})
                   Assert.Equal(StructDLL.Water_Type.WATERMARK_TYPE_TEXT, marks(1).watermartType)
                   ' The audio item gets no watermark, and its WatermarkSelect stays 0.
                   Assert.Equal(StructDLL.Water_Type.WATERMARK_TYPE_NONE, marks(2).watermartType)
                   Assert.Equal({2, 2, 0}, _s.List.ItemsList.Select(Function(i) i.ItemConfigInfo.WatermarkSelect).ToArray())
                   Return True
               End Function)
    End Sub

    <Fact>
    Public Sub Edit3D_OpensOnThe3DTab_AndGivesTheItemTheAnaglyph()
        _s.Run(_s.Drop(1, Media.Video("edit6.mp4", 6)),
               Opening("btn_3dEdit"),
               OnDialog(Of VideoEditForm)(
                   Sub(edit)
                       ' Opened from btn_3dEdit, the editor shows its 3D tab and hides the plain
                       ' effect tab.
                       Assert.True(Find(Of Panel)(edit, "Tab3DEffectPanel").Visible)
                       Assert.False(Find(Of Panel)(edit, "TabEffectPanel").Visible)
                       Find(Of ComboBox)(edit, "EffectBox_3d").SelectedValue = CInt(StructDLL.Effects_3D.Red_Cyan)
                       Press(edit, "OkBtn")
                   End Sub),
               Function()
                   Dim item As StructDLL.MediaItem = _s.List.ItemsList(0).ItemConfigInfo.MediaItemInfo
                   Assert.Equal(StructDLL.Effects_3D.Red_Cyan, item.EffectID_3d)
                   ' The anaglyph's first argument is expected to be 20 below
                   ' StructDLL.DefaultDepthValue.
                   Assert.Equal(StructDLL.DefaultDepthValue - 20, item.PEffectArgs_3D.arg1)
                   Return True
               End Function)
    End Sub

    <Fact>
    Public Sub Customize_HidesTheGroupsUnchecked()
        _s.Run(_s.Drop(1, Media.Video("edit6.mp4", 6)),
               _s.Act(Sub()
                          ' The profile box is a private field of ProfileManager, reached through
                          ' reflection to click its customize button.
                          Dim box As Control = DirectCast(GetType(ProfileManager).GetField("_profileBox", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(ConverterManager.ConvertProFile), Control)
                          Click(Find(Of Control)(box, "btn_custom"))
                      End Sub),
               OnDialog(Of Customize)(
                   Sub(customize)
                       Dim audio As TreeNode = customize.treeView1.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Audio")
                       audio.Checked = False
                       ' After Audio is unchecked, CheckNodes is run on that node before OK is
                       ' pressed.
                       customize.CheckNodes(audio)
                       Press(customize, "OkBtn")
                   End Sub),
               Function()
                   ' MainForm reads the tree once the dialog's modal loop has returned.
                   If Application.OpenForms.OfType(Of Customize)().Any(Function(f) f.Visible) Then Return False
                   ' With Audio hidden, the displayed groups are expected to be Recent, Video and
                   ' Mobile, in that order.
                   Assert.Equal({"Recent", "Video", "Mobile"}, ConverterManager.ConvertProFile.ProfileGroup_Display.Select(Function(g) g.title).ToArray())
                   Return True
               End Function)
    End Sub

    <Fact>
    Public Sub Register_RefusesAWrongCode_BuyNowOpensTheBuyAddress_AndTryItCloses()
        SysSetInfo.LoadSysSetInfo()
        ' Registration state is loaded before the dialog opens, so the IsRegist value checked at
        ' the end comes from a known start.
        RegistInfo.CheckRegister()
        Dim messages As New List(Of String)
        Dim address As String = Recorder("iexplore.exe")
        Using register As New Regist()
            Dim result As DialogResult = Drive(
                AddressOf register.ShowDialog,
                Function()
                    If Not register.Visible Then Return False
                    Find(Of TextBox)(register, "txtLicensedMail").Text = "someone@example.com"
                    Find(Of TextBox)(register, "txtRegistrationCode").Text = "WRONG-1234"
                    ' RegistNowBtn opens a modal message, so the press is queued with BeginInvoke
                    ' and this tick can return.
                    register.BeginInvoke(New Action(Sub() Press(register, "RegistNowBtn")))
                    Return True
                End Function,
                Function()
                    Dim box As ShowMessage = Application.OpenForms.OfType(Of ShowMessage)().FirstOrDefault(Function(f) f.Visible)
                    If box Is Nothing Then Return False
                    messages.Add(Find(Of Control)(box, "textBoxMessage").Text)
                    Press(box, "OkBtn")
                    Return True
                End Function,
                Function()
                    If Application.OpenForms.OfType(Of ShowMessage)().Any(Function(f) f.Visible) Then Return False
                    ' BuyNow is pressed only after the failure message has closed.
                    Press(register, "BuyNow_Btn")
                    Return True
                End Function,
                Function()
                    If Not File.Exists(address) Then Return False
                    ' The trial button is pressed once the recorder file shows that the buy
                    ' address was opened.
                    Press(register, "FreeTrail_Btn")
                    Return True
                End Function)
            Dim url As String = BuyInfo.getBuyNowUrl(ReleaseInfo.IsRegnow)
            ' The last 18 characters of the built address are left out, and the recorded text must
            ' start with the rest.
            Assert.StartsWith(url.Substring(0, url.Length - 18), File.ReadAllText(address))
            Assert.Equal({"Register failure."}, messages)
            Assert.NotEqual(DialogResult.OK, result)
            ' A wrong code leaves IsRegist at 1.
            Assert.Equal(1, SysSetInfo.SysUserSetInfo.IsRegist)
        End Using
    End Sub

    <Fact>
    Public Sub About_FromTheHelpMenu_ShowsTheVersionAndAddresses()
        Dim menuItem As PropertyInfo = GetType(MainForm).GetProperty("aboutToolStripMenuItem1", BindingFlags.NonPublic Or BindingFlags.Instance)
        ' The menu click is queued with BeginInvoke so that About's modal loop does not block this
        ' step.
        _s.Run(_s.Act(Sub() _s.Main.BeginInvoke(New Action(Sub() DirectCast(menuItem.GetValue(_s.Main), ToolStripItem).PerformClick()))),
               OnDialog(Of About)(
                   Sub(about)
                       Assert.Equal("Version " & ReleaseInfo.Version, Find(Of Control)(about, "VersionLable").Text)
                       Assert.Equal(ReleaseInfo.SupportURL, Find(Of Control)(about, "SupportUrl").Text)
                       Assert.Equal(ReleaseInfo.ProductPage, Find(Of Control)(about, "HomePageUrl").Text)
                       Press(about, "ExitBtn")
                   End Sub))
    End Sub

    <Fact>
    Public Sub MessageBox_ShowsOnlyTheButtonsAskedFor()
        SysSetInfo.LoadSysSetInfo()
        Dim shown As String() = Nothing
        Dim result As DialogResult = Drive(
            Function() ShowMessage.MsgBox.Show("Information", "Do you want to quit the program?", ShowMessage.PicType.question, MessageBoxButtons.YesNo),
            Function()
                Dim box As ShowMessage = Application.OpenForms.OfType(Of ShowMessage)().FirstOrDefault(Function(f) f.Visible)
                If box Is Nothing Then Return False
                ' Only the controls that are visible are kept, in the order listed; YesNo must
                ' show just No and Yes.
                shown = {"OkBtn", "CancelBtn", "NoBtn", "YesBtn", "ckb_messageNextShow"}.Where(Function(name) Find(Of Control)(box, name).Visible).ToArray()
                Press(box, "NoBtn")
                Return True
            End Function)
        Assert.Equal({"NoBtn", "YesBtn"}, shown)
        Assert.Equal(DialogResult.No, result)
    End Sub

    ''' <summary>
    ''' Shows a dialog and plays the steps on it from a timer, each once the one before returned
    ''' True; what opens a dialog of its own goes through BeginInvoke.
    ''' </summary>
    Private Shared Function Drive(ByVal show As Func(Of DialogResult), ByVal ParamArray steps() As Func(Of Boolean)) As DialogResult
        ' The index of the next step to run, moved on by the timer only when that step returns
        ' True.
        Dim index As Integer = 0
        Dim failure As Exception = Nothing
        ' The whole dialog gets one minute from the start, not one minute per step.
        Dim deadline As DateTime = DateTime.Now.AddMinutes(1)
        ' A Windows Forms timer ticks on the UI thread, so its steps run inside the modal loop of
        ' show().
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick,
                Sub()
                    Try
                        If DateTime.Now > deadline Then Throw New TimeoutException("Step " & index & " did not end.")
                        ' A step that returns False is tried again at the next tick, 100 ms later.
                        If index < steps.Length AndAlso steps(index)() Then index += 1
                    Catch ex As Exception
                        If failure Is Nothing Then failure = ex
                        ' After a failure, the index jumps to the end so no later step runs.
                        ' Setting DialogResult on every open form then closes any modal dialog so
                        ' show() can return.
                        index = steps.Length
                        For Each form As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                            form.DialogResult = DialogResult.Cancel
                        Next
                    End Try
                End Sub
            timer.Start()
            Dim result As DialogResult = show()
            ' ExceptionDispatchInfo throws the first failure again with its original stack trace.
            If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
            ' If the dialog closed before every step had run, the counts differ and the test
            ' fails.
            Assert.Equal(steps.Length, index)
            Return result
        End Using
    End Function

    Private Shared Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        ' Walks the whole control tree depth first, each control before its own children.
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    ''' <summary>The RGB colour of one pixel of the frame at 2 s.</summary>
    Private Shared Function Pixel(ByVal file As String, ByVal x As Integer, ByVal y As Integer) As Byte()
        ' Seeks to 2 s, crops a 2x2 block at (x,y) as raw RGB, and keeps the first three bytes,
        ' the top-left pixel.
        Return Ffmpeg(String.Format("-ss 2 -i ""{0}"" -frames:v 1 -vf crop=2:2:{1}:{2} -f rawvideo -pix_fmt rgb24 -", file, x, y)).Item1.Take(3).ToArray()
    End Function

    ''' <summary>Mean volume in dB of the audio from start on, for length seconds.</summary>
    Private Shared Function MeanVolume(ByVal file As String, ByVal start As Double, Optional ByVal length As Double = 1) As Double
        ' The later -v info overrides the -v error that Ffmpeg adds, because volumedetect reports
        ' at info level; the invariant culture writes start and length with a decimal point.
        Dim report As String = Ffmpeg(String.Format(Globalization.CultureInfo.InvariantCulture, "-v info -ss {1} -t {2} -i ""{0}"" -af volumedetect -f null -", file, start, length)).Item2
        ' 13 is the length of "mean_volume: ", so at points to the first character of the number.
        Dim at As Integer = report.IndexOf("mean_volume: ") + 13
        Return Double.Parse(report.Substring(at, report.IndexOf(" dB", at) - at), Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Runs ffmpeg; its output as bytes and its messages as text.</summary>
    Private Shared Function Ffmpeg(ByVal arguments As String) As Tuple(Of Byte(), String)
        Using p As Process = Process.Start(New ProcessStartInfo("ffmpeg", "-v error -y -nostdin " & arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
            ' Standard error is read in the background while standard output is copied, so neither
            ' pipe can fill up and stall ffmpeg.
            Dim errors As Threading.Tasks.Task(Of String) = p.StandardError.ReadToEndAsync()
            Dim output As New MemoryStream()
            p.StandardOutput.BaseStream.CopyTo(output)
            p.WaitForExit()
            Return Tuple.Create(output.ToArray(), errors.Result)
        End Using
    End Function
End Class
