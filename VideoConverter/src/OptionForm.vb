' Provides the options dialog for skin, language, snapshot folder and picture format, with two tab
' buttons that switch between a general panel and a format panel. The constructor skins the form
' and gets the buttons ready. Load fills the choices from the stored settings. OK applies a
' changed skin or language to both this form and the main form, then saves every option. The title
' label stays centred on the background image through handlers that are attached during Load.
Imports VideoConverter.FormStyleFunc
Imports VideoConverter.UConut

Namespace VideoConverter
Public Class OptionForm

    Sub New(ByVal sender As MainForm)

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        main = sender

        ' The form is skinned before the controls are moved onto the background image below, so
        ' the image it uses is already in place.
        LoadSkinInfo(Me)

        TitleLab.Parent = MainImgae
        GeneralPan.Parent = MainImgae
        FormatPan.Parent = MainImgae


        '更改按钮图片        
        FormatBtn.MouMouseOn = FormatBtn.MouNormal
        FormatBtn.MouMouseDown = FormatBtn.MouNormal
        FormatBtn.MouDisabled = FormatBtn.MouNormal

        GeneralBtn.MouMouseOn = GeneralBtn.MouNormal
        GeneralBtn.MouMouseDown = GeneralBtn.MouNormal
        GeneralBtn.MouDisabled = GeneralBtn.MouNormal

    End Sub


    ''' <summary>
    ''' The owning main window, passed in by the constructor, so that OK can reskin it along with
    ''' this dialog.
    ''' </summary>
    Dim main As MainForm

    Private Sub CancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ChangPathBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangPathBtn.Click

        ' Starts the folder browser at the current path when one is set.
        If PicPathTextBox.Text <> "" Then
            SelectPathDialog.SelectedPath = PicPathTextBox.Text
        End If

        If SelectPathDialog.ShowDialog = DialogResult.OK Then

            PicPathTextBox.Text = SelectPathDialog.SelectedPath

        End If

    End Sub

    Private Sub ExitBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitBtn.Click
        Me.Close()
    End Sub

    Private Sub FormatBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormatBtn.Click

        ' The copy is taken before GeneralBtn's image is overwritten, so it keeps GeneralBtn's old
        ' picture to hand to FormatBtn; the two tabs swap images, and the active tab is disabled
        ' so it cannot be clicked again.
        Dim newImg As Bitmap

        newImg = New Bitmap(GeneralBtn.MouNormal)

        GeneralBtn.MouNormal = FormatBtn.MouNormal
        GeneralBtn.MouMouseOn = FormatBtn.MouNormal
        GeneralBtn.MouMouseDown = FormatBtn.MouNormal
        GeneralBtn.MouDisabled = FormatBtn.MouNormal
        GeneralBtn.Enabled = True

        FormatBtn.MouNormal = newImg
        FormatBtn.MouMouseOn = newImg
        FormatBtn.MouMouseDown = newImg
        FormatBtn.MouDisabled = newImg
        FormatBtn.Enabled = False

        GeneralPan.Visible = False
        FormatPan.Visible = True


    End Sub

    Private Sub GeneralBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GeneralBtn.Click

        Dim newImg As Bitmap

        ' Mirror of FormatBtn_Click: copy first, then swap, then disable the now active General
        ' tab.
        newImg = New Bitmap(FormatBtn.MouNormal)

        FormatBtn.MouNormal = GeneralBtn.MouNormal
        FormatBtn.MouMouseOn = GeneralBtn.MouNormal
        FormatBtn.MouMouseDown = GeneralBtn.MouNormal
        FormatBtn.MouDisabled = GeneralBtn.MouNormal
        FormatBtn.Enabled = True

        GeneralBtn.MouNormal = newImg
        GeneralBtn.MouMouseOn = newImg
        GeneralBtn.MouMouseDown = newImg
        GeneralBtn.MouDisabled = newImg
        GeneralBtn.Enabled = False

        FormatPan.Visible = False
        GeneralPan.Visible = True

    End Sub

#Region " 窗体移动 "

    Private Sub MainImgae_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MainImgae.MouseDown, TitleLab.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then

            ' Releasing capture and then posting WM_SYSCOMMAND with the move-by-caption code lets
            ' a left drag on the image or title move the window.
            ReleaseCapture()

            SendMessage(Me.Handle, &H112, &HF012, 0)

        End If
    End Sub


#End Region


#Region " 支持换肤 "

    Private Sub OkBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkBtn.Click

        '换肤
        If AppInfo.SysSetInfo.SysUserSetInfo.SinkArr(Skin_Com.SelectedIndex) <> AppInfo.SysSetInfo.SysUserSetInfo.Options.SkinStr _
            OrElse AppInfo.SysSetInfo.SysUserSetInfo.LangArr(Lang_Com.SelectedIndex) <> AppInfo.SysSetInfo.SysUserSetInfo.Options.LangStr Then

            Dim SkinStr As String = AppInfo.SysSetInfo.SysUserSetInfo.SinkArr(Skin_Com.SelectedIndex)
            Dim LangStr As String = AppInfo.SysSetInfo.SysUserSetInfo.LangArr(Lang_Com.SelectedIndex)
            ElementObject.StartSetSkin(Me, SkinStr, LangStr)
            ElementObject.StartSetSkin(main, SkinStr, LangStr)

        End If

        '存储设置
        AppInfo.SysSetInfo.SysUserSetInfo.Options.SkinStr = Skin_Com.Text
        AppInfo.SysSetInfo.SysUserSetInfo.Options.LangStr = AppInfo.SysSetInfo.SysUserSetInfo.LangArr(Lang_Com.SelectedIndex)
        AppInfo.SysSetInfo.SysUserSetInfo.Options.SnapShotDir = PicPathTextBox.Text
        AppInfo.SysSetInfo.SysUserSetInfo.Options.PicFormat = Format_Com.Text
        AppInfo.SysSetInfo.SaveSteup()

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    '载入窗体时加载语言和皮肤选择控件内容
    Private Sub OptionForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '皮肤列表
        For Each Caption As String In AppInfo.SysSetInfo.SysUserSetInfo.SkinArrCaption
            Skin_Com.Items.Add(Caption)
        Next
        '语言列表
        For Each Caption As String In AppInfo.SysSetInfo.SysUserSetInfo.LangArrCaption
            Lang_Com.Items.Add(Caption)
        Next
        '当前皮肤
        Skin_Com.SelectedIndex = Skin_Com.Items.IndexOf(AppInfo.SysSetInfo.SysUserSetInfo.Options.SkinStr)


        '语言
        Dim SinkIndex As Integer = 0
        ' Linear search over LangArr; the resulting position selects the caption at the same
        ' index, so LangArrCaption must follow LangArr's order. For example, LangArr {"en","zh"}
        ' with LangStr "zh" gives Index 1, the second caption, while no match leaves Index at -1.
        Dim Index As Integer = -1
        For Each LangName As String In AppInfo.SysSetInfo.SysUserSetInfo.LangArr
            If LangName = AppInfo.SysSetInfo.SysUserSetInfo.Options.LangStr Then Index = SinkIndex : Exit For
            SinkIndex += 1
        Next
        Lang_Com.SelectedIndex = Index

        '设置图片存储位置
        PicPathTextBox.Text = AppInfo.SysSetInfo.SysUserSetInfo.Options.SnapShotDir

        '图片格式
        Format_Com.SelectedIndex = Format_Com.Items.IndexOf(AppInfo.SysSetInfo.SysUserSetInfo.Options.PicFormat.ToLower)

        ' These are attached after the constructor has made MainImgae the parent, so a change to
        ' the text, font, size or parent size re-centres the title.
        AddHandler TitleLab.TextChanged, AddressOf TitleLab_TextChanged
        AddHandler TitleLab.ParentChanged, AddressOf TitleLab_ParentChanged
        AddHandler TitleLab.Parent.SizeChanged, AddressOf TitleLab_TextChanged
        AddHandler TitleLab.FontChanged, AddressOf TitleLab_TextChanged
        AddHandler TitleLab.SizeChanged, AddressOf TitleLab_TextChanged

    End Sub

    Private Sub TitleLab_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        SetLabelCenterInControl(TitleLab, MainImgae)
    End Sub

    Private Sub TitleLab_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Subscribes to the new parent's resizes; the old parent's handler is not removed here.
        AddHandler TitleLab.Parent.SizeChanged, AddressOf TitleLab_TextChanged
        SetLabelCenterInControl(TitleLab, MainImgae)
    End Sub

#End Region

    Private Sub OpenPicPathBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenPicPathBtn.Click
        ' Explorer is started only for a non-empty path that exists as a directory.
        If PicPathTextBox.Text = "" OrElse Not System.IO.Directory.Exists(PicPathTextBox.Text) Then Exit Sub

        System.Diagnostics.Process.Start("explorer.exe", PicPathTextBox.Text)
    End Sub

End Class
End Namespace
