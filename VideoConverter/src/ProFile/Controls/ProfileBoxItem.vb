' A selectable tile control that paints its own background, a thumbnail and a title with an
' optional description. Clicking the control sets Selected, which raises SelectedChanged. Hovering
' toggles IsMouseOn. Both lead to Invalidate, so the Paint handler redraws in three steps:
' background, thumbnail, then text. Changes to ShowDescription and to the control's size both call
' ChangeControlLayouts. ShowDescription also forces a repaint.
Imports VideoConverter.ProFile
Namespace VideoConverter.ProFile.Controls
Public Class ProfileBoxItem
    '+-----------------------+
    '|                       |
    '|     +-----------+     |
    '|     |           |     |
    '|     +-----------+  Title
    '|                       |
    '|     Description       |
    '|                       |
    '+-----------------------+

#Region "--Events--"
    '选中状态改变
    Public Event SelectedChanged As EventHandler
    ''' <summary>
    ''' Protected Overridable raisers let derived controls hook or extend each notification before
    ''' subscribers run.
    ''' </summary>
    Protected Overridable Sub OnSelectedChanged(e As EventArgs)
        RaiseEvent SelectedChanged(Me, e)
    End Sub

    '选中颜色改变
    Public Event SelectedColorChanged As EventHandler
    Protected Overridable Sub OnSelectedColorChanged(e As EventArgs)
        RaiseEvent SelectedColorChanged(Me, e)
    End Sub

    '是否显示描述
    Public Event ShowDescriptionChanged As EventHandler
    Protected Overridable Sub OnShowDescriptionChanged(e As EventArgs)
        RaiseEvent ShowDescriptionChanged(Me, e)
    End Sub
#End Region

#Region "--Private Vars--"
    Private _description As String
    ''' <summary>
    ''' Top-left anchors for the title and description text boxes in PaintText; each box's width
    ''' runs from its X value to the control's right edge.
    ''' </summary>
    Private _descriptionLocation As Point
    ''' <summary>
    ''' Destination rectangle for the thumbnail; the constructor sets it to 16 by 16.
    ''' </summary>
    Private _imageRe As Rectangle
    Private _isMouseOn As Boolean
    Private _mouseOnColor As Color
    Private _mouseOnImage As Image
    Private _selected As Boolean
    Private _selectedColor As Color
    Private _selectedImage As Image
    Private _showDescription As Boolean
    Private _thumbnailsImage As Image
    Private _title As String
    Private _titleLocation As Point
#End Region

#Region "--Constructors--"
    Public Sub New()
        '此调用是设计器所必需的。
        InitializeComponent()
        '添加任何初始化代码。
        Me.DoubleBuffered = True
        ' Width is copied from Height so the thumbnail area stays square.
        _imageRe.Height = 16
        _imageRe.Width = _imageRe.Height
        ' The control subscribes to its own events, so a change both notifies outside listeners
        ' and updates this control's layout or painting.
        AddHandler ShowDescriptionChanged, AddressOf ProfileBoxItem_ShowDescriptionChanged
        AddHandler SelectedChanged, AddressOf ProfileBoxItem_SelectedChanged
    End Sub
#End Region

#Region "--Properties--"
    '描述
    Public Property Description() As String
        Get
            Return _description
        End Get
        Set(value As String)
            _description = value
        End Set
    End Property

    Public Property GroupID() As Integer

    Public Property ID() As Integer

    Private Property IsMouseOn() As Boolean
        Get
            Return _isMouseOn
        End Get
        Set(value As Boolean)
            ' Repaints only on a real change, so repeated enter or leave events cost nothing.
            If _isMouseOn <> value Then
                _isMouseOn = value
                Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' None of the colour or image setters invalidate, so a new value shows only at the next
    ''' repaint.
    ''' </summary>
    Public Property MouseOnColor() As Color
        Get
            Return _mouseOnColor
        End Get
        Set(value As Color)
            _mouseOnColor = value
        End Set
    End Property

    Public Property MouseOnImage() As Image
        Get
            Return _mouseOnImage
        End Get
        Set(value As Image)
            _mouseOnImage = value
        End Set
    End Property

    '是否选中
    Public Property Selected() As Boolean
        Get
            Return _selected
        End Get
        Set(value As Boolean)
            ' The event fires only on a real change; the constructor's handler then calls
            ' Invalidate to redraw the new state.
            If _selected <> value Then
                _selected = value
                OnSelectedChanged(EventArgs.Empty)
            End If
        End Set
    End Property

    '选中时背景颜色
    Public Property SelectedColor() As Color
        Get
            Return _selectedColor
        End Get
        Set(value As Color)
            _selectedColor = value
        End Set
    End Property

    '选中时背景图片
    Public Property SelectedImage() As Image
        Get
            Return _selectedImage
        End Get
        Set(value As Image)
            _selectedImage = value
        End Set
    End Property

    '是否显示描述
    Public Property ShowDescription() As Boolean
        Get
            Return _showDescription
        End Get
        Set(value As Boolean)
            If _showDescription <> value Then
                _showDescription = value
                ' The event comes first so ChangeControlLayouts runs through its handler before
                ' Invalidate schedules the repaint.
                OnShowDescriptionChanged(EventArgs.Empty)
                Invalidate()
            End If
        End Set
    End Property

    '缩略图
    Public Property ThumbnailsImage() As Image
        Get
            Return _thumbnailsImage
        End Get
        Set(value As Image)
            _thumbnailsImage = value
        End Set
    End Property

    '标题
    Public Property Title() As String
        Get
            Return _title
        End Get
        Set(value As String)
            _title = value
        End Set
    End Property

    Public Property Type() As ItemType
#End Region

#Region "--Methods--"
    ''' <summary>
    ''' Selected takes priority over hover. An image is stretched over the whole control, otherwise
    ''' the colour is used. In the normal state nothing is drawn here.
    ''' </summary>
    Private Sub PaintBack(e As PaintEventArgs)
        If Selected Then
            If (Me.SelectedImage IsNot Nothing) Then
                e.Graphics.DrawImage(Me.SelectedImage, 0, 0, Me.Width, Me.Height)
            Else
                Using br As New SolidBrush(Me.SelectedColor)
                    ' Only the clip region is filled, which is the area being repainted.
                    e.Graphics.FillRectangle(br, e.ClipRectangle)
                End Using
            End If
        ElseIf IsMouseOn Then
            If (Me.MouseOnImage IsNot Nothing) Then
                e.Graphics.DrawImage(Me.MouseOnImage, 0, 0, Me.Width, Me.Height)
            Else
                Using br As New SolidBrush(Me.MouseOnColor)
                    e.Graphics.FillRectangle(br, e.ClipRectangle)
                End Using
            End If

        End If
    End Sub

    ''' <summary>
    ''' Draws nothing when no thumbnail is set, leaving the background visible.
    ''' </summary>
    Private Sub PaintImage(e As PaintEventArgs)
        If Me.ThumbnailsImage IsNot Nothing Then
            e.Graphics.DrawImage(Me.ThumbnailsImage, _imageRe)
        End If
    End Sub

    ''' <summary>
    ''' Measures text with a separate Graphics from CreateGraphics and draws with the paint
    ''' Graphics. Without a description, the title is drawn in black in the normal font. With one,
    ''' the title is bold and both texts share one colour brush.
    ''' </summary>
    Private Sub PaintText(e As PaintEventArgs)
        Dim gp As Graphics = Me.CreateGraphics()
        If (Me.ShowDescription = False) Then
            Dim si As Drawing.SizeF = gp.MeasureString(Me.Title, Me.Font)
            ' The box height is the measured height rounded plus 1. For example, a measured 14.6
            ' becomes 15 and then 16, which keeps descenders from being clipped.
            e.Graphics.DrawString(Me.Title, Me.Font, Brushes.Black, New Rectangle(_titleLocation, New Size(Me.Width - _titleLocation.X, CInt(si.Height) + 1)))
        Else
            Dim titleFont As Font = New Font(Me.Font, Me.Font.Style Or FontStyle.Bold)
            Dim si As Drawing.SizeF = gp.MeasureString(Me.Title, titleFont)
            Dim brush As New SolidBrush(ColorTranslator.FromHtml("#303030"))
            e.Graphics.DrawString(Me.Title, titleFont, brush, New Rectangle(_titleLocation, New Size(Me.Width - _titleLocation.X, CInt(si.Height) + 1)))
            Dim sizef As SizeF = gp.MeasureString(Me.Description, Me.Font)
            ' The height is twice the unwrapped measured height, so a single-line description can
            ' wrap to about two lines before the rest is clipped.
            e.Graphics.DrawString(Me.Description, Me.Font, brush, New RectangleF(_descriptionLocation, New SizeF(Me.Width - _descriptionLocation.X, sizef.Height * 2)))
            brush.Dispose()
            titleFont.Dispose()
        End If
        gp.Dispose()
    End Sub

#End Region

#Region "--Event handlers--"
    Private Sub ProfileBoxItem_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        ' Clicking only ever sets Selected to True. Clearing it must be done by setting the
        ' property from outside.
        Selected = True
    End Sub

    Private Sub ProfileBoxItem_MouseEnter(sender As Object, e As EventArgs) Handles Me.MouseEnter
        IsMouseOn = True
    End Sub

    Private Sub ProfileBoxItem_MouseLeave(sender As Object, e As EventArgs) Handles Me.MouseLeave
        IsMouseOn = False
    End Sub

    ''' <summary>
    ''' Order matters: each later step draws over the earlier ones.
    ''' </summary>
    Private Sub ProfileBoxItem_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        PaintBack(e)
        PaintImage(e)
        PaintText(e)
    End Sub

    Private Sub ProfileBoxItem_SelectedChanged(sender As Object, e As System.EventArgs)
        Me.Invalidate()
    End Sub

    Private Sub ProfileBoxItem_ShowDescriptionChanged(sender As Object, e As System.EventArgs)
        ChangeControlLayouts()
    End Sub

    Private Sub ProfileBoxItem_SizeChanged(sender As Object, e As System.EventArgs) Handles Me.SizeChanged
        ChangeControlLayouts()
    End Sub
#End Region

End Class
End Namespace
