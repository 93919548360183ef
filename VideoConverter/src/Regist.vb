' Registration dialog. It paints its controls over a skinned background image and shows the
' license fields only for the "Std" version type. It stays fully transparent until StartTimer
' fires after each show or restore. It passes the entered email and code to RegistInfo.Regist and
' then reads SysSetInfo.SysUserSetInfo.IsRegist to report the outcome. The window can be dragged
' by its background image or its title label.
Imports System.Windows.Forms
Imports ShowMessage
Imports AppInfo
Imports VideoConverter.Controls

Namespace VideoConverter
Public Class Regist

#Region "Constructor"

    Public Sub New()
        InitializeComponent()
        ' Starts invisible so the skin loads without flicker; StartTimer_Tick sets opacity back to
        ' 1.
        Me.Opacity = 0
        FormStyleFunc.LoadSkinInfo(Me)
        MainImage.ImeMode = ImeMode.Inherit

    End Sub

#End Region

#Region "Form Event "

    Private Sub Regist_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Reparenting each control onto MainImage makes transparent backgrounds blend with the
        ' image rather than the form.
        ExitBtn.Parent = Me.MainImage
        ExitBtn.ShowCaption = False
        TitleLab.Parent = Me.MainImage
        MessageLab1.Parent = Me.MainImage
        MessageLab3.Parent = Me.MainImage
        MessageLab4.Parent = Me.MainImage
        MessageLab2.Parent = Me.MainImage
        LicensedEMail_Label.Parent = Me.MainImage
        RegistrationCode_Label.Parent = Me.MainImage
        FreeTrail_Btn.Parent = Me.MainImage
        BuyNow_Btn.Parent = Me.MainImage
        RegistNowBtn.Parent = Me.MainImage
        MainImage.SendToBack()

        ' For any other version type, these controls keep the visibility set at design time.
        If (ReleaseInfo.VersionType.Equals("Std")) Then
            LicensedEMail_Label.Visible = True
            RegistrationCode_Label.Visible = True
            txtLicensedMail.Visible = True
            txtRegistrationCode.Visible = True
            FreeTrail_Btn.Visible = True
            BuyNow_Btn.Visible = True
        End If
        
    End Sub

    Private Sub StartTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartTimer.Tick
        Me.Opacity = 1
        ' Stopping the timer makes the reveal happen once per show; DefWndProc re-enables it.
        Me.StartTimer.Stop()
    End Sub

    Private Sub BuyNow_Btn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BuyNow_Btn.Click
        System.Diagnostics.Process.Start("iexplore.exe", BuyInfo.getBuyNowUrl(ReleaseInfo.IsRegnow))
    End Sub

    Private Sub ExitBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitBtn.Click
        Me.Close()
    End Sub

    Private Sub FreeTrail_Btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FreeTrail_Btn.Click
        Me.Close()
    End Sub

    Protected Overrides Sub DefWndProc(ByRef m As System.Windows.Forms.Message)

        ' Message 5 is WM_SIZE, and wParam 0 is SIZE_RESTORED; a restore hides the form again
        ' until the timer tick. Other size messages are not passed to the base class.
        If m.Msg = 5 Then

            If (m.WParam.ToInt32() = 0) Then
                Me.Opacity = 0
                Me.StartTimer.Enabled = True
            End If

        Else
            MyBase.DefWndProc(m)
        End If
    End Sub

    Private Sub Register_Btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RegistNowBtn.Click

        Dim msgStr As String = String.Empty

        ' The check uses untrimmed text, so whitespace-only input passes here and reaches Regist
        ' as an empty string after Trim.
        If (String.IsNullOrEmpty(txtLicensedMail.Text)) Then
            msgStr = "Enter your License Email."
        ElseIf (String.IsNullOrEmpty(txtRegistrationCode.Text)) Then
            msgStr = "Enter your License Code."
        Else

            RegistInfo.Regist(txtLicensedMail.Text.Trim(), txtRegistrationCode.Text.Trim())

            ' A value of 0 is treated as success; setting DialogResult closes a dialog opened with
            ' ShowDialog.
            If (SysSetInfo.SysUserSetInfo.IsRegist = 0) Then
                msgStr = "Register successfully."
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Else
                msgStr = "Register failure."
            End If
        End If
        ShowMessage.MsgBox.Show("Information", msgStr, ShowMessage.PicType.[error], System.Windows.Forms.MessageBoxButtons.OK, False)

    End Sub

    Private Sub MainImage_MouseDown(ByVal sender As Object, _
                                    ByVal e As System.Windows.Forms.MouseEventArgs) _
                                    Handles MainImage.MouseDown, TitleLab.MouseDown
        If (e.Button = System.Windows.Forms.MouseButtons.Left) Then
            UConut.ReleaseCapture()
            ' After ReleaseCapture, this sends WM_SYSCOMMAND (274) with 61458 (SC_MOVE plus the
            ' caption hit-test). Windows then drags the form as if its title bar were held.
            UConut.SendMessage(Me.Handle, 274, 61458, 0)
        End If
    End Sub

#End Region

End Class
End Namespace
