' Shows one trim segment as a row of four labels (name, start, end, length) inside a TrimListView.
' Once placed in such a list, it reads the list's column offsets to size each column, then caps
' and centers each label. It repeats this whenever any label's text changes. Setting StartTime or
' EndTime reformats the time labels, and presses on child labels are turned into a press on the
' item itself so the list can select it.
Namespace VideoConverter
Public Class TrimItem

#Region "事件"
    ''' <summary>
    ''' Column widths come from the gaps between the list's column offsets. For example, offsets 0,
    ''' 120, 200 and 280 on a 360-wide item give widths 120, 80, 80 and 80. Any offset of -1, or a
    ''' parent that is not a TrimListView, turns column layout off.
    ''' </summary>
    Private Sub TrimItem_ParentChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.ParentChanged
        Dim trLst As TrimListView = TryCast(Parent, TrimListView)
        If trLst IsNot Nothing AndAlso trLst.ElementTITtileL <> -1 AndAlso trLst.ElementTIStartL <> -1 _
            AndAlso trLst.ElementTIEndL <> -1 AndAlso trLst.ElementTILengthL <> -1 Then
            _nameWidth = trLst.ElementTIStartL - trLst.ElementTITtileL
            _startWidth = trLst.ElementTIEndL - trLst.ElementTIStartL
            _endWidth = trLst.ElementTILengthL - trLst.ElementTIEndL
            _lengthWidth = Width - trLst.ElementTILengthL
            _isSetColWidth = True
            SetControlWidth()
            SetLabelCenter()
        Else
            _isSetColWidth = False
        End If
    End Sub
    ''' <summary>
    ''' Forces visibility back to IsVisible whenever something else shows or hides the item. The
    ''' isSetting flag stops the assignment below from re-entering this handler.
    ''' </summary>
    Private Sub TrimItem_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        If Not isSetting Then
            isSetting = True
            Me.Visible = IsVisible
            isSetting = False
        End If
    End Sub
    Private isSetting As Boolean
#End Region

#Region "属性"
    Public Property ItemName As String
        Get
            Return _itemName
        End Get
        Set(ByVal value As String)
            _itemName = value
            ShowNameLab.Text = value
        End Set
    End Property
    Public Property Selected As Boolean
        Get
            Return _selected
        End Get
        Set(ByVal value As Boolean)
            _selected = value
            If value Then
                Me.BackColor = SelectedColor
            Else
                ' Deselecting reads the parent's background, so the item must already have a
                ' parent when Selected is set to False.
                Me.BackColor = Me.Parent.BackColor
            End If
        End Set
    End Property
    Public ReadOnly Property SelectedColor As System.Drawing.Color
        Get
            Dim trl As TrimListView = TryCast(Parent, TrimListView)
            If trl Is Nothing Then
                Return Me.BackColor
            Else
                Return trl.SelectedItemColor

            End If
        End Get
    End Property
    Public Property StartTime As Long
        Get
            Return _startTime
        End Get
        Set(ByVal value As Long)
            _startTime = value
            ChangTimeShow()
        End Set
    End Property
    Public Property EndTime As Long
        Get
            Return _endTime
        End Get
        Set(ByVal value As Long)
            _endTime = value
            ChangTimeShow()
        End Set
    End Property
    ''' <summary>
    ''' The value is only stored here; it is not derived from StartTime and EndTime.
    ''' </summary>
    Public Property TrimLength As Integer
        Get
            Return _trimLength
        End Get
        Set(ByVal value As Integer)
            _trimLength = value
        End Set
    End Property
    Public Property IsVisible As Boolean
        Get
            Return _isVisible
        End Get
        Set(ByVal value As Boolean)
            _isVisible = value
            Visible = value
        End Set
    End Property


#End Region

#Region "方法"

    Private Sub ChangTimeShow()
        ShowStartTimeLab.Text = VideoPlay.FormatTime(StartTime)
        ShowEndTimeLab.Text = VideoPlay.FormatTime(EndTime)
        ' The length label shows EndTime minus StartTime, so 5000 and 12000 pass 7000 to
        ' FormatTime.
        ShowTimeLengthLab.Text = VideoPlay.FormatTime(EndTime - StartTime)
        Invalidate(True)
    End Sub

    Private Sub ShowTimeLengthLab_TextChanged(ByVal sender As Object, ByVal e As EventArgs) _
    Handles ShowNameLab.TextChanged, ShowStartTimeLab.TextChanged, ShowEndTimeLab.TextChanged, ShowTimeLengthLab.TextChanged
        If _isSetColWidth Then
            SetControlWidth()
            SetLabelCenter()
        End If
    End Sub

    ''' <summary>
    ''' Lets the name label take its text's natural width, then caps each label at its column width
    ''' and fixes its size. Only the name label is switched back to AutoSize here, so a time label
    ''' that was capped once keeps that width.
    ''' </summary>
    Private Sub SetControlWidth()
        ShowNameLab.AutoSize = True
        ShowNameLab.AutoSize = ShowNameLab.AutoSize
        ShowNameLab.AutoSize = ShowNameLab.AutoSize
        If ShowNameLab.Width > _nameWidth Then
            ShowNameLab.Width = _nameWidth
            ShowNameLab.AutoSize = False
        End If
        If ShowStartTimeLab.Width > _startWidth Then
            ShowStartTimeLab.Width = _startWidth
            ShowStartTimeLab.AutoSize = False
        End If
        If ShowEndTimeLab.Width > _endWidth Then
            ShowEndTimeLab.Width = _endWidth
            ShowEndTimeLab.AutoSize = False
        End If
        If ShowTimeLengthLab.Width > _lengthWidth Then
            ShowTimeLengthLab.Width = _lengthWidth
            ShowTimeLengthLab.AutoSize = False
        End If
    End Sub
    Private Sub SetLabelCenter()
        Dim trl As TrimListView = TryCast(Parent, TrimListView)
        If _isSetColWidth Then
            ' Centers each label in its column: a 100-wide column starting at 120 with a 60-wide
            ' label gives (40 >> 1) + 120 = 140.
            ShowNameLab.Left = ((_nameWidth - ShowNameLab.Width) >> 1) + trl.ElementTITtileL
            ShowStartTimeLab.Left = ((_startWidth - ShowStartTimeLab.Width) >> 1) + trl.ElementTIStartL
            ShowEndTimeLab.Left = ((_endWidth - ShowEndTimeLab.Width) >> 1) + trl.ElementTIEndL
            ShowTimeLengthLab.Left = ((_lengthWidth - ShowTimeLengthLab.Width) >> 1) + trl.ElementTILengthL
        End If

    End Sub
#End Region

#Region "私有字段"
    Private _itemName As String
    Private _selected As Boolean
    Private _startTime As Long
    Private _endTime As Long
    Private _trimLength As Integer
    Private _isVisible As Boolean

    Private _nameWidth As Integer
    Private _startWidth As Integer
    Private _endWidth As Integer
    Private _lengthWidth As Integer

    Private _isSetColWidth As Boolean
#End Region


#Region "使其具有鼠标事件"
    Private Const WM_LBUTTONDOWN As Integer = &H201

    ''' <summary>
    ''' Walks every descendant control recursively, so a press anywhere inside the item is
    ''' forwarded.
    ''' </summary>
    Private Sub RegistMouseDownEvent(ByVal con As Control)
        Dim c As Control
        For Each c In con.Controls
            AddHandler c.MouseDown, AddressOf c_MouseDown
            If c.Controls.Count > 0 Then
                RegistMouseDownEvent(c)
            End If
        Next
    End Sub

    Private Sub c_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Sends a left-button-down to the item's own handle, which raises the item's MouseDown.
        ' TrimListView listens to that event to select the item.
        FuncDLL.SendMessage(Handle, WM_LBUTTONDOWN, 1, IntPtr.Zero)
    End Sub
#End Region

    Public Sub New()

        InitializeComponent()
        ' Double buffering reduces flicker when labels are moved and resized on every text change.
        Me.SetStyle(ControlStyles.DoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
        RegistMouseDownEvent(Me)
    End Sub


End Class
End Namespace
