' Runs the main window of a video conversion tool. Media files go into playListView, where the
' user can preview, trim, split and edit them, choose an output profile, and hand the list to
' ConverterManager. StartAddFiles probes files on a background thread while a modal FrmProcess is
' shown; AddFiles marshals each accepted item to the UI thread and closes that dialog when it
' finishes. LoadProfiles reads profile data on another thread and then queues FillProfileBox onto
' the UI thread. Conversion runs on a worker thread, and ConverterManager_ConvertStateChanged
' locks or restores the controls at its start and end. playListView_ControlChanged recomputes
' which commands fit the current list, and many handlers read and write the shared settings in
' AppInfo.SysSetInfo.SysUserSetInfo and ConverterManager's type-level members.
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Threading
Imports System.IO
Imports VideoConverter.CustContrls
Imports VideoConverter.Convercer
Imports VideoConverter.Controls
Imports VideoConverter.ProFile.Controls

Namespace VideoConverter
Partial Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' The progress dialog shown by StartAddFiles. It is created on the UI thread and closed from
    ''' AddFiles' Finally block, which runs on the background thread, so it is reached from both
    ''' threads.
    ''' </summary>
    Private _frm As FrmProcess
    Private Const WM_SIZE As Integer = &H5
    ''' <summary>
    ''' A custom window message handled in DefWndProc, where it marks playback as finished.
    ''' </summary>
    Private Const MSG_RENDER_END As Integer = &H7EA
    ''' <summary>
    ''' The WS_ constants below are OR-ed into the window style in CreateParams.
    ''' </summary>
    Private Const WS_SYSMENU As Integer = &H80000
    Private Const WS_MAXIMIZEBOX As Integer = &H10000
    Private Const WS_MINIMIZEBOX As Integer = &H20000
    Private Const WS_CLIPCHILDREN As Integer = &H2000000
    ''' <summary>
    ''' CreateParams assigns this value as the whole class style, replacing any class style bits the
    ''' base form set.
    ''' </summary>
    Private Const CS_DBLCLKS As Integer = &H8
    ''' <summary>
    ''' Its length is what registToolStripMenuItem_Click cuts from the end of the title, so it must
    ''' stay identical to the suffix that MainForm_Shown formats into the title.
    ''' </summary>
    Private Const UNREGISTERED As String = " - Unregistered"

    Private _editform As VideoEditForm
    Private _trimForm As TrimForm
    ''' <summary>
    ''' canUpdate, isAutoUpdate and isChecked are read by timer_Tick to decide whether to install a
    ''' downloaded update, show FrmUpdate, or report that no update exists.
    ''' </summary>
    Private canUpdate As Boolean
    Private isAutoUpdate As Boolean = True
    Private isChecked As Boolean
    ''' <summary>
    ''' While a merge conversion runs, this holds the real playlist items so the single "Merge
    ''' Video" placeholder can be swapped back out when conversion ends.
    ''' </summary>
    Private _itemsTempConverter As List(Of PlayListItem)
    Private _splitForm As SplitForm
    ''' <summary>
    ''' The item that was selected when conversion began. Selection is cleared during conversion and
    ''' restored from this field afterwards.
    ''' </summary>
    Private pliConvert As PlayListItem
    ''' <summary>
    ''' True while a file-add batch is in progress. The add button and the drag handlers check it so
    ''' a second batch cannot start while the progress dialog is open.
    ''' </summary>
    Private isAdding As Boolean
    Private erroyFiles As List(Of String) = New List(Of String)

    ' Constructor
    Public Sub New()
        MyBase.New()
        ' Raises the UI thread's scheduling priority before any controls are created.
        Thread.CurrentThread.Priority = ThreadPriority.Highest
        InitializeComponent()
        ' Turns off the WinForms check that throws when a control is touched from a thread other
        ' than the one that created it.
        Control.CheckForIllegalCrossThreadCalls = False

        Me.MainImage.ImeMode = System.Windows.Forms.ImeMode.NoControl

        ' The profile manager must exist before MainForm_Load starts LoadProfiles, because that
        ' thread attaches handlers to it and fills it.
        ConverterManager.ConvertProFile = New ProfileManager()
        ConverterManager.ConvertProFile.InitControl()
    End Sub

    Protected Overrides ReadOnly Property CreateParams As CreateParams
        Get
            ' Starts from the base parameters and adds clipping of child windows plus the system
            ' menu, minimize and maximize boxes.
            Dim cp As CreateParams = MyBase.CreateParams
            cp.Style = cp.Style Or WS_CLIPCHILDREN Or WS_SYSMENU Or WS_MINIMIZEBOX Or WS_MAXIMIZEBOX
            cp.ClassStyle = CS_DBLCLKS
            Return cp
        End Get
    End Property

    Private Sub aboutToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles aboutToolStripMenuItem1.Click
        Dim about = New About()
        about.ShowDialog()
    End Sub

    Private Sub AddFileBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddFileBtn.Click, addFIlesToolStripMenuItem.Click
        ' Ignores the click while a previous batch is still being probed.
        If isAdding Then
            Exit Sub
        End If

        Dim res = OpenVideoDialog.ShowDialog()
        ' Repaints the form at once so the area under the closed file dialog is redrawn before
        ' probing blocks the UI behind the modal progress dialog.
        Me.Update()

        If res = System.Windows.Forms.DialogResult.OK Then
            StartAddFiles(OpenVideoDialog.FileNames)
        End If
    End Sub

    ''' <summary>
    ''' Runs on the thread started by StartAddFiles. For each path it asks FuncDLL.GetMediaInfo to
    ''' probe the file and write a thumbnail to a timestamped .bmp in the temp directory, then adds
    ''' the item or reports the failure. Me.Invoke is synchronous, so items are added in input order
    ''' and the loop waits for each one. The Finally block closes the progress dialog even if an
    ''' exception escapes, which ends the modal ShowDialog in StartAddFiles.
    ''' </summary>
    Private Sub AddFiles(ByVal files() As String)
        Try
            For Each file As String In files
                Dim tempfolder As String = AppInfo.SysSetInfo.SysUserSetInfo.TempFileDir & DateTime.Now.ToString("yyyyMMddhhmmssffff") & ".bmp"
                Dim pMediaInfo As IntPtr = IntPtr.Zero
                ' TrimString is given the string's own Unicode byte count as the limit, so the
                ' full name passes its length check.
                Dim fileName As String = TrimString(file, System.Text.Encoding.Unicode.GetByteCount(file))
                ' Both strings are copied to unmanaged UTF-16 memory for the native call and freed
                ' immediately after it. Only the returned pMediaInfo pointer is handed on to
                ' playListView.AddItem.
                Dim fileNamePtr As IntPtr = Marshal.StringToHGlobalUni(fileName)
                Dim tempFolderPtr As IntPtr = Marshal.StringToHGlobalUni(tempfolder)
                Dim res As Integer = -1
                ' The last argument is 1 for files that VideoPlay.IsVideo does not recognise as
                ' video and 0 for video files.
                If Not VideoPlay.IsVideo(fileName) Then
                    res = FuncDLL.GetMediaInfo(fileNamePtr, tempFolderPtr, pMediaInfo, 1)
                Else
                    res = FuncDLL.GetMediaInfo(fileNamePtr, tempFolderPtr, pMediaInfo, 0)
                End If
                Marshal.FreeHGlobal(fileNamePtr)
                Marshal.FreeHGlobal(tempFolderPtr)

                ' A result of 0 means the probe succeeded. Any other value takes the failure
                ' message path, which names the original path rather than fileName.
                If res = 0 Then
                    If Me.InvokeRequired Then
                        Dim addAction As Action = Sub() AddProbedItem(tempfolder, pMediaInfo, fileName)
                        Me.Invoke(addAction)
                    Else
                        TutorialImg.Visible = False
                        playListView.AddItem(AppInfo.SysSetInfo.SysUserSetInfo.VideTypeId, fileName, pMediaInfo, tempfolder)
                    End If
                Else
                    If Me.InvokeRequired Then
                        Dim failAction As Action = Sub() ShowAddFailed(file)
                        Me.Invoke(failAction)
                    Else
                        ShowMessage.MsgBox.Show("Information", "File add fail:" & vbCrLf & file, ShowMessage.PicType.[error], MessageBoxButtons.OK, False)
                    End If
                End If
            Next
        Finally
            ' Closing goes through Invoke because this Finally block runs on the background thread
            ' and the dialog belongs to the UI thread.
            If _frm IsNot Nothing Then
                Me.Invoke(New MethodInvoker(AddressOf _frm.Close))
            End If
        End Try
    End Sub

    ''' <summary>
    ''' UI-thread half of a successful add, invoked from AddFiles. Hiding the tutorial image before
    ''' adding keeps it from covering the list.
    ''' </summary>
    Private Function AddProbedItem(ByVal tempfolder As String, ByVal pMediaInfo As IntPtr, ByVal NewFileName As String) As Object
        TutorialImg.Visible = False
        playListView.AddItem(AppInfo.SysSetInfo.SysUserSetInfo.VideTypeId, NewFileName, pMediaInfo, tempfolder)
        Return Nothing
    End Function

    Private Function ShowAddFailed(ByVal fileName As String) As Object
        ShowMessage.MsgBox.Show("Information", "File add fail:" & vbCrLf & fileName, ShowMessage.PicType.[error], MessageBoxButtons.OK, False)
        Return Nothing
    End Function

    Private Sub applyToAllCheck_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles applyToAllCheck.CheckedChanged
        ' Writes the flag both to ConverterManager and to the saved user settings, then re-applies
        ' the selected item's options so a newly ticked box takes effect at once.
        ConverterManager.IsApplyToAll = applyToAllCheck.Checked
        AppInfo.SysSetInfo.SysUserSetInfo.IsApplyToAll = applyToAllCheck.Checked

        LastConvertOptionChanged()
    End Sub


    Private Sub btn_3dEdit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_3dEdit.Click, EditMenuItem_3d.Click
        ShowEdit(True)
    End Sub

    Private Sub CaptureBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CaptureBtn.Click
        ' A frame is captured only when the player has left its Default state, that is, while
        ' something has been loaded for preview.
        If VideoPlay.VideoPlayer.PlayState <> VideoPlay.PlayerState.[Default] Then
            VideoPlay.VideoPlayer.ClipPicture()
        End If
    End Sub

    ''' <summary>
    ''' Shows a one-time preview warning if any playlist item has more pixels than 768 × 1024 =
    ''' 786,432. For example, 1280×720 gives 921,600 and triggers it, while 1024×768 equals the
    ''' limit and does not.
    ''' </summary>
    Private Sub Check_Resolution()
        Dim check As Boolean = False
        For Each item As PlayListItem In playListView.ItemsList
            If (item.ItemConfigInfo.MediaItemInfo.Info.m_Width * item.ItemConfigInfo.MediaItemInfo.Info.m_Height > 768 * 1024) Then
                check = True
                Exit For
            End If
        Next item

        If check Then
            If ((AppInfo.SysSetInfo.SysUserSetInfo.IsShowMessageNext) = True) Then
                ' ShowMessage.IsChecked is seeded from the stored preference before the dialog
                ' opens, and the preference is written back from it afterwards. If the dialog
                ' leaves IsChecked True, IsShowMessageNext becomes False and the warning is not
                ' shown again.
                ShowMessage.IsChecked = Not AppInfo.SysSetInfo.SysUserSetInfo.IsShowMessageNext
                ShowMessage.MsgBox.Show("Information", "When preview, sometimes audio and video may do not sync, however, this will not affect the whole output quality. This occurs because the hardware performance is not qualified.", ShowMessage.PicType.[error], MessageBoxButtons.OK, True)
                AppInfo.SysSetInfo.SysUserSetInfo.IsShowMessageNext = Not ShowMessage.IsChecked
            End If
        End If
    End Sub

    ''' <summary>
    ''' ConverterManager raises this from its own thread, so the first branch re-posts the call to
    ''' the UI thread with BeginInvoke and returns without waiting. The True branch prepares the
    ''' list and locks editing controls. The False branch undoes both and finally calls
    ''' playListView_ControlChanged, which re-enables the list-dependent commands (convert, trim,
    ''' split, edit, apply-to-all) that this branch does not touch itself.
    ''' </summary>
    Private Sub ConverterManager_ConvertStateChanged(ByVal sender As Object, ByVal e As EventArgs)
        If Me.InvokeRequired Then
            Dim handler As Action(Of Object, EventArgs) = AddressOf ConverterManager_ConvertStateChanged
            Me.BeginInvoke(handler, sender, e)
        Else
            If ConverterManager.IsConverting Then

                If ConverterManager.IsMergeFiles Then
                    ' In merge mode the real items are stashed and replaced by one placeholder
                    ' item. Its converter type comes from the first stored item, so the list must
                    ' not be empty here.
                    _itemsTempConverter = playListView.ItemsList
                    playListView.Controls.Clear()
                    'add convertItem
                    Dim converItem As New PlayListItem()
                    ' Places the placeholder in the first row slot, offset by the current scroll
                    ' position so it lines up with the visible area.
                    Dim t As Integer = (playListView.ElementLineSpacing) - playListView.VerticalScroll.Value
                    converItem.Location = New Point(playListView.ElementColumnSpancing, t)
                    converItem.Width = playListView.Width - playListView.ElementColumnSpancing * 2
                    converItem.VideoOutName = "Merge Video"
                    converItem.ConverterTypeId = _itemsTempConverter(0).ConverterTypeId
                    playListView.Controls.Add(converItem)

                    converItem.ConvertState = ConvertStates.ALLOWCONVERT
                End If

                Regist_Btn.Enabled = False
                registToolStripMenuItem.Enabled = Regist_Btn.Enabled
                SelPahtBtn.Enabled = False

                StartConverterBtn.Enabled = False

                AddFileBtn.Enabled = False
                addFIlesToolStripMenuItem.Enabled = AddFileBtn.Enabled

                TrimBtn.Enabled = False
                ClipMenuItem.Enabled = TrimBtn.Enabled
                trimToolStripMenuItem.Enabled = ClipMenuItem.Enabled
                SplitBtn.Enabled = False
                SplitMenuItem.Enabled = SplitBtn.Enabled
                splitToolStripMenuItem.Enabled = SplitMenuItem.Enabled
                btn_3dEdit.Enabled = False
                EditBtn.Enabled = btn_3dEdit.Enabled
                EditMenuItem_3d.Enabled = EditBtn.Enabled
                EditMenuItem.Enabled = EditMenuItem_3d.Enabled
                editToolStripMenuItem1.Enabled = EditMenuItem.Enabled

                editToolStripMenuItem.Enabled = False
                mergeFilesCheck.Visible = False

                applyToAllCheck.Enabled = False

                deleteAllToolStripMenuItem.Enabled = False
                deleteToolStripMenuItem.Enabled = False

                StopConvertAllBtn.Visible = True
                ' The selection is saved and cleared so the user cannot edit an item
                ' mid-conversion. Only visible items are marked ALLOWCONVERT; sources hidden by
                ' trimming are left as they were.
                pliConvert = playListView.SelectedItem
                playListView.SelectedItem = Nothing
                For Each item As PlayListItem In playListView.ItemsList
                    If item.Visible Then
                        item.ConvertState = ConvertStates.ALLOWCONVERT
                    End If
                Next item
            Else
                ' Ends merge mode by resetting the first PlayListItem found among the controls,
                ' which is the placeholder, then putting the stashed items back in their original
                ' order.
                If ConverterManager.IsMergeFiles AndAlso _itemsTempConverter IsNot Nothing AndAlso _itemsTempConverter.Count > 0 Then
                    For Each subitem As Object In playListView.Controls
                        Dim plitem As PlayListItem = TryCast(subitem, PlayListItem)
                        If plitem IsNot Nothing Then
                            plitem.ConvertState = ConvertStates.[Default]
                            Exit For
                        End If
                    Next subitem
                    playListView.Controls.Clear()
                    playListView.Controls.AddRange(_itemsTempConverter.ToArray())
                    _itemsTempConverter = Nothing

                End If

                For Each item As PlayListItem In playListView.ItemsList
                    If item.Visible Then
                        ' Errors from setting an item's state are swallowed so one bad item cannot
                        ' stop the rest from being reset.
                        Try
                            item.ConvertState = ConvertStates.[Default]
                        Catch
                        End Try
                    End If
                Next item

                SelPahtBtn.Enabled = True
                Regist_Btn.Enabled = True

                registToolStripMenuItem.Enabled = Regist_Btn.Enabled
                editToolStripMenuItem.Enabled = True
                mergeFilesCheck.Visible = True
                AddFileBtn.Enabled = True
                addFIlesToolStripMenuItem.Enabled = AddFileBtn.Enabled
                StopConvertAllBtn.Visible = False
                playListView.SelectedItem = pliConvert
                ' Called with a Nothing event argument only to recompute button states from the
                ' restored list.
                playListView_ControlChanged(playListView, Nothing)
                ' IsSuccess is checked first, so the open-folder question appears only after a
                ' successful run.
                If ConverterManager.IsSuccess AndAlso ShowMessage.MsgBox.Show("Information", "Conversion finished! Open the folder now?", ShowMessage.PicType.[error], MessageBoxButtons.YesNo, False) = System.Windows.Forms.DialogResult.Yes Then
                    OpenPathBtn_Click(OpenOutPathBtn, New EventArgs())
                End If
            End If
            playListView.Refresh()
        End If
    End Sub

    Private Sub ConverterTypeBtn_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ConverterTypeBtn.MouseClick
        ' The profile box opens so its bottom edge sits at the button's top: its height is
        ' subtracted from the screen Y. It is pre-selected with the selected item's converter
        ' type, so an item must be selected; SelectedItemChanged enables this button only in that
        ' case.
        Dim screenPoint As Point = PointToScreen(ConverterTypeBtn.Location)

        ConverterManager.ConvertProFile.Show(New Point(screenPoint.X, screenPoint.Y - ConverterManager.ConvertProFile.ProfileBoxSize.Height), playListView.SelectedItem.ConverterTypeId)
    End Sub

    ''' <summary>
    ''' Applies a profile chosen in the profile box to the selected item and stores it as the
    ''' default for newly added files. LastConvertOptionChanged then spreads it to other items when
    ''' apply-to-all is on. Nothing happens if the same profile is chosen again.
    ''' </summary>
    Private Sub ConvertProFile_SelectedItemChanged(ByVal sender As Object, ByVal e As ProfileEventArgs)
        If e.Info IsNot Nothing Then
            Dim item As PlayListItem = playListView.SelectedItem
            If e.Info.Id <> item.ConverterTypeId Then
                item.ConverterTypeId = e.Info.Id
                AppInfo.SysSetInfo.SysUserSetInfo.VideTypeId = e.Info.Id
                TryCast(TopLevelControl, MainForm).LastConvertOptionChanged()

                'add recent controls
                If AppInfo.SysSetInfo.SysUserSetInfo.RecentList Is Nothing Then
                    AppInfo.SysSetInfo.SysUserSetInfo.RecentList = New List(Of Integer)
                End If

                ' A profile already in the recent list is removed before being inserted at index
                ' 0, so it moves to the front rather than appearing twice. For example, [5, 3, 9]
                ' becomes [3, 5, 9] when 3 is chosen.
                If AppInfo.SysSetInfo.SysUserSetInfo.RecentList.Contains(e.Info.Id) Then
                    AppInfo.SysSetInfo.SysUserSetInfo.RecentList.Remove(e.Info.Id)
                Else
                    Dim i As Integer = 6
                    While i < AppInfo.SysSetInfo.SysUserSetInfo.RecentList.Count
                        AppInfo.SysSetInfo.SysUserSetInfo.RecentList.RemoveAt(i)
                        i += 1
                    End While
                End If
                AppInfo.SysSetInfo.SysUserSetInfo.RecentList.Insert(0, e.Info.Id)

                ConverterManager.ConvertProFile.SetRecentItems(AppInfo.SysSetInfo.SysUserSetInfo.RecentList.ToArray())
            End If
        End If
    End Sub

    ''' <summary>
    ''' Gives targetData a new audio-stream array of the same length and copies each element into
    ''' it, so the target does not share the source's array. An empty source yields an empty array.
    ''' A Nothing array throws when its Length is read.
    ''' </summary>
    Private Sub CopyAudioStreams(ByVal sourceData As StructDLL.MediaInfo, ByRef targetData As StructDLL.MediaInfo)
        targetData.m_AudioStreamInfo = New StructDLL.AudioStremInfo((sourceData.m_AudioStreamInfo.Length) - 1) {}
        For i As Integer = 0 To (sourceData.m_AudioStreamInfo.Length) - 1
            targetData.m_AudioStreamInfo(i) = sourceData.m_AudioStreamInfo(i)
        Next i
    End Sub

    ''' <summary>
    ''' Copies size bytes between two unmanaged blocks by way of a managed buffer. Both blocks must
    ''' hold at least size bytes.
    ''' </summary>
    Private Sub CopyIntptr(ByVal dest As IntPtr, ByVal src As IntPtr, ByVal size As Integer)
        Dim elements(size - 1) As Byte
        Marshal.Copy(src, elements, 0, size)
        Marshal.Copy(elements, 0, dest, size)
    End Sub

    Protected Overrides Sub DefWndProc(ByRef m As System.Windows.Forms.Message)
        Select Case m.Msg

            Case WM_SIZE
                ' On a size message with a zero WParam, the form is made fully transparent and
                ' StartTimer fades it back in.
                If m.WParam.ToInt32() = 0 Then
                    Me.Opacity = 0
                    StartTimer.Enabled = True
                End If

            Case MSG_RENDER_END
                ' Marks playback finished; VideoPlayer_PlayStateChanged handles Finished by
                ' rewinding to zero.
                VideoPlay.VideoPlayer.PlayState = VideoPlay.PlayerState.Finished
        End Select
        ' The base handler always runs, so the cases above add behaviour without swallowing either
        ' message.
        MyBase.DefWndProc(m)
    End Sub

    Private Sub deleteAllToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles deleteAllToolStripMenuItem.Click
        If playListView.ItemsList.Count > 0 Then
            playListView.ClearItems()
        End If
    End Sub

    Private Sub deleteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles deleteToolStripMenuItem.Click
        If playListView.SelectedItem IsNot Nothing Then
            playListView.DeleteItem(playListView.SelectedItem)
        End If
    End Sub

    Private Sub EditBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles EditBtn.Click, EditMenuItem.Click, editToolStripMenuItem1.Click
        ShowEdit()
    End Sub

    Private Sub ExitBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExitBtn.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Asks FuncDLL.GetMediaInfoImg for a frame of the item's source file, taken at MediaStartPos
    ''' plus 1000000 in the media time units, and saves it as a timestamped .bmp. It returns that
    ''' path on a 0 result and Nothing otherwise. TrimBtn_Click then falls back to the parent's
    ''' thumbnail.
    ''' </summary>
    Private Function GetNewImage(ByVal item As PlayListItem) As String
        Dim tempImagePath As String = AppInfo.SysSetInfo.SysUserSetInfo.TempFileDir & DateTime.Now.ToString("yyyyMMddhhmmssffff") & ".bmp"
        Dim pImagePath As IntPtr = IntPtr.Zero
        Dim fileNamePtr As IntPtr = Marshal.StringToHGlobalUni(item.ItemConfigInfo.MediaItemInfo.FileName)
        Dim tempFolderPtr As IntPtr = Marshal.StringToHGlobalUni(tempImagePath)
        Dim res As Integer = FuncDLL.GetMediaInfoImg(fileNamePtr, tempFolderPtr, pImagePath, item.ItemConfigInfo.MediaItemInfo.MediaStartPos + 1000000L)
        Marshal.FreeHGlobal(fileNamePtr)
        Marshal.FreeHGlobal(tempFolderPtr)
        If res = 0 Then
            Return tempImagePath
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns True if any playlist item currently uses profile id p. The customize dialog uses
    ''' this to keep in-use profiles visible even when they are unticked.
    ''' </summary>
    Private Function HasSelectedNode(ByVal p As Integer) As Boolean
        For Each item As PlayListItem In playListView.ItemsList
            If item.ConverterTypeId = p Then
                Return True
            End If
        Next item
        Return False
    End Function

    Private Sub helpToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles helpToolStripMenuItem1.Click
        ' When a link id is configured it is appended as a "#from=" fragment to the page address.
        If AppInfo.ReleaseInfo.LinkID <> "" Then
            Process.Start("Iexplore.exe", AppInfo.ReleaseInfo.ProductHelp + "#from=" + AppInfo.ReleaseInfo.LinkID)
        Else
            Process.Start("Iexplore.exe", AppInfo.ReleaseInfo.ProductHelp)
        End If
    End Sub

    Private Sub homepageToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles homepageToolStripMenuItem.Click
        If AppInfo.ReleaseInfo.LinkID <> "" Then
            Process.Start("Iexplore.exe", AppInfo.ReleaseInfo.ProductPage + "#from=" + AppInfo.ReleaseInfo.LinkID)
        Else
            Process.Start("Iexplore.exe", AppInfo.ReleaseInfo.ProductPage)
        End If
    End Sub

    ''' <summary>
    ''' Accepts a path only if its extension is longer than two characters and appears, lower-cased,
    ''' somewhere in the open dialog's filter string. ".MP4" is tested as ".mp4", while a missing
    ''' extension ("") or ".a" is rejected. It is a plain substring test on the filter text.
    ''' </summary>
    Private Function IsContains(ByVal item As String) As Boolean
        Dim ex As String = Path.GetExtension(item)
        If ex.Length <= 2 OrElse Not OpenVideoDialog.Filter.Contains(ex.ToLower()) Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns True as soon as one path passes the single-path check, and False for an empty array.
    ''' </summary>
    Private Function IsContains(ByVal fileNames() As String) As Boolean
        Dim tag As Boolean = False
        For Each item As String In fileNames
            tag = IsContains(item)
            If tag Then
                Exit For
            End If
        Next
        Return tag
    End Function

    ''' <summary>
    ''' Does nothing unless an item is selected. With apply-to-all on, every other item takes the
    ''' selected item's converter type, convert options and frame rate, but keeps its own outfile
    ''' and m_SplitTime. The profile button caption is then rebuilt, for example "MP4 Video" with
    ''' extension "mp4" gives "MP4 Video(*.mp4)", and the selected item is recorded as
    ''' ConverterManager.LastOptionItem.
    ''' </summary>
    Public Sub LastConvertOptionChanged()
        If playListView.SelectedItem IsNot Nothing Then
            If applyToAllCheck.Checked Then
                For Each item As PlayListItem In playListView.ItemsList
                    If item IsNot playListView.SelectedItem Then
                        item.ConverterTypeId = playListView.SelectedItem.ConverterTypeId

                        ' outfile and m_SplitTime are written into this value before it is
                        ' assigned to the target item, so each item keeps its own output file and
                        ' split time.
                        Dim configInfo As StructDLL.ConvertOption = playListView.SelectedItem.ItemConfigInfo.ConvertOptionInfo
                        configInfo.outfile = item.ItemConfigInfo.ConvertOptionInfo.outfile
                        configInfo.m_SplitTime = item.ItemConfigInfo.ConvertOptionInfo.m_SplitTime
                        item.ItemConfigInfo.FrameRateSected = playListView.SelectedItem.ItemConfigInfo.FrameRateSected
                        item.ItemConfigInfo.ConvertOptionInfo = configInfo
                    End If
                Next
            End If

            Dim proInfo As ProfileInfo = ConverterManager.ConvertProFile.GetProfileInfo(playListView.SelectedItem.ConverterTypeId)
            ConverterTypeBtn.Caption = proInfo.DisplayName & "(*." & proInfo.ExtName & ")"
            If ConverterTypeBtn.ShowIcon Then
                Dim img As Image = ConverterManager.ConvertProFile.GetThumbnails(proInfo.IconName)
                If img IsNot Nothing Then
                    ConverterTypeBtn.ButtonIcon = DirectCast(img, Bitmap)
                End If
            End If


            ConverterManager.LastOptionItem = playListView.SelectedItem
            ConverterTypeBtn.Invalidate()

        End If
    End Sub

    ''' <summary>
    ''' Applies to every close request, including ExitBtn's Me.Close: anything but Yes cancels it.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        If ShowMessage.MsgBox.Show("Information", "Do you want to quit the program?", ShowMessage.PicType.[error], MessageBoxButtons.YesNo, False) <> System.Windows.Forms.DialogResult.Yes Then
            e.Cancel = True
        End If
    End Sub

#Region "FormLoad"
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.Text = AppInfo.ReleaseInfo.CompanyName + " " + AppInfo.ReleaseInfo.ProductName
        ' Blocks the UI thread, polling every 50 ms, until settings loading has finished, because
        ' the skin, checkboxes and output path below all read from it.
        While Not AppInfo.SysSetInfo.LoadSucess
            Thread.Sleep(50)
        End While

        FormStyleFunc.LoadSkinInfo(Me)

        FormStyleFunc.SetRgn(MainImage)

        ' Re-parents the controls onto the skin image so they are drawn over it.
        ' playListView_ControlChanged and VideoPlayer_PlayStateChanged change their visibility
        ' later.
        ExitBtn.Parent = MainImage
        MinBtn.Parent = MainImage
        HelpBtn.Parent = MainImage
        Purchase_Btn.Parent = MainImage
        Regist_Btn.Parent = MainImage
        AddFileBtn.Parent = MainImage
        TrimBtn.Parent = MainImage
        EditBtn.Parent = MainImage
        btn_3dEdit.Parent = MainImage
        OptionBtn.Parent = MainImage
        PlayBtn.Parent = MainImage
        StopBtn.Parent = MainImage
        CaptureBtn.Parent = MainImage
        OpenPicBtn.Parent = MainImage
        SelPahtBtn.Parent = MainImage
        OpenOutPathBtn.Parent = MainImage
        StartConverterBtn.Parent = MainImage
        play_Bar.Parent = MainImage
        OutPathLab.Parent = MainImage
        playListView.Parent = MainImage

        playListView.BackColor = ColorTranslator.FromHtml("#ecf2f5")
        Me.BackColor = Color.White
        OutPahtTextLab.Parent = MainImage
        SplitBtn.Parent = MainImage
        PlayingFileNameLab.Parent = MainImage
        PlayingFileNameLab.Text = ""
        ConverterToLab.Parent = MainImage
        TitleLab.Parent = MainImage
        PlayerTimeLab.Parent = MainImage
        TutorialImg.Parent = MainImage
        applyToAllCheck.Parent = MainImage
        ConverterTypeBtn.Parent = MainImage
        mergeFilesCheck.Parent = mergeFilesCheckPanel
        mergeFilesCheckPanel.Parent = MainImage
        mergeFilesCheckPanel.BringToFront()


        PlayBtn.Enabled = False

        ' Setting these raises their CheckedChanged handlers, which also write ConverterManager's
        ' flags. Merge is applied after apply-to-all because a ticked merge box forces
        ' apply-to-all on and disables it.
        applyToAllCheck.Checked = AppInfo.SysSetInfo.SysUserSetInfo.IsApplyToAll
        mergeFilesCheck.Checked = AppInfo.SysSetInfo.SysUserSetInfo.IsMergeFiles

        MainPlayPanel.Parent = MainImage
        MainPlayPanel.BringToFront()

        FormStyleFunc.SetLabelCenterInControl(TitleLab, Me)
        AddHandler TitleLab.TextChanged, AddressOf TitleLab_TextChanged
        AddHandler TitleLab.ParentChanged, AddressOf TitleLab_ParentChanged
        ' Centering is recomputed when the title text, font, size or parent size changes.
        ' TitleLab_ParentChanged re-hooks the size event if the parent is replaced.
        AddHandler TitleLab.Parent.SizeChanged, AddressOf TitleLab_TextChanged
        AddHandler TitleLab.FontChanged, AddressOf TitleLab_TextChanged
        AddHandler TitleLab.SizeChanged, AddressOf TitleLab_TextChanged

        TutorialImg.AllowDrop = True

        AddHandler playListView.SelectedItemChanged, AddressOf playListView_SelectedItemChanged
        AddHandler playListView.MediaInfoChanged, AddressOf playListView_MediaInfoChanged
        AddHandler playListView.ControlAdded, AddressOf playListView_ControlChanged
        AddHandler playListView.ControlRemoved, AddressOf playListView_ControlChanged
        OutPahtTextLab.Text = AppInfo.SysSetInfo.SysUserSetInfo.Options.OutPutPath

        AddHandler ConverterManager.ConvertStateChanged, AddressOf ConverterManager_ConvertStateChanged

        ' Profile files are parsed off the UI thread; LoadProfiles queues FillProfileBox back onto
        ' it when done.
        Dim t = New Thread(AddressOf LoadProfiles)
        t.Start()
        OpenVideoDialog.FileName = ""
        ' IsContains matches dropped files against this filter string, so it must be set before
        ' any drag-and-drop can succeed.
        OpenVideoDialog.Filter = AppInfo.ReleaseInfo.FileTypes

        ' The list stays hidden until playListView_ControlChanged sees at least one item.
        playListView.Visible = False
        EditMenuItem_3d.Visible = btn_3dEdit.Visible
        EditMenuItem_3d.Visible = False
        SplitMenuItem.Visible = False
        splitToolStripMenuItem.Visible = False
    End Sub

    ''' <summary>
    ''' Runs on a background thread. It hooks the profile manager's events, then loads the icon
    ''' list, the group file and the profile folder from the application directory. Any exception
    ''' shows a message box, and FillProfileBox is then never queued, so the profile box stays
    ''' unfilled.
    ''' </summary>
    Private Function LoadProfiles() As Object
        Try
            AddHandler ConverterManager.ConvertProFile.SelectedItemChanged, AddressOf ConvertProFile_SelectedItemChanged
            AddHandler ConverterManager.ConvertProFile.CustomizeButtonClick, AddressOf ConvertProFile_CustomizeButtonClick
            ConverterManager.ConvertProFile.InitImage(Application.StartupPath + "\skins\ProfileIcons.xml")
            ConverterManager.ConvertProFile.InitGroup(Application.StartupPath + "\Group.xml")
            ConverterManager.ConvertProFile.InitInfo(Application.StartupPath + "\profile")
            Me.BeginInvoke(DirectCast(AddressOf FillProfileBox, System.Func(Of Object)))
        Catch e As Exception
            System.Windows.Forms.MessageBox.Show("Configuration file might be missing, please re-download the lateset installer file.", "Information")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Runs on the UI thread after LoadProfiles. It fills the box and then restores the saved
    ''' recent-profile list if there is one.
    ''' </summary>
    Private Function FillProfileBox() As Object
        ConverterManager.ConvertProFile.SetProfileBoxItems()
        If AppInfo.SysSetInfo.SysUserSetInfo.RecentList IsNot Nothing AndAlso AppInfo.SysSetInfo.SysUserSetInfo.RecentList.Count > 0 Then
            ConverterManager.ConvertProFile.SetRecentItems(AppInfo.SysSetInfo.SysUserSetInfo.RecentList.ToArray())
        End If
        Return Nothing
    End Function
#End Region

    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        ' An IsRegist value of 0 hides every registration and purchase control;
        ' registToolStripMenuItem_Click applies the same test after its dialog closes. Any other
        ' value suffixes the title and opens the registration dialog straight away.
        If AppInfo.SysSetInfo.SysUserSetInfo.IsRegist = 0 Then
            registToolStripMenuItem.Visible = False
            toolStripSeparator1.Visible = False
            Regist_Btn.Visible = False
            Purchase_Btn.Visible = False
        Else
            Dim strTitle As String = String.Format("{0} {1} - Unregistered", AppInfo.ReleaseInfo.CompanyName, AppInfo.ReleaseInfo.ProductName)
            TitleLab.Text = strTitle
            registToolStripMenuItem_Click(registToolStripMenuItem, New EventArgs())
            If AppInfo.ReleaseInfo.IsRegnow AndAlso Not (AppInfo.ReleaseInfo.CompanyName.ToLower() = "norvora") Then
                Return
            End If
        End If
    End Sub

    Private Sub MainImag_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MainImage.MouseDown, TitleLab.MouseDown, TutorialImg.MouseDown
        If (e.Button = System.Windows.Forms.MouseButtons.Left) Then
            ' Releases mouse capture and sends a message to the form's own window, so a
            ' left-button press on the skin image, title or tutorial image is handled by the
            ' window itself.
            UConut.ReleaseCapture()
            UConut.SendMessage(Me.Handle, 274, 61458, 0)
        End If
    End Sub

    Private Sub MenuBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles HelpBtn.Click
        ' Opens the context menu at the cursor's position relative to the clicked button.
        contextMenuStrip1.Show(TryCast(sender, XuImageButton), (TryCast(sender, XuImageButton)).PointToClient(System.Windows.Forms.Cursor.Position).X, (TryCast(sender, XuImageButton)).PointToClient(System.Windows.Forms.Cursor.Position).Y)
    End Sub
    Private Sub mergeFilesCheck_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles mergeFilesCheck.CheckedChanged
        ' Merging forces apply-to-all on and locks it. Unticking only unlocks it and leaves its
        ' value alone.
        If mergeFilesCheck.Checked Then
            applyToAllCheck.Checked = True
        End If

        applyToAllCheck.Enabled = Not mergeFilesCheck.Checked

        AppInfo.SysSetInfo.SysUserSetInfo.IsMergeFiles = mergeFilesCheck.Checked
        ConverterManager.IsMergeFiles = mergeFilesCheck.Checked
    End Sub
    Private Sub MinBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MinBtn.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub
    Private Sub OpenPathBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OpenOutPathBtn.Click
        If Not String.IsNullOrEmpty(AppInfo.SysSetInfo.SysUserSetInfo.Options.OutPutPath) Then
            ' The path is quoted so a folder with spaces reaches explorer as one argument; its
            ' closing "\" would escape the closing quote.
            Process.Start("explorer.exe", """" & AppInfo.SysSetInfo.SysUserSetInfo.Options.OutPutPath.TrimEnd("\"c) & """")
        End If
    End Sub
    Private Sub OpenPicBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OpenPicBtn.Click
        ' The folder is opened only if it exists, and its path is quoted so spaces survive.
        If Directory.Exists(AppInfo.SysSetInfo.SysUserSetInfo.Options.SnapShotDir) Then
            Process.Start("explorer.exe", """" & AppInfo.SysSetInfo.SysUserSetInfo.Options.SnapShotDir & """")
        End If
    End Sub

    Private Sub OptionBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OptionBtn.Click
        ' The settings dialog edits the selected item, and on OK its options are re-applied
        ' through LastConvertOptionChanged.
        Dim setting = New SettingForm(playListView.SelectedItem)
        If setting.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Me.LastConvertOptionChanged()
        End If
    End Sub


    ''' <summary>
    ''' Shortens the displayed path to fit the label with 20 pixels to spare. Each pass keeps all
    ''' but the last five characters and appends "...", a net loss of two characters. For example,
    ''' "C:\Videos\Output" (16 chars) becomes "C:\Videos\O..." (14), then "C:\Videos..." (12).
    ''' Assigning Text raises this handler again, but that second call finds the text already fits
    ''' and leaves it as is.
    ''' </summary>
    Private Sub OutPahtTextLab_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles OutPahtTextLab.TextChanged
        Dim strText As String = OutPahtTextLab.Text
        Dim g As Graphics = CreateGraphics()


        While (g.MeasureString(strText, OutPahtTextLab.Font).Width + 20 >= OutPahtTextLab.Width)
            strText = strText.Remove(strText.Length - 5) + "..."
        End While
        g.Dispose()
        OutPahtTextLab.Text = strText
    End Sub


    Private Sub PlayBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PlayBtn.Click
        ' BtnState is read after the click has toggled it: True starts or resumes preview and
        ' False pauses. VideoPlayer_PlayStateChanged sets it back to match the player, and
        ' StartPlay clears it when playback fails to start.
        If (CType(PlayBtn, XuImageButton).BtnState = True) Then
            'Start
            If (VideoPlay.VideoPlayer.PlayState = VideoPlay.PlayerState.IsPausing) Then
                VideoPlay.VideoPlayer.ResumePlay()
            Else
                If (playListView.SelectedItem IsNot Nothing) Then
                    StartPlay()
                End If
            End If
        Else
            'pause
            VideoPlay.VideoPlayer.PausePlay()
        End If
    End Sub

    ''' <summary>
    ''' Recomputes which commands apply whenever items are added or removed; it is also called
    ''' directly after conversion ends. hasSplit is True if any item is a trim sub item, one with a
    ''' GroupParentItem.
    ''' </summary>
    Private Sub playListView_ControlChanged(ByVal sender As Object, ByVal e As ControlEventArgs)
        If playListView.ItemsList.Count > 0 Then
            Dim hasSplit As Boolean = False
            For Each pli As PlayListItem In playListView.ItemsList
                If pli.GroupParentItem IsNot Nothing Then
                    hasSplit = True
                    Exit For
                End If
            Next

            ' Merge rules: exactly two items with no sub item can merge; one item, or two where
            ' one is a sub item, cannot, and the box is also unticked; three or more can. For
            ' example, a source plus one of its own trimmed segments cannot be merged. Unticking
            ' raises mergeFilesCheck_CheckedChanged, which unlocks apply-to-all.
            If playListView.ItemsList.Count = 2 AndAlso hasSplit = False Then
                mergeFilesCheck.Enabled = True
            ElseIf playListView.ItemsList.Count <= 2 Then
                mergeFilesCheck.Checked = False
                mergeFilesCheck.Enabled = False
            Else
                mergeFilesCheck.Enabled = True
            End If

            TutorialImg.Visible = False
            playListView.Visible = True
            mergeFilesCheckPanel.Visible = True
            StartConverterBtn.Enabled = True
            ' The menu items take True, not the buttons' Enabled: files come in while the progress
            ' dialog is modal, and Mono reads every control of this form as disabled meanwhile.
            TrimBtn.Enabled = True
            ClipMenuItem.Enabled = True
            trimToolStripMenuItem.Enabled = ClipMenuItem.Enabled
            SplitBtn.Enabled = True
            SplitMenuItem.Enabled = True
            splitToolStripMenuItem.Enabled = SplitMenuItem.Enabled
            EditBtn.Enabled = True
            EditMenuItem.Enabled = True
            editToolStripMenuItem1.Enabled = EditMenuItem.Enabled

            deleteAllToolStripMenuItem.Enabled = True
            deleteToolStripMenuItem.Enabled = True
            applyToAllCheck.Enabled = Not mergeFilesCheck.Checked

            ' 3D editing is offered if at least one item has VideoDisable = 0.
            Dim bHas3D As Boolean = False
            For Each item As PlayListItem In playListView.ItemsList
                If item.ItemConfigInfo.MediaItemInfo.VideoDisable = 0 Then
                    bHas3D = True
                    Exit For

                End If
            Next
            btn_3dEdit.Enabled = bHas3D
            EditMenuItem_3d.Enabled = btn_3dEdit.Enabled

            ' With the first item just added, the form is repainted at once so the list replaces
            ' the tutorial image without waiting.
            If playListView.ItemsList.Count = 1 Then
                Me.Update()
            End If
        Else
            ' An empty list brings back the tutorial image and disables every command that needs
            ' an item.
            TutorialImg.Visible = True

            deleteAllToolStripMenuItem.Enabled = False
            deleteToolStripMenuItem.Enabled = False

            playListView.Visible = False
            mergeFilesCheckPanel.Visible = False
            StartConverterBtn.Enabled = False
            TrimBtn.Enabled = False
            ClipMenuItem.Enabled = TrimBtn.Enabled
            trimToolStripMenuItem.Enabled = ClipMenuItem.Enabled
            SplitBtn.Enabled = False
            SplitMenuItem.Enabled = SplitBtn.Enabled
            splitToolStripMenuItem.Enabled = SplitMenuItem.Enabled
            btn_3dEdit.Enabled = False
            EditMenuItem_3d.Enabled = btn_3dEdit.Enabled
            EditBtn.Enabled = False
            EditMenuItem.Enabled = EditBtn.Enabled
            editToolStripMenuItem1.Enabled = EditMenuItem.Enabled
        End If


    End Sub

    ''' <summary>
    ''' AddFileBtn.Enabled is checked as well, so drops are refused during conversion, when
    ''' ConverterManager_ConvertStateChanged disables the button. Only files with a supported
    ''' extension are passed on, and nothing is added if none qualify.
    ''' </summary>
    Private Sub playListView_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles playListView.DragDrop, TutorialImg.DragDrop
        If isAdding Then
            Exit Sub
        End If

        Dim files() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())
        If AddFileBtn.Enabled AndAlso files IsNot Nothing AndAlso files.Length > 0 Then
            Dim extfiles As List(Of String) = New List(Of String)()
            For Each item As String In files
                If IsContains(item) Then
                    extfiles.Add(item)
                End If
            Next

            If extfiles.Count > 0 Then
                e.Effect = DragDropEffects.All
                StartAddFiles(extfiles.ToArray())
            End If
        End If
    End Sub

    Private Sub playListView_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles playListView.DragEnter, TutorialImg.DragEnter
        If isAdding Then
            Exit Sub
        End If
        Dim files() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())
        ' The drop effect is set only if at least one file is supported; otherwise it stays at its
        ' default and the cursor shows the drop as refused.
        If AddFileBtn.Enabled AndAlso files IsNot Nothing AndAlso files.Length > 0 AndAlso IsContains(files) Then
            e.Effect = DragDropEffects.All
        End If
    End Sub

    ''' <summary>
    ''' When the selected item's media info changes during preview, playback is stopped, restarted
    ''' with the new info and moved back to the same time, so the user keeps their place.
    ''' </summary>
    Private Sub playListView_MediaInfoChanged(ByVal sender As Object, ByVal e As EventArgs)
        If (sender Is playListView.SelectedItem) Then
            If (VideoPlay.VideoPlayer.PlayState <> VideoPlay.PlayerState.[Default]) Then
                Dim time As Long = VideoPlay.VideoPlayer.GetCurrentTime()
                VideoPlay.VideoPlayer.StopPlay()
                StartPlay()
                VideoPlay.VideoPlayer.SetPlayTime(time)
            End If
        End If
    End Sub

    Private Sub playListView_SelectedItemChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim item As PlayListItem = playListView.SelectedItem
        ' Play, profile, properties and option commands need a selected item. Edit and 3D edit
        ' also need the item to have VideoDisable = 0.
        If item IsNot Nothing Then
            Me.LastConvertOptionChanged()
            PlayBtn.Enabled = True
            ConverterTypeBtn.Enabled = True
            prepertiesToolStripMenuItem.Enabled = True
            OptionBtn.Enabled = True
            btn_3dEdit.Enabled = (item.ItemConfigInfo.MediaItemInfo.VideoDisable = 0)
            EditMenuItem_3d.Enabled = (item.ItemConfigInfo.MediaItemInfo.VideoDisable = 0)
            EditBtn.Enabled = (item.ItemConfigInfo.MediaItemInfo.VideoDisable = 0)
            EditMenuItem.Enabled = EditBtn.Enabled
        Else
            PlayBtn.Enabled = False
            prepertiesToolStripMenuItem.Enabled = False
            ConverterTypeBtn.Enabled = False
            OptionBtn.Enabled = False
        End If

        ' Every selection change stops the current preview, since StartPlay always plays the
        ' selected item.
        VideoPlay.VideoPlayer.StopPlay()
    End Sub

    Private Sub playListView_ThumImageChange(ByVal sender As Object, ByVal e As EventArgs)
        Dim item As PlayListItem = CType(sender, PlayListItem)
        AppInfo.SysSetInfo.SysUserSetInfo.VideTypeId = item.ConverterTypeId
    End Sub

    Private Sub PlayProgress_ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Shows elapsed and total time as two VideoPlay.FormatTime values joined by "/".
        PlayerTimeLab.Text = VideoPlay.FormatTime(play_Bar.Value) + "/" + VideoPlay.FormatTime(play_Bar.MaxValue)
    End Sub


    Private Sub prepertiesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles prepertiesToolStripMenuItem.Click
        Dim propertyForm As PropertForm = New PropertForm()
        ' The properties form gets this form through its mainForm field.
        propertyForm.mainForm = Me
        propertyForm.ShowDialog()
    End Sub
    Private Sub registToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles registToolStripMenuItem.Click, Regist_Btn.Click
        Dim reg As Regist = New Regist()
        ' The registration UI is hidden only when the dialog returns OK and IsRegist has become 0.
        If reg.ShowDialog() = System.Windows.Forms.DialogResult.OK AndAlso AppInfo.SysSetInfo.SysUserSetInfo.IsRegist = 0 Then
            registToolStripMenuItem.Visible = False
            toolStripSeparator1.Visible = False
            Regist_Btn.Visible = False
            Purchase_Btn.Visible = False
            ' Cuts the UNREGISTERED suffix (15 characters) from the end of the title, so "X Y -
            ' Unregistered" becomes "X Y". The title must still end with that suffix.
            TitleLab.Text = TitleLab.Text.Substring(0, TitleLab.Text.Length - UNREGISTERED.Length)
        End If
    End Sub
    Private Sub SelPahtBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SelPahtBtn.Click
        ' The dialog starts from the label's text, which may hold the shortened form from
        ' OutPahtTextLab_TextChanged.
        If (OutPahtTextLab.Text <> "") Then
            SelectPathDialog.SelectedPath = OutPahtTextLab.Text
        End If
        If (SelectPathDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
            OutPahtTextLab.Text = TrimString(SelectPathDialog.SelectedPath, System.Text.Encoding.Unicode.GetByteCount(SelectPathDialog.SelectedPath))
            ' The label shows the display form, while the full selected path goes into
            ' Options.OutPutPath, which OpenPathBtn_Click and the converter read.
            AppInfo.SysSetInfo.SysUserSetInfo.Options.OutPutPath = SelectPathDialog.SelectedPath
        End If
    End Sub

    ''' <summary>
    ''' The base call runs first. Before the handle exists only the cached bounds are updated.
    ''' Afterwards the window is placed through FuncDLL.SetWindowPos with flags 20, plus 2 when the
    ''' position is unchanged and 1 when the size is unchanged; a pure move, for example, passes 21.
    ''' </summary>
    Protected Overrides Sub SetBoundsCore(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal specified As BoundsSpecified)
        MyBase.SetBoundsCore(x, y, width, height, specified)
        If (Not (Me.IsHandleCreated)) Then
            Me.UpdateBounds(x, y, width, height)
            Return
        End If
        Dim flags As Integer = 20
        If (Me.Location.X = x AndAlso Me.Location.Y = y) Then
            flags = flags Or 2
        End If
        If (Me.Width = width AndAlso Me.Height = height) Then
            flags = flags Or 1
        End If
        FuncDLL.SetWindowPos(New System.Runtime.InteropServices.HandleRef(Me, Me.Handle), New System.Runtime.InteropServices.HandleRef(), x, y, width, height, flags)
    End Sub

    ''' <summary>
    ''' Stops preview first so the editor does not compete with the main player. One VideoEditForm
    ''' is created on first use and reused. It is shown modally over the whole item list, and
    ''' afterwards the list scrolls back to the selected item.
    ''' </summary>
    Private Sub ShowEdit(Optional ByVal is3D As Boolean = False)

        StopBtn_Click(Nothing, Nothing)
        Check_Resolution()

        If _editform Is Nothing Then
            _editform = New VideoEditForm
        End If


        _editform.ShowDialog(playListView.ItemsList, is3D)
        playListView.ShowSelectedItem(playListView.SelectedItem)
        Me.Update()
    End Sub

    ''' <summary>
    ''' Same pattern as ShowEdit: stop preview, reuse a single SplitForm, show it over all items,
    ''' then scroll back to the selection.
    ''' </summary>
    Private Sub SplitBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SplitBtn.Click, SplitMenuItem.Click, splitToolStripMenuItem.Click

        StopBtn_Click(Nothing, Nothing) 'play stop
        If _splitForm Is Nothing Then
            _splitForm = New SplitForm
        End If

        _splitForm.ShowDialog(playListView.ItemsList)
        playListView.ShowSelectedItem(playListView.SelectedItem)
        Me.Update()
    End Sub

    ''' <summary>
    ''' Starts probing on a background thread, then blocks in the modal FrmProcess until AddFiles
    ''' closes it. isAdding stays True for the whole time, so the add button and drag handlers
    ''' ignore new requests. It is reset even if an exception is shown.
    ''' </summary>
    Private Sub StartAddFiles(ByVal files() As String)
        isAdding = True
        Try
            Dim t As New Thread(Sub() AddFilesInBackground(files))
            t.Start()

            _frm = New FrmProcess
            _frm.ShowDialog()
            playListView.ShowSelectedItem(playListView.SelectedItem)
        Catch ex As Exception
            MessageBox.Show(ex.ToString())
        End Try
        isAdding = False
    End Sub

    Private Function AddFilesInBackground(ByVal files() As String) As Object
        AddFiles(files)
        Return Nothing
    End Function

    Private Sub StartConverterBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StartConverterBtn.Click
        Try
            If Not ConverterManager.IsConverting Then
                ' Any IsRegist value other than 0 opens the registration dialog. The conversion
                ' below starts whatever that dialog returns.
                If AppInfo.SysSetInfo.SysUserSetInfo.IsRegist <> 0 Then
                    registToolStripMenuItem_Click(registToolStripMenuItem, New EventArgs())
                End If


                ' IsConverting is set before the worker starts, so a second click is ignored even
                ' before ConverterManager raises its state-change event.
                ConverterManager.IsConverting = True
                Dim convert As ConverterManager = New ConverterManager(Me)
                convert.CanConvert()
                Dim work As Thread = New Thread(AddressOf convert.StartConvert)
                work.Start()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString())
        End Try
    End Sub
    Private Sub StartTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles StartTimer.Tick
        ' Fades in by 0.5 per tick from the zero opacity set in DefWndProc: 0, 0.5, then 1, at
        ' which point the timer stops itself.
        Me.Opacity += 0.5
        If Me.Opacity >= 1 Then
            TryCast(sender, System.Windows.Forms.Timer).Enabled = False
        End If
    End Sub

    Private Sub StopBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StopBtn.Click
        VideoPlay.VideoPlayer.StopPlay()
    End Sub
    Private Sub StopConvertAllBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StopConvertAllBtn.Click
        If ShowMessage.MsgBox.Show("Information", "Are you sure you want to stop all the conversion?", ShowMessage.PicType.[error], MessageBoxButtons.OKCancel, False) = System.Windows.Forms.DialogResult.OK Then
            ' Stopping is requested only by setting ConverterManager.FunctionIdens to 1; no stop
            ' call is made here.
            ConverterManager.FunctionIdens = 1
        End If
    End Sub

    Private Sub supportToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles supportToolStripMenuItem1.Click
        If AppInfo.ReleaseInfo.LinkID <> "" Then
            Process.Start("Iexplore.exe", AppInfo.ReleaseInfo.SupportURL + "#from=" + AppInfo.ReleaseInfo.LinkID)
        Else
            Process.Start("Iexplore.exe", AppInfo.ReleaseInfo.SupportURL)
        End If
    End Sub
    Private Sub timer_Tick(ByVal sender As Object, ByVal e As EventArgs)
        ' Acts only once isChecked is set. The timer is then stopped and disposed, so this runs a
        ' single time.
        If isChecked Then
            Dim tickTimer As System.Windows.Forms.Timer = TryCast(sender, System.Windows.Forms.Timer)
            If tickTimer IsNot Nothing Then
                tickTimer.[Stop]()
                tickTimer.Dispose()
            End If
            If canUpdate Then
                If File.Exists(AppInfo.SysSetInfo.SysUserSetInfo.FileDownloadsDir & AutoUpdate.UpInfo.FilesName) Then

                    ' A previously downloaded installer is launched only if its MD5 matches the
                    ' expected value. A mismatching file is deleted, with errors ignored, and
                    ' FrmUpdate is shown instead.
                    If AutoUpdate.GetMD5(AppInfo.SysSetInfo.SysUserSetInfo.FileDownloadsDir & AutoUpdate.UpInfo.FilesName) = AutoUpdate.UpInfo.MD5 Then
                        AutoUpdate.ShellExecute(IntPtr.Zero, "Open", AppInfo.SysSetInfo.SysUserSetInfo.FileDownloadsDir & AutoUpdate.UpInfo.FilesName, "nil", "nil", 1)
                        Return
                    Else
                        Try
                            File.Delete(AppInfo.SysSetInfo.SysUserSetInfo.FileDownloadsDir & AutoUpdate.UpInfo.FilesName)
                        Catch
                        End Try
                    End If
                End If


                Dim updateForm = New FrmUpdate()
                updateForm.ShowDialog()

            Else
                ' The "no new version" message is shown only for a check the user started, which
                ' updateProductToolStripMenuItem1_Click marks by clearing isAutoUpdate.
                If Not isAutoUpdate Then
                    ShowMessage.MsgBox.Show("Information", "No new version available.", ShowMessage.PicType.[error], MessageBoxButtons.OK, False)
                End If
            End If
        End If
    End Sub


    Private Sub TitleLab_ParentChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Hooks the new parent's size event so the title stays centered when that container is
        ' resized.
        AddHandler TitleLab.Parent.SizeChanged, AddressOf TitleLab_TextChanged
        FormStyleFunc.SetLabelCenterInControl(TitleLab, Me)
    End Sub

    Private Sub TitleLab_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        FormStyleFunc.SetLabelCenterInControl(TitleLab, Me)
    End Sub

    Private Sub toolStripMenuItem8_Click(ByVal sender As Object, ByVal e As EventArgs) Handles toolStripMenuItem8.Click, Purchase_Btn.Click
        Process.Start("iexplore.exe", AppInfo.BuyInfo.getBuyNowUrl(AppInfo.ReleaseInfo.IsRegnow))
    End Sub
    Private Sub UpdateNew()
    End Sub
    Private Sub updateProductToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As EventArgs)
        isAutoUpdate = False
        UpdateNew()
    End Sub
    ''' <summary>
    ''' Keeps the playback controls in step with the player. Default resets everything. IsPlaying
    ''' shows the video panel and enables capture only for video files. Finished rewinds to 0, and
    ''' IsPausing changes nothing.
    ''' </summary>
    Private Sub VideoPlayer_PlayStateChanged(ByVal sender As Object, ByVal e As EventArgs)
        Select Case VideoPlay.VideoPlayer.PlayState
            Case VideoPlay.PlayerState.Default
                PlayBtn.BtnState = False
                MainPlayPanel.Visible = False
                StopBtn.Enabled = False
                PlayerTimeLab.Text = "00:00:00/00:00:00"
                PlayingFileNameLab.Text = ""
                CaptureBtn.Enabled = False
                Exit Select

            Case VideoPlay.PlayerState.IsPlaying
                PlayBtn.BtnState = True
                MainPlayPanel.Visible = True
                MainPlayPanel.BringToFront()
                If Not VideoPlay.IsVideo(playListView.SelectedItem.ItemConfigInfo.MediaItemInfo.FileName) Then
                    MainPlayPanel.Visible = False
                End If

                StopBtn.Enabled = True
                If VideoPlay.IsVideo(playListView.SelectedItem.ItemConfigInfo.MediaItemInfo.FileName) Then
                    CaptureBtn.Enabled = True
                End If

                ' Fits the file name into three quarters of the panel width. With a 400-pixel
                ' panel the limit is 400 − 100 = 300 pixels. Each pass drops two more characters
                ' from the end of the full name and appends "...".
                Dim strText As String = playListView.SelectedItem.VideoOutName
                Dim g As Graphics = PlayingFileNameLab.CreateGraphics()
                Dim size As SizeF = g.MeasureString(strText, PlayingFileNameLab.Font)
                Dim beforelen As Integer = 1
                While size.Width >= (MainPlayPanel.Width - (MainPlayPanel.Width >> 2))
                    strText = playListView.SelectedItem.VideoOutName.Substring(0, playListView.SelectedItem.VideoOutName.Length - (beforelen << 1)) + "..."
                    size = g.MeasureString(strText, PlayingFileNameLab.Font)
                    beforelen += 1
                End While
                g.Dispose()
                PlayingFileNameLab.Text = strText
                Exit Select
            Case VideoPlay.PlayerState.IsPausing

            Case VideoPlay.PlayerState.Finished
                VideoPlay.VideoPlayer.SetPlayTime(0)
                Exit Select
        End Select

    End Sub

    ''' <summary>
    ''' Applies the trim dialog's result to the playlist. Each source item without a GroupParentItem
    ''' has one entry in result; its kept spans become sub items inserted after the source, which is
    ''' then hidden. A single kept span covering the whole file restores the plain source instead.
    ''' On Error Resume Next makes any runtime error here move on to the next statement rather than
    ''' propagate.
    ''' </summary>
    Private Sub TrimBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TrimBtn.Click, trimToolStripMenuItem.Click, ClipMenuItem.Click
        On Error Resume Next
        StopBtn_Click(Nothing, Nothing)
        Check_Resolution()
        Dim ptr As PlayListItem = playListView.SelectedItem
        Dim selectIndx As Integer = -1

        If _trimForm Is Nothing Then
            _trimForm = New TrimForm()
        End If
        Dim result = _trimForm.ShowDialog(playListView.ItemsList, selectIndx)
        Me.Update()

        If result IsNot Nothing Then
            Dim index As Integer = 0
            ' index counts the sub items passed so far, so id − index maps the list position to
            ' the result entry. For [A, A1, A2, B] with A1 and A2 sub items of A, id 0 uses
            ' result(0), ids 1 and 2 are skipped, and id 3 uses result(1).
            For id As Integer = 0 To playListView.ItemsList.Count - 1

                If playListView.ItemsList(id).GroupParentItem IsNot Nothing Then
                    index += 1
                    Continue For
                End If
                playListView.ItemsList(id).IsMerge = result(id - index).IsMerge

                '1,source add sub items("sub files") not remove(1)
                Dim saveTimeItems As List(Of VideoTimespan) = result(id - index).ItemTimespans
                Dim saveCounts As Integer = 0
                For Each item As VideoTimespan In saveTimeItems
                    If item.IsSave Then
                        saveCounts += 1
                    End If
                Next


                ' Per-span sub items are rebuilt when the item is not being merged or at most one
                ' span is kept. A merged item with two or more kept spans stays visible as one
                ' item that holds all its spans.
                If playListView.ItemsList(id).IsMerge = False OrElse saveCounts <= 1 Then
                    '1,delete group items(all)
                    '2,add current item(id)
                    '3,save item info from saveTimeItems
                    '4,frm edit MainForm add sub file
                    If saveCounts = 1 AndAlso saveTimeItems(0).StartTime = playListView.ItemsList(id).ItemConfigInfo.MediaItemInfo.MediaStartPos AndAlso saveTimeItems(0).EndTime = playListView.ItemsList(id).ItemConfigInfo.MediaItemInfo.MediaEndPos Then
                        playListView.ClearSubItemsByItem(playListView.ItemsList(id))
                        playListView.ItemsList(id).GroupSubItems.Clear()
                        Dim i As Integer = 0
                        While i < saveTimeItems.Count
                            If Not saveTimeItems(i).IsSave Then
                                saveTimeItems.RemoveAt(i)
                                i -= 1
                            End If
                            i += 1
                        End While

                        playListView.ItemsList(id).Visible = True

                        playListView.ItemsList(id).MediaTimespans = saveTimeItems
                        Continue For
                    End If

                    ' The source is hidden because its sub items now stand in for it in the list
                    ' and in conversion.
                    playListView.ItemsList(id).Visible = False


                    Dim item1 = playListView.SelectedItem
                    Dim countBefore As Integer = playListView.ItemsList(id).GroupSubItems.Count
                    'Add new item
                    Dim indexC As Integer = countBefore
                    While indexC < saveTimeItems.Count
                        If saveTimeItems(indexC).IsSave Then
                            Dim item = New PlayListItem()
                            Dim sourceData = playListView.ItemsList(id).ItemConfigInfo.MediaItemInfo

                            CopyAudioStreams(playListView.ItemsList(id).ItemConfigInfo.MediaItemInfo.Info, sourceData.Info)
                            ' A new sub item starts at the span's start time and ends at the
                            ' span's end time.
                            sourceData.MediaStartPos = saveTimeItems(indexC).StartTime
                            sourceData.MediaEndPos = saveTimeItems(indexC).EndTime
                            item.ItemConfigInfo.MediaItemInfo = sourceData
                            item.ItemConfigInfo.WatermarkSelect = playListView.ItemsList(id).ItemConfigInfo.WatermarkSelect

                            item.VideoOutName = result(id - index).ItemTimespans(indexC).OutName
                            item.GroupParentItem = playListView.ItemsList(id)
                            playListView.ItemsList(id).GroupSubItems.Add(item)
                            item.ConverterTypeId = playListView.ItemsList(id).ConverterTypeId

                            ' A fresh thumbnail is taken only for video sources. Otherwise, or if
                            ' extraction fails, the parent's thumbnail is reused.
                            Dim tempImage As String = Nothing
                            If VideoPlay.IsVideo(playListView.ItemsList(id).ItemConfigInfo.MediaItemInfo.FileName) Then
                                tempImage = GetNewImage(item)
                            End If
                            If tempImage Is Nothing Then
                                tempImage = playListView.ItemsList(id).ThumbnailImagePath
                            End If
                            item.ThumbnailImagePath = tempImage
                            ' Inserted right after its source. Convert options and frame rate are
                            ' copied after insertion.
                            playListView.AddItem(item, id + 1)
                            item.ItemConfigInfo.ConvertOptionInfo = playListView.ItemsList(id).ItemConfigInfo.ConvertOptionInfo
                            item.ItemConfigInfo.FrameRateSected = playListView.ItemsList(id).ItemConfigInfo.FrameRateSected

                        Else
                            saveTimeItems.RemoveAt(indexC)
                            If selectIndx > indexC Then
                                selectIndx -= 1
                            End If
                            indexC -= 1
                        End If
                        indexC += 1
                    End While

                    ' Existing sub items take their span's new times and a new thumbnail. Sub
                    ' items whose span is no longer kept are deleted, and countBefore and indx
                    ' shrink to match. selectIndx is shifted down so it keeps pointing at the same
                    ' span.
                    Dim indx As Integer = 0
                    While indx < countBefore
                        If saveTimeItems(indx).IsSave Then
                            Dim sourceData = playListView.ItemsList(id).GroupSubItems(indx).ItemConfigInfo.MediaItemInfo
                            sourceData.MediaStartPos = saveTimeItems(indx).StartTime
                            sourceData.MediaEndPos = saveTimeItems(indx).EndTime
                            playListView.ItemsList(id).GroupSubItems(indx).ItemConfigInfo.MediaItemInfo = sourceData

                            Dim tempImage As String = Nothing
                            If VideoPlay.IsVideo(playListView.ItemsList(id).ItemConfigInfo.MediaItemInfo.FileName) Then
                                tempImage = GetNewImage(playListView.ItemsList(id).GroupSubItems(indx))
                            End If
                            If tempImage Is Nothing Then
                                tempImage = playListView.ItemsList(id).GroupSubItems(indx).ThumbnailImagePath
                            End If
                            playListView.ItemsList(id).GroupSubItems(indx).ThumbnailImagePath = tempImage
                        Else
                            saveTimeItems.RemoveAt(indx)
                            playListView.DeleteItem(playListView.ItemsList(id).GroupSubItems(indx))
                            If selectIndx > indx Then
                                selectIndx -= 1
                            End If
                            countBefore -= 1
                            indx -= 1
                        End If
                        indx += 1
                    End While

                    ' Restores the selection held before the dialog. If the source is selected and
                    ' selectIndx is in range, the matching sub item is selected as well.
                    item1.Selected = True
                    If playListView.ItemsList(id).Selected AndAlso selectIndx >= 0 AndAlso selectIndx < playListView.ItemsList(id).GroupSubItems.Count Then
                        playListView.ItemsList(id).GroupSubItems(selectIndx).Selected = True
                    End If
                Else
                    playListView.ItemsList(id).Visible = True
                End If

                playListView.ItemsList(id).MediaTimespans = saveTimeItems

            Next
        Else
            ' On cancel (a Nothing result) only the previous selection is restored.
            If ptr IsNot Nothing Then
                ptr.Selected = True
            End If
        End If

        ' Sorting runs for both outcomes, so newly inserted sub items end up in list order before
        ' the view scrolls to the selection.
        playListView.SortItems(Nothing)
        playListView.ShowSelectedItem(playListView.SelectedItem)
    End Sub


    Private Sub StartPlay()
        ' The progress bar is assigned first because the ValueChanged subscription below goes
        ' through VideoPlayer.PlayProgress. Each handler is removed before it is added so repeated
        ' calls never stack duplicate subscriptions.
        VideoPlay.VideoPlayer.PlayProgress = play_Bar
        RemoveHandler VideoPlay.VideoPlayer.PlayStateChanged, AddressOf VideoPlayer_PlayStateChanged

        RemoveHandler VideoPlay.VideoPlayer.PlayProgress.ValueChanged, AddressOf PlayProgress_ValueChanged
        AddHandler VideoPlay.VideoPlayer.PlayStateChanged, AddressOf VideoPlayer_PlayStateChanged

        AddHandler VideoPlay.VideoPlayer.PlayProgress.ValueChanged, AddressOf PlayProgress_ValueChanged

        Dim res As Integer = VideoPlay.VideoPlayer.StartPlay(VideoPlay.GetMediaItemInfoByListItem(playListView.SelectedItem), MainPlayPanel, Nothing)

        ' Any result other than E_OK resets the play button and shows the result code's error
        ' text, if it has any.
        If res <> CInt(StructDLL.ResultCode.E_OK) Then
            Me.PlayBtn.BtnState = False
            Dim str As String = StructDLL.GetErrorString(CType(res, StructDLL.ResultCode))
            If Not String.IsNullOrEmpty(str) Then
                ShowMessage.MsgBox.Show("Information", str, ShowMessage.PicType.[error], MessageBoxButtons.OK, False)
            End If
        End If
    End Sub

    Private Sub AutoUpdateStart()

    End Sub

    ''' <summary>
    ''' Builds a tree of profile groups and profiles, ticking those currently displayed, and on OK
    ''' rebuilds the displayed lists from the ticks. Group 1000 is kept out of the tree but is
    ''' always put back first in ProfileGroup_Display. Image indexes follow the order in which group
    ''' icons are added, so node image pic matches the icon added just before it.
    ''' </summary>
    Private Sub ConvertProFile_CustomizeButtonClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim custmize As Customize = New Customize()
        Dim pic As Integer = 0
        Dim group1000 As ProfileGroup = Nothing

        custmize.treeView1.Nodes.Clear()
        custmize.imageList1.Images.Clear()
        For Each group As ProfileGroup In ConverterManager.ConvertProFile.AllGroups
            If group.id = 1000 Then

                group1000 = group
                Continue For
            End If


            Dim pic1 = ConverterManager.ConvertProFile.GetThumbnails(group.icon)
            custmize.imageList1.Images.Add(CStr(group.id), pic1)
            Dim node = custmize.treeView1.Nodes.Add(group.id.ToString(), group.title, pic)
            node.Tag = group
            node.SelectedImageIndex = pic
            node.StateImageIndex = 0
            pic += 1

            For Each profile As ProfileInfo In ConverterManager.ConvertProFile.GetProfileInfos(group.id)
                Dim subitem = node.Nodes.Add("", profile.Name, -2)
                subitem.Tag = profile
                subitem.ImageKey = "无"
                subitem.SelectedImageKey = "无"
                subitem.StateImageIndex = 0
                If ConverterManager.ConvertProFile.ProfileInfos_Display.Contains(profile) Then
                    subitem.Checked = True
                    subitem.StateImageIndex = 1
                    node.StateImageIndex = 1
                    custmize.CheckNodes(subitem)
                Else
                    subitem.Checked = False
                    subitem.StateImageIndex = 0
                    node.StateImageIndex = 0
                    custmize.CheckNodes(subitem)
                End If
            Next
        Next

        custmize.ShowDialog()

        If custmize.DialogResult = System.Windows.Forms.DialogResult.OK Then
            'save all options
            ConverterManager.ConvertProFile.ProfileInfos_Display.Clear()
            ConverterManager.ConvertProFile.ProfileGroup_Display.Clear()
            ConverterManager.ConvertProFile.ProfileGroup_Display.Add(group1000)
            ' A group is kept if its node is checked or has state image 2. A profile is kept if it
            ' is ticked, or unticked but still used by a playlist item or present in the recent
            ' list. Each kept profile also makes sure its group is listed, added only once.
            For Each nodeConvocation As TreeNode In custmize.treeView1.Nodes
                If nodeConvocation.Checked OrElse nodeConvocation.StateImageIndex = 2 Then
                    ConverterManager.ConvertProFile.ProfileGroup_Display.Add(CType(nodeConvocation.Tag, ProfileGroup))
                End If
                For Each subnode As TreeNode In nodeConvocation.Nodes
                    Dim profile As ProfileInfo = CType(subnode.Tag, ProfileInfo)
                    If Not subnode.Checked Then
                        If HasSelectedNode(profile.Id) Then
                            ' In-use profiles jump to the add step so the profile box can still
                            ' show the type assigned to existing items.
                            GoTo Conti
                        ElseIf AppInfo.SysSetInfo.SysUserSetInfo.RecentList Is Nothing OrElse (Not AppInfo.SysSetInfo.SysUserSetInfo.RecentList.Contains(profile.Id)) Then
                            Continue For
                        End If
                    End If
Conti:
                    ConverterManager.ConvertProFile.ProfileInfos_Display.Add(profile)
                    If Not ConverterManager.ConvertProFile.ProfileGroup_Display.Contains(CType(nodeConvocation.Tag, ProfileGroup)) Then
                        ConverterManager.ConvertProFile.ProfileGroup_Display.Add(CType(nodeConvocation.Tag, ProfileGroup))
                    End If

                Next
            Next

            ConverterManager.ConvertProFile.SetProfileBoxItems()

            'recentlist
            If AppInfo.SysSetInfo.SysUserSetInfo.RecentList IsNot Nothing Then
                ConverterManager.ConvertProFile.SetRecentItems(AppInfo.SysSetInfo.SysUserSetInfo.RecentList.ToArray())
            End If
        End If
        custmize.Dispose()
    End Sub

    ''' <summary>
    ''' Returns src unchanged when its UTF-16 byte count fits within length. Otherwise it decodes
    ''' only the first length bytes and appends "...". For example, "abc" is 6 bytes, so a length of
    ''' 4 gives "ab...".
    ''' </summary>
    Public Shared Function TrimString(ByVal src As String, ByVal length As Integer) As String
        'create the unicode bytes
        Dim chars As Char() = src.ToCharArray()
        Dim Bytes As Byte() = System.Text.Encoding.Unicode.GetBytes(chars)

        Dim byteCount As Integer = System.Text.Encoding.Unicode.GetByteCount(src)

        If byteCount <= length Then
            Return System.Text.Encoding.Unicode.GetString(Bytes)
        End If
        Return System.Text.Encoding.Unicode.GetString(Bytes, 0, length) & "..."
    End Function

End Class
End Namespace
