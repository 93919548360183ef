' Loads conversion-profile data and skin resources, then shows it in a ProfileBox that pops up
' inside a ProfileToolStrip and reports which profile the user picked. Call InitControl first,
' because it creates the box and applies the skin files to it. Call InitImage next, because
' InitGroup and InitInfo keep only groups and profiles whose icon key is already in the image
' dictionaries. Each Init method copies what it kept into a display list, and SetProfileBoxItems
' builds the box from those lists. Show selects a profile and opens the popup, and closing the
' popup raises SelectedItemChanged with the chosen ProfileInfo.
Imports System.IO
Imports System.Xml

Namespace VideoConverter.ProFile.Controls
	Partial Public Class ProfileManager
		''' <summary>
		''' Created by InitControl, so every member that touches the box needs InitControl to have
		''' run first.
		''' </summary>
		Dim _profileBox As ProfileBox
		Dim _profileTool As ProfileToolStrip

		''' <summary>
		''' Group icons keyed by the slice Id from the "ProfileMenuIcons" graphic; InitGroup and
		''' AddGroupItems look up ProfileGroup.icon here.
		''' </summary>
		Dim _groupImages As New Dictionary(Of String, ImageInfo)
		''' <summary>
		''' Profile icons keyed by the slice Id from the "ProfileIcons" graphic; profiles are kept
		''' and drawn only when their IconName is a key here.
		''' </summary>
		Dim _itemImages As New Dictionary(Of String, ImageInfo)
		''' <summary>
		''' Every group accepted by InitGroup, sorted ascending by its sort value.
		''' </summary>
		Dim _profileGroup As New List(Of ProfileGroup)

		''' <summary>
		''' Group id that SetRecentItems looks up in the box to hold the recently used profiles.
		''' </summary>
		Public Const RecentId As Integer = 1000
		''' <summary>
		''' Groups that SetProfileBoxItems actually shows; starts as a copy of _profileGroup and can
		''' be replaced through ProfileGroup_Display.
		''' </summary>
		Dim _profileGroup_Display As New List(Of ProfileGroup)
		Dim _profileInfos As New List(Of ProfileInfo)

		Dim _profileInfos_Display As New List(Of ProfileInfo)

		Public Sub New()

		End Sub

		Public ReadOnly Property AllGroups() As List(Of ProfileGroup)
			Get
				Return _profileGroup
			End Get
		End Property

		Public ReadOnly Property ProfileBoxSize() As Size
			Get
				Return _profileBox.Size
			End Get
		End Property

		Public Event CustomizeButtonClick As EventHandler
		Public Event SelectedItemChanged As ProfileEventHandler

		Private Sub _profileBox_ClickSubItem(ByVal sender As Object, ByVal e As EventArgs)
			_profileTool.Close()
		End Sub

		Private Sub _profileBox_CustomButtonClick(ByVal sender As Object, ByVal e As EventArgs)
			RaiseEvent CustomizeButtonClick(sender, e)
		End Sub

		Private Sub _profileBox_SelectedSubItemChanged(ByVal sender As Object, ByVal e As EventArgs)
			If _profileTool.Visible Then
				_profileTool.Close()
			End If
		End Sub

		''' <summary>
		''' Fires when the popup closes. Info stays Nothing if no sub item is selected, and
		''' SelectedItemChanged is raised only when a handler is attached. The selection is cleared
		''' afterwards so the next Show starts from the item it selects itself.
		''' </summary>
		Private Sub _profileTool_Closed(ByVal sender As Object, ByVal e As EventArgs)
			If SelectedItemChangedEvent IsNot Nothing Then
				Dim vs As New ProfileEventArgs
				If _profileBox.SelectedSubItem IsNot Nothing Then
					vs.Info = TryCast(_profileBox.SelectedSubItem.Tag, ProfileInfo)
				End If
				RaiseEvent SelectedItemChanged(_profileBox, vs)
			End If

			_profileBox.SelectedGroup = Nothing
			_profileBox.SelectedSubItem = Nothing

		End Sub
		''' <summary>
		''' Type 2 becomes a VirtualDevice panel item and any other type a Format item. The icon
		''' lookup throws if the key is absent, so every group passed in must have its icon in
		''' _groupImages.
		''' </summary>
		Private Sub AddGroupItems(ByVal groups As ProfileGroup())

			For Each pGroup As ProfileGroup In groups
				Dim item As New ProfileBoxItem
				item.Type = If(pGroup.type = 2, ItemType.VirtualDevice, ItemType.Format)
				item.ID = pGroup.id
				item.ThumbnailsImage = _groupImages(pGroup.icon).Image
				item.Title = pGroup.title
				item.ShowDescription = False
				_profileBox.AddItem(item)
			Next

		End Sub

		''' <summary>
		''' Builds one selectable entry per profile under its GroupID. For example, DisplayName "MP4
		''' Video" and ExtName "mp4" give the title "MP4 Video(*.mp4)". Tag keeps the ProfileInfo so
		''' the Closed handler can return it.
		''' </summary>
		Private Sub AddSubItems(ByVal infos As ProfileInfo())

			For Each pInfo As ProfileInfo In infos
				Dim item As New ProfileBoxItem
				item.Type = ItemType.SubItem
				item.ID = pInfo.Id
				item.ThumbnailsImage = _itemImages(pInfo.IconName).Image
				item.Title = String.Format("{0}(*.{1})", pInfo.DisplayName, pInfo.ExtName)
				item.Description = pInfo.Description
				item.ShowDescription = True
				item.Tag = pInfo
				item.GroupID = pInfo.GroupID
				_profileBox.AddItem(item, pInfo.GroupID)
			Next

		End Sub

		''' <summary>
		''' Pairs the comma-separated names with the comma-separated values by position. itemvalue
		''' must have at least as many entries as listitem, or the index throws. Only values are
		''' trimmed, so "a, b" with "1, 2" gives names "a" and " b".
		''' </summary>
		Private Function GetItemListValue(ByVal listitem As String, ByVal itemvalue As String) As List(Of TListItem)
			Dim ls As New List(Of TListItem)()
			Dim itemLists As String() = listitem.Split(","c)
			Dim itemValues As String() = itemvalue.Split(","c)
			For i As Integer = 0 To itemLists.Length - 1
				Dim itemList As New TListItem With {.StrName = itemLists(i), .StrValue = itemValues(i).Trim()}
				ls.Add(itemList)
			Next
			Return ls
		End Function

		''' <summary>
		''' A ConfigItem is kept only when all five attributes are present; otherwise it is skipped
		''' silently. Label and Description are read only from their lang="English" children. If
		''' ListItem or ListValue occurs more than once, the last one wins.
		''' </summary>
		Private Function GetProfileConfigItems(ByVal xmlNodes As XmlNodeList) As List(Of TagConfigItem)
			Dim configlist As New List(Of TagConfigItem)()
			For Each node As XmlNode In xmlNodes
				Dim confing As New TagConfigItem

				Dim node_Name As XmlAttribute = node.Attributes("name")
				Dim node_Group As XmlAttribute = node.Attributes("group")
				Dim node_ReadyOnly As XmlAttribute = node.Attributes("readyOnly")
				Dim node_DisplayType As XmlAttribute = node.Attributes("displayType")
				Dim node_ValueType As XmlAttribute = node.Attributes("valueType")
				If node_Name IsNot Nothing AndAlso node_Group IsNot Nothing AndAlso node_ReadyOnly IsNot Nothing AndAlso node_DisplayType IsNot Nothing AndAlso node_ValueType IsNot Nothing Then
					confing.name = node_Name.Value
					confing.group = node_Group.Value
					confing.readyOnly = Convert.ToInt32(node_ReadyOnly.Value)
					confing.displayType = node_DisplayType.Value
					confing.valueType = node_ValueType.Value
					Dim ChildNodes As XmlNodeList = node.ChildNodes
					Dim listitem As String = String.Empty
					Dim itemvalue As String = String.Empty
					For Each childitem As XmlNode In ChildNodes
						' A child that is not an element, such as a comment, makes this cast
						' throw; InitInfo catches that and skips the whole file.
						Dim childelement As XmlElement = CType(childitem, XmlElement)
						If childelement.LocalName = "Label" AndAlso childelement.GetAttribute("lang") = "English" Then
							confing.labels = childelement.InnerText
						End If
						If childelement.LocalName = "Description" AndAlso childelement.GetAttribute("lang") = "English" Then
							confing.desc = childelement.InnerText
						End If
						If childelement.LocalName = "DefaultValue" Then
							confing.defaultValue = childelement.InnerText
						End If
						If childelement.LocalName = "ListItem" Then
							listitem = childelement.InnerText
						End If
						If childelement.LocalName = "ListValue" Then
							itemvalue = childelement.InnerText
						End If
					Next
					confing.ListItems = GetItemListValue(listitem, itemvalue)
					configlist.Add(confing)
				End If
			Next
			Return configlist
		End Function

		''' <summary>
		''' Linear search over every loaded profile, not the display list; returns Nothing when no
		''' Id matches.
		''' </summary>
		Public Function GetProfileInfo(ByVal id As Integer) As ProfileInfo
			For Each info As ProfileInfo In _profileInfos
				If info.Id = id Then
					Return info
				End If
			Next
			Return Nothing
		End Function

		Public Function GetProfileInfos(ByVal groupId As Integer) As List(Of ProfileInfo)
			Return _profileInfos.FindAll(Function(info) info.GroupID = groupId)
		End Function

		''' <summary>
		''' Looks in the profile icons before the group icons, so a key present in both returns the
		''' profile icon.
		''' </summary>
		Public Function GetThumbnails(ByVal iconName As String) As Image
			If _itemImages.ContainsKey(iconName) Then
				Return _itemImages(iconName).Image
			End If
			If _groupImages.ContainsKey(iconName) Then
				Return _groupImages(iconName).Image
			End If
			Return Nothing
		End Function

		''' <summary>
		''' Wires the box events before the tool strip wraps the box. Skins are read from
		''' skins\default\profile resource under the application folder. Returns True even when that
		''' folder is missing.
		''' </summary>
		Public Function InitControl() As Boolean
			_profileBox = New ProfileBox
			AddHandler _profileBox.SelectedSubItemChanged, AddressOf _profileBox_SelectedSubItemChanged
			AddHandler _profileBox.ClickSubItem, AddressOf _profileBox_ClickSubItem
			AddHandler _profileBox.CustomButtonClick, AddressOf _profileBox_CustomButtonClick

			_profileTool = New ProfileToolStrip(_profileBox)
			AddHandler _profileTool.Closed, AddressOf _profileTool_Closed
			LoadSkinsForProfile(String.Format("{0}\skins\{1}\profile resource", Application.StartupPath, "default"))
			Return True
		End Function

		''' <summary>
		''' Reads Group/Item elements whose id, type and sort must be integers. A non-numeric value
		''' throws into the Catch and returns False, but groups added before it stay in
		''' _profileGroup.
		''' </summary>
		Public Function InitGroup(ByVal fileName As String) As Boolean
			If Not File.Exists(fileName) Then
				Return False
			End If

			Try
				Dim doc As New XmlDocument
				doc.Load(fileName)
				Dim nodes As XmlNodeList = doc.SelectNodes("Group/Item")
				If nodes Is Nothing OrElse nodes.Count < 1 Then
					Return False
				End If

				For Each node As XmlNode In nodes
					Dim id As XmlAttribute = node.Attributes("id")
					Dim title As XmlAttribute = node.Attributes("title")
					Dim typeAttr As XmlAttribute = node.Attributes("type")
					Dim sort As XmlAttribute = node.Attributes("sort")
					Dim icon As XmlAttribute = node.Attributes("icon")

					If id IsNot Nothing AndAlso title IsNot Nothing AndAlso typeAttr IsNot Nothing AndAlso sort IsNot Nothing AndAlso icon IsNot Nothing Then
						Dim ni As New ProfileGroup With _
						{.id = Convert.ToInt32(id.Value), .title = title.Value, .type = Convert.ToInt32(typeAttr.Value), .sort = Convert.ToInt32(sort.Value), .icon = icon.Value}
						' Groups whose icon was not sliced by InitImage are dropped, so
						' AddGroupItems can index _groupImages without checking.
						If _groupImages.ContainsKey(ni.icon) Then
							_profileGroup.Add(ni)
						End If
					End If
				Next
				' Ascending order by sort; for example, groups with sort 3 and 1 end up as 1, then
				' 3.
				_profileGroup.Sort(Function(item1 As ProfileGroup, item2 As ProfileGroup) (item1.sort - item2.sort))
				' Appends to the display list without clearing it, so calling InitGroup twice
				' shows each group twice.
				For Each group As ProfileGroup In _profileGroup
					ProfileGroup_Display.Add(group)
				Next
			Catch
				Return False
			End Try
			Return True
		End Function

		''' <summary>
		''' Requires at least two Skin/Graphic elements. Each one names an image file beside the XML
		''' and a single Item whose Width and Height give the size of every slice. Item Name chooses
		''' the target dictionary: "ProfileMenuIcons" fills group icons and "ProfileIcons" fills
		''' profile icons. Any missing piece returns False at once.
		''' </summary>
		Public Function InitImage(ByVal fileName As String) As Boolean
			If Not File.Exists(fileName) Then
				Return False
			End If

			Dim dir As String = System.IO.Path.GetDirectoryName(fileName.Replace("\"c, IO.Path.DirectorySeparatorChar))

			Try
				Dim xmlDoc As New XmlDocument
				xmlDoc.Load(fileName)
				Dim nodes As XmlNodeList = xmlDoc.SelectNodes("Skin/Graphic")
				If nodes Is Nothing OrElse nodes.Count < 2 Then
					Return False
				End If

				For Each node As XmlNode In nodes
					Dim imagePath As String = dir + "\" + node.Attributes("Name").Value
					If String.IsNullOrEmpty(imagePath) OrElse Not File.Exists(imagePath) Then
						Return False
					End If
					Dim userImage As Image = Image.FromFile(imagePath.Replace("\"c, IO.Path.DirectorySeparatorChar))
					Dim groupNode As XmlNode = node.SelectSingleNode("Item")
					If groupNode Is Nothing Then
						Return False
					End If

					Dim widthAttr As XmlAttribute = groupNode.Attributes("Width")
					Dim heightAttr As XmlAttribute = groupNode.Attributes("Height")
					Dim nameAttr As XmlAttribute = groupNode.Attributes("Name")
					If widthAttr Is Nothing OrElse heightAttr Is Nothing OrElse nameAttr Is Nothing Then
						Return False
					End If

					Dim sliceSize As New Size(Convert.ToInt32(widthAttr.Value), Convert.ToInt32(heightAttr.Value))

					Dim dic As Dictionary(Of String, ImageInfo) = Nothing
					If nameAttr.Value = "ProfileMenuIcons" Then
						dic = _groupImages
					ElseIf nameAttr.Value = "ProfileIcons" Then
						dic = _itemImages
					Else
						Return False
					End If

					Dim sliceNodes As XmlNodeList = node.SelectNodes("Item/Slice")
					If sliceNodes Is Nothing OrElse sliceNodes.Count < 1 Then
						Return False
					End If

					' Each Slice cuts a Width x Height region at Left,Top through
					' ImageProcess.CutImage and stores the result under its Id. A duplicate Id
					' makes Add throw, which the Catch turns into False.
					For Each item As XmlNode In sliceNodes
						Dim idAttr As XmlAttribute = item.Attributes("Id")
						Dim leftAttr As XmlAttribute = item.Attributes("Left")
						Dim topAttr As XmlAttribute = item.Attributes("Top")
						If idAttr IsNot Nothing AndAlso leftAttr IsNot Nothing AndAlso topAttr IsNot Nothing Then
							Dim ii As New ImageInfo With {.ID = idAttr.Value}
							Dim loc As New Point(Convert.ToInt32(leftAttr.Value), Convert.ToInt32(topAttr.Value))
							ii.Image = ImageProcess.CutImage(userImage, loc.X, loc.Y, sliceSize.Width, sliceSize.Height)
							dic.Add(ii.ID, ii)
						End If
					Next
					' The source sheet is disposed only after all its slices are cut from it.
					userImage.Dispose()
				Next
			Catch
				Return False
			End Try
			Return True
		End Function

		''' <summary>
		''' Loads every *.xml file directly in the folder, without subfolders. A file that fails to
		''' parse is skipped. A file with no Profile/Main returns False at once, before the display
		''' list is filled.
		''' </summary>
		Public Function InitInfo(ByVal path As String) As Boolean
			If Not Directory.Exists(path) Then
				Return False
			End If

			Dim fileNames As String() = Directory.GetFiles(path, "*.xml", SearchOption.TopDirectoryOnly)
			' One XmlDocument is reused, and each Load replaces the previous file's content.
			Dim doc As New XmlDocument
			For Each fileName As String In fileNames
				Try
					doc.Load(fileName)
					Dim pInfo As New ProfileInfo
					Dim mainNode As XmlNode = doc.SelectSingleNode("Profile/Main")
					If mainNode Is Nothing Then
						Return False
					End If

					' Fills pInfo from the Main element's children through the GetProfileInfo
					' overload that takes a node list.
					GetProfileInfo(mainNode.ChildNodes, pInfo)
					Dim ConfigNodes As XmlNodeList = doc.SelectNodes("Profile/Config/ConfigItem")
					pInfo.CusConfigList = GetProfileConfigItems(ConfigNodes)
					' Profiles whose IconName was not sliced are left out, so AddSubItems and
					' SetRecentItems can index _itemImages directly.
					If _itemImages.ContainsKey(pInfo.IconName) Then
						_profileInfos.Add(pInfo)
					End If

				Catch
					Continue For
				End Try
			Next

			For Each info As ProfileInfo In _profileInfos
				ProfileInfos_Display.Add(info)
			Next
			Return True
		End Function

		''' <summary>
		''' PNG files are matched by exact, case-sensitive base name to a button state or a
		''' highlight image. Text files named color or layout, matched without regard to case, hold
		''' key=value lines.
		''' </summary>
		Private Sub LoadSkinsForProfile(ByVal skinPath As String)
			skinPath = skinPath.Replace("\"c, IO.Path.DirectorySeparatorChar)
			If Not Directory.Exists(skinPath) Then
				Return
			End If

			For Each skinFile As String In Directory.GetFiles(skinPath)
				If ".png".Equals(Path.GetExtension(skinFile).ToLower()) Then
					Select Case Path.GetFileNameWithoutExtension(skinFile)
						Case "CustBtn.MouNormal"
							_profileBox.btn_custom.MouNormal = DirectCast(Image.FromFile(skinFile), Bitmap)
						Case "CustBtn.MouMouseOn"
							_profileBox.btn_custom.MouMouseOn = DirectCast(Image.FromFile(skinFile), Bitmap)
						Case "CustBtn.MouMouseDown"
							_profileBox.btn_custom.MouMouseDown = DirectCast(Image.FromFile(skinFile), Bitmap)
						Case "CustBtn.MouDisabled"
							_profileBox.btn_custom.MouDisabled = DirectCast(Image.FromFile(skinFile), Bitmap)

						Case "DownBtn.MouNormal"
							_profileBox.btn_down.MouNormal = DirectCast(Image.FromFile(skinFile), Bitmap)
						Case "DownBtn.MouMouseOn"
							_profileBox.btn_down.MouMouseOn = DirectCast(Image.FromFile(skinFile), Bitmap)
						Case "DownBtn.MouMouseDown"
							_profileBox.btn_down.MouMouseDown = DirectCast(Image.FromFile(skinFile), Bitmap)
						Case "DownBtn.MouDisabled"
							_profileBox.btn_down.MouDisabled = DirectCast(Image.FromFile(skinFile), Bitmap)

						Case "UpBtn.MouNormal"
							_profileBox.btn_up.MouNormal = DirectCast(Image.FromFile(skinFile), Bitmap)
						Case "UpBtn.MouMouseOn"
							_profileBox.btn_up.MouMouseOn = DirectCast(Image.FromFile(skinFile), Bitmap)
						Case "UpBtn.MouMouseDown"
							_profileBox.btn_up.MouMouseDown = DirectCast(Image.FromFile(skinFile), Bitmap)
						Case "UpBtn.MouDisabled"
							_profileBox.btn_up.MouDisabled = DirectCast(Image.FromFile(skinFile), Bitmap)

						Case "SearchBtn.MouNormal"
							_profileBox.btn_search.MouNormal = DirectCast(Image.FromFile(skinFile), Bitmap)
						Case "SearchBtn.MouMouseOn"
							_profileBox.btn_search.MouMouseOn = DirectCast(Image.FromFile(skinFile), Bitmap)
						Case "SearchBtn.MouMouseDown"
							_profileBox.btn_search.MouMouseDown = DirectCast(Image.FromFile(skinFile), Bitmap)
						Case "SearchBtn.Picture"
							_profileBox.btn_search.MouDisabled = DirectCast(Image.FromFile(skinFile), Bitmap)

						' The same hover image is used for both sub items and group items.
						Case "MouOn"
							_profileBox.Sub_mouseOnImage = Image.FromFile(skinFile)
							_profileBox.Group_mouseOnImage = _profileBox.Sub_mouseOnImage

						Case "PitchOn"
							_profileBox.Sub_selectedImage = Image.FromFile(skinFile)
						Case "ItemMenu.MouseOnImage"
							_profileBox.Group_selectedImage = Image.FromFile(skinFile)
					End Select

				ElseIf ".txt".Equals(Path.GetExtension(skinFile).ToLower()) Then
					Select Case Path.GetFileNameWithoutExtension(skinFile).ToLower()
						Case "color"
							' Keys are trimmed and lowercased and values go through
							' ColorTranslator.FromHtml; for example, "LineColor = #FF0000" sets
							' LineColor to red. Lines without "=" and unknown keys are ignored,
							' but an unparsable value throws out to InitControl, since this loop
							' has no Try.
							Using sr = New StreamReader(skinFile)
								While sr.Peek() > -1
									Dim line As String = sr.ReadLine()
									Dim index As Integer = line.IndexOf("="c)
									If index = -1 Then
										Continue While
									End If

									Dim key As String = line.Substring(0, index).Trim().ToLower()
									Dim value As String = line.Substring(index + 1).Trim()
									Select Case key
										Case "formatpanbackcolor"
											_profileBox.pan_format.BackColor = ColorTranslator.FromHtml(value)
										Case "devicepanbackcolor"
											_profileBox.pan_device.BackColor = ColorTranslator.FromHtml(value)
										Case "subpanbackcolor"
											_profileBox.pan_sub.BackColor = ColorTranslator.FromHtml(value)
										Case "formatleftcolor"
											_profileBox.FormatLeftColor = ColorTranslator.FromHtml(value)
										Case "deviceleftcolor"
											_profileBox.DeviceLeftColor = ColorTranslator.FromHtml(value)
										Case "linecolor"
											_profileBox.LineColor = ColorTranslator.FromHtml(value)
										Case "backcolor"
											_profileBox.BackColor = ColorTranslator.FromHtml(value)
									End Select
								End While
							End Using


						Case "layout"
							Using sr = New StreamReader(skinFile)
								While sr.Peek() > -1
									' Each line has its own Try, so a non-numeric value skips only
									' that line.
									Try
										Dim line As String = sr.ReadLine()
										Dim index As Integer = line.IndexOf("="c)
										If index = -1 Then
											Continue While
										End If

										Dim key As String = line.Substring(0, index).Trim().ToLower()
										Dim value As String = line.Substring(index + 1).Trim()
										Select Case key
											Case "width"
												_profileBox.Width = Convert.ToInt32(value)
											Case "minheight"
												_profileBox.MinHeight = Convert.ToInt32(value)
											Case "maxheight"
												_profileBox.MaxHeight = Convert.ToInt32(value)

											Case "textwidth"
												_profileBox.txt_input.Width = Convert.ToInt32(value)
											Case "textheight"
												_profileBox.txt_input.Height = Convert.ToInt32(value)
											Case "textmargintop"
												' Sets Left to the same value as Top, so a
												' textmarginleft line must come after textmargintop
												' to take effect.
												_profileBox.txt_input.Top = Convert.ToInt32(value)
												_profileBox.txt_input.Left = _profileBox.txt_input.Top
											Case "textmarginleft"
												_profileBox.txt_input.Left = Convert.ToInt32(value)


											Case "groupwidth"
												_profileBox.Group_pan_width = Convert.ToInt32(value)
											Case "subwidth"
												_profileBox.Sub_pan_width = Convert.ToInt32(value)
											Case "groupheight"
												_profileBox.Group_pan_minHeight = Convert.ToInt32(value)
											Case "groupitemheight"
												_profileBox.Group_item_height = Convert.ToInt32(value)
											Case "subitemheight"
												_profileBox.Sub_item_height = Convert.ToInt32(value)
											Case "grouppanleft"
												_profileBox.Group_pan_left = Convert.ToInt32(value)
										End Select
									Catch ex As Exception
									End Try
								End While
							End Using

					End Select
				End If
			Next

		End Sub
		''' <summary>
		''' Layout is suspended while the box is cleared and refilled, so groups are added before
		''' the sub items that reference them by GroupID. ChangeLayouts runs after ResumeLayout,
		''' once all items are present.
		''' </summary>
		Public Sub SetProfileBoxItems()
			_profileBox.SuspendLayout()
			_profileBox.ClearItem()
			AddGroupItems(ProfileGroup_Display.ToArray())
			AddSubItems(ProfileInfos_Display.ToArray())
			_profileBox.ResumeLayout()
			_profileBox.ChangeLayouts()
		End Sub

		''' <summary>
		''' Ids are searched in all loaded profiles, not the display list; unknown ids are skipped,
		''' and order follows the array. The list GetGroupItems returns for the recent group is
		''' cleared before the new entries are added.
		''' </summary>
		Public Sub SetRecentItems(ByVal id As Integer())
			Dim groupItem As ProfileBoxItem = _profileBox.GetItem(ItemType.None, RecentId, Nothing)
			Dim allItems As List(Of ProfileBoxItem) = _profileBox.GetGroupItems(groupItem)
			If allItems IsNot Nothing Then
				allItems.Clear()
			End If
			For Each i As Integer In id
				Dim prf As ProfileInfo = _profileInfos.Find(Function(info) info.Id = i)
				If prf IsNot Nothing Then
					Dim item As New ProfileBoxItem
					item.Type = ItemType.SubItem
					item.ID = prf.Id
					item.ThumbnailsImage = _itemImages(prf.IconName).Image
					item.Title = String.Format("{0}(*.{1})", prf.DisplayName, prf.ExtName)
					item.Description = prf.Description
					item.ShowDescription = True
					item.Tag = prf
					item.GroupID = prf.GroupID
					_profileBox.AddItem(item, groupItem)
				End If
			Next
		End Sub

		''' <summary>
		''' The sub item is looked up inside its own group item, found by the profile's GroupID,
		''' before it is selected.
		''' </summary>
		Public Sub Show(ByVal location As Point, ByVal profileId As Integer)
			Dim prf As ProfileInfo = _profileInfos.Find(Function(info) info.Id = profileId)
			Dim item As ProfileBoxItem = _profileBox.GetItem(ItemType.SubItem, profileId, _profileBox.GetItem(ItemType.None, prf.GroupID, Nothing))
			_profileBox.SelectedSubItem = item

			' Clears focus from a TextBox in the box before the popup opens, so focus can move to
			' the box itself.
			If TypeOf _profileBox.ActiveControl Is TextBox Then
				_profileBox.ActiveControl = Nothing
			End If

			_profileBox.ShowSelectedItem()
			' Opens the popup at the given location; closing it later runs _profileTool_Closed,
			' which reports the selection.
			_profileTool.Show(location)
			_profileBox.Focus()
		End Sub

		''' <summary>
		''' Read by SetProfileBoxItems; assigning a list replaces what the box shows without
		''' changing AllGroups, but each group's icon must still be in _groupImages.
		''' </summary>
		Public Property ProfileGroup_Display() As List(Of ProfileGroup)
			Get
				Return _profileGroup_Display
			End Get
			Set(ByVal value As List(Of ProfileGroup))
				_profileGroup_Display = value
			End Set
		End Property

		''' <summary>
		''' Read by SetProfileBoxItems; each profile assigned here must have its IconName in
		''' _itemImages, or AddSubItems throws.
		''' </summary>
		Public Property ProfileInfos_Display() As List(Of ProfileInfo)
			Get
				Return _profileInfos_Display
			End Get
			Set(ByVal value As List(Of ProfileInfo))
				_profileInfos_Display = value
			End Set
		End Property
	End Class

End Namespace
