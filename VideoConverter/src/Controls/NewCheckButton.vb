Namespace VideoConverter.Controls
''' <summary>
''' A CheckBox drawn with skin images: the Yes set while checked, the No set while not, each for
''' the normal, mouse-over, pressed and disabled states, with the text to the right. Without
''' images it draws as a plain CheckBox.
''' </summary>
Public Class NewCheckButton
    Inherits CheckBox

    Public Sub New()
    End Sub

    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        container.Add(Me)
    End Sub

    Public Property YesBtnNormal As Bitmap
    Public Property YesBtnMouseOn As Bitmap
    Public Property YesBtnMouseDown As Bitmap
    Public Property YesBtnDisabled As Bitmap
    Public Property NoBtnNormal As Bitmap
    Public Property NoBtnMouseOn As Bitmap
    Public Property NoBtnMouseDown As Bitmap
    Public Property NoBtnDisabled As Bitmap

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim states As Bitmap() = If(Checked, {YesBtnNormal, YesBtnMouseOn, YesBtnMouseDown, YesBtnDisabled}, {NoBtnNormal, NoBtnMouseOn, NoBtnMouseDown, NoBtnDisabled})
        Dim image As Bitmap = ImageCheckPainter.Pick(states, Me)
        If image Is Nothing Then
            MyBase.OnPaint(e)
        Else
            OnPaintBackground(e)
            ImageCheckPainter.Draw(Me, e.Graphics, image)
        End If
    End Sub
End Class

''' <summary>
''' Drawing shared by the image check and radio buttons.
''' </summary>
Friend NotInheritable Class ImageCheckPainter
    Private Sub New()
    End Sub

    ''' <summary>
    ''' The image of states (normal, mouse-on, mouse-down, disabled) for the button's state,
    ''' falling back to the normal one; Nothing when the set has no image. The button repaints as
    ''' the mouse enters, leaves, presses and releases it.
    ''' </summary>
    Friend Shared Function Pick(ByVal states As Bitmap(), ByVal button As ButtonBase) As Bitmap
        Dim mouseOn As Boolean = button.ClientRectangle.Contains(button.PointToClient(Control.MousePosition))
        Dim mouseDown As Boolean = mouseOn AndAlso Control.MouseButtons = MouseButtons.Left
        Dim image As Bitmap = If(Not button.Enabled, states(3), If(mouseDown, states(2), If(mouseOn, states(1), states(0))))
        Return If(image, states(0))
    End Function

    Friend Shared Sub Draw(ByVal button As ButtonBase, ByVal g As Graphics, ByVal image As Bitmap)
        g.DrawImage(image, 0, (button.Height - image.Height) \ 2, image.Width, image.Height)
        Dim textBounds As New Rectangle(image.Width + 3, 0, Math.Max(0, button.Width - image.Width - 3), button.Height)
        TextRenderer.DrawText(g, button.Text, button.Font, textBounds, If(button.Enabled, button.ForeColor, SystemColors.GrayText), TextFormatFlags.Left Or TextFormatFlags.VerticalCenter)
    End Sub
End Class
End Namespace
