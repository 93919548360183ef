' A plain public-field record describing one profile: its naming, output format and extension,
' device, group, resolution bounds and custom tag settings. No validation is done.
Namespace VideoConverter.ProFile.Controls
Public Class ProfileInfo
    Public CusConfigList As List(Of TagConfigItem)
    Public Description As String
    Public Device As String
    Public DisplayName As String
    Public Enabled As Boolean
    Public ExtName As String
    Public Format As String
    Public GroupID As Integer
    Public IconName As String

    Public Id As Integer
    Public IsSysProfile As Integer
    Public MaxResolution As Size
    Public MinResolution As Size
    Public Name As String

    Public Type As String
End Class
End Namespace
