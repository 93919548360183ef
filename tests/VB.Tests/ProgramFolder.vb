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
    ''' into the program folder, with the "lang" list folder that the build adds beside App.exe.
    ''' </summary>
    Public Sub InstallRuntimeData()
        Dim source As String = Path.GetDirectoryName(GetType(ProgramFolder).Assembly.Location)
        For Each file As String In Directory.GetFiles(source, "*", SearchOption.AllDirectories)
            Dim relative As String = file.Substring(source.Length + 1)
            If {"skins/", "Lang/", "profile/"}.Any(Function(folder) relative.StartsWith(folder)) OrElse relative = "Group.xml" OrElse relative = "watermark.png" Then
                Directory.CreateDirectory(Path.GetDirectoryName(PathOf(relative)))
                IO.File.Copy(file, PathOf(relative), True)
            End If
        Next
        Directory.CreateDirectory(PathOf("lang"))
        For Each file As String In Directory.GetFiles(Path.Combine(source, "Lang"), "*.lan")
            IO.File.Copy(file, PathOf("lang/" & Path.GetFileNameWithoutExtension(file) & ".Lan"), True)
        Next
    End Sub

    Public Function PathOf(ByVal relative As String) As String
        Return Path.Combine(Dir, relative)
    End Function
End Module
