Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports Microsoft.Win32
Imports VideoConverter.Convercer
Imports VideoConverter.CustContrls
Imports VideoConverter.ProFile.Controls

''' <summary>
''' Runs the VB program as Sub Main runs it, unregistered, with its output and snapshot folders
''' in the temp folder and a timer standing in for the user. Each tick closes the register
''' dialog, answers message boxes (No to opening the output folder, OK or Yes to the rest; their
''' texts go to Messages) and runs the test's steps in turn on the UI thread, each once the one
''' before returned True. A tick does not come again while one runs, so what opens a modal dialog
''' goes through Act.
''' After the last step, a failed one or two minutes, the program is closed and Run reports; past
''' two minutes every open dialog is closed first, from the tick or, where a step hangs in one,
''' from a watchdog thread.
''' </summary>
Public Class UserSession
    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly OutDir As String = Path.Combine(Path.GetTempPath(), "vb-out-" & Guid.NewGuid().ToString("N"))
    ''' <summary>The states each list item went through, once Convert or Start watched it.</summary>
    Public ReadOnly States As New Dictionary(Of PlayListItem, List(Of ConvertStates))
    Public Main As MainForm
    Public RegisterShown As Boolean
    Private _runsEnded As Integer

    Public Sub New()
        ProgramFolder.InstallRuntimeData()
        Registry.CurrentUser.DeleteSubKeyTree(ReleaseInfo.KeyPath, False)
        File.Delete(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), ReleaseInfo.CompanyName, ReleaseInfo.ProductName, "VideoSetting.bin"))
        Directory.CreateDirectory(OutDir)
        ' One process runs the program many times here: what a run leaves in Shared members
        ' (the earlier main window's handler, the merge flag, the player, the recent profiles) is reset.
        GetType(ConverterManager).GetField("ConvertStateChangedEvent", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, Nothing)
        ConverterManager.IsMergeFiles = False
        VideoPlay.Display()
        SysSetInfo.SysUserSetInfo.RecentList?.Clear()
        AddHandler ConverterManager.ConvertStateChanged, Sub() If Not ConverterManager.IsConverting Then _runsEnded += 1
    End Sub

    Public ReadOnly Property List As PlayListView
        Get
            Return Main.playListView
        End Get
    End Property

    Public Function OutFile(ByVal name As String) As String
        Return Path.Combine(OutDir, name)
    End Function

    Public Sub Run(ByVal ParamArray steps() As Func(Of Boolean))
        Dim index As Integer = 0
        Dim closing As Boolean = False
        Dim quietTicks As Integer = 0
        Dim failure As Exception = Nothing
        Dim deadline As DateTime = DateTime.Now.AddMinutes(2)
        Dim timer As New Timer With {.Interval = 100}
        Dim tick As Action =
            Sub()
                Dim busy As Boolean = False
                Dim late As Boolean = DateTime.Now > deadline
                If late AndAlso failure Is Nothing Then
                    failure = New TimeoutException(If(index < steps.Length, "Step " & index & " did not end.", "The program did not close.") & " Open: " & String.Join(", ", Application.OpenForms.Cast(Of Form).Select(Function(f) f.GetType().Name)) & ". Messages: " & String.Join(" | ", Messages))
                    index = steps.Length
                    closing = False
                End If
                For Each form As Form In Application.OpenForms.Cast(Of Form).ToArray()
                    If TypeOf form Is Regist Then
                        busy = True
                        RegisterShown = True
                        form.Close()
                    ElseIf TypeOf form Is ShowMessage AndAlso form.Visible AndAlso form.DialogResult = DialogResult.None Then
                        busy = True
                        Dim text As String = form.Controls.Find("textBoxMessage", True)(0).Text
                        Messages.Add(text)
                        form.DialogResult = If(text.Contains("Open the folder"), DialogResult.No, If(text.Contains("stop all"), DialogResult.OK, DialogResult.Yes))
                    ElseIf form.GetType().Name = "MessageBoxForm" AndAlso form.DialogResult = DialogResult.None Then
                        ' A plain MessageBox, such as an error the program reports.
                        busy = True
                        Messages.Add(CStr(form.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(form)))
                        form.DialogResult = DialogResult.OK
                    ElseIf late AndAlso form IsNot Main Then
                        busy = True
                        If form.Modal Then form.DialogResult = DialogResult.Cancel Else form.Close()
                    End If
                Next
                If Main Is Nothing Then Main = Application.OpenForms.OfType(Of MainForm)().FirstOrDefault()
                If (Main Is Nothing OrElse ConverterManager.ConvertProFile.ProfileInfos_Display.Count = 0) AndAlso Not late Then Return
                If Main Is Nothing OrElse Main.IsDisposed OrElse DateTime.Now > deadline.AddSeconds(30) Then
                    ' Closed, but a modal loop took the quit message, or past any bound: this loop
                    ' is ended here.
                    Application.ExitThread()
                    Return
                End If
                Try
                    SysSetInfo.SysUserSetInfo.Options.OutPutPath = OutDir
                    SysSetInfo.SysUserSetInfo.Options.SnapShotDir = OutFile("Picture")
                    If index < steps.Length AndAlso failure Is Nothing AndAlso steps(index)() Then
                        index += 1
                        busy = True
                    End If
                Catch ex As Exception
                    failure = ex
                    index = steps.Length
                End Try
                ' The program is closed from its main loop only, once no dialog has been open,
                ' answered or acted on for a few ticks: a dialog leaves OpenForms before its modal
                ' loop ends, and that loop would take the quit message that ends Application.Run.
                busy = busy OrElse Application.OpenForms.Cast(Of Form).Any(Function(f) f IsNot Main)
                quietTicks = If(busy, 0, quietTicks + 1)
                If index >= steps.Length AndAlso Not closing AndAlso quietTicks >= 3 Then
                    closing = True
                    Main.BeginInvoke(New Action(Sub()
                                                    If Application.OpenForms.Cast(Of Form).All(Function(f) f Is Main) Then Main.Close() Else closing = False
                                                End Sub))
                End If
            End Sub
        AddHandler timer.Tick, Sub() tick()
        ' A step that waits in a modal loop stops the ticks: past the bound the watchdog posts them.
        Dim watchdog As New Threading.Timer(Sub()
                                                Try
                                                    If DateTime.Now > deadline Then Main?.BeginInvoke(tick)
                                                Catch ex As InvalidOperationException
                                                End Try
                                            End Sub, Nothing, 1000, 1000)
        timer.Start()
        Program.Main()
        timer.Stop()
        watchdog.Dispose()
        If failure IsNot Nothing Then ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    ''' <summary>A step that runs action after this tick, where it may open a modal dialog.</summary>
    Public Function Act(ByVal action As Action) As Func(Of Boolean)
        Return Function()
                   Main.BeginInvoke(action)
                   Return True
               End Function
    End Function

    ''' <summary>A step that drops files on the list, as from a file manager, and ends once count items are listed.</summary>
    Public Function Drop(ByVal count As Integer, ByVal ParamArray files() As String) As Func(Of Boolean)
        Dim dropped As Boolean = False
        Return Function()
                   If Not dropped Then
                       dropped = True
                       Dim target As Control = Find(Of Control)(Main, If(List.Visible, "playListView", "TutorialImg"))
                       Dim e As New DragEventArgs(New DataObject(DataFormats.FileDrop, files), 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
                       Main.BeginInvoke(New Action(Sub() Raise(target, "OnDragDrop", e)))
                   End If
                   Return List.ItemsList.Count = count AndAlso Not Application.OpenForms.OfType(Of FrmProcess)().Any()
               End Function
    End Function

    ''' <summary>A step that clicks Convert and watches the list items' states.</summary>
    Public Function Start() As Func(Of Boolean)
        Return Function()
                   For Each item As PlayListItem In List.ItemsList
                       If Not States.ContainsKey(item) Then
                           Dim seen As New List(Of ConvertStates)
                           States(item) = seen
                           AddHandler item.ConvertStateChanged, Sub(sender, oldState) seen.Add(DirectCast(sender, PlayListItem).ConvertState)
                       End If
                   Next
                   Dim ended As Integer = _runsEnded
                   Main.BeginInvoke(New Action(Sub() Click(Find(Of Control)(Main, "StartConverterBtn"))))
                   _waitFor = ended + 1
                   Return True
               End Function
    End Function
    Private _waitFor As Integer

    ''' <summary>A step that ends once the conversion started last has ended.</summary>
    Public Function Ended() As Func(Of Boolean)
        Return Function() _runsEnded >= _waitFor AndAlso Find(Of Control)(Main, "AddFileBtn").Enabled
    End Function

    ''' <summary>The steps that convert the list and wait for the end.</summary>
    Public Function Convert() As Func(Of Boolean)()
        Return {Start(), Ended()}
    End Function

    ''' <summary>Chooses a profile in the profile box for the selected item, as its closing does.</summary>
    Public Sub ChooseProfile(ByVal id As Integer)
        Dim args As New ProfileEventArgs With {.Info = ConverterManager.ConvertProFile.GetProfileInfo(id)}
        GetType(MainForm).GetMethod("ConvertProFile_SelectedItemChanged", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Main, {ConverterManager.ConvertProFile, args})
    End Sub

    Public Shared Sub Click(ByVal control As Control)
        Raise(control, "OnClick", EventArgs.Empty)
    End Sub

    Public Shared Sub Raise(ByVal control As Control, ByVal method As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {e})
    End Sub

    Public Shared Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return DirectCast(parent.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>
    ''' Puts a program of that name first on PATH that writes down what it is given, and returns
    ''' the file it writes to.
    ''' </summary>
    Public Shared Function Recorder(ByVal program As String) As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "vb-recorder-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        File.WriteAllText(Path.Combine(folder, program), "#!/bin/sh" & vbLf & "echo ""$*"" > """ & folder & "/given""" & vbLf)
        Process.Start("chmod", "+x """ & Path.Combine(folder, program) & """").WaitForExit()
        Environment.SetEnvironmentVariable("PATH", folder & ":" & Environment.GetEnvironmentVariable("PATH"))
        Return Path.Combine(folder, "given")
    End Function
End Class

''' <summary>
''' Inputs made with ffmpeg's lavfi sources (test picture and sine tone), made once per run, and
''' what ffprobe says of a file.
''' </summary>
Public Module Media
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "vb-media-" & Process.GetCurrentProcess().Id)

    Public Function Video(ByVal name As String, ByVal seconds As Integer, Optional ByVal size As String = "320x240") As String
        Return Make(name, String.Format("-f lavfi -i testsrc=duration={0}:size={1}:rate=25 -f lavfi -i sine=duration={0} -preset ultrafast -pix_fmt yuv420p", seconds, size))
    End Function

    Public Function Audio(ByVal name As String, ByVal seconds As Integer) As String
        Return Make(name, String.Format("-f lavfi -i sine=frequency=330:duration={0}", seconds))
    End Function

    Private Function Make(ByVal name As String, ByVal sources As String) As String
        Dim file As String = Path.Combine(Folder, name)
        If Not IO.File.Exists(file) Then
            Directory.CreateDirectory(Folder)
            Run("ffmpeg", String.Format("-v error -y {0} ""{1}""", sources, file))
        End If
        Return file
    End Function

    ''' <summary>Lines "key=value" of the format's name and duration and of each stream.</summary>
    Public Function Probe(ByVal file As String) As String
        Return Run("ffprobe", String.Format("-v error -show_entries format=format_name,duration:stream=codec_name,width,height,r_frame_rate,channels -of default=nw=1 ""{0}""", file))
    End Function

    Public Function Duration(ByVal file As String) As Double
        Return Double.Parse(Run("ffprobe", String.Format("-v error -show_entries format=duration -of csv=p=0 ""{0}""", file)), Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Function Run(ByVal program As String, ByVal arguments As String) As String
        Using p As Process = Process.Start(New ProcessStartInfo(program, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim output As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            If p.ExitCode <> 0 Then Throw New InvalidOperationException(program & " " & arguments & " failed")
            Return output.Trim()
        End Using
    End Function
End Module
