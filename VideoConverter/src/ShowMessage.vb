' Shows a modal, skinned message dialog with a title, a body, one of three hint images, a chosen
' set of OK/Cancel/Yes/No buttons and an optional check box. The nested MsgBox.Show builds a new
' form, sets its flags and texts, and shows it modally; MessageForm_Load then turns the flags into
' visible controls. On opening, DefWndProc sets the opacity to zero and StartTimer fades the form
' in. Dragging the background image moves the form. The check box state is kept in a shared field,
' so it carries from one dialog to the next.
Imports VideoConverter.Controls
Imports VideoConverter.FormStyleFunc

Namespace VideoConverter
Public Class ShowMessage

    ''' <summary>
    ''' Shared by all instances, so the check box state outlives each dialog. MsgBox.Show loads it
    ''' into the check box and stores it back afterwards.
    ''' </summary>
    Private Shared _isChecked As Boolean
    Private _showCanel As Boolean
    Private _showCheckBox As Boolean
    Private _showNO As Boolean
    Private _showOK As Boolean
    Private _showYes As Boolean
    Private InitFrist As Boolean
    Private IsMoveMouseDown As Boolean
    ''' <summary>
    ''' The pointer position inside MainImage when the drag began.
    ''' </summary>
    Private MovePos As Point

#Region "Property"
    Private WriteOnly Property _messageboxbuttons() As MessageBoxButtons
        Set(ByVal value As MessageBoxButtons)
            ' This sets only the flags. Any other value leaves them as they were, which is False
            ' on a new form.
            Select Case value
                Case MessageBoxButtons.OK
                    Me.ShowOK = True
                    Me.ShowCanel = False
                    Me.ShowNO = False
                    Me.ShowYes = False
                Case MessageBoxButtons.OKCancel
                    Me.ShowOK = True
                    Me.ShowCanel = True
                    Me.ShowNO = False
                    Me.ShowYes = False
                Case MessageBoxButtons.YesNo
                    Me.ShowYes = True
                    Me.ShowNO = True
                    Me.ShowOK = False
                    Me.ShowCanel = False
                Case MessageBoxButtons.YesNoCancel
                    Me.ShowYes = True
                    Me.ShowNO = True
                    Me.ShowCanel = True
                    Me.ShowOK = False
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Shows exactly one of the three hint images. Every PicType member is covered.
    ''' </summary>
    Private WriteOnly Property _pictype() As PicType
        Set(ByVal value As PicType)
            Select Case value
                Case PicType.error
                    Me.HintImageA.Visible = True
                    Me.HintImageB.Visible = False
                    Me.HintImageC.Visible = False
                Case PicType.right
                    Me.HintImageA.Visible = False
                    Me.HintImageB.Visible = True
                    Me.HintImageC.Visible = False
                Case PicType.question
                    Me.HintImageA.Visible = False
                    Me.HintImageB.Visible = False
                    Me.HintImageC.Visible = True
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Read and written by MsgBox.Show around each ShowDialog call.
    ''' </summary>
    Public Shared Property IsChecked() As Boolean
        Get
            Return _isChecked
        End Get
        Set(ByVal value As Boolean)
            _isChecked = value
        End Set
    End Property

    Public Property ShowCanel() As Boolean
        Get
            Return Me._showCanel
        End Get
        Set(ByVal value As Boolean)
            Me._showCanel = value
        End Set
    End Property

    Public Property ShowCheckBox() As Boolean
        Get
            Return Me._showCheckBox
        End Get
        Set(ByVal value As Boolean)
            Me._showCheckBox = value
        End Set
    End Property

    Public Property ShowNO() As Boolean
        Get
            Return Me._showNO
        End Get
        Set(ByVal value As Boolean)
            Me._showNO = value
        End Set
    End Property

    Public Property ShowOK() As Boolean
        Get
            Return Me._showOK
        End Get
        Set(ByVal value As Boolean)
            Me._showOK = value
        End Set
    End Property

    Public Property ShowYes() As Boolean
        Get
            Return Me._showYes
        End Get
        Set(ByVal value As Boolean)
            Me._showYes = value
        End Set
    End Property
#End Region


    Public Enum PicType
        [error]
        right
        question
    End Enum


    ''' <summary>
    ''' On a modal form, setting DialogResult is what ShowDialog returns to MsgBox.Show. The other
    ''' button handlers follow the same pattern.
    ''' </summary>
    Private Sub CancelBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CancelBtn.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Message 5 with a WParam of zero hides the form and starts the fade-in. Message 5 with any
    ''' other WParam is dropped without reaching the base class. Every other message is passed on.
    ''' </summary>
    Protected Overrides Sub DefWndProc(ByRef m As Message)
        If (m.Msg = 5) Then
            If (m.WParam.ToInt32 = 0) Then
                Me.Opacity = 0
                Me.StartTimer.Enabled = True
            End If
        Else
            MyBase.DefWndProc(m)
        End If
    End Sub

    Private Sub MainImage_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MainImage.MouseDown
        ' Drags only with the left button. The start point is taken in MainImage coordinates.
        If ((e.Button = MouseButtons.Left) AndAlso (e.Y > -1)) Then
            Me.IsMoveMouseDown = True
            Me.MovePos.X = e.X
            Me.MovePos.Y = e.Y
        End If
    End Sub


    ''' <summary>
    ''' The image moves with the form, so the pointer's offset from the drag start is the distance
    ''' to move. For example, a start of (10,10) and a pointer at (15,12) moves the form 5 right and
    ''' 2 down. After the move the offset is zero again.
    ''' </summary>
    Private Sub MainImage_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MainImage.MouseMove
        If Me.IsMoveMouseDown Then
            Me.Left += e.X - MovePos.X
            Me.Top += e.Y - MovePos.Y
        End If
    End Sub

    Private Sub MainImage_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MainImage.MouseUp
        Me.IsMoveMouseDown = False
    End Sub


    ''' <summary>
    ''' Runs after MsgBox.Show has set the Show* flags, so those flags must be set before ShowDialog
    ''' for the buttons to appear.
    ''' </summary>
    Private Sub MessageForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Me.Text = AppInfo.ReleaseInfo.CompanyName & " " & AppInfo.ReleaseInfo.ProductName
        ' The skin is applied before the controls are moved onto MainImage.
        FormStyleFunc.LoadSkinInfo(Me)

        ' Making the controls children of MainImage lets their transparent backgrounds show the
        ' image rather than the form.
        Me.OkBtn.Parent = Me.MainImage
        Me.CancelBtn.Parent = Me.MainImage
        Me.NoBtn.Parent = Me.MainImage
        Me.YesBtn.Parent = Me.MainImage

        Me.ckb_messageNextShow.Parent = MainImage
        ' Only the buttons that the caller asked for, and the check box where it asked for one.
        Me.OkBtn.Visible = Me.ShowOK
        Me.CancelBtn.Visible = Me.ShowCanel
        Me.NoBtn.Visible = Me.ShowNO
        Me.YesBtn.Visible = Me.ShowYes
        Me.ckb_messageNextShow.Visible = Me.ShowCheckBox
        Me.HintImageA.BackColor = Color.Transparent
        Me.HintImageB.BackColor = Color.Transparent
        Me.HintImageC.BackColor = Color.Transparent
        Me.HintImageA.Parent = Me.MainImage
        Me.HintImageB.Parent = Me.MainImage
        Me.HintImageC.Parent = Me.MainImage

        textBoxTitle.Parent = Me.MainImage
        flpMessage.Parent = Me.MainImage

        ' Keeps the message text in front and the image behind every other control.
        Me.textBoxMessage.BringToFront()
        Me.MainImage.SendToBack()
    End Sub

    Private Sub NoBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NoBtn.Click
        Me.DialogResult = DialogResult.No
        Me.Close()
    End Sub

    Private Sub OkBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OkBtn.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Starting from the zero opacity set in DefWndProc, two ticks give 0.5 and then 1. The second
    ''' tick stops the timer. Both values are exact, so the equality test succeeds.
    ''' </summary>
    Private Sub StartTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles StartTimer.Tick
        Me.Opacity += 0.5
        If (Me.Opacity = 1) Then
            TryCast(sender, Timer).Enabled = False

            If (Me.InitFrist) Then
                Me.InitFrist = False
            End If
        End If
    End Sub

    Private Sub YesBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles YesBtn.Click
        Me.DialogResult = DialogResult.Yes
        Me.Close()
    End Sub

    ''' <summary>
    ''' Has only shared members. The private constructor stops any instances from being created.
    ''' </summary>
    Public NotInheritable Class MsgBox
        Private Shared showmsgfrm As ShowMessage

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Creates the shared form on first use. A later Show call can replace that form with a new
        ''' one.
        ''' </summary>
        Public Shared Function GetBox() As ShowMessage
            If showmsgfrm Is Nothing Then
                showmsgfrm = New ShowMessage
            End If
            Return showmsgfrm
        End Function

        Public Shared Overloads Function Show(ByVal MessageTitle As String, ByVal MessageBody As String, ByVal pictype As PicType, ByVal messageboxbutton As MessageBoxButtons, Optional ByVal isShowCheckBox As Boolean = False) As DialogResult
            ' Disposes the previous form only when it is no longer shown. A new form is created on
            ' every call either way.
            If showmsgfrm IsNot Nothing AndAlso Not showmsgfrm.Visible Then
                showmsgfrm.Dispose()
            End If
            showmsgfrm = New ShowMessage
            showmsgfrm.ShowCheckBox = isShowCheckBox
            showmsgfrm.textBoxTitle.Text = MessageTitle
            showmsgfrm.textBoxMessage.Text = MessageBody
            showmsgfrm._messageboxbuttons = messageboxbutton
            showmsgfrm._pictype = pictype
            ' Seeds the check box from the shared state before the form loads.
            showmsgfrm.ckb_messageNextShow.Checked = ShowMessage.IsChecked
            ' Blocks until a button handler or any other close sets DialogResult. The check box is
            ' then read back and that result is returned.
            showmsgfrm.ShowDialog()
            ShowMessage.IsChecked = showmsgfrm.ckb_messageNextShow.Checked
            Return showmsgfrm.DialogResult
        End Function
    End Class
End Class
End Namespace
