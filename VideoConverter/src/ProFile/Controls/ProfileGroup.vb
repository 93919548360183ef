' A plain record for a profile group: id, title, icon, sort order and type.
Namespace VideoConverter.ProFile.Controls
Public Class ProfileGroup
    Public icon As String
    Public id As Integer
    Public sort As Integer
    Public title As String
    Public type As Integer
End Class
End Namespace
