''' <summary>
''' Checks loading and saving of the user settings, language files and skin folders. Each test
''' starts from cleared runtime data holding one Tester language file and no settings file, so
''' LoadSysSetInfo falls back to defaults unless a test writes that file first. Setting
''' SysUserSetInfo to Nothing before a load makes the load build it anew, and ExitApp writes the
''' settings file that the next load reads back. Parallel test runs are off for the assembly, since
''' these tests share the program folder and the settings file.
''' </summary>
Public Class SettingsTests
    Private ReadOnly _settingsFile As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), ReleaseInfo.CompanyName, ReleaseInfo.ProductName, "VideoSetting.bin")

    Public Sub New()
        ClearRuntimeData()
        ' The list is read from "lang" and each file opened from "Lang", one folder here.
        File.WriteAllLines(PathOf("Lang/Tester.Lan"), {"LangName=Tester Language", "SkinName_Default=Tester Skin"})
        File.Delete(_settingsFile)
    End Sub

    <Fact>
    Public Sub LoadSysSetInfo_ReadsLanguagesAndSkins_AndChangesSurviveExit()
        SysSetInfo.SysUserSetInfo = Nothing
        SysSetInfo.LoadSysSetInfo()
        Assert.Equal("Default", SysSetInfo.SysUserSetInfo.Options.SkinStr)
        Assert.Equal(ReleaseInfo.DefaultProfileID, SysSetInfo.SysUserSetInfo.VideTypeId)
        Assert.Contains("Default", SysSetInfo.SysUserSetInfo.SinkArr)
        ' The language name is the file name Tester.Lan without its extension; its captions come
        ' from the LangName and SkinName_Default keys, and the skin caption is read at that same
        ' index.
        Dim i As Integer = Array.IndexOf(SysSetInfo.SysUserSetInfo.LangArr, "Tester")
        Assert.Equal("Tester Language", SysSetInfo.SysUserSetInfo.LangArrCaption(i))
        Assert.Equal("Tester Skin", SysSetInfo.SysUserSetInfo.SkinArrCaption(i))

        SysSetInfo.SysUserSetInfo.Options.PicFormat = "png"
        SysSetInfo.SysUserSetInfo.IsMergeFiles = True
        SysSetInfo.ExitApp()
        SysSetInfo.SysUserSetInfo = Nothing
        SysSetInfo.LoadSysSetInfo()
        Assert.Equal("png", SysSetInfo.SysUserSetInfo.Options.PicFormat)
        Assert.True(SysSetInfo.SysUserSetInfo.IsMergeFiles)
    End Sub

    <Fact>
    Public Sub UnreadableSettingsFile_IsDeleted_AndDefaultsApply()
        Directory.CreateDirectory(Path.GetDirectoryName(_settingsFile))
        ' Text that cannot be read as settings must be deleted rather than raise, and the defaults
        ' then apply: jpg pictures and the default profile as the only recent entry.
        File.WriteAllText(_settingsFile, "not a settings file")
        SysSetInfo.SysUserSetInfo = Nothing
        SysSetInfo.LoadSysSetInfo()
        Assert.False(File.Exists(_settingsFile))
        Assert.Equal("jpg", SysSetInfo.SysUserSetInfo.Options.PicFormat)
        Assert.Equal({ReleaseInfo.DefaultProfileID}, SysSetInfo.SysUserSetInfo.RecentList.ToArray())
    End Sub

    <Fact>
    Public Sub MissingSkinsFolder_StopsTheLoad()
        Dim skins As String = PathOf("skins")
        Dim aside As String = PathOf("skins.aside")
        Directory.Move(skins, aside)
        Try
            Assert.Throws(Of DirectoryNotFoundException)(Sub() SysSetInfo.LoadSysSetInfo())
        Finally
            Directory.Move(aside, skins)
        End Try
    End Sub

    <Fact>
    Public Sub LanguageFile_KeysAndValues()
        Dim file As String = Path.GetTempFileName()
        ' The comment line still counts toward indexes, so the caption key sits at 1 and "empty"
        ' at 2; keys match without regard to case, the value is split at the first equals sign
        ' only, and a second load replaces the first file's lines.
        IO.File.WriteAllLines(file, {"; comment", "MainForm.Title.Caption=Video = Converter", "empty="})
        Dim list As New StringList
        list.LoadFromFile(file)
        Assert.Equal(1, list.IndexOf("mainform.title.caption"))
        Assert.Equal("Video = Converter", list.GetValue("MainForm.Title.Caption"))
        Assert.Equal(2, list.IndexOf("empty"))
        Assert.Equal(-1, list.IndexOf("; comment"))
        Assert.Equal(String.Empty, list.GetValue("missing"))
        IO.File.WriteAllLines(file, {"other=1"})
        list.LoadFromFile(file)
        Assert.Equal(-1, list.IndexOf("empty"))
    End Sub
End Class
