' Checks how ProfileManager reads profile XML files and how ProfileBox sorts items into panels,
' using the runtime data installed into the program folder. Each test instance reinstalls that
' data and recreates an empty temp folder, so files one test writes never reach another test's
' profile scan. LoadedManager loads icons, then groups, then the profiles of a given folder,
' asserting each step reports success; it serves both the shipped profile folder and the temp
' folder.
Imports System.Xml
Imports VideoConverter.ProFile.Controls

Public Class ProfileTests
    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "vb-profiles")

    Public Sub New()
        ProgramFolder.InstallRuntimeData()
        If Directory.Exists(_dir) Then Directory.Delete(_dir, True)
        Directory.CreateDirectory(_dir)
    End Sub

    Private Function LoadedManager(ByVal profileFolder As String) As ProfileManager
        Dim manager As New ProfileManager()
        Assert.True(manager.InitImage(PathOf("skins/ProfileIcons.xml")))
        Assert.True(manager.InitGroup(PathOf("Group.xml")))
        Assert.True(manager.InitInfo(profileFolder))
        Return manager
    End Function

    <Fact>
    Public Sub ProfileFile_FillsTheProfileAndItsOptions()
        Dim mp4 As ProfileInfo = LoadedManager(PathOf("profile")).GetProfileInfo(121)
        Assert.Equal({"mp4", "mp4", "mp4"}, {mp4.Format, mp4.ExtName, mp4.IconName})
        Assert.Equal(1, mp4.GroupID)
        Assert.Equal(New Size(1920, 1080), mp4.MaxResolution)
        ' CusConfigList holds the profile's options; the vcodec entry must carry two list items in
        ' file order, the first named H.264.
        Dim codecs As TagConfigItem = mp4.CusConfigList.Find(Function(c) c.name = "vcodec")
        Assert.Equal("0", codecs.defaultValue)
        Assert.Equal({"libx264", "mpeg4"}, codecs.ListItems.Select(Function(i) i.StrValue).ToArray())
        Assert.Equal("H.264", codecs.ListItems(0).StrName)
    End Sub

    <Fact>
    Public Sub MainNode_KeepsEnglishTexts_AndABadNumberSkipsTheFile()
        Dim doc As New XmlDocument()
        ' Two DisplayName elements, German first and English second: the English text must be kept
        ' although it comes later, and the MinResolution text 320x240 must become Size(320, 240).
        doc.LoadXml("<Main><DisplayName lang=""German"">MP4-Video</DisplayName><DisplayName lang=""English"">MP4 Video</DisplayName><Id>7</Id><MinResolution>320x240</MinResolution></Main>")
        Dim info As New ProfileInfo()
        Call New ProfileManager().GetProfileInfo(doc.DocumentElement.ChildNodes, info)
        Assert.Equal("MP4 Video", info.DisplayName)
        Assert.Equal(7, info.Id)
        Assert.Equal(New Size(320, 240), info.MinResolution)

        File.Copy(PathOf("profile/MP3.xml"), Path.Combine(_dir, "MP3.xml"))
        ' One AVI copy gets a GroupID of "one", which is not a number, and another names the icon
        ' "none"; with MP3 copied unchanged, the display list must hold Id 201 alone.
        File.WriteAllText(Path.Combine(_dir, "Bad.xml"), File.ReadAllText(PathOf("profile/AVI.xml")).Replace("<GroupID>1</GroupID>", "<GroupID>one</GroupID>"))
        File.WriteAllText(Path.Combine(_dir, "NoIcon.xml"), File.ReadAllText(PathOf("profile/AVI.xml")).Replace("<IconName>avi</IconName>", "<IconName>none</IconName>"))
        Assert.Equal({201}, LoadedManager(_dir).ProfileInfos_Display.Select(Function(p) p.Id).ToArray())
    End Sub

    <Fact>
    Public Sub GroupTypes_FormatAndVirtualDevice_LandInTheFormatAndDevicePanels()
        Using box As New ProfileBox()
            ' Format item 1 should make a format group and VirtualDevice item 3 only a device
            ' group; the SubItem is added under group 1, so GetGroupItems(1) returns just that
            ' item.
            box.AddItem(New ProfileBoxItem With {.Type = ItemType.Format, .ID = 1})
            box.AddItem(New ProfileBoxItem With {.Type = ItemType.VirtualDevice, .ID = 3})
            box.AddItem(New ProfileBoxItem With {.Type = ItemType.SubItem, .ID = 121, .GroupID = 1}, 1)
            Assert.NotNull(box.GetItem(ItemType.FormatGroup, 1))
            Assert.Null(box.GetItem(ItemType.FormatGroup, 3))
            Assert.NotNull(box.GetItem(ItemType.DeviceGroup, 3))
            Assert.Equal(121, box.GetGroupItems(1).Single().ID)
        End Using
    End Sub
End Class
