<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The program reads its data beside Application.StartupPath. Under dotnet test that is the test
''' host's folder, so the tests put their inputs there.
''' </summary>
Public Module ProgramFolder
    Public ReadOnly Property Dir As String
        Get
            Return System.Windows.Forms.Application.StartupPath
        End Get
    End Property

    ''' <summary>
    ''' Copies the program's shipped runtime data, which the build puts beside the test assembly,
    ''' into the program folder, in place of what an earlier test or run left there.
    ''' </summary>
    Public Sub InstallRuntimeData()
        ClearRuntimeData()
        Dim source As String = Path.GetDirectoryName(GetType(ProgramFolder).Assembly.Location)
        For Each file As String In Directory.GetFiles(source, "*", SearchOption.AllDirectories)
            Dim relative As String = file.Substring(source.Length + 1)
            If {"skins/", "Lang/", "profile/"}.Any(Function(folder) relative.StartsWith(folder)) OrElse relative = "Group.xml" OrElse relative = "watermark.png" Then
                Directory.CreateDirectory(Path.GetDirectoryName(PathOf(relative)))
                IO.File.Copy(file, PathOf(relative), True)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Removes the data folders and makes the empty "Lang" and "skins/Default", with "lang" and
    ''' "skins/default" links to them: where both names exist as folders, MONO_IOMAP may write a
    ''' file named under either into either one.
    ''' </summary>
    Public Sub ClearRuntimeData()
        Process.Start(New ProcessStartInfo("sh", "-c 'rm -rf skins profile Lang lang && mkdir -p Lang skins/Default && ln -s Lang lang && ln -s Default skins/default'") With {.WorkingDirectory = Dir, .UseShellExecute = False}).WaitForExit()
    End Sub

    Public Function PathOf(ByVal relative As String) As String
        Return Path.Combine(Dir, relative)
    End Function
End Module
