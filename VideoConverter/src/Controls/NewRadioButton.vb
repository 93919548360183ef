Namespace VideoConverter.Controls
''' <summary>
''' A RadioButton drawn with skin images, like NewCheckButton: the Yes set while checked, the No
''' set while not. Without images it draws as a plain RadioButton.
''' </summary>
Public Class NewRadioButton
    Inherits RadioButton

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
End Namespace
