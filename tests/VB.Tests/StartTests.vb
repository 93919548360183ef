Imports Microsoft.Win32
Imports VideoConverter.Controls
Imports VideoConverter.Convercer

''' <summary>
''' The start of the VB program, run as Sub Main runs it, with a user session that dismisses the
''' register dialog, reads the main window once the profiles are in, closes it and answers Yes to
''' the quit question.
''' </summary>
Public Class StartTests
    Private ReadOnly _settingsFile As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), ReleaseInfo.CompanyName, ReleaseInfo.ProductName, "VideoSetting.bin")

    Public Sub New()
        ProgramFolder.InstallRuntimeData()
        Registry.CurrentUser.DeleteSubKeyTree(ReleaseInfo.KeyPath, False)
        File.Delete(_settingsFile)
        SysSetInfo.LoadSucess = False
    End Sub

    <Fact>
    Public Sub Main_OpensMainFormUnregistered_WithTheProfileGroups_AndSavesOnClose()
        Dim session As New UserSession()
        Dim title As String = Nothing
        session.Run(Function()
                        If Not session.RegisterShown Then Return False
                        title = session.Main.Controls.Find("TitleLab", True)(0).Text
                        Return True
                    End Function)

        Assert.True(session.RegisterShown)
        Assert.Equal(1, SysSetInfo.SysUserSetInfo.IsRegist)
        Assert.Equal("Drabeto Total Video Converter - Unregistered", title)
        Dim profiles As ProFile.Controls.ProfileManager = ConverterManager.ConvertProFile
        Assert.Equal({"Recent", "Video", "Audio", "Mobile"}, profiles.AllGroups.Select(Function(g) g.title).ToArray())
        Assert.Equal({"AVI Video", "MP4 Video"}, profiles.GetProfileInfos(1).Select(Function(p) p.DisplayName).OrderBy(Function(n) n).ToArray())
        Assert.Equal("mp4", profiles.GetProfileInfo(ReleaseInfo.DefaultProfileID).ExtName)
        Assert.True(File.Exists(_settingsFile))
        ' Left to Mono's finalizers at exit, its double buffers would be freed on their thread.
        Assert.True(DirectCast(GetType(ProFile.Controls.ProfileManager).GetField("_profileTool", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(profiles), Control).IsDisposed)
    End Sub

    <Fact>
    Public Sub SkinnedDialog_TakesItsTextsFromTheLanguageFile()
        SysSetInfo.LoadSysSetInfo()
        Using dialog As New Regist()
            Assert.Equal("Register", DirectCast(dialog.Controls.Find("RegistNowBtn", True)(0), XuImageButton).Caption)
            Assert.Equal("License email:", dialog.Controls.Find("LicensedEMail_Label", True)(0).Text)
            Assert.Equal(New Size(558, 378), dialog.Size)
        End Using
    End Sub

    <Fact>
    Public Sub ConversionStateMessage_ReachesTheListItem()
        SysSetInfo.LoadSysSetInfo()
        Using item As New CustContrls.PlayListItem()
            FuncDLL.SendMessage(item.Handle, CustContrls.PlayListItem.MSG_CONVERTER_CHANGE, ConvertStates.FORBIDDEN, IntPtr.Zero)
            Assert.Equal(ConvertStates.FORBIDDEN, item.ConvertState)
        End Using
    End Sub
End Class
