' Shows a form drawn from a GIF chosen by the current skin and the form's Name, sizes the form to
' that picture, and lets a left drag on it move the window.
Namespace VideoConverter
Partial Public Class FrmProcess

    Public Sub New()

        InitializeComponent()

        ' A missing skin file makes Image.FromFile throw.
        picMain.Image = Image.FromFile((Application.StartupPath & "\skins\" & AppInfo.SysSetInfo.SysUserSetInfo.Options.SkinStr & "\" & Name & ".gif").Replace("\"c, IO.Path.DirectorySeparatorChar))
        picMain.Location = New Point(0, 0)
        Width = picMain.Width
        Height = picMain.Height
        FormStyleFunc.CarentRgn(Me)

    End Sub

    Private Sub picMain_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picMain.MouseDown
        If (e.Button = MouseButtons.Left) Then
            UConut.ReleaseCapture()
            UConut.SendMessage(Me.Handle, &H112&, &HF012&, 0)
        End If
    End Sub

End Class
End Namespace
