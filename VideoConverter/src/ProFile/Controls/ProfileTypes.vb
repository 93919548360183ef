Namespace VideoConverter.ProFile.Controls
''' <summary>
''' Kind of a profile box tile. The manager names the groups Format and VirtualDevice, the box
''' FormatGroup and DeviceGroup: each pair is one value.
''' </summary>
Public Enum ItemType
    None = 0
    FormatGroup = 1
    DeviceGroup = 2
    SubItem = 3
    Format = FormatGroup
    VirtualDevice = DeviceGroup
End Enum

Public Delegate Sub ProfileEventHandler(ByVal sender As Object, ByVal e As ProfileEventArgs)

''' <summary>
''' One entry of a profile option list: the shown name and the value passed on.
''' </summary>
Public Class TListItem
    Public Property StrName As String
    Public Property StrValue As String
End Class

''' <summary>
''' One ConfigItem of a profile file. A Structure, so a lookup that finds nothing gives empty
''' fields rather than Nothing.
''' </summary>
Public Structure TagConfigItem
    Public name As String
    Public group As String
    Public readyOnly As Integer
    Public displayType As String
    Public valueType As String
    Public labels As String
    Public desc As String
    ''' <summary>Index into ListItems of the default entry.</summary>
    Public defaultValue As String
    Public ListItems As List(Of TListItem)
End Structure

''' <summary>
''' A slice of an icon sheet.
''' </summary>
Public Class ImageInfo
    Public ID As String
    Public Image As Image
End Class

''' <summary>
''' A tile found by a search, with what ranks it.
''' </summary>
Public Structure SearchItem
    Public Item As ProfileBoxItem
    Public FirstIndex As Integer
    Public MatchValue As Integer
    Public MatchType As Integer
End Structure

Public NotInheritable Class ImageProcess
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Copy of the width x height block of image whose top-left corner is (x, y).
    ''' </summary>
    Public Shared Function CutImage(ByVal image As Image, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer) As Image
        Dim slice As New Bitmap(width, height)
        Using g As Graphics = Graphics.FromImage(slice)
            g.DrawImage(image, New Rectangle(0, 0, width, height), New Rectangle(x, y, width, height), GraphicsUnit.Pixel)
        End Using
        Return slice
    End Function
End Class

''' <summary>
''' The drop-down that shows the profile box under the convert-type button.
''' </summary>
Public Class ProfileToolStrip
    Inherits ToolStripDropDown

    Public Sub New(ByVal box As ProfileBox)
        Padding = Padding.Empty
        Dim host As New ToolStripControlHost(box) With {.AutoSize = False, .ControlAlign = ContentAlignment.TopLeft, .Margin = Padding.Empty, .Padding = Padding.Empty, .Size = box.Size}
        AddHandler box.SizeChanged, Sub() host.Size = box.Size
        Items.Add(host)
        ' Disposed on the UI thread when the program ends: Mono's finalizers free the double
        ' buffers of a box left undisposed on another thread, which fails at exit.
        AddHandler Application.ApplicationExit, Sub() Dispose()
    End Sub
End Class
End Namespace
