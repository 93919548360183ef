Namespace VideoConverter
Public Class About

    Inherits System.Windows.Forms.Form
#Region " Windows 窗体设计器生成的代码 "

    ''' <summary>
    ''' DoubleBuffered is set after InitializeComponent so the form paints into an off-screen
    ''' buffer, which cuts flicker while the fade-in timer changes opacity.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

        Me.DoubleBuffered = True
    End Sub

#End Region

    Private Sub About_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

    End Sub

    Private Sub ExitBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitBtn.Click
        Close()
    End Sub


    Private Sub FAboutForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The skin is applied before the labels are filled and re-parented, so the steps below act
        ' on the already-styled controls.
        FormStyleFunc.LoadSkinInfo(Me)
        Me.VersionLable.Text = "Version " + AppInfo.ReleaseInfo.Version
        Me.BuildLabel.Text = "(" + AppInfo.ReleaseInfo.CreateTime + ")"
        Me.SupportUrl.Text = AppInfo.ReleaseInfo.SupportURL
        Me.HomePageUrl.Text = AppInfo.ReleaseInfo.ProductPage

        ' Each control becomes a child of MainImage, so it draws over the picture and its Location
        ' is measured from MainImage's corner rather than the form's.
        ExitBtn.Parent = MainImage
        ExitBtn.ShowCaption = False
        TitleLab.Parent = MainImage
        SupportLab.Parent = MainImage
        SupportUrl.Parent = MainImage
        HomepageLab.Parent = MainImage
        HomePageUrl.Parent = MainImage
        VersionLable.Parent = MainImage
        BuildLabel.Parent = MainImage
        MessageLab.Parent = MainImage


        ' SendToBack keeps the image below the form's other direct children.
        MainImage.SendToBack()
    End Sub

    Private Sub HomePageUrl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HomePageUrl.Click
        ' A "#from=" fragment carrying LinkID is added only when LinkID is non-empty; ProductPage
        ' "p" with LinkID "x" opens "p#from=x".
        If (AppInfo.ReleaseInfo.LinkID <> "") Then
            ' Internet Explorer is started by name rather than through the default browser.
            Process.Start("Iexplore.exe", AppInfo.ReleaseInfo.ProductPage & "#from=" & AppInfo.ReleaseInfo.LinkID)
        Else
            Process.Start("Iexplore.exe", AppInfo.ReleaseInfo.ProductPage)
        End If
    End Sub

    Private Sub SupportUrl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SupportUrl.Click
        If (AppInfo.ReleaseInfo.LinkID <> "") Then
            Process.Start("Iexplore.exe", AppInfo.ReleaseInfo.SupportURL & "#from=" & AppInfo.ReleaseInfo.LinkID)
        Else
            Process.Start("Iexplore.exe", AppInfo.ReleaseInfo.SupportURL)
        End If
    End Sub



    Private Const WM_SIZE = 5

    Protected Overrides Sub DefWndProc(ByRef m As System.Windows.Forms.Message)
        If (m.Msg = WM_SIZE) Then
            ' A WPARAM of 0 is SIZE_RESTORED, so each restore hides the form and lets timer1 fade
            ' it back in.
            If (m.WParam.ToInt32() = 0) Then
                Me.Opacity = 0
                timer1.Enabled = True
            End If
        End If
        MyBase.DefWndProc(m)
    End Sub

    Private Sub StartTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles timer1.Tick
        ' Starting from 0, two ticks reach 0.5 and then 1.0, at which point the timer stops
        ' itself.
        Me.Opacity += 0.5
        If Me.Opacity >= 1.0 Then
            TryCast(sender, Timer).Enabled = False
        End If
    End Sub

    Private Sub MainImage_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MainImage.MouseDown, TitleLab.MouseDown
        If (e.Button = Windows.Forms.MouseButtons.Left) Then

            ' Releasing capture and then sending WM_SYSCOMMAND with &HF012 starts the system move
            ' loop, so dragging the image or title moves the borderless window.
            UConut.ReleaseCapture()
            UConut.SendMessage(Me.Handle, &H112, &HF012, 0)

        End If
    End Sub
End Class
End Namespace
