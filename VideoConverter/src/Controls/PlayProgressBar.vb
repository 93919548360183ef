' A Windows Forms seek bar that paints a track, a fill proportional to a value and a draggable
' knob, and reports drags through events. It keeps two positions: Value is the committed, clamped
' value that raises ValueChanged, while the private ValueTemp drives painting and the knob
' rectangle and runs ahead of Value during a drag. Mouse handlers move ValueTemp, and the release
' commits it by raising DragValueChanged and then setting Value. SetElementOffset derives the
' margins and track size from Height and the knob image, and BtnRectangleChanged then places the
' knob from ValueTemp, so layout must be computed before the knob is positioned. SetBtnImage picks
' the knob image from the enabled, hover and press flags.
Namespace VideoConverter.Controls
<System.ComponentModel.DefaultEvent("DragValueChanged")> _
Partial Public Class PlayProgressBar

    ''' <summary>
    ''' Carries the position, in value units, where a drag was released; OnMouseUp builds it from
    ''' ValueTemp before Value is updated.
    ''' </summary>
    Public Class ProgressDragValueChangedEventArgs
        Inherits EventArgs
        Private _newValue As Long
        Public Sub New(ByVal value As Long)
            _newValue = value
        End Sub

        Public ReadOnly Property NewValue() As Long
            Get
                Return _newValue
            End Get
        End Property
    End Class

#Region "定义"
    ''' <summary>
    ''' Signature of DragValueChanged; handlers read the released drag position from e.NewValue.
    ''' </summary>
    Public Delegate Sub DragValueChangedHandler(ByVal sender As Object, ByVal e As ProgressDragValueChangedEventArgs)
#End Region

#Region "字段"
    ''' <summary>
    ''' When True, each mouse move during a drag also writes Value, so ValueChanged fires
    ''' continuously instead of only on release.
    ''' </summary>
    Private _alwayChangeValue As Boolean
    Private _alwayShowProgressBtn As Boolean
    Private _canChangeProgressByMouse As Boolean = True
    ''' <summary>
    ''' Horizontal margin on each side of the track, equal to half the knob width, so a knob centred
    ''' on either end stays inside the control.
    ''' </summary>
    Private _elementOffset_x As Integer
    ''' <summary>
    ''' Vertical margin that centres the track within the control height.
    ''' </summary>
    Private _elementOffset_y As Integer
    Private _foreImage As Drawing.Bitmap
    ''' <summary>
    ''' _isMouseDown marks a drag started on the control; the _btn flags track press and hover over
    ''' the knob itself and feed the image choice.
    ''' </summary>
    Private _isMouseDown As Boolean
    Private _isMouseDown_btn As Boolean
    Private _isMouseEnter As Boolean
    Private _isMouseEnter_btn As Boolean
    Private _maxValue As Long = 100
    Private _minValue As Integer
    ''' <summary>
    ''' Cursor X and ValueTemp captured at mouse down; drag moves are measured relative to these
    ''' anchors.
    ''' </summary>
    Private _mouseDownLocationX As Integer
    Private _mouseDownValue As Long
    Private _progressBackImage As Drawing.Bitmap
    Private _progressHeight As Integer
    Private _progressWidth As Integer
    Private _value As Long
    Private _valueBtnColor As Drawing.Color = Drawing.Color.Red
    Private _valueBtnImage As Drawing.Bitmap
    Private _valueBtnRectangle As Drawing.Rectangle
    Private _valueImageBtnDefault As Drawing.Bitmap
    Private _valueImageBtnDisabled As Drawing.Bitmap
    Private _valueImageBtnDown As Drawing.Bitmap
    Private _valueImageBtnOn As Drawing.Bitmap
    ''' <summary>
    ''' Displayed position; it follows Value except while a drag is in progress.
    ''' </summary>
    Private _valueTemp As Long
#End Region

#Region "事件"
    ''' <summary>
    ''' Raised once per drag, on release, before Value is assigned.
    ''' </summary>
    <System.ComponentModel.Browsable(True), System.ComponentModel.Description("进度拖动当前进度值改变事件")> Public Event DragValueChanged As DragValueChangedHandler
    ''' <summary>
    ''' Raised on every Value assignment, including ones that leave the value unchanged.
    ''' </summary>
    <System.ComponentModel.Browsable(True), System.ComponentModel.Description("属性值改变事件")> Public Event ValueChanged As EventHandler
#End Region

#Region "方法"
    Public Sub New()
        MyBase.New()

        ' 该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
        ' A resize only re-places the knob; track margins and size are recomputed by
        ' SetElementOffset on Load and when the knob image changes.
        AddHandler SizeChanged, AddressOf BtnRectangleChanged
        Height = 14
        Width = 100
        BackColor = Color.Blue
        ForeColor = Color.Yellow
    End Sub

    ''' <summary>
    ''' Centres the knob on the fill's right edge: x = ProgressWidth*ValueTemp\MaxValue + margin -
    ''' half knob width. With Width 100, Height 14 and no image, the margin is 7 and ProgressWidth
    ''' is 86; ValueTemp 50 of 100 gives 43+7-7 = 43, a 14x14 square spanning 43..57 around the
    ''' control's middle. Without an image the knob is a circle as tall as the control.
    ''' </summary>
    Protected Sub BtnRectangleChanged(ByVal sender As Object, ByVal e As EventArgs)
        If ValueBtnImage IsNot Nothing Then
            ValueBtnRectangle = New Drawing.Rectangle(CInt((ProgressWidth * ValueTemp) \ MaxValue) + _elementOffset_x - CInt(ValueBtnImage.Width \ 2), 0, ValueBtnImage.Width, ValueBtnImage.Height)
        Else
            Dim v_btnPosition As Integer
            v_btnPosition = CInt((ProgressWidth * ValueTemp) \ MaxValue) + _elementOffset_x - CInt(Height \ 2)
            ValueBtnRectangle = New Drawing.Rectangle(v_btnPosition, 0, Height, Height)
        End If
    End Sub

    ''' <summary>
    ''' Switches the knob to the disabled image, or back to a state image, whenever Enabled changes.
    ''' </summary>
    Protected Overrides Sub OnEnabledChanged(ByVal e As EventArgs)
        MyBase.OnEnabledChanged(e)
        SetBtnImage()
    End Sub

    ''' <summary>
    ''' A click jumps to the clicked spot: ValueTemp = MaxValue*e.X/Width, so X 50 on a 200-wide
    ''' control with MaxValue 100 gives 25. That jump position becomes the drag anchor; Value is not
    ''' committed until release.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As Windows.Forms.MouseEventArgs)
        If CanChangeProgressByMouse Then
            ValueTemp = CLng((MaxValue * e.X) / CLng(Width))
            _isMouseDown = True
            IsMouseDown_btn = True
            _mouseDownLocationX = e.X
            _mouseDownValue = ValueTemp
        End If

        MyBase.OnMouseDown(e)
    End Sub

    Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
        MyBase.OnMouseEnter(e)
        _isMouseEnter = True
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        MyBase.OnMouseLeave(e)
        _isMouseEnter = False
        IsMouseEnter_btn = False
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As Windows.Forms.MouseEventArgs)
        ' A non-negative result from the left-button key-state query is treated as a release, so
        ' OnMouseUp runs and ends any pending drag before hit testing.
        If FuncDLL.GetKeyState(FuncDLL.KeyAction.VK_LBUTTON) > -1 Then
            OnMouseUp(e)
        End If

        ' Hit test against the knob rectangle with inclusive edges; each assignment to
        ' IsMouseEnter_btn re-selects the knob image.
        If e.X >= ValueBtnRectangle.X AndAlso e.X <= ValueBtnRectangle.X + ValueBtnRectangle.Width Then
            If e.Y >= ValueBtnRectangle.Y AndAlso e.Y <= ValueBtnRectangle.Y + ValueBtnRectangle.Height Then
                IsMouseEnter_btn = True
                If _isMouseDown Then
                    IsMouseDown_btn = True
                End If
            Else
                If IsMouseEnter_btn Then
                    IsMouseEnter_btn = False
                End If
            End If
        Else
            If IsMouseEnter_btn Then
                IsMouseEnter_btn = False
            End If
        End If

        ' The drag offset is scaled to value units and added to the value at mouse down. With
        ' MaxValue 100, ProgressWidth 86, a start of 25 and a 43-pixel move right, ValueTemp
        ' becomes 25 + 50 = 75, and the setter then clamps it to the range.
        If _isMouseDown Then
            ValueTemp = CLng((MaxValue * (e.X - _mouseDownLocationX)) / CLng(ProgressWidth) + _mouseDownValue)
            If AlwayChangeValue Then
                Value = ValueTemp
            End If
        End If

        MyBase.OnMouseMove(e)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As Windows.Forms.MouseEventArgs)
        ' _isMouseDown is cleared before Value is assigned because the Value setter only syncs
        ' ValueTemp when no drag is active. DragValueChanged therefore sees the new position while
        ' Value still holds the old one, and ValueChanged follows.
        If _isMouseDown Then
            IsMouseDown_btn = False
            _isMouseDown = False
            Dim v_e As New ProgressDragValueChangedEventArgs(ValueTemp)
            RaiseEvent DragValueChanged(Me, v_e)
            Value = ValueTemp
        End If

        MyBase.OnMouseUp(e)
    End Sub

    ''' <summary>
    ''' Paints three layers in order: track, fill, knob.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        If ProgressBackImage IsNot Nothing Then
            e.Graphics.DrawImage(ProgressBackImage, _elementOffset_x, _elementOffset_y, ProgressWidth, ProgressHeight)
        Else
            Using v_backBrush As New SolidBrush(BackColor)
                e.Graphics.FillRectangle(v_backBrush, _elementOffset_x, _elementOffset_y, ProgressWidth, ProgressHeight)
            End Using
        End If

        ' The fill width is ProgressWidth*ValueTemp\MaxValue; the image path is skipped when
        ' ValueTemp is 0.
        If ForeImage IsNot Nothing AndAlso ValueTemp <> 0 AndAlso MaxValue <> 0 Then
            ' A narrower image is stretched to the fill width; an image at least as wide as the
            ' track is cropped from its left edge, so the fill reveals it instead of stretching
            ' it.
            If ForeImage.Width < ProgressWidth Then
                e.Graphics.DrawImage(ForeImage, New Drawing.Rectangle(_elementOffset_x, _elementOffset_y, CInt((ProgressWidth * ValueTemp) \ MaxValue), ProgressHeight))
            Else
                e.Graphics.DrawImage(ForeImage, New Drawing.Rectangle(_elementOffset_x, _elementOffset_y, CInt((ProgressWidth * ValueTemp) \ MaxValue), ProgressHeight), 0, 0, CSng((ProgressWidth * ValueTemp) \ MaxValue), ForeImage.Height, Drawing.GraphicsUnit.Pixel)
            End If
        Else
            ' With no ForeImage, or at position 0, the fill uses ForeColor; at 0 its width is 0,
            ' so nothing is drawn.
            Using v_foreBrush As New System.Drawing.SolidBrush(ForeColor)
                e.Graphics.FillRectangle(v_foreBrush, CSng(_elementOffset_x), CSng(_elementOffset_y), CSng((ProgressWidth * ValueTemp) \ MaxValue), CSng(ProgressHeight))
            End Using
        End If

        ' The knob is shown only while the cursor is over the control, unless AlwayShowProgressBtn
        ' is set.
        If AlwayShowProgressBtn OrElse _isMouseEnter Then
            If ValueBtnImage IsNot Nothing Then
                e.Graphics.DrawImage(ValueBtnImage, ValueBtnRectangle)
            Else
                Using v_btnBrush As New SolidBrush(ValueBtnColor)
                    e.Graphics.FillEllipse(v_btnBrush, ValueBtnRectangle)
                End Using
            End If
        End If
    End Sub

    Private Sub PlayProgressBar_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Track layout is first computed when the control loads.
        SetElementOffset()
    End Sub

    ''' <summary>
    ''' The press image needs both knob hover and an active drag, hover alone gives the On image,
    ''' and otherwise Default, or Disabled when not enabled. The pick goes through ValueBtnImage,
    ''' which relays out only when the image differs. If the chosen image is Nothing, painting falls
    ''' back to a ValueBtnColor circle.
    ''' </summary>
    Private Sub SetBtnImage()
        If Enabled Then
            If IsMouseEnter_btn AndAlso _isMouseEnter Then
                If IsMouseDown_btn AndAlso _isMouseDown Then
                    ValueBtnImage = ValueImageBtnDown
                Else
                    ValueBtnImage = ValueImageBtnOn
                End If
            Else
                ValueBtnImage = ValueImageBtnDefault
            End If
        Else
            ValueBtnImage = ValueImageBtnDisabled
        End If
    End Sub

    ''' <summary>
    ''' The vertical margin centres the track image or ProgressHeight. The horizontal margin is half
    ''' the knob width, or half the control height without an image; with Height 14 and Width 100
    ''' that is 7, giving ProgressWidth 86. The derived ProgressWidth and ProgressHeight pass
    ''' through setters that may shrink ForeImage.
    ''' </summary>
    Private Sub SetElementOffset()
        If ProgressBackImage IsNot Nothing Then
            _elementOffset_y = CInt(Height - ProgressBackImage.Height) \ 2
        Else
            _elementOffset_y = CInt(Height - ProgressHeight) \ 2
        End If

        If ValueBtnImage IsNot Nothing Then
            _elementOffset_x = ValueBtnImage.Width \ 2
        Else
            _elementOffset_x = CInt(Height \ 2)
        End If

        ProgressWidth = Width - _elementOffset_x * 2
        ProgressHeight = Height - _elementOffset_y * 2
    End Sub
#End Region

#Region "属性"
    ''' <summary>
    ''' 获取或设置 在拖拽时 时 是否时实修改属性值
    ''' </summary>
    ''' <remarks>此属性改变是 必须设置  Value 才能修改属性值</remarks>
    Public Property AlwayChangeValue() As Boolean
        Get
            Return _alwayChangeValue
        End Get
        Set(ByVal value As Boolean)
            _alwayChangeValue = value
        End Set
    End Property

    Public Property AlwayShowProgressBtn() As Boolean
        Get
            Return _alwayShowProgressBtn
        End Get
        Set(ByVal value As Boolean)
            _alwayShowProgressBtn = value
        End Set
    End Property

    Public Property CanChangeProgressByMouse() As Boolean
        Get
            Return _canChangeProgressByMouse
        End Get
        Set(ByVal value As Boolean)
            _canChangeProgressByMouse = value
        End Set
    End Property

    ''' <summary>
    ''' Writing this moves the track start without recomputing ProgressWidth or the knob rectangle.
    ''' </summary>
    Public Property ElementOffset_X() As Integer
        Get
            Return _elementOffset_x
        End Get
        Set(ByVal value As Integer)
            _elementOffset_x = value
        End Set
    End Property

    ''' <summary>
    ''' 获取或设置 已完成的进度需要的图片
    ''' </summary>
    <System.ComponentModel.Browsable(True), System.ComponentModel.DefaultValue(True), System.ComponentModel.Category("外形"), System.ComponentModel.Description("已完成的进度需要的图片")> Public Property ForeImage() As Drawing.Bitmap
        Get
            Return _foreImage
        End Get
        Set(ByVal value As Drawing.Bitmap)
            _foreImage = value
        End Set
    End Property

    ''' <summary>
    ''' Private flags whose setters call SetBtnImage on every assignment, even when the value is
    ''' unchanged.
    ''' </summary>
    Private Property IsMouseDown_btn() As Boolean
        Get
            Return _isMouseDown_btn
        End Get
        Set(ByVal value As Boolean)
            _isMouseDown_btn = value
            SetBtnImage()
        End Set
    End Property

    Private Property IsMouseEnter_btn() As Boolean
        Get
            Return _isMouseEnter_btn
        End Get
        Set(ByVal value As Boolean)
            _isMouseEnter_btn = value
            SetBtnImage()
        End Set
    End Property

    ''' <summary>
    ''' 获取或设置 进度最大值
    ''' </summary>
    <System.ComponentModel.Browsable(True), System.ComponentModel.DefaultValue(100), System.ComponentModel.Category("进度"), System.ComponentModel.Description("进度最大值")> Public Property MaxValue() As Long
        Get
            Return _maxValue
        End Get
        Set(ByVal value As Long)
            ' Non-positive maximums become 1, which keeps every division by MaxValue in layout and
            ' painting away from zero. Value and ValueTemp are not re-clamped here.
            value = If(value <= 0, 1, value)
            _maxValue = value
        End Set
    End Property

    ''' <summary>
    ''' 获取或设置 进度最小值
    ''' </summary>
    <System.ComponentModel.Browsable(True), System.ComponentModel.Category("进度"), System.ComponentModel.DefaultValue(0), System.ComponentModel.Description("进度最小值")> Public ReadOnly Property MinValue() As Integer
        Get
            Return _minValue
        End Get
    End Property

    ''' <summary>
    ''' 获取或设置 未完成的进度需要的图片
    ''' </summary>
    <System.ComponentModel.Browsable(True), System.ComponentModel.DefaultValue(True), System.ComponentModel.Category("外形"), System.ComponentModel.Description("未完成的进度需要的图片")> Public Property ProgressBackImage() As Drawing.Bitmap
        Get
            Return _progressBackImage
        End Get
        Set(ByVal value As Drawing.Bitmap)
            _progressBackImage = value
        End Set
    End Property

    Public Property ProgressHeight() As Integer
        Get
            Return _progressHeight
        End Get
        Set(ByVal value As Integer)
            _progressHeight = value
            ' When ForeImage is wider than the track and both dimensions are positive, it is
            ' replaced by a thumbnail of track size. The replacement is permanent, so a later
            ' wider track does not get the original image back.
            If ForeImage IsNot Nothing AndAlso ForeImage.Width > _progressWidth AndAlso _progressWidth > 0 AndAlso _progressHeight > 0 Then
                ForeImage = DirectCast(ForeImage.GetThumbnailImage(_progressWidth, _progressHeight, Nothing, Nothing), Global.System.Drawing.Bitmap)
            End If
        End Set
    End Property

    Public Property ProgressWidth() As Integer
        Get
            Return _progressWidth
        End Get
        Set(ByVal value As Integer)
            _progressWidth = value
            ' Same downscaling rule as ProgressHeight, applied with the new width.
            If ForeImage IsNot Nothing AndAlso ForeImage.Width > _progressWidth AndAlso _progressWidth > 0 AndAlso _progressHeight > 0 Then
                ForeImage = DirectCast(ForeImage.GetThumbnailImage(_progressWidth, _progressHeight, Nothing, Nothing), Global.System.Drawing.Bitmap)
            End If
        End Set
    End Property

    ''' <summary>
    ''' 获取或设置 当前进度值
    ''' </summary>
    <System.ComponentModel.Browsable(True), System.ComponentModel.Category("进度"), System.ComponentModel.DefaultValue(0), System.ComponentModel.Description("当前进度值")> Public Property Value() As Long
        Get
            Return _value
        End Get
        Set(ByVal value As Long)
            ' Clamps into MinValue..MaxValue; for example, 150 with MaxValue 100 is stored as 100.
            If value > MaxValue Then value = MaxValue
            If value < MinValue Then value = MinValue
            _value = value
            ' During a drag ValueTemp is left alone, so outside writes to Value do not pull the
            ' knob away from the cursor.
            If _isMouseDown = False Then ValueTemp = _value
            RaiseEvent ValueChanged(Me, New EventArgs)
        End Set
    End Property

    ''' <summary>
    ''' 获取或设置 进度按钮颜色
    ''' </summary>
    <System.ComponentModel.Browsable(True), System.ComponentModel.DefaultValue(True), System.ComponentModel.Category("外形"), System.ComponentModel.Description("进度按钮颜色")> Public Property ValueBtnColor() As Drawing.Color
        Get
            Return _valueBtnColor
        End Get
        Set(ByVal value As Drawing.Color)
            _valueBtnColor = value
        End Set
    End Property

    ''' <summary>
    ''' 获取或设置 进度按钮图片
    ''' </summary>
    Public Property ValueBtnImage() As Drawing.Bitmap
        Get
            Return _valueBtnImage
        End Get
        Set(ByVal value As Drawing.Bitmap)
            ' The identity check avoids relayout when SetBtnImage reassigns the same image.
            ' SetElementOffset must run before BtnRectangleChanged because the knob position uses
            ' the margin and ProgressWidth it sets. Only the new knob rectangle is invalidated.
            If _valueBtnImage IsNot value Then
                _valueBtnImage = value
                SetElementOffset()
                BtnRectangleChanged(Me, New System.EventArgs)
                Me.Invalidate(ValueBtnRectangle)
            End If
        End Set
    End Property

    ''' <summary>
    ''' 获取或设置 进度按钮绘制区域
    ''' </summary>
    Public Property ValueBtnRectangle() As Drawing.Rectangle
        Get
            Return _valueBtnRectangle
        End Get
        Set(ByVal value As Drawing.Rectangle)
            _valueBtnRectangle = value
        End Set
    End Property

    ''' <summary>
    ''' 获取或设置 进度按钮图片(默认)
    ''' </summary>
    <System.ComponentModel.Browsable(True), System.ComponentModel.DefaultValue(True), System.ComponentModel.Category("外形"), System.ComponentModel.Description("进度按钮图片(默认)")> Public Property ValueImageBtnDefault() As Drawing.Bitmap
        Get
            Return _valueImageBtnDefault
        End Get
        Set(ByVal value As Drawing.Bitmap)
            ' Each state-image setter re-runs SetBtnImage, so a new image takes effect at once if
            ' its state is active.
            If _valueImageBtnDefault IsNot value Then
                _valueImageBtnDefault = value
                SetBtnImage()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 获取或设置 进度按钮图片(禁用)
    ''' </summary>
    <System.ComponentModel.Browsable(True), System.ComponentModel.DefaultValue(True), System.ComponentModel.Category("外形"), System.ComponentModel.Description("进度按钮图片(禁用)")> Public Property ValueImageBtnDisabled() As Drawing.Bitmap
        Get
            Return _valueImageBtnDisabled
        End Get
        Set(ByVal value As Drawing.Bitmap)
            If _valueImageBtnDisabled IsNot value Then
                _valueImageBtnDisabled = value
                SetBtnImage()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 获取或设置 进度按钮图片(鼠标在按钮按下)
    ''' </summary>
    <System.ComponentModel.Browsable(True), System.ComponentModel.DefaultValue(True), System.ComponentModel.Category("外形"), System.ComponentModel.Description("进度按钮图片(鼠标在按钮按下)")> Public Property ValueImageBtnDown() As Drawing.Bitmap
        Get
            Return _valueImageBtnDown
        End Get
        Set(ByVal value As Drawing.Bitmap)
            If _valueImageBtnDown IsNot value Then
                _valueImageBtnDown = value
                SetBtnImage()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 获取或设置 进度按钮图片(鼠标在按钮之上)
    ''' </summary>
    <System.ComponentModel.Browsable(True), System.ComponentModel.DefaultValue(True), System.ComponentModel.Category("外形"), System.ComponentModel.Description("进度按钮图片(鼠标在按钮之上)")> Public Property ValueImageBtnOn() As Drawing.Bitmap
        Get
            Return _valueImageBtnOn
        End Get
        Set(ByVal value As Drawing.Bitmap)
            If _valueImageBtnOn IsNot value Then
                _valueImageBtnOn = value
                SetBtnImage()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same clamp as Value; every write re-places the knob and repaints the whole control.
    ''' </summary>
    Private Property ValueTemp() As Long
        Get
            Return _valueTemp
        End Get
        Set(ByVal value As Long)
            If value > MaxValue Then value = MaxValue
            If value < MinValue Then value = MinValue
            _valueTemp = value
            BtnRectangleChanged(Me, New System.EventArgs)
            Invalidate()
        End Set
    End Property
#End Region

End Class
End Namespace
