' Holds one media item's conversion settings. Assigning ConvertOptionInfo or MediaItemInfo raises
' the matching change event on every assignment, even when the value is unchanged. The other
' properties are plain auto-properties and raise no event.
Namespace VideoConverter
Public Class ItemConfigInfo
    Public Event ConvertOptionInfoChanged As EventHandler

    Public Event MediaItemInfoChanged As EventHandler

    Private _convertOptionInfo As StructDLL.ConvertOption

    Public Property ConvertOptionInfo() As StructDLL.ConvertOption
        Get
            Return _convertOptionInfo
        End Get
        Set(ByVal value As StructDLL.ConvertOption)
            _convertOptionInfo = value
            RaiseEvent ConvertOptionInfoChanged(Me, New EventArgs)
        End Set
    End Property

    ''' <summary>
    ''' Unlike the two properties above, this and the properties below can change without any
    ''' listener being notified.
    ''' </summary>
    Public Property FrameRateSected As String


    Private _mediaItemInfo As StructDLL.MediaItem

    Public Property MediaItemInfo() As StructDLL.MediaItem
        Get
            Return _mediaItemInfo
        End Get
        Set(ByVal value As StructDLL.MediaItem)
            _mediaItemInfo = value
            RaiseEvent MediaItemInfoChanged(Me, EventArgs.Empty)      '引起父窗体的事件
        End Set
    End Property

    Public Property VCode As Integer

    Public Property WatermarkSelect() As Integer
End Class
End Namespace
