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

    Public Function PathOf(ByVal relative As String) As String
        Return Path.Combine(Dir, relative)
    End Function
End Module
