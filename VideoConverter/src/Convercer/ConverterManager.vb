' Drives batch video conversion for the main form's playlist by handing prepared media and option
' structures to the native encoder one job at a time. StartConvert first builds one job per
' visible playlist item, or a single merged job, with each job's resolution fitted to its profile
' by CheckResolution. It then starts the first job through ConvertNext and loops on a queue of
' control codes. Codes 0, 1 and 2 abort the current job, stop the whole run, or start the next
' job, and they arrive through the FunctionIdens property, which blocks readers until a code is
' queued. Most state is shared, so the form given to the latest constructor and the profile
' manager set in ConvertProFile serve every call.
Imports System.Runtime.InteropServices
Imports VideoConverter.CustContrls
Imports VideoConverter.StructDLL
Imports VideoConverter.ProFile.Controls

Namespace VideoConverter.Convercer
    Public Class ConverterManager

#Region "Param"

        ''' <summary>
        ''' Position of the running job among the visible playlist items. StartConvert sets it to -1
        ''' so the first ConvertNext raises it to 0, and ConvertNext wraps it to 0 once it passes
        ''' the last job.
        ''' </summary>
        Private _convertIndex As Integer = 0
        'User after turning on the transformation conversion
        Public Shared Event ConvertStateChanged As EventHandler
        Private Shared _converting As Boolean 'Is set to conversion, the Cast default used to PINVOKE false
        ''' <summary>
        ''' Counter behind IsConverting: each set to True adds one, each set to False subtracts one,
        ''' and conversion counts as running while it is above zero.
        ''' </summary>
        Private Shared _covertCount As Integer
        ''' <summary>
        ''' Held for the whole of ConvertNext, so two calls never pick and start jobs at the same
        ''' time.
        ''' </summary>
        Private Shared _lockCallConvert As New Object
        Private Shared _isApplyToAll As Boolean 'Apply to all
        Private Shared _isMergeFiles As Boolean
        ''' <summary>
        ''' Set to True at the start of StartConvert and to False when code 1 stops the run.
        ''' </summary>
        Private Shared _isSuccess As Boolean
        ''' <summary>
        ''' Option source in merge mode and when IsApplyToAll is set, so it must be assigned before
        ''' StartConvert in those cases.
        ''' </summary>
        Private Shared _lastOptionItem As PlayListItem
        ''' <summary>
        ''' Taken only around the blocking read of FunctionIdens in StartConvert.
        ''' </summary>
        Private Shared _lockIdent As New Object
        Private Shared _mainForm As MainForm
        ''' <summary>
        ''' Queue of control codes read by StartConvert; see FunctionIdens for how entries leave it.
        ''' </summary>
        Private Shared _functionIdens As New List(Of Integer)
        Private Shared _waitIdentity As New Object
        'Save an array of conversion options, in the transformation process by parameter count is regulated
        Private converterItemsOption As ConvertOption()
        ''' <summary>
        ''' One MediaItem array per job, index-aligned with converterItemsOption; a merged run has a
        ''' single job holding every visible item's media.
        ''' </summary>
        Private converterItemsInfo As MediaItem()()
        Private Shared pro As ProfileManager

#End Region

#Region "Interface Description"
        ''' <summary>
        ''' The form goes into a shared field, so the latest instance's form is the one every shared
        ''' member reads the playlist from.
        ''' </summary>
        Public Sub New(ByVal mainFrm As MainForm)
            _mainForm = mainFrm
        End Sub

        ''' <summary>
        ''' Returns how many jobs may start. In merge mode only the first PlayListItem among the
        ''' list view's controls is checked, so the result is 0 or 1. Otherwise it counts visible
        ''' items in ALLOWCONVERT state, e.g. three visible items of which two allow conversion give
        ''' 2.
        ''' </summary>
        Public Function CanConvert() As Integer
            Dim iResult As Integer = 0
            If IsMergeFiles Then
                For Each itemCtl As Object In _mainForm.playListView.Controls
                    If TypeOf itemCtl Is PlayListItem Then
                        If TryCast(itemCtl, PlayListItem).ConvertState = ConvertStates.ALLOWCONVERT Then
                            iResult = 1 ' When merging convert all of selected files to one file
                        End If
                        ' Exits at the first PlayListItem whatever its state, so later controls
                        ' are never checked.
                        Exit For
                    End If
                Next
            Else
                For Each item As PlayListItem In _mainForm.playListView.ItemsList
                    If item.Visible AndAlso item.ConvertState = ConvertStates.ALLOWCONVERT Then
                        iResult += 1
                    End If
                Next
            End If
            Return iResult
        End Function

        ''' <summary>
        ''' Convert process
        ''' </summary>
        ''' <param name="width">Output resolution width</param>
        ''' <param name="height">Output resolution height</param>
        ''' <param name="pliTemp"></param>
        ''' <remarks>Resolution need Correct</remarks>
        Public Shared Sub CheckResolution(ByRef width As Integer, ByRef height As Integer, ByVal pliTemp As PlayListItem)
            '-------------Resolution judge and process------------
            Dim profileIn As ProfileInfo = ConvertProFile.GetProfileInfo(pliTemp.ConverterTypeId)
            ' With no profile for the item's converter type, or with any zero limit in the
            ' profile, width and height stay exactly as passed in.
            If profileIn Is Nothing Then
                Exit Sub
            End If
            If profileIn.MinResolution.Width = 0 OrElse profileIn.MinResolution.Height = 0 OrElse profileIn.MaxResolution.Width = 0 OrElse profileIn.MaxResolution.Height = 0 Then
                Exit Sub
            End If

            ' A zero side falls back to the crop size. With no crop either, the result is 320x240
            ' and the method returns before the aspect, limit and multiple-of-4 steps.
            If width = 0 OrElse height = 0 Then
                If pliTemp.ItemConfigInfo.MediaItemInfo.CropW = 0 OrElse pliTemp.ItemConfigInfo.MediaItemInfo.CropH = 0 Then
                    width = 320
                    height = 240
                    Exit Sub
                Else
                    width = pliTemp.ItemConfigInfo.MediaItemInfo.CropW
                    height = pliTemp.ItemConfigInfo.MediaItemInfo.CropH
                End If
            End If

            ' The aspect step only ever shrinks one side. For 4:3, 800x480 gives 2400 > 1920, so
            ' width becomes 4*480\3 = 640.
            If pliTemp.ItemConfigInfo.MediaItemInfo.ViewType = ViewTypes._4__3 Then
                '4:3
                If width * 3 > height * 4 Then
                    width = 4 * height \ 3
                Else
                    height = 3 * width \ 4
                End If
            ElseIf pliTemp.ItemConfigInfo.MediaItemInfo.ViewType = ViewTypes._16__9 Then
                'Wide Screen
                If width * 9 > height * 16 Then
                    width = CInt(16 * height / 9)
                Else
                    ' 16:9 uses CInt on a Double, which rounds half to even, unlike the truncating
                    ' \ of the 4:3 branch; e.g. 1000x600 keeps its width and gets height
                    ' CInt(562.5) = 562.
                    height = CInt(9 * width / 16)
                End If
            End If

            ' Below a minimum, both sides are scaled up by the smaller ratio so that side lands on
            ' its minimum, then capped at the maximum. For example, 100x100 against a 200x100
            ' minimum gives ratios 0.5 and 1.0, so the result is 200x200.
            If height < profileIn.MinResolution.Height OrElse width < profileIn.MinResolution.Width Then
                Dim wRatio As Double = width / profileIn.MinResolution.Width
                Dim hRatio As Double = height / profileIn.MinResolution.Height

                If wRatio < hRatio Then
                    width = profileIn.MinResolution.Width
                    height = CType(Fix(height / wRatio), Integer)
                Else
                    width = CType(Fix(width / hRatio), Integer)
                    height = profileIn.MinResolution.Height
                End If

                If width > profileIn.MaxResolution.Width Then
                    width = profileIn.MaxResolution.Width
                End If

                If height > profileIn.MaxResolution.Height Then
                    height = profileIn.MaxResolution.Height
                End If
            ElseIf width > profileIn.MaxResolution.Width OrElse height > profileIn.MaxResolution.Height Then
                ' Above a maximum, both sides are divided by the larger ratio, then raised to the
                ' minimum if needed; e.g. 1280x720 against 640x480 gives ratios 2 and 1.5, so the
                ' result is 640x360.
                Dim wRatio As Double = width / profileIn.MaxResolution.Width
                Dim hRatio As Double = height / profileIn.MaxResolution.Height

                If wRatio > hRatio Then
                    width = profileIn.MaxResolution.Width
                    height = CInt(Fix(height / wRatio))
                Else
                    width = CInt(Fix(width / hRatio))
                    height = profileIn.MaxResolution.Height
                End If

                If width < profileIn.MinResolution.Width Then
                    width = profileIn.MinResolution.Width
                End If

                If height < profileIn.MinResolution.Height Then
                    height = profileIn.MinResolution.Height
                End If
            End If


            ' Each side moves to the nearest multiple of 4, with a remainder of 2 rounding up: 562
            ' becomes 564 and 321 becomes 320. This step runs after the limit checks and is not
            ' checked against them again.
            Dim tmp As Integer = width Mod 4
            If tmp <> 0 Then
                If tmp > 1 Then
                    width += 4 - tmp
                Else
                    width -= tmp
                End If
            End If
            tmp = height Mod 4
            If tmp <> 0 Then
                If tmp > 1 Then
                    height += 4 - tmp
                Else
                    height -= tmp
                End If
            End If
        End Sub

        ''' <summary>
        ''' Convert process
        ''' </summary>
        ''' <remarks>Convert one file</remarks>
        Private Sub ConvertNext()

            ' Raises the index, maps it to a playlist item, marshals that job, calls the native
            ' StartConvert and frees the unmanaged memory after the call returns. The codes queued
            ' here drive StartConvert's loop.
            SyncLock _lockCallConvert
                _convertIndex += 1
                ' When nothing can convert, the Else branch lowers IsConverting, which ends
                ' StartConvert's loop once the counter reaches zero.
                Dim bCanConvert As Boolean = CanConvert() > 0
                Try
                    If bCanConvert = True Then
                        If _convertIndex >= converterItemsInfo.Length Then
                            _convertIndex = 0
                        End If
                        ' count starts at -1 so it reaches 0 at the first visible item, and hidden
                        ' items are skipped. With items hidden, shown, shown and index 1,
                        ' convertVideoIndex ends at 2.
                        Dim count As Integer = -1, convertVideoIndex As Integer = 0
                        For convertVideoIndex = 0 To _mainForm.playListView.ItemsList.Count - 1
                            If _mainForm.playListView.ItemsList(convertVideoIndex).Visible Then
                                count += 1
                            End If

                            If count = _convertIndex Then
                                Exit For
                            End If
                        Next
                        Dim tempItem As PlayListItem = Nothing
                        ' A merged run uses the first PlayListItem control as the item whose
                        ' handle and state stand for the single job.
                        If IsMergeFiles Then
                            For Each itemCtl As Object In _mainForm.playListView.Controls
                                If TypeOf itemCtl Is PlayListItem Then
                                    tempItem = TryCast(itemCtl, PlayListItem)
                                    Exit For
                                End If
                            Next
                        Else
                            tempItem = _mainForm.playListView.ItemsList(convertVideoIndex)
                        End If

                        If tempItem IsNot Nothing Then
                            If tempItem.ConvertState = ConvertStates.ALLOWCONVERT Then
                                tempItem.StopBtn.Enabled = False
                                ' The item's option outfile is passed as the extension part, and a
                                ' (n) suffix is added if the name is taken.
                                converterItemsOption(_convertIndex).outfile = GetFileName(tempItem.VideoOutName, tempItem.ItemConfigInfo.ConvertOptionInfo.outfile)
                                'Convert from a video to encapsulate a video file, to start a conversion and wait for the conversion (synchronous process)
                                Dim mediaInfoArrPtr As IntPtr = GetMediaItemsPtr(converterItemsInfo(_convertIndex))
                                Dim convertOptionPtr As IntPtr = GetOptionPtr(converterItemsOption(_convertIndex))

                                ' The item's window handle is the message target, with no render
                                ' parent and zero render size; a non-zero return counts as
                                ' failure.
                                Dim iReturn As Integer = FuncDLL.StartConvert(mediaInfoArrPtr, converterItemsInfo(_convertIndex).Length, convertOptionPtr, IntPtr.Zero, 0, 0, tempItem.Handle)
                                ' Each element is released at the same Cbsize-based offset
                                ' GetMediaItemsPtr wrote it to, and then the block is freed. The
                                ' option block gets the same two-step release.
                                For i As Integer = 0 To converterItemsInfo(_convertIndex).Length - 1
                                    Marshal.DestroyStructure(New IntPtr(mediaInfoArrPtr.ToInt64() + converterItemsInfo(_convertIndex)(i).Cbsize * i), GetType(MediaItem))
                                Next
                                Marshal.FreeHGlobal(mediaInfoArrPtr)
                                Marshal.DestroyStructure(convertOptionPtr, GetType(ConvertOption))
                                Marshal.FreeHGlobal(convertOptionPtr)

                                ' Sub convert process and restore operation of conversion control thread
                                If iReturn <> 0 Then
                                    ' On failure the item is told FAILED, and code 2 is queued so
                                    ' the loop moves on to the next job.
                                    FuncDLL.SendMessage(tempItem.Handle, PlayListItem.MSG_CONVERTER_CHANGE, ConvertStates.FAILED, IntPtr.Zero)
                                    tempItem.StopBtn.Enabled = True
                                    FunctionIdens = 2
                                Else
                                    ' On success no code is queued here. StartConvert's loop waits
                                    ' until another caller sets the public FunctionIdens.
                                    FuncDLL.SendMessage(tempItem.Handle, PlayListItem.MSG_CONVERTER_CHANGE, ConvertStates.CONVERTING, IntPtr.Zero)
                                    tempItem.StopBtn.Enabled = True
                                End If
                            Else
                                'Skip does not allow the conversion of the project to continue the conversion, the first conversion to the next
                                FunctionIdens = 2
                            End If
                        End If
                    Else
                        IsConverting = False
                    End If
                Catch ex As Exception
                    ' An exception here queues code 1, which stops the run.
                    MessageBox.Show("Failed to convert." & Chr(10) & ex.Message)
                    FunctionIdens = 1
                End Try
            End SyncLock
        End Sub

        ''' <summary>
        ''' Get current progress
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>You need to be stated in the circumstances of conversion, and  should be divided into progress</remarks>
        Public Shared Function GetConvertProgress() As Long
            ' Returns -1 unless a run is active; otherwise it reads the encoder's current time
            ' twice and keeps only the second value.
            Dim result As Long = (-1)

            If IsConverting Then
                FuncDLL.GetCurrentTime()
                result = FuncDLL.GetCurrentTime()
            End If
            Return result
        End Function

        ''' <summary>
        ''' Encoder duration as the upper bound for GetConvertProgress, or -1 when no run is active.
        ''' </summary>
        Public Shared Function GetConvertProgressMax() As Long
            Dim result As Long = (-1)

            If IsConverting Then
                result = FuncDLL.GetDuration()
            End If
            Return result
        End Function

        ''' <summary>
        ''' Adds a trailing backslash to the configured folder if it lacks one, then tries name,
        ''' name(1), name(2) and so on. For example, with clip.mp4 and clip(1).mp4 present, "clip"
        ''' and ".mp4" yield clip(2).mp4.
        ''' </summary>
        Private Shared Function GetFileName(ByVal fileName As String, ByVal extName As String) As String
            Dim saveFolder As String = AppInfo.SysSetInfo.SysUserSetInfo.Options.OutPutPath
            If saveFolder(saveFolder.Length - 1) <> "\"c Then
                saveFolder = saveFolder & "\"
            End If
            Dim i As Integer = 1
            Dim checkString As String = saveFolder & fileName & extName

            Do While System.IO.File.Exists(checkString)
                'If resulting file is exist name the file C1
                checkString = saveFolder & fileName & "(" & i & ")" & extName
                i = i + 1
            Loop
            Return checkString
        End Function

        ''' <summary>
        ''' The block is sized by Marshal.SizeOf(MediaItem) but items are placed at each item's
        ''' Cbsize offset, so the two must agree for every write to stay inside it. The caller must
        ''' destroy each element and free the block, as ConvertNext does.
        ''' </summary>
        Private Function GetMediaItemsPtr(ByVal mediaInfoArr As MediaItem()) As IntPtr
            Dim size As Integer = Marshal.SizeOf(GetType(MediaItem)) * mediaInfoArr.Length
            Dim infoPtr As IntPtr = Marshal.AllocHGlobal(size)
            For i As Integer = 0 To mediaInfoArr.Length - 1
                Dim itemPtr As New IntPtr(infoPtr.ToInt64() + mediaInfoArr(i).Cbsize * i)
                Marshal.StructureToPtr(mediaInfoArr(i), itemPtr, False)
            Next
            Return infoPtr
        End Function

        ''' <summary>
        ''' Fills both arrays once per run. Merge mode gives one job with every visible item's media
        ''' in list order and options from LastOptionItem. Otherwise each visible item is its own
        ''' job, and its options come from LastOptionItem when IsApplyToAll is set, else from the
        ''' item itself. Outside merge mode, no visible items give two empty arrays.
        ''' </summary>
        Private Shared Sub GetMediaOptionInfo(ByRef converterItemsInfo As MediaItem()(), ByRef converterItemsOption As ConvertOption())
            If IsMergeFiles Then
                converterItemsInfo = New MediaItem(0)() {}
                Dim converterItemsList As New List(Of MediaItem)()
                For i As Integer = 0 To _mainForm.playListView.ItemsList.Count - 1
                    If _mainForm.playListView.ItemsList(i).Visible Then
                        Dim itemsTemp As MediaItem() = VideoPlay.GetMediaItemInfoByListItem(_mainForm.playListView.ItemsList(i))
                        converterItemsList.AddRange(itemsTemp)
                    End If
                Next
                converterItemsInfo(0) = converterItemsList.ToArray()

                converterItemsOption = New ConvertOption(0) {}
                Dim convertOption As ConvertOption = LastOptionItem.ItemConfigInfo.ConvertOptionInfo
                ' A merged output is never split.
                convertOption.m_SplitTime = 0
                Dim width As Integer = convertOption.Width
                Dim height As Integer = convertOption.Height
                CheckResolution(width, height, LastOptionItem)
                convertOption.Width = width
                convertOption.Height = height
                converterItemsOption(0) = convertOption
            Else
                Dim iCount As Integer = 0
                For Each item As PlayListItem In _mainForm.playListView.ItemsList
                    If item.Visible Then
                        iCount += 1
                    End If
                Next
                converterItemsInfo = New MediaItem(iCount - 1)() {}
                Dim index As Integer = 0
                For Each item As PlayListItem In _mainForm.playListView.ItemsList
                    If item.Visible Then
                        converterItemsInfo(index) = VideoPlay.GetMediaItemInfoByListItem(item)
                        index += 1

                        If index >= iCount Then
                            Exit For
                        End If
                    End If
                Next

                converterItemsOption = New ConvertOption(iCount - 1) {}
                index = 0
                For Each item As PlayListItem In _mainForm.playListView.ItemsList
                    If item.Visible Then
                        Dim optionItem As PlayListItem = If(IsApplyToAll, LastOptionItem, item)
                        Dim convertOption As ConvertOption = optionItem.ItemConfigInfo.ConvertOptionInfo
                        ' When SplitByNumber is zero or less, the split time is SplitByTime *
                        ' 60,000,000, e.g. 5 gives 300,000,000. Otherwise it is the total time
                        ' over the count, e.g. 600,000,000 over 3 gives 200,000,000.
                        convertOption.m_SplitTime = CLng(If((optionItem.SplitByNumber <= 0), optionItem.SplitByTime * 60 * 1000000L, optionItem.GetTotalTime() / CLng(Fix(optionItem.SplitByNumber))))
                        Dim width As Integer = convertOption.Width
                        Dim height As Integer = convertOption.Height
                        CheckResolution(width, height, optionItem)
                        convertOption.Width = width
                        convertOption.Height = height
                        converterItemsOption(index) = convertOption
                        index += 1

                        If index >= iCount Then
                            Exit For
                        End If
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Writes the registration flag and the path of watermark.png beside the executable into
        ''' the option, then copies it into a block of cbSize bytes; the caller frees that block
        ''' with DestroyStructure and FreeHGlobal.
        ''' </summary>
        Private Function GetOptionPtr(ByVal convertOption As ConvertOption) As IntPtr
            convertOption.unregistered = AppInfo.SysSetInfo.SysUserSetInfo.IsRegist
            convertOption.logofile = Application.StartupPath & "\watermark.png"
            Dim optionPtr As IntPtr = Marshal.AllocHGlobal(convertOption.cbSize)
            Marshal.StructureToPtr(convertOption, optionPtr, False)
            Return optionPtr
        End Function

        ''' <summary>
        ''' Into the next conversion
        ''' </summary>
        ''' <remarks>Circulation conversion of thread control is a function that is idle withor function identifies the number of stop, restart, sign up emergency function, when you are in emergency functions for conversion or stop conversion function </remarks>
        Public Sub [StartConvert]()
            ' The loop below runs only while IsConverting is true, and this method never sets it.
            ' If the caller has not raised it, only the first job starts and the method returns.
            IsSuccess = True
            'Get information and conversion options; call function, can only be obtained once
            GetMediaOptionInfo(converterItemsInfo, converterItemsOption)
            ' -1 so ConvertNext's first increment selects job 0; clearing the queue drops codes
            ' left over from an earlier run.
            _convertIndex = -1
            _functionIdens.Clear()
            ConvertNext()
            ' Reading FunctionIdens blocks until a code is queued, so this thread stays here for
            ' the whole run.
            While IsConverting
                Dim funCode As Integer
                SyncLock _lockIdent
                    funCode = FunctionIdens
                End SyncLock
                Select Case funCode
                    ' Code 0 aborts the current encode but leaves the run going, and the loop then
                    ' waits for the next code.
                    Case 0
                        'Conversion for this project
                        StopConverterOne()
                        Continue While
                    ' Code 1 is never dequeued, so each later pass reads 1 again and calls
                    ' StopConverterAll. Each call lowers the IsConverting counter by one until it
                    ' reaches zero and the loop ends.
                    Case 1
                        'Conversion across all
                        IsSuccess = False
                        StopConverterAll()
                        Continue While
                    Case 2
                        'Function 2, the conversion of the next
                        ConvertNext()
                        Continue While
                End Select
            End While
        End Sub

        ''' <summary>
        ''' An exception from the abort propagates here, unlike in StopConverterOne, and then the
        ''' counter is not lowered.
        ''' </summary>
        Private Shared Sub StopConverterAll()
            FuncDLL.AbortVideo()
            IsConverting = False
        End Sub

        Private Shared Sub StopConverterOne()
            Try
                FuncDLL.AbortVideo()
            Catch ex As Exception
                MessageBox.Show("Failed to stop." & Chr(10) & ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Must be set before CheckResolution runs, since CheckResolution looks up profiles through
        ''' this property.
        ''' </summary>
        Public Shared Property ConvertProFile() As ProfileManager
            Get
                Return pro
            End Get
            Set(ByVal value As ProfileManager)
                pro = value
            End Set
        End Property

        ''' <summary>
        ''' The getter waits on _waitIdentity until the queue has an entry and returns the oldest
        ''' one. Codes other than 1 are removed. The setter appends and wakes all waiters, so
        ''' setting 2 then 0 makes the next two reads return 2 and then 0.
        ''' </summary>
        Public Shared Property [FunctionIdens]() As Integer
            Private Get
                SyncLock _waitIdentity
                    While _functionIdens.Count = 0
                        Threading.Monitor.Wait(_waitIdentity)
                    End While
                    Dim result As Integer = _functionIdens(0)
                    If result <> 1 Then
                        _functionIdens.RemoveAt(0)
                    End If
                    Return result
                End SyncLock
            End Get
            Set(ByVal value As Integer)
                SyncLock _waitIdentity
                    _functionIdens.Add(value)
                    Threading.Monitor.PulseAll(_waitIdentity)
                End SyncLock
            End Set
        End Property

        Public Shared Property [IsApplyToAll]() As Boolean
            Get
                Return _isApplyToAll
            End Get
            Set(ByVal value As Boolean)
                _isApplyToAll = value
            End Set
        End Property

        ''' <summary>
        ''' Counted rather than a plain flag. Two sets to True and then one to False leave the
        ''' counter at 1, so IsConverting stays true and no event is raised.
        ''' </summary>
        Public Shared Property [IsConverting]() As Boolean
            Get
                Return _converting
            End Get
            Set(ByVal value As Boolean)
                _covertCount += If(value, 1, -1)
                Dim bTemp As Boolean = _covertCount > 0

                If bTemp <> _converting Then
                    _converting = bTemp
                    RaiseEvent ConvertStateChanged(Nothing, New EventArgs())
                End If
            End Set
        End Property

        Public Shared Property [IsMergeFiles]() As Boolean
            Get
                Return _isMergeFiles
            End Get
            Set(ByVal value As Boolean)
                _isMergeFiles = value
            End Set
        End Property

        Public Shared Property [IsSuccess]() As Boolean
            Get
                Return _isSuccess
            End Get
            Set(ByVal value As Boolean)
                _isSuccess = value
            End Set
        End Property

        Public Shared Property [LastOptionItem]() As PlayListItem
            Get
                Return _lastOptionItem
            End Get
            Set(ByVal value As PlayListItem)
                _lastOptionItem = value
            End Set
        End Property

#End Region

    End Class
End Namespace
