' Wraps the native FuncDLL player behind one lazily created instance reached through VideoPlayer.
' StartPlay copies MediaItem structures into an unmanaged block and hands it, with the panel
' handles, to the native player; getItem and SetPlayStyle later read and rewrite that same block
' in place. Every assignment to PlayState raises PlayStateChanged, whose handler runs the 100 ms
' progress timer and enables PlayProgress only while playing, and frees the block when the state
' returns to Default. Timer ticks push the native position and duration into PlayProgress, and
' dragging the bar seeks through SetPlayTime, so PlayProgress must be assigned before playback
' starts. ClipPicture saves the current native frame as the next numbered image in the snapshot
' folder.
Imports System.Runtime.InteropServices
Imports AppInfo
Imports VideoConverter.StructDLL
Imports VideoConverter.CustContrls

Namespace VideoConverter
Public Class VideoPlay

#Region "Events"

    ''' <summary>
    ''' Default means nothing is loaded: GetCurrentTime and GetDuration return 0 without calling
    ''' native code, and StopPlay does nothing.
    ''' </summary>
    Public Enum PlayerState
        [Default]
        IsPlaying
        IsPausing
        Finished
    End Enum

    ''' <summary>
    ''' Raised on every PlayState assignment, even when the value does not change.
    ''' </summary>
    Public Event PlayStateChanged As EventHandler

#End Region

#Region "Constructors"

    ''' <summary>
    ''' The constructor is private, so the only instance comes from VideoPlayer. It subscribes its
    ''' own state handler, which is what starts and stops the timer.
    ''' </summary>
    Private Sub New()
        Me._progressTimer = New Timer()
        Me._progressTimer.Interval = 100
        AddHandler Me._progressTimer.Tick, New EventHandler(AddressOf Me.progressTimer_Tick)
        AddHandler Me.PlayStateChanged, New EventHandler(AddressOf Me.VideoPlay_PlayerStateChanged)
    End Sub

#End Region

#Region "Methods"
    ''' <summary>
    ''' 截图操作
    ''' </summary>
    Public Function ClipPicture() As Boolean
        ' The new name is the highest all-digit file name with the configured picture extension
        ' plus one, padded to five digits. Example: if 00007.png is the highest, the snapshot
        ' becomes 00008.png; with no matches it is 00000. The ArrayList sort compares strings, so
        ' the last entry is the numeric maximum only while names have equal length.
        Try
            Dim ImgReName As String = ""


            Dim SnapDir As New IO.DirectoryInfo(SavePicPath)
            Dim fileinfo As IO.FileInfo() = SnapDir.GetFiles()
            Dim fileList As ArrayList = New ArrayList()

            For Each file As IO.FileInfo In fileinfo
                Dim name As String = System.IO.Path.GetFileNameWithoutExtension(file.Name)

                If panduanStrIsNum(name) Then
                    If IO.Path.GetExtension(file.Name).ToLower = "." & SysSetInfo.SysUserSetInfo.Options.PicFormat.ToLower Then fileList.Add(name)
                End If

            Next

            fileList.Sort()
            If fileList.Count > 0 Then
                Dim fileNum As Integer = Convert.ToInt32(fileList(fileList.Count - 1))
                Dim ReFileNum As String = "00000" & Convert.ToString((fileNum + 1))
                ' Keeps the last five characters: 42 gives "0000042" and then "00042", and 100000
                ' would give "00000".
                ReFileNum = ReFileNum.Substring(ReFileNum.Length - 5, 5)
                ImgReName = SavePicPath & "\" & ReFileNum & "." & SysSetInfo.SysUserSetInfo.Options.PicFormat
            Else
                ImgReName = SavePicPath & "\00000" & "." & SysSetInfo.SysUserSetInfo.Options.PicFormat
            End If

            Dim buffer As IntPtr, width, height, stride, format As Integer
            ' The native call fills in the out parameters with a pixel buffer pointer, the frame
            ' size, the stride and a pixel format value. The Bitmap below wraps that buffer rather
            ' than copying it.
            FuncDLL.ClipPicture(buffer, width, height, stride, format)
            Using picture As New Bitmap(width, height, stride, CType(format, Imaging.PixelFormat), buffer)
                Dim kind As String = SysSetInfo.SysUserSetInfo.Options.PicFormat.ToLower
                ' The extension is png or bmp, and any other configured format is saved as JPEG.
                ' Any exception in this method makes it return False.
                picture.Save(ImgReName.Replace("\"c, IO.Path.DirectorySeparatorChar), If(kind = "png", Imaging.ImageFormat.Png, If(kind = "bmp", Imaging.ImageFormat.Bmp, Imaging.ImageFormat.Jpeg)))
            End Using
            Return True

        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Stops playback (which frees the unmanaged block through the state handler), detaches the
    ''' drag handler and drops the shared instance, so the next VideoPlayer access builds a fresh
    ''' one.
    ''' </summary>
    Public Shared Sub Display()
        If _videoPlayer IsNot Nothing Then
            _videoPlayer.StopPlay()
            If _videoPlayer.PlayProgress IsNot Nothing Then RemoveHandler _videoPlayer.PlayProgress.DragValueChanged, AddressOf _videoPlayer.VideoTrack_TBar_DragValueChanged
            _videoPlayer = Nothing
        End If
    End Sub

    Private _progressTimer As Timer

    Private _mediaItemsArrayNum As Integer

    Private _pMediaItemsArray As IntPtr = IntPtr.Zero

    Private Shared _videoPlayer As VideoPlay

    ''' <summary>
    ''' 格式化时间显示
    ''' </summary>
    ''' <param name="VideoTimeLength">微秒</param>
    Shared Function FormatTime(ByVal VideoTimeLength As Long) As String

        ' Microseconds are truncated to whole seconds before splitting. Example: 3,725,500,000
        ' becomes 3725 s, which is 1 h, 125 s remainder, 2 min and 5 s, giving "01:02:05". The Mod
        ' checks only guard values that would be 0 anyway.
        Dim VideoLen As Integer = Fix(VideoTimeLength / 1000000)
        Dim Hour As Integer = 0
        Dim Minute As Integer = 0
        Dim Second As Integer = 0

        Hour = VideoLen \ 3600
        If (VideoLen Mod 3600) <> 0 Then
            Minute = (VideoLen Mod 3600) \ 60
        End If

        If (VideoLen Mod 3600) Mod 60 <> 0 Then
            Second = (VideoLen Mod 3600) Mod 60
        End If

        Return String.Format("{0:d2}:{1:d2}:{2:d2}", Hour, Minute, Second)
    End Function

    ''' <summary>
    ''' 获取当前播放时间  微秒
    ''' </summary>
    Public Function GetCurrentTime() As Long
        Dim Curr_time As Long = 0
        If Me.PlayState = PlayerState.Default Then
            Return Curr_time
        End If
        Return FuncDLL.GetCurrentTime()
    End Function

    Public Function GetDuration() As Long
        Dim time_lenth As Long = 0

        If Me.PlayState = PlayerState.Default Then
            Return time_lenth
        End If
        Return FuncDLL.GetDuration()
    End Function

    ''' <summary>
    ''' 获取指定index媒体文件ITEM
    ''' </summary>
    ''' <param name="ArrayIndex"></param>
    Public Function getItem(ByVal ArrayIndex As Integer) As StructDLL.MediaItem
        Dim item As New MediaItem
        ' Reads entry ArrayIndex from the unmanaged block by pointer arithmetic, with no bounds
        ' check. The caller must pass 0 to count-1 after a successful StartPlay, and the returned
        ' structure is a copy, so editing it does not change the block.
        Dim p As New IntPtr(_pMediaItemsArray.ToInt64() + Marshal.SizeOf(GetType(MediaItem)) * ArrayIndex)
        Dim obj As Object = Marshal.PtrToStructure(p, GetType(MediaItem))
        If obj Is Nothing Then
            Return Nothing
        Else
            item = DirectCast(obj, MediaItem)
        End If
        Return item
    End Function

    ''' <summary>
    ''' 格式化SDK使用的单个媒体文件（StructDLL.MediaItem）列表项,不同的是，播放项的时间戳
    ''' </summary>
    ''' <param name="pli"></param>
    Public Shared Function GetMediaItemInfoByListItem(ByVal pli As PlayListItem) As StructDLL.MediaItem()
        Dim sdkMediaItem As StructDLL.MediaItem

        ' Builds one MediaItem per timespan, each copied from the item's base info with its own
        ' start and end. Fade-in is kept only on the first entry and fade-out only on the last, so
        ' three spans fade in on entry 0 and out on entry 2. A null or empty span list gives a
        ' one-element array holding the unchanged base info.
        If pli.MediaTimespans IsNot Nothing Then
            If pli.MediaTimespans.Count > 0 Then

                Dim pl_itemInfo(pli.MediaTimespans.Count - 1) As StructDLL.MediaItem

                Dim i As Integer = 0
                For Each timeS As VideoTimespan In pli.MediaTimespans
                    sdkMediaItem = pli.ItemConfigInfo.MediaItemInfo
                    sdkMediaItem.MediaStartPos = timeS.StartTime
                    sdkMediaItem.MediaEndPos = timeS.EndTime
                    sdkMediaItem.FileName = pli.ItemConfigInfo.MediaItemInfo.FileName
                    If i <> 0 Then
                        sdkMediaItem.FadeIn_length = 0
                    End If

                    If i <> pli.MediaTimespans.Count - 1 Then
                        sdkMediaItem.FadeOut_length = 0
                    End If
                    pl_itemInfo(i) = sdkMediaItem
                    i = i + 1
                Next

                Return pl_itemInfo
            End If
        End If

        Dim mdItemInfo(0) As MediaItem
        mdItemInfo(0) = pli.ItemConfigInfo.MediaItemInfo
        Return mdItemInfo
    End Function

    Public Shared Function GetNewString(ByVal charstring() As Char) As String

        Dim ReString As String = ""
        For i As Integer = 0 To charstring.Length - 1
            ReString = ReString & charstring(i)
        Next
        Return ReString

    End Function

    Public Shared Function IsVideo(ByVal fileName As String) As Boolean

        ' A null or empty name is treated as video.
        If String.IsNullOrEmpty(fileName) Then
            Return True
        End If

        Dim AudioType As String = ".aac;.ac3;.aiff;.amr;.ape;.flac;.mp3;.mp2;.wav;.mka;.ra;.ogg;.wma;.m4a;.asf;.wv;.tta;.tak;.shn;.dts;.caf;.m4b;.mpc;.mka;.qcp;.amr;.awb;.voc;.vox;.m4r"
        Dim fileTypeStr As String = System.IO.Path.GetExtension(fileName)

        ' Extensions of two characters or fewer, including none at all, count as not video.
        If fileTypeStr.Length <= 2 Then
            Return False
        End If

        ' This is a substring test on the semicolon list, so any extension that occurs inside the
        ' list counts as audio: "song.MP3" gives False, while "clip.mp4" gives True.
        If AudioType.Contains(fileTypeStr.ToLower) Then
            Return False
        End If

        Return True
    End Function

    Private Function panduanStrIsNum(ByVal s As String) As Boolean

        ' Accepts only ASCII digits, and an empty string passes because the loop never runs.
        For Each c As Char In s

            If Not (c <= "9"c AndAlso c >= "0"c) Then
                Return False
            End If

        Next

        Return True
    End Function

    Public Function PausePlay() As Boolean
        Dim result As Boolean = False
        ' Only valid from IsPlaying. A native return of 0 means success, and exceptions are
        ' swallowed, leaving the result False.
        If Me.PlayState = PlayerState.IsPlaying Then
            Try
                Dim str As Integer = FuncDLL.VideoPause()
                If str = 0 Then
                    Me.PlayState = PlayerState.IsPausing
                    result = True
                End If
            Catch exception As Exception

            End Try
        End If

        Return result
    End Function

    Private Sub progressTimer_Tick(ByVal sender As Object, ByVal e As EventArgs)
        Dim currentMicroSecond As Long = Me.GetCurrentTime()
        ' MaxValue is set before Value so the new position falls inside the bar's range.
        Me.PlayProgress.MaxValue = Me.GetDuration()
        Me.PlayProgress.Value = currentMicroSecond
        Dim maxValue As Long = Me.PlayProgress.MaxValue
        Dim newValue As Long = Me.PlayProgress.Value
    End Sub

    Public Function ResumePlay() As Boolean
        Dim result As Boolean = False
        ' Only valid from IsPausing, with the same return-code convention as PausePlay.
        If Me.PlayState = PlayerState.IsPausing Then
            Try
                Dim res As Integer = FuncDLL.ResumeVideo()
                If res = 0 Then
                    Me.PlayState = PlayerState.IsPlaying
                    result = True
                End If
            Catch exception As Exception

            End Try
        End If
        Return result
    End Function

    Public Sub SetCrop(ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer)
        FuncDLL.SetCrop(x, y, w, h)
    End Sub

    ''' <summary>
    ''' Writes mediaItem as a template over every entry of the unmanaged block, except index
    ''' ArryIndex when it is 0 or more; a negative value rewrites all entries. Each entry keeps its
    ''' own start and end, only entry 0 keeps the fade-in and only the last keeps the fade-out.
    ''' Example: with 3 entries and ArryIndex 1, entries 0 and 2 are rewritten.
    ''' </summary>
    Public Sub SetPlayStyle(ByVal mediaItem As StructDLL.MediaItem, Optional ByVal isWater As Boolean = False, Optional ByVal ArryIndex As Integer = -1)

        Dim currentFadeIn As Integer = mediaItem.FadeIn_length
        Dim currentFadeOut As Integer = mediaItem.FadeOut_length
        Dim i As Integer
        Dim item As StructDLL.MediaItem

        For i = 0 To Me._mediaItemsArrayNum - 1

            If ArryIndex < 0 OrElse i <> ArryIndex Then
                Dim p As New IntPtr(_pMediaItemsArray.ToInt64() + Marshal.SizeOf(GetType(MediaItem)) * i)
                Dim obj As Object = Marshal.PtrToStructure(p, GetType(MediaItem))
                If obj Is Nothing Then
                    item = Nothing
                Else
                    item = DirectCast(obj, MediaItem)
                End If

                mediaItem.MediaStartPos = item.MediaStartPos
                mediaItem.MediaEndPos = item.MediaEndPos

                If i <> 0 Then
                    mediaItem.FadeIn_length = 0
                Else
                    mediaItem.FadeIn_length = currentFadeIn
                End If

                If i <> _mediaItemsArrayNum - 1 Then
                    mediaItem.FadeOut_length = 0
                Else
                    mediaItem.FadeOut_length = currentFadeOut
                End If

                ' Unless a watermark change is being applied, each entry keeps its existing
                ' watermark changed flag instead of taking the template's.
                If Not isWater Then
                    Dim waterMarkInfo As WatermarkInfo = mediaItem.WaterMarkInfo
                    waterMarkInfo.m_changed_flag = item.WaterMarkInfo.m_changed_flag
                    mediaItem.WaterMarkInfo = waterMarkInfo
                End If

                Marshal.StructureToPtr(mediaItem, p, False)
            End If


        Next i
    End Sub


    Public Function SetPlayTime(ByVal start_time As Long) As Boolean
        Dim result As Boolean = False

        ' Seeks earlier than 1,000,000 µs (one second) are raised to one second.
        If start_time < 1000000 Then
            start_time = 1000000
        End If

        If Me.PlayState <> PlayerState.IsPlaying Then
            ' When not playing, this restarts from the stored block and panels, then waits 50 ms
            ' before seeking. After StopPlay the block has been freed, so StartPlay returns -1 and
            ' no seek happens.
            If Me.StartPlay(Nothing, panelPlayer1, panelPlayer2) = 0 Then
                Me.PlayState = PlayerState.IsPlaying
                Threading.Thread.Sleep(50)
            End If
        End If

        If Me.PlayState = PlayerState.IsPlaying AndAlso FuncDLL.SetCurrentTime(start_time) = 0 Then
            result = True
        End If

        Return result
    End Function

    Private panelPlayer1 As Panel
    Private panelPlayer2 As Windows.Forms.Panel

    Public Function StartPlay(ByVal mediaItems As StructDLL.MediaItem(), ByVal pan1 As Windows.Forms.Panel, Optional ByVal pan2 As Windows.Forms.Panel = Nothing) As Integer

        ' Returns 0 on success, the native error code on native failure, and -1 when there are no
        ' items and none stored, or when an exception occurs.
        Dim result As Integer = -1
        Me.panelPlayer1 = pan1
        Me.panelPlayer2 = pan2

        Try
            If mediaItems IsNot Nothing Then

                Me._mediaItemsArrayNum = mediaItems.Length
                Dim ArraySize As Integer = Marshal.SizeOf(GetType(MediaItem)) * Me._mediaItemsArrayNum
                ' Any earlier block is released before a new one is allocated; freeing IntPtr.Zero
                ' on first use does nothing.
                Marshal.FreeHGlobal(Me._pMediaItemsArray)
                Me._pMediaItemsArray = Marshal.AllocHGlobal(ArraySize)

                For i As Integer = 0 To mediaItems.Length - 1
                    Dim item As StructDLL.MediaItem = mediaItems(i)
                    item.FileName = MainForm.TrimString(mediaItems(i).FileName, Text.Encoding.Unicode.GetByteCount(mediaItems(i).FileName))

                    ' Entries are spaced by item.Cbsize, while getItem and SetPlayStyle step by
                    ' Marshal.SizeOf, so the two sizes must agree.
                    Dim newPtr As New IntPtr(_pMediaItemsArray.ToInt64() + item.Cbsize * i)
                    Marshal.StructureToPtr(item, newPtr, False)
                Next

            ElseIf _pMediaItemsArray = IntPtr.Zero Then
                Return -1
            End If


            Dim myPan2Hwind As IntPtr
            Dim myPan2Width As Integer
            Dim myPan2Height As Integer

            If pan2 Is Nothing Then
                myPan2Hwind = IntPtr.Zero
                myPan2Width = 0    '设置为0的话，底层会设置为pan1相同的大小
                myPan2Height = 0

            Else
                myPan2Hwind = pan2.Handle
                myPan2Width = pan2.Width
                myPan2Height = pan2.Height
            End If

            Dim r1 As Integer = FuncDLL.VideoPlayer(_pMediaItemsArray, pan1.Handle, pan1.Width, pan1.Height, Me._mediaItemsArrayNum, myPan2Hwind, myPan2Width, myPan2Height)

            If r1.Equals(0) Then

                ' Removing the handler before adding it keeps one subscription however many times
                ' playback starts.
                RemoveHandler Me.PlayProgress.DragValueChanged, AddressOf Me.VideoTrack_TBar_DragValueChanged
                AddHandler Me.PlayProgress.DragValueChanged, AddressOf Me.VideoTrack_TBar_DragValueChanged

                Me.PlayState = PlayerState.IsPlaying

                result = 0


                ' Gives the native side the handle of the form that contains pan1.
                FuncDLL.SetMessageHwind(pan1.TopLevelControl.Handle)

                Return result
            End If

            Return r1

        Catch ex As Exception
            MessageBox.Show(ex.Message & "VideoPlay 203")

        End Try

        Return result
    End Function

    Public Function StopPlay() As Boolean
        Dim result As Boolean = False
        ' Only acts when something is loaded. Setting Default on success makes the state handler
        ' free the block and forget the panels.
        If Me.PlayState <> PlayerState.Default Then
            Try
                Dim rc As Integer = FuncDLL.AbortVideo()
                If rc = 0 Then
                    Me.PlayState = PlayerState.Default
                    result = True
                End If
            Catch exception As Exception

            End Try
        End If
        Return result
    End Function

    ''' <summary>
    ''' Default releases the unmanaged block and forgets the panels, and Finished only resets the
    ''' bar. The timer runs, and the bar accepts input, only while the state is IsPlaying.
    ''' </summary>
    Private Sub VideoPlay_PlayerStateChanged(ByVal sender As Object, ByVal e As EventArgs)
        If Me.PlayState = PlayerState.Default Then
            Marshal.FreeHGlobal(Me._pMediaItemsArray)
            Me._pMediaItemsArray = IntPtr.Zero
            Me._mediaItemsArrayNum = 0
            Me.panelPlayer2 = Nothing
            Me.panelPlayer1 = Nothing

            Me.PlayProgress.Value = 0
        ElseIf Me.PlayState = PlayerState.Finished Then
            Me.PlayProgress.Value = 0
        End If

        If Me.PlayState = PlayerState.IsPlaying Then
            Me._progressTimer.Start()
            Me.PlayProgress.Enabled = True
        Else
            Me._progressTimer.Stop()
            Me.PlayProgress.Enabled = False
        End If
    End Sub

    Private Sub VideoTrack_TBar_DragValueChanged(ByVal sender As Object, ByVal e As Controls.PlayProgressBar.ProgressDragValueChangedEventArgs)
        ' The bar stays disabled during the seek and is re-enabled in Finally even if the seek
        ' throws; that exception is swallowed.
        Me.PlayProgress.Enabled = False

        Try

            VideoPlayer.SetPlayTime(e.NewValue)

        Catch

        Finally

            Me.PlayProgress.Enabled = True
        End Try
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' StartPlay, the tick handler and the state handler all use this bar, so it must be assigned
    ''' before playback starts.
    ''' </summary>
    Public Property PlayProgress() As Controls.PlayProgressBar

    Public Property PlayState() As PlayerState
        Get
            Return Me._playState
        End Get
        Set(ByVal value As PlayerState)
            Me._playState = value
            RaiseEvent PlayStateChanged(Me, New EventArgs)
        End Set
    End Property

    Private _playState As PlayerState

    Private ReadOnly Property SavePicPath() As String
        Get
            If Not String.IsNullOrEmpty(SysSetInfo.SysUserSetInfo.Options.SnapShotDir) Then
                Return SysSetInfo.SysUserSetInfo.Options.SnapShotDir
            End If

            ' "PicFiles" is appended to the settings folder without adding a separator.
            Return SysSetInfo.SysUserSetInfo.SetInfoFileDir + "PicFiles"
        End Get
    End Property


    Public Shared ReadOnly Property VideoPlayer() As VideoPlay
        Get
            ' Created on first access; Display clears it so the next access builds a new instance.
            If _videoPlayer Is Nothing Then
                _videoPlayer = New VideoPlay()
            End If
            Return _videoPlayer
        End Get
    End Property

#End Region


End Class
End Namespace
