' Draws an owner-painted image button whose background picture is chosen from the mouse state, the
' enabled state, selection and a toggle flag. Mouse and enable events set the MouseEn code (1
' normal, 2 pressed, 4 hover, 5 disabled) and request a repaint. The Paint handler reads that code
' together with Selected and BtnState to pick between the regular picture set, the B picture set
' and SelectedImage, then draws an optional icon and a caption cut short with an ellipsis.
' Property setters fill the two BtnBmp structures and keep the child label's text, visibility and
' position in step.
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Namespace VideoConverter.Controls

    <DefaultEvent("Click")> _
    Public Class XuImageButton
#Region "部件"
        ''' <summary>
        ''' B picture set, drawn in place of the matching RBtnBmp picture while BtnState is True.
        ''' </summary>
        Private MBtnBmp As BtnBmp
        ''' <summary>
        ''' Paint state code: 1 normal, 2 pressed, 4 mouse over, 5 disabled; Paint has no case for 5
        ''' and handles the disabled look through Enabled instead.
        ''' </summary>
        Private MouseEn As Integer = 1
        ''' <summary>
        ''' Regular picture set; for each mouse state, its picture must be non-null for anything to
        ''' be drawn, even when the B set would be used.
        ''' </summary>
        Private RBtnBmp As BtnBmp
#End Region


        Dim _SetTip As String = String.Empty '按钮功能提示
        Dim _SetCaption As String  '按钮名称设置
        Dim _SetLabHint As Boolean '设置标签控件是否显示
        Dim _BtnState As Boolean '按钮状态
        Dim _ShowCaption As Boolean
        ''' <summary>
        ''' When True, each Click flips BtnState, so the button works as a toggle between the
        ''' regular and B pictures.
        ''' </summary>
        Dim _BtnType As Boolean '按钮类型，选择按钮
        Dim _selected As Boolean
        Dim _showIcon As Boolean  '显示图标
        Dim _buttonIcon As System.Drawing.Bitmap '按钮图标
        ''' <summary>
        ''' When True, the painted caption drops 2 pixels while the button is pressed.
        ''' </summary>
        Dim _textMove As Boolean = True

        Public Sub New()
            MyBase.New()
            InitializeComponent()
            label1.Text = Me.Name
            ' Integer division centres the label; Resize repeats the same arithmetic.
            label1.Top = (Me.Height - label1.Height) \ 2
            label1.Left = (Me.Width - label1.Width) \ 2
            toolTip1.UseAnimation = True
            toolTip1.SetToolTip(Me, _SetTip)
        End Sub

        Private Sub button1_Click(ByVal sender As Object, ByVal e As EventArgs)
            Me.Width = 200
            Me.Height = 200
        End Sub

#Region "事件"
        ''' <summary>
        ''' MouseEn is only changed when the picture for the new state exists; if Disabled is
        ''' Nothing the old code is kept, and Paint then draws no background because it tests
        ''' Enabled first.
        ''' </summary>
        Private Sub UserControl1_EnabledChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.EnabledChanged
            If Me.Enabled = True Then
                If RBtnBmp.Normal IsNot Nothing Then
                    MouseEn = 1
                    Refresh()
                End If
            Else
                If RBtnBmp.Disabled IsNot Nothing Then
                    MouseEn = 5
                    Refresh()
                End If
            End If
        End Sub

        Private Sub UserControl1_Load_1(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
            label1.Text = Me.Name
        End Sub

        Private Sub UserControl1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
            ' Set for any mouse button; the code stays 2 until Click sets 4 or MouseLeave sets 1.
            MouseEn = 2
            Me.Invalidate(True)
        End Sub


        ''' <summary>
        ''' Also wired to the label so the hover look and tooltip stay on while the pointer is over
        ''' the caption label.
        ''' </summary>
        Private Sub UserControl1_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles Me.MouseEnter, label1.MouseEnter
            MouseEn = 4
            toolTip1.Active = True
            toolTip1.SetToolTip(Me, _SetTip)
            Me.Invalidate(True)
        End Sub

        Private Sub UserControl1_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles Me.MouseLeave, label1.MouseLeave
            MouseEn = 1
            ' Deactivating the tooltip hides it at once instead of letting it linger after the
            ' pointer leaves.
            toolTip1.Active = False
            Me.Invalidate(True)
        End Sub

        Private Sub UserControl1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
            Dim G2D As Graphics = e.Graphics
            Dim localGraphics As Graphics
            Dim width As Integer = Me.ClientRectangle.Width
            Dim height As Integer = Me.ClientRectangle.Height
            ' The background is first drawn into an off-screen bitmap the size of the client area
            ' and then copied to the screen; pictures are drawn at 0,0 unscaled, so a larger
            ' picture is clipped.
            Dim image As New Bitmap(width, height)
            localGraphics = Graphics.FromImage(image) '创建按钮图片
            If Not Me.Enabled Then  '按钮不可用
                If RBtnBmp.Disabled IsNot Nothing Then
                    localGraphics.DrawImage(RBtnBmp.Disabled, 0, 0)
                    G2D.DrawImage(image, 0, 0)
                End If
            Else
                ' A selected button with a SelectedImage ignores both the mouse state and
                ' BtnState.
                If Selected AndAlso Not SelectedImage Is Nothing Then
                    localGraphics.DrawImage(SelectedImage, 0, 0)
                    G2D.DrawImage(image, 0, 0)
                Else
                    Select Case MouseEn
                        Case 1  '普通状态
                            ' Only the regular Normal picture decides whether anything is drawn.
                            ' When BtnState is on and a B-set picture is set, it is drawn in its place.
                            If RBtnBmp.Normal IsNot Nothing Then  '背景图片是否存在
                                If BtnState AndAlso MBtnBmp.Normal IsNot Nothing Then
                                    localGraphics.DrawImage(MBtnBmp.Normal, 0, 0)

                                Else
                                    localGraphics.DrawImage(RBtnBmp.Normal, 0, 0)
                                End If
                                G2D.DrawImage(image, 0, 0)
                            End If
                        Case 2 '按下状态
                            If RBtnBmp.MouseDown IsNot Nothing Then
                                ' Same rule as the normal state: the regular MouseDown picture
                                ' must exist before the B picture can be used.
                                If BtnState AndAlso MBtnBmp.MouseDown IsNot Nothing Then
                                    localGraphics.DrawImage(MBtnBmp.MouseDown, 0, 0)

                                Else
                                    localGraphics.DrawImage(RBtnBmp.MouseDown, 0, 0)
                                End If
                                G2D.DrawImage(image, 0, 0)
                            End If
                        Case 3  '鼠标离开

                        Case 4 '鼠标上方
                            If RBtnBmp.MouseOn IsNot Nothing Then
                                If BtnState AndAlso MBtnBmp.MouseOn IsNot Nothing Then
                                    localGraphics.DrawImage(MBtnBmp.MouseOn, 0, 0)
                                Else
                                    localGraphics.DrawImage(RBtnBmp.MouseOn, 0, 0)
                                End If
                                G2D.DrawImage(image, 0, 0)
                            End If
                    End Select
                End If
            End If
            If ShowIcon AndAlso Me.ButtonIcon IsNot Nothing Then
                ' The icon is scaled into a square Height-2 pixels wide at x=8, e.g. a
                ' 30-pixel-high button gives a 28x28 box at y=1, moved down to y=3 while pressed.
                G2D.DrawImage(Me.ButtonIcon, New Rectangle(8, If(MouseEn <> 2, 1, 3), Me.Height - 2, Me.Height - 2), 0, 0, Me.ButtonIcon.Width, Me.ButtonIcon.Height, GraphicsUnit.Pixel)
            End If
            If ShowCaption Then
                Dim b As SolidBrush = New SolidBrush(Me.ForeColor)
                Dim gr As Graphics = Me.CreateGraphics
                Dim stringText As String = Me.Caption
                Dim fontSize As SizeF = gr.MeasureString(stringText, Me.Font)
                Dim drawstring As String = stringText
                ' Example: for a caption wider than Width-2, characters are removed one at a time
                ' until the text plus "..." fits in Width-4 or nothing is left, so an empty result
                ' still shows "...".
                If CInt(fontSize.Width) > Me.Width - 2 Then
                    While G2D.MeasureString(drawstring & "...", Me.Font).Width > Me.Width - 4 AndAlso drawstring <> ""
                        drawstring = drawstring.Remove(drawstring.Length - 1)
                    End While
                    drawstring &= "..."
                End If
                ' The text is measured again after shortening so that centring uses the drawn
                ' width.
                fontSize = gr.MeasureString(drawstring, Me.Font) '测量文本大小
                gr.Dispose()
                ' With an icon, the text starts just past the icon box (Height 30 gives x=42);
                ' without one it is centred, e.g. Width 100 and text width 40 give (100-4-40)\2 =
                ' 28.
                Dim x As Single = If((Me.ShowIcon AndAlso Me.ButtonIcon IsNot Nothing), 8 + Me.Height + 4, (Me.Width - 4 - CInt(fontSize.Width)) \ 2)
                Dim pointf As PointF
                ' The extra 2-pixel drop matches the icon's move from y=1 to y=3 while pressed.
                If TextMove AndAlso MouseEn = 2 AndAlso Me.Enabled Then
                    pointf = New PointF(x, (Me.Height - fontSize.Height) / 2.0! + 2)
                Else
                    pointf = New PointF(x, (Me.Height - fontSize.Height) / 2.0!)
                End If
                G2D.DrawString(drawstring, Me.Font, b, pointf)
                b.Dispose()
            End If
            ' Both the off-screen Graphics and its bitmap are created on every paint, so both are
            ' disposed here.
            localGraphics.Dispose()
            image.Dispose()

        End Sub

        Private Sub UserControl1_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize
            ' Recentres the label on every resize, even when ShowIcon had placed it beside the
            ' icon.
            label1.Top = (Me.Height - label1.Height) \ 2
            label1.Left = (Me.Width - label1.Width) \ 2
        End Sub

        ''' <summary>
        ''' Click runs after MouseDown, so it ends the pressed look by returning to hover (4);
        ''' Refresh repaints at once so the toggled picture appears.
        ''' </summary>
        Private Sub XuImageButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Click
            If BtnType Then '选择按钮
                BtnState = Not BtnState
            End If
            MouseEn = 4
            Refresh()
        End Sub
#End Region

#Region "属性"
        Public Property LabHint() As Boolean
            Get
                Return Me._SetLabHint
            End Get
            Set(ByVal value As Boolean)
                Me._SetLabHint = value
                ' Inverted: setting LabHint to True hides the label.
                label1.Visible = Not Me._SetLabHint
            End Set
        End Property


        <DefaultValue(False)> _
        Public Property BtnState() As Boolean
            Get
                Return Me._BtnState
            End Get
            Set(ByVal value As Boolean)
                Me._BtnState = value
                ' BtnState chooses between the picture sets, so a change needs a repaint.
                Invalidate()
            End Set
        End Property

        <DefaultValue(False)> _
        Public Property BtnType() As Boolean
            Get
                Return Me._BtnType
            End Get
            Set(ByVal value As Boolean)
                Me._BtnType = value
            End Set
        End Property

        Public Property ButtonIcon() As System.Drawing.Bitmap
            Get
                Return _buttonIcon
            End Get
            Set(ByVal value As System.Drawing.Bitmap)
                _buttonIcon = value
            End Set
        End Property

        Public Property Caption() As String
            Get
                Return Me._SetCaption
            End Get
            Set(ByVal value As String)
                Me._SetCaption = value
                ' The caption goes both to the child label and to the painted text; Refresh
                ' redraws synchronously.
                label1.Text = Me._SetCaption
                Refresh()
            End Set
        End Property

        Public Property MouDisabled() As System.Drawing.Bitmap
            Get
                Return Me.RBtnBmp.Disabled
            End Get
            Set(ByVal value As Bitmap)
                ' RBtnBmp is a structure field reached directly, so this assignment changes the
                ' stored copy in place.
                Me.RBtnBmp.Disabled = value
            End Set
        End Property

        Public Property MouDisabledB() As System.Drawing.Bitmap
            Get
                Return Me.MBtnBmp.Disabled
            End Get
            Set(ByVal value As Bitmap)
                Me.MBtnBmp.Disabled = value
            End Set
        End Property

        Public Property MouMouseDown() As System.Drawing.Bitmap
            Get
                Return Me.RBtnBmp.MouseDown
            End Get
            Set(ByVal value As Bitmap)
                Me.RBtnBmp.MouseDown = value
            End Set
        End Property

        Public Property MouMouseDownB() As System.Drawing.Bitmap
            Get
                Return Me.MBtnBmp.MouseDown
            End Get
            Set(ByVal value As Bitmap)
                Me.MBtnBmp.MouseDown = value
            End Set
        End Property


        Public Property MouMouseOn() As System.Drawing.Bitmap
            Get
                Return Me.RBtnBmp.MouseOn
            End Get
            Set(ByVal value As Bitmap)
                Me.RBtnBmp.MouseOn = value
            End Set
        End Property


        Public Property MouMouseOnB() As System.Drawing.Bitmap
            Get
                Return Me.MBtnBmp.MouseOn
            End Get
            Set(ByVal value As Bitmap)
                Me.MBtnBmp.MouseOn = value
            End Set
        End Property

        Public Property MouNormal() As System.Drawing.Bitmap
            Get
                Return Me.RBtnBmp.Normal
            End Get
            Set(ByVal value As Bitmap)
                Me.RBtnBmp.Normal = value
                ' Putting in a new normal picture resets the state to normal so the new picture
                ' shows straight away.
                MouseEn = 1
                Me.Invalidate(True)
            End Set
        End Property


        Public Property MouNormalB() As System.Drawing.Bitmap
            Get
                Return Me.MBtnBmp.Normal
            End Get
            Set(ByVal value As Bitmap)
                Me.MBtnBmp.Normal = value
                MouseEn = 1
                Me.Invalidate(True)
            End Set
        End Property

        Public Property SetTip() As String
            Get
                Return Me._SetTip
            End Get
            Set(ByVal value As String) '添加工具提示
                Me._SetTip = value
                ' Rebinds the tooltip at once; MouseEnter rebinds it again on each hover.
                toolTip1.SetToolTip(Me, Me._SetTip)
            End Set
        End Property

        Public Property ShowCaption() As Boolean
            Get
                Return Me._ShowCaption
            End Get
            Set(ByVal value As Boolean)
                Me._ShowCaption = value
                Invalidate()
            End Set
        End Property

        Public Property ShowIcon() As Boolean
            Get
                Return Me._showIcon
            End Get
            Set(ByVal value As Boolean)
                Me._showIcon = value
                If value AndAlso ButtonIcon IsNot Nothing Then
                    ' With an icon the label sits right of the icon's pixel width; a later Resize
                    ' centres it again.
                    label1.Top = (Me.Height - label1.Height) \ 2
                    label1.Left = 3 + ButtonIcon.Width + 2
                Else
                    label1.Top = (Me.Height - label1.Height) \ 2
                    label1.Left = (Me.Width - label1.Width) \ 2
                End If
            End Set
        End Property

        Public Property TextMove() As Boolean
            Get
                Return Me._textMove
            End Get
            Set(ByVal value As Boolean)
                Me._textMove = value
            End Set
        End Property

        Public Property SelectedImage As Image
            Get
                Return Me.privateSelectedImage
            End Get
            Set(ByVal value As Image)
                ' No repaint is requested here; the image appears at the next invalidation, for
                ' example when Selected changes.
                Me.privateSelectedImage = value
            End Set
        End Property
        Private privateSelectedImage As Image

        Public Property Selected As Boolean
            Get
                Return _selected
            End Get
            Set(ByVal value As Boolean)
                ' Only an actual change triggers a repaint.
                If _selected <> value Then
                    _selected = value
                    Invalidate()
                End If
            End Set
        End Property

#End Region

#Region "结构"
        ''' <summary>
        ''' Bundles one picture for each button state; RBtnBmp and MBtnBmp each hold one instance,
        ''' and every member starts as Nothing.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)> _
        Private Structure BtnBmp
            Public Normal As Bitmap
            Public MouseDown As Bitmap
            Public MouseOn As Bitmap
            Public Disabled As Bitmap
        End Structure
#End Region
    End Class

End Namespace
