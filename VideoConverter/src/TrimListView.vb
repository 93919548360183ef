' Hosts TrimItem rows, keeps them in an internal list and tracks a single selected item. Adding or
' hiding an item raises ItemsCountChanged. Its handler, hooked in the constructor, resizes and
' restacks the rows. Items are hidden rather than removed, so every item added stays in the list
' until Clear. Each item reads the Element offsets when it is parented, so those offsets apply to
' items added after they are set.
Namespace VideoConverter
Public Class TrimListView

#Region "事件"
#Region "ItemsCountChanged"
    Public Event ItemsCountChanged As EventHandler
#End Region

#Region "SelectedChanged"
    Public Event SelectedChanged As EventHandler
#End Region
#End Region

#Region "属性"
    Public Property SelectedItemColor As Color

    ''' <summary>
    ''' Counts only items whose IsVisible flag is set, so hidden items are excluded.
    ''' </summary>
    Public ReadOnly Property Count As Integer
        Get
            Dim re As Integer = 0
            For Each ti As TrimItem In _items
                If ti.IsVisible Then
                    re += 1
                End If
            Next
            Return re
        End Get
    End Property

    Public Property ItemHeight As Integer

    Public Property ElementTITtileL As Integer

    Public Property ElementTIStartL As Integer

    Public Property ElementTIEndL As Integer

    Public Property ElementTILengthL As Integer

    ''' <summary>
    ''' Gives -1 when nothing is selected, since Nothing is not in the list.
    ''' </summary>
    Public ReadOnly Property SelectedIndex As Integer
        Get
            Return _items.IndexOf(SelectedItem)
        End Get
    End Property

    Public Property MediaLength As Long
        Get
            Return _mediaLength
        End Get
        Set(ByVal value As Long)
            _mediaLength = value
        End Set
    End Property
    Public Property SelectedItem As TrimItem
        Get
            Return _selectedItem
        End Get
        Set(ByVal value As TrimItem)
            ' Does nothing when given the same item. Otherwise it clears the old item's highlight
            ' unless that item is disposed, highlights the new one and raises SelectedChanged.
            If value IsNot _selectedItem Then

                If _selectedItem IsNot Nothing AndAlso Not _selectedItem.IsDisposed Then
                    _selectedItem.Selected = False
                End If
                _selectedItem = value
                If (_selectedItem IsNot Nothing) Then _selectedItem.Selected = True
                RaiseEvent SelectedChanged(Me, New EventArgs)
            End If
        End Set
    End Property
#End Region

#Region "方法"
    ''' <summary>
    ''' Hides the selected item instead of removing it, then selects the first item whose Visible is
    ''' true. If none remain, SelectedItem still refers to the hidden item.
    ''' </summary>
    Public Sub DeleteItem()
        If SelectedItem IsNot Nothing Then
            SelectedItem.IsVisible = False
            RaiseEvent ItemsCountChanged(Me, New EventArgs)
            If Count > 0 Then
                For Each ti As TrimItem In _items
                    If ti.Visible Then
                        SelectedItem = ti
                        Exit For
                    End If
                Next
            End If

        End If
    End Sub

    Public Sub AddItem(ByVal mediaName As String, ByVal startTime As Long, ByVal endTime As Long, ByVal isVisible As Boolean)
        Dim item As New TrimItem With {.ItemName = mediaName, .StartTime = startTime,
                                         .EndTime = endTime, .IsVisible = isVisible, .Size = New Size(Width, ItemHeight),
                                         .Location = New Point(0, 0)}
        Dim tiTemp As TrimItem = item
        AddHandler tiTemp.MouseDown, AddressOf Me.tiTemp_MouseDown
        _items.Add(tiTemp)
        tiTemp.Parent = Me
        RaiseEvent ItemsCountChanged(Me, New EventArgs)
        ' Only the first visible item added becomes selected automatically; hidden items are added
        ' but never auto-selected.
        If SelectedItem Is Nothing AndAlso tiTemp.IsVisible Then
            SelectedItem = tiTemp
        End If
    End Sub

    Private Sub tiTemp_MouseDown(ByVal sender As System.Object, ByVal e As EventArgs)
        SelectedItem = TryCast(sender, TrimItem)

    End Sub

    Private Sub TrimListView_ItemsCountChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim itemVisibles As Integer = 0
        For Each ti As TrimItem In _items
            If ti.IsVisible Then
                itemVisibles += 1
            End If
        Next
        ' Narrows the rows by 17 when the visible rows overflow the height. For example, 3 rows of
        ' 18 make 54, which exceeds a height of 50, so each row gets Width - 17.
        Dim tiwidth As Integer = If(itemVisibles * ItemHeight > Height, Width - 17, Width)
        Dim oldTop As Integer = 0
        For i As Integer = 0 To _items.Count - 1
            _items(i).Height = ItemHeight
            If _items(i).Width <> tiwidth Then _items(i).Width = tiwidth
            ' Hidden items don't advance oldTop, so each one takes the same Top as the next
            ' visible item. All positions are shifted up by the current scroll value.
            _items(i).Top = oldTop * _items(0).Height - VerticalScroll.Value
            If _items(i).IsVisible Then oldTop += 1

        Next
    End Sub
    Friend Sub Clear()
        For Each l As TrimItem In _items
            l.Parent = Nothing
            l.Dispose()
        Next
        _items.Clear()
        ' Items are disposed before the selection is cleared, so the setter skips updating the
        ' disposed item's Selected flag.
        SelectedItem = Nothing
    End Sub
#End Region

#Region "私有字段"
    Private _items As List(Of TrimItem)
    Private _mediaLength As Long
    Private _selectedItem As TrimItem

#End Region

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        _items = New List(Of TrimItem)
        ' Add any initialization after the InitializeComponent() call.
        AddHandler ItemsCountChanged, AddressOf TrimListView_ItemsCountChanged
        ItemHeight = 18
    End Sub

End Class

End Namespace
