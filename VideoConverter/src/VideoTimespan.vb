' Holds one time segment of a media item: start and end times, an output name, and a save flag
' that the constructor sets and SetNoSave clears.
Namespace VideoConverter
Public Structure VideoTimespan
    Public OutName As String
    Public StartTime As Long
    Public EndTime As Long
    Public IsSave As Boolean

    Public Sub New(ByVal startTime As Long, ByVal endTime As Long, Optional ByVal outName As String = "")


        Me.StartTime = startTime
        Me.EndTime = endTime
        Me.OutName = outName
        Me.IsSave = True
    End Sub

    Public Sub SetNoSave()
        Me.IsSave = False
    End Sub
End Structure
End Namespace
