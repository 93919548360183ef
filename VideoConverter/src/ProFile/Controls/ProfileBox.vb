' Implements a two-column profile picker: format and device group items sit in two stacked left
' panels, and the right panel shows either the selected group's sub items or ranked search
' results. Sub items are kept in a dictionary keyed by their group and become child controls only
' when ChangeSubItems places them. The control handles its own SelectedGroupChanged and
' SelectedSubItemChanged events to refill the right panel and to select a sub item's group. Typing
' starts a 600 ms timer, so a search runs only once input pauses. ChangeLayouts sizes panels from
' their child counts, so it belongs after groups are added.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text

Namespace VideoConverter.ProFile.Controls
    Partial Public Class ProfileBox
        Private _no_result_message As String = "No items match your search."
        ''' <summary>
        ''' Group that was selected when a search began; the timer stores it and
        ''' txt_input_TextChanged restores it once the search text is emptied.
        ''' </summary>
        Private _old_selected_group_tmp As ProfileBoxItem
        Private _pen_line As Pen = Pens.Black
        ''' <summary>
        ''' Last search text that was run, so a timer tick with unchanged text does no second
        ''' search; it is reset to an empty string when the box is cleared.
        ''' </summary>
        Private _search_now As String
        Private _selectedGroup As ProfileBoxItem
        Private _selectedSubItem As ProfileBoxItem
        ''' <summary>
        ''' Read by pan_sub_Paint to draw the no-result message; ChangeSubItems resets it to False
        ''' on every call.
        ''' </summary>
        Private _show_no_result As Boolean
        ''' <summary>
        ''' Maps each group item to its own sub items in insertion order; the lists stay here while
        ''' only the currently shown ones are children of pan_sub.
        ''' </summary>
        Private _sub_items As Dictionary(Of ProfileBoxItem, List(Of ProfileBoxItem)) = New Dictionary(Of ProfileBoxItem, List(Of ProfileBoxItem))()
        Private _timer As Timer = New Timer()


        ' Events
        Public Event ClickSubItem As EventHandler
        Public Event CustomButtonClick As EventHandler
        Public Event SelectedGroupChanged As EventHandler
        Public Event SelectedSubItemChanged As EventHandler

        ''' <summary>
        ''' The control subscribes to its own selection events, so a derived class that overrides
        ''' OnSelectedGroupChanged or OnSelectedSubItemChanged without calling the base also stops
        ''' the internal refilling of the right panel.
        ''' </summary>
        Public Sub New()
            InitializeComponent()
            Font = New Font(Font.FontFamily, Font.Size, FontStyle.Regular, GraphicsUnit.Point, 134)
            ' Debounce delay: every keystroke restarts the timer, so a search runs 600 ms after
            ' the last change.
            _timer.Interval = 600
            AddHandler _timer.Tick, New EventHandler(AddressOf _timer_Tick)
            AddHandler SelectedGroupChanged, New EventHandler(AddressOf ProfileBox_SelectedGroupChanged)
            AddHandler SelectedSubItemChanged, New EventHandler(AddressOf ProfileBox_SelectedSubItemChanged)
            AddHandler MouseWheel, New MouseEventHandler(AddressOf ProfileBox_MouseWheel)
            btn_search.Enabled = False
            btn_up.Enabled = False
            btn_down.Enabled = btn_up.Enabled
        End Sub

        ''' <summary>
        ''' Runs one search after typing pauses; the timer is stopped first so a single pause gives
        ''' a single search.
        ''' </summary>
        Private Sub _timer_Tick(ByVal sender As Object, ByVal e As EventArgs)
            _timer.[Stop]()
            Dim item As String = txt_input.Text.Trim()
            If item <> _search_now Then
                _search_now = item
                Dim list As List(Of ProfileBoxItem) = Search(_search_now)
                ' Clearing the selection raises SelectedGroupChanged, whose handler empties
                ' pan_sub, so this must happen before ChangeSubItems(list) or the results would be
                ' wiped.
                If SelectedGroup IsNot Nothing Then
                    _old_selected_group_tmp = SelectedGroup
                    SelectedGroup = Nothing
                End If
                ChangeSubItems(list)
                ' The flag is set after ChangeSubItems because that call resets it to False.
                If list Is Nothing OrElse list.Count = 0 Then
                    _show_no_result = True
                    pan_sub.Invalidate()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Stacks a group item under the ones already in the panel, counting only ProfileBoxItem
        ''' children; with two items present and Group_item_height 28 the new one lands at y = 2 *
        ''' 28 + 1 = 57.
        ''' </summary>
        Private Sub AddGroupItem(ByVal item As ProfileBoxItem, ByVal parent As Control)
            Dim num As Int32 = 0
            For Each entry As Object In parent.Controls
                If TypeOf entry Is ProfileBoxItem Then
                    num += 1
                End If
            Next

            item.BackColor = parent.BackColor
            item.SelectedImage = Group_selectedImage
            item.MouseOnImage = Group_mouseOnImage
            ' The x offset of Group_pan_left + 1 places the item right of the vertical line that
            ' the panel's Paint handler draws at Group_pan_left.
            item.Location = New Point(Group_pan_left + 1, num * Group_item_height + 1)
            item.Size = New Size(parent.Width - Group_pan_left - 1, Group_item_height)
            parent.Controls.Add(item)
        End Sub


        ''' <summary>
        ''' Groups go straight into their panel, while a sub item is only recorded under its group
        ''' and shown later; a sub item passed without a group, or an item of another type, gets the
        ''' handlers and font but is placed nowhere.
        ''' </summary>
        Public Sub AddItem(ByVal pbi As ProfileBoxItem, Optional ByVal groupItem As ProfileBoxItem = Nothing)
            AddHandler pbi.SelectedChanged, New EventHandler(AddressOf pbi_SelectedChanged)
            AddHandler pbi.Click, New EventHandler(AddressOf pbi_Click)
            pbi.Font = Font
            If pbi.Type = ItemType.FormatGroup Then
                AddGroupItem(pbi, pan_format)
            ElseIf pbi.Type = ItemType.DeviceGroup Then
                AddGroupItem(pbi, pan_device)
            ElseIf pbi.Type = ItemType.SubItem AndAlso groupItem IsNot Nothing Then
                ' The first sub item for a group creates that group's list.
                If Not _sub_items.ContainsKey(groupItem) Then
                    Dim value As List(Of ProfileBoxItem) = New List(Of ProfileBoxItem)()
                    _sub_items.Add(groupItem, value)
                End If
                pbi.BackColor = pan_sub.BackColor
                pbi.SelectedImage = Sub_selectedImage
                pbi.MouseOnImage = Sub_mouseOnImage
                _sub_items(groupItem).Add(pbi)
            End If
        End Sub

        ''' <summary>
        ''' Looks the group up by ID in the format panel and then the device panel; if neither holds
        ''' it, GetItem returns Nothing and the sub item is not stored.
        ''' </summary>
        Public Sub AddItem(ByVal pbi As ProfileBoxItem, ByVal groupId As Int32)
            AddItem(pbi, GetItem(ItemType.None, groupId, Nothing))
        End Sub

        Private Sub btn_custom_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_custom.Click
            RaiseEvent CustomButtonClick(Me, e)
        End Sub

        ''' <summary>
        ''' Searches at once without waiting for the timer; unlike the timer path it leaves the
        ''' group selection and the no-result flag as they are.
        ''' </summary>
        Private Sub btn_search_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_search.Click
            Dim searchText As String = txt_input.Text.Trim()
            If Not String.IsNullOrEmpty(searchText) Then
                Dim items As List(Of ProfileBoxItem) = Search(searchText)
                ChangeSubItems(items)
            End If
        End Sub

        ''' <summary>
        ''' Lays out top to bottom: search box and its button, format panel, device panel, then the
        ''' button row, with pan_sub filling the full height to the right of the group column.
        ''' </summary>
        Public Sub ChangeLayouts()
            SuspendLayout()
            btn_search.Top = txt_input.Top
            btn_search.Left = txt_input.Left + txt_input.Width
            ' Each button takes the size of its MouDisabled image.
            btn_search.Size = btn_search.MouDisabled.Size
            ' Puts the same gap below the text box as there is above it.
            pan_format.Top = txt_input.Top + txt_input.Height + txt_input.Top
            ' Height comes from the child count, so groups added after this call are not covered
            ' until it runs again.
            pan_format.Height = pan_format.Controls.Count * Group_item_height
            pan_device.Top = pan_format.Top + pan_format.Height
            pan_device.Height = pan_device.Controls.Count * Group_item_height
            btn_custom.Size = btn_custom.MouDisabled.Size
            btn_up.Size = btn_up.MouDisabled.Size
            btn_down.Size = btn_down.MouDisabled.Size
            btn_custom.Size = btn_custom.MouDisabled.Size
            btn_down.Top = pan_device.Top + pan_device.Height + 1
            btn_up.Top = btn_down.Top
            btn_custom.Top = btn_up.Top
            btn_custom.Left = Group_pan_left
            btn_down.Left = pan_device.Width - btn_down.Width
            btn_up.Left = btn_down.Left - btn_up.Width
            Height = btn_custom.Top + btn_custom.Height + 2
            ' When the stacked content is shorter than MinHeight, the button row is pinned to the
            ' bottom and the last non-empty group panel stretches to fill the gap; for MinHeight
            ' 300 and button height 20, the buttons move to top 278.
            If Height < MinHeight Then
                Height = MinHeight
                btn_down.Top = Height - btn_custom.Height - 2
                btn_up.Top = btn_down.Top
                btn_custom.Top = btn_up.Top
                If pan_device.Controls.Count <> 0 Then
                    pan_device.Height = btn_custom.Top - pan_device.Top - 1
                Else
                    pan_format.Height = btn_custom.Top - pan_format.Top - 1
                End If
            End If
            pan_sub.Top = 0
            pan_sub.Height = Height
            pan_device.Left = 0
            pan_format.Left = pan_device.Left
            pan_sub.Left = pan_device.Left + pan_device.Width
            ResumeLayout()
        End Sub

        ''' <summary>
        ''' Replaces pan_sub's children with the given items stacked from the top; Nothing or an
        ''' empty list leaves the panel empty, and the items stay in _sub_items after being cleared
        ''' away.
        ''' </summary>
        Public Sub ChangeSubItems(ByVal items As List(Of ProfileBoxItem))
            SuspendLayout()
            _show_no_result = False
            pan_sub.Controls.Clear()
            Dim itemWidth As Int32 = pan_sub.Width - 1
            If items IsNot Nothing AndAlso items.Count > 0 Then
                ' Leaves 17 pixels for the vertical scrollbar when the items will overflow; with
                ' Sub_item_height 30, ten items need 301 pixels, so a 250 pixel panel gets
                ' narrower items.
                If items.Count * Sub_item_height + 1 > pan_sub.Height Then itemWidth -= 17
                Dim num As Int32 = 0
                For Each item As ProfileBoxItem In items
                    ' x starts at 1 to keep clear of the border line pan_sub_Paint draws at x = 0.
                    item.Location = New Point(1, num * Sub_item_height)
                    item.Size = New Size(itemWidth, Sub_item_height)
                    pan_sub.Controls.Add(item)
                    num += 1
                Next item
            End If
            ResumeLayout()
        End Sub

        ''' <summary>
        ''' Clearing SelectedGroup and SelectedSubItem raises their change events before the
        ''' dictionary is emptied, and each list is cleared before the dictionary itself.
        ''' </summary>
        Public Sub ClearItem()
            pan_sub.Controls.Clear()
            pan_format.Controls.Clear()
            pan_device.Controls.Clear()
            SelectedGroup = Nothing
            SelectedSubItem = Nothing
            For Each item As ProfileBoxItem In _sub_items.Keys
                _sub_items(item).Clear()
            Next item
            _sub_items.Clear()
        End Sub

        ''' <summary>
        ''' Renders text rotated 270 degrees into a square bitmap whose side is the measured text
        ''' width; FWeight and FHeight return the unrotated width and height so callers can center
        ''' the vertical label.
        ''' </summary>
        Private Function GetFBmp(ByVal p As String, ByRef FWeight As Int32, ByRef FHeight As Int32) As Image
            Dim bmp As Bitmap
            Dim graphics2 As Graphics
            Dim textFont As Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold, GraphicsUnit.Point, 134)
            Dim shadowBrush As Brush
            shadowBrush = New SolidBrush(Color.White)
            Dim g As Graphics = CreateGraphics()
            Dim sf As SizeF = g.MeasureString(p, textFont)
            FWeight = CInt(sf.Width)
            FHeight = CInt(sf.Height)
            g.Dispose()
            bmp = New Bitmap(CInt(sf.Width), CInt(sf.Width))
            graphics2 = Graphics.FromImage(bmp)
            graphics2.InterpolationMode = InterpolationMode.HighQualityBicubic
            graphics2.SmoothingMode = SmoothingMode.HighQuality
            ' Rotating around the square's center keeps the turned text inside the bitmap.
            graphics2.TranslateTransform(CInt(sf.Width) \ 2, CInt(sf.Width) \ 2)
            graphics2.RotateTransform(270)
            graphics2.TranslateTransform(-CInt(sf.Width) \ 2, -CInt(sf.Width) \ 2)
            shadowBrush.Dispose()
            shadowBrush = New SolidBrush(Color.Black)
            graphics2.TextRenderingHint = TextRenderingHint.AntiAlias
            graphics2.DrawString(p, textFont, shadowBrush, New PointF(0, 0))
            graphics2.ResetTransform()
            graphics2.Dispose()
            shadowBrush.Dispose()
            textFont.Dispose()
            Return bmp

        End Function


        ''' <summary>
        ''' Matches by ID rather than by reference, returning the stored list itself for the first
        ''' matching key, or Nothing.
        ''' </summary>
        Public Function GetGroupItems(ByVal group As ProfileBoxItem) As List(Of ProfileBoxItem)
            For Each item As ProfileBoxItem In _sub_items.Keys
                If item.ID = group.ID Then Return _sub_items(item)
            Next item
            Return Nothing
        End Function


        ''' <summary>
        ''' Same lookup as the overload above, with the ID given directly.
        ''' </summary>
        Public Function GetGroupItems(ByVal groupId As Int32) As List(Of ProfileBoxItem)
            For Each item As ProfileBoxItem In _sub_items.Keys
                If item.ID = groupId Then Return _sub_items(item)
            Next item
            Return Nothing
        End Function

        ''' <summary>
        ''' ItemType.None searches the format panel, then the device panel; SubItem searches the
        ''' dictionary, limited to groupItem when it is given, otherwise the first ID match across
        ''' all groups wins; Nothing means no match.
        ''' </summary>
        Public Function GetItem(ByVal itemType As ItemType, ByVal id As Int32, Optional ByVal groupItem As ProfileBoxItem = Nothing) As ProfileBoxItem
            Dim item As ProfileBoxItem = Nothing
            If itemType = ItemType.FormatGroup OrElse itemType = ItemType.None Then
                For Each obj As Control In pan_format.Controls
                    If TypeOf obj Is ProfileBoxItem AndAlso (CType(obj, ProfileBoxItem)).ID = id Then
                        item = CType(obj, ProfileBoxItem)
                        Exit For
                    End If
                Next obj
            End If

            If (itemType = ItemType.DeviceGroup OrElse itemType = ItemType.None) AndAlso item Is Nothing Then
                For Each obj As Control In pan_device.Controls
                    If TypeOf obj Is ProfileBoxItem AndAlso (CType(obj, ProfileBoxItem)).ID = id Then
                        item = CType(obj, ProfileBoxItem)
                        Exit For
                    End If
                Next obj
            End If

            If itemType = ItemType.SubItem Then
                For Each groupKey As ProfileBoxItem In _sub_items.Keys
                    If groupItem Is Nothing OrElse groupItem Is groupKey Then
                        For Each item2 As ProfileBoxItem In _sub_items(groupKey)
                            If item2.ID = id Then
                                item = item2
                                Exit For
                            End If

                        Next item2
                        If item IsNot Nothing Then Return item
                    End If
                Next groupKey
            End If

            Return item
        End Function

        ''' <summary>
        ''' Scores each sub item against the lowercase keys: MatchValue counts the keys found in
        ''' title or description, FirstIndex is the first such key, and MatchType is 1 if any key
        ''' hits the title and 0 if keys hit only the description.
        ''' </summary>
        Private Sub GetSearchResult(ByVal keys_search As String(), ByVal groups As Control.ControlCollection, ByRef items_all As List(Of SearchItem))
            Dim flag As Boolean
            For Each obj As Object In groups
                Dim group As ProfileBoxItem = TryCast(obj, ProfileBoxItem)
                ' A group is searched only if its ID equals the GroupID of the first item in its
                ' list.
                If group IsNot Nothing AndAlso group.ID = _sub_items(group)(0).GroupID Then
                    For Each item As ProfileBoxItem In _sub_items(group)
                        Dim num As Int32 = 0
                        Dim num2 As Int32 = -1
                        Dim num3 As Int32 = -1
                        For num4 As Int32 = 0 To keys_search.Length - 1
                            flag = False
                            ' A title hit wins over a description hit for the same key, so the
                            ' description is checked only when the title lacks the key.
                            If item.Title.ToLower().Contains(keys_search(num4)) Then
                                If num3 < 1 Then
                                    num3 = 1
                                End If
                                flag = True
                            ElseIf item.Description.ToLower().Contains(keys_search(num4)) Then
                                If num3 < 0 Then
                                    num3 = 0
                                End If
                                flag = True
                            End If
                            If flag Then
                                num += 1
                                If num2 = -1 Then
                                    num2 = num4
                                End If
                            End If
                        Next num4
                        If num > 0 Then
                            Dim found As SearchItem = New SearchItem()
                            found.Item = item
                            found.FirstIndex = num2
                            found.MatchValue = num
                            found.MatchType = num3
                            Dim item2 As SearchItem = found
                            items_all.Add(item2)
                        End If
                    Next item
                End If
            Next obj
        End Sub

        Protected Overridable Sub OnClickSubItem(ByVal e As EventArgs)
            RaiseEvent ClickSubItem(Me, e)
        End Sub

        Protected Overridable Sub OnSelectedGroupChanged(ByVal e As EventArgs)
            RaiseEvent SelectedGroupChanged(Me, e)
        End Sub

        Protected Overridable Sub OnSelectedSubItemChanged(ByVal e As EventArgs)
            RaiseEvent SelectedSubItemChanged(Me, e)
        End Sub

        Private Sub pan_device_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles pan_device.Paint
            Using leftBrush As New SolidBrush(DeviceLeftColor)
                e.Graphics.FillRectangle(leftBrush, New Rectangle(0, 0, Group_pan_left, pan_device.Height))
            End Using
            Dim num As Int32 = 0
            Dim num2 As Int32 = 0
            Dim fBmp As Image = GetFBmp("Device", num, num2)

            If num <= pan_device.Height Then e.Graphics.DrawImage(fBmp, New Point(Group_pan_left - num2 >> 1, pan_device.Height - num >> 1))
            fBmp.Dispose()

            e.Graphics.DrawLine(_pen_line, New Point(0, 0), New Point(pan_device.Width, 0))
            e.Graphics.DrawLine(_pen_line, New Point(Group_pan_left, 0), New Point(Group_pan_left, pan_device.Height))
        End Sub

        Private Sub pan_format_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles pan_format.Paint
            Using leftBrush As New SolidBrush(FormatLeftColor)
                e.Graphics.FillRectangle(leftBrush, New Rectangle(0, 0, Group_pan_left, pan_format.Height))
            End Using
            Dim num As Int32 = 0
            Dim num2 As Int32 = 0
            Dim fBmp As Image = GetFBmp("Format", num, num2)

            If num <= pan_format.Height Then e.Graphics.DrawImage(fBmp, New Point(Group_pan_left - num2 >> 1, pan_format.Height - num >> 1))
            fBmp.Dispose()

            e.Graphics.DrawLine(_pen_line, New Point(0, 0), New Point(pan_format.Width, 0))
            e.Graphics.DrawLine(_pen_line, New Point(Group_pan_left, 0), New Point(Group_pan_left, pan_format.Height))
        End Sub

        Private Sub pan_sub_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles pan_sub.Paint
            e.Graphics.DrawLine(_pen_line, New Point(0, 0), New Point(0, pan_sub.Height))
            If _show_no_result Then e.Graphics.DrawString(_no_result_message, Font, Brushes.Gray, New Point(65, 36))
        End Sub

        ''' <summary>
        ''' Raises ClickSubItem only for sub items that are already selected, so the click acts on
        ''' the current selection.
        ''' </summary>
        Private Sub pbi_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim clickedItem As ProfileBoxItem = TryCast(sender, ProfileBoxItem)
            If clickedItem IsNot Nothing AndAlso clickedItem.Selected AndAlso clickedItem.Type = ItemType.SubItem Then OnClickSubItem(e)
        End Sub

        ''' <summary>
        ''' Only selecting reacts here; deselection is ignored because the Selected* setters
        ''' deselect the previous item themselves.
        ''' </summary>
        Private Sub pbi_SelectedChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim changedItem As ProfileBoxItem = TryCast(sender, ProfileBoxItem)
            If changedItem IsNot Nothing AndAlso changedItem.Selected Then
                If changedItem.Type = ItemType.SubItem Then
                    SelectedSubItem = changedItem
                Else
                    SelectedGroup = changedItem
                End If
            End If
        End Sub

        Private Sub ProfileBox_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            ShowSelectedItem()
        End Sub

        ''' <summary>
        ''' e.Delta is positive when the wheel turns away from the user, so subtracting it scrolls
        ''' up; the value is clamped to the scrollbar's range and set only on change.
        ''' </summary>
        Private Sub ProfileBox_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs)
            If pan_sub.VerticalScroll.Visible Then
                Dim num As Int32 = pan_sub.VerticalScroll.Value - e.Delta
                If num < pan_sub.VerticalScroll.Minimum Then
                    num = pan_sub.VerticalScroll.Minimum
                ElseIf num > pan_sub.VerticalScroll.Maximum Then
                    num = pan_sub.VerticalScroll.Maximum
                End If
                ' AutoScrollPosition takes a positive y even though reading it gives a negative
                ' one.
                If num <> pan_sub.VerticalScroll.Value Then pan_sub.AutoScrollPosition = New Point(0, num)
            End If
        End Sub

        Private Sub ProfileBox_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles MyBase.Paint
            e.Graphics.DrawLine(_pen_line, New Point(0, btn_custom.Top - 1), New Point(pan_device.Width, btn_custom.Top - 1))
        End Sub

        ''' <summary>
        ''' Shows the new group's sub items, or empties pan_sub when no group is selected or the
        ''' group has no list.
        ''' </summary>
        Private Sub ProfileBox_SelectedGroupChanged(ByVal sender As Object, ByVal e As EventArgs)
            If SelectedGroup IsNot Nothing AndAlso _sub_items.ContainsKey(SelectedGroup) Then
                ChangeSubItems(_sub_items(SelectedGroup))
            Else
                ChangeSubItems(Nothing)
            End If
        End Sub

        ''' <summary>
        ''' Selects the sub item's owning group by setting Selected, which goes through
        ''' pbi_SelectedChanged to SelectedGroup and so shows that group's list.
        ''' </summary>
        Private Sub ProfileBox_SelectedSubItemChanged(ByVal sender As Object, ByVal e As EventArgs)
            If SelectedSubItem IsNot Nothing Then
                Dim item As ProfileBoxItem = GetItem(ItemType.None, SelectedSubItem.GroupID, Nothing)
                If Not item.Selected Then item.Selected = True
            End If
        End Sub

        ''' <summary>
        ''' Splits the trimmed text on single spaces into lowercase keys, scores the items of both
        ''' group panels and returns them best first.
        ''' </summary>
        Private Function Search(ByVal searchText As String) As List(Of ProfileBoxItem)
            Dim list As List(Of SearchItem) = New List(Of SearchItem)()
            Dim keys_search As String() = searchText.ToLower().Split(New Char() {" "c})
            GetSearchResult(keys_search, pan_format.Controls, list)
            GetSearchResult(keys_search, pan_device.Controls, list)
            list.Sort(AddressOf Compare)
            Dim list2 As List(Of ProfileBoxItem) = New List(Of ProfileBoxItem)()
            For Each found As SearchItem In list
                list2.Add(found.Item)
            Next found
            Return list2
        End Function

        ''' <summary>
        ''' Orders by more matched keys, then by title hits before description-only hits, then by
        ''' the earlier first matching key; for keys "mp4 hd", a title containing both beats an item
        ''' whose description contains only "hd".
        ''' </summary>
        Private Function Compare(ByVal item1 As SearchItem, ByVal item2 As SearchItem) As Object
            If item1.MatchValue <> item2.MatchValue Then
                Return item2.MatchValue - item1.MatchValue
            End If
            If item1.MatchType <> item2.MatchType Then
                Return item2.MatchType - item1.MatchType
            End If
            Return item1.FirstIndex - item2.FirstIndex
        End Function

        ''' <summary>
        ''' Scrolls pan_sub just enough to bring the selected sub item into view; Top is relative to
        ''' the scrolled view, so with scroll value 200 and Top -40 the new position is 160.
        ''' </summary>
        Public Sub ShowSelectedItem()
            If SelectedSubItem IsNot Nothing Then
                Dim num As Int32 = -1
                If SelectedSubItem.Top < 0 Then
                    num = pan_sub.VerticalScroll.Value + SelectedSubItem.Top
                ElseIf SelectedSubItem.Top + SelectedSubItem.Height > Height Then
                    ' For an item below the view, scrolls so its bottom edge lines up with the
                    ' control's bottom.
                    num = SelectedSubItem.Top + SelectedSubItem.Height - DisplayRectangle.Top - Height
                Else
                    Return
                End If
                If num > pan_sub.VerticalScroll.Maximum Then
                    num = pan_sub.VerticalScroll.Maximum
                ElseIf num < pan_sub.VerticalScroll.Minimum Then
                    num = pan_sub.VerticalScroll.Minimum
                End If
                pan_sub.AutoScrollPosition = New Point(0, num)
            End If
        End Sub

        ''' <summary>
        ''' Emptying the text raises TextChanged, which restores the group selected before the
        ''' search.
        ''' </summary>
        Private Sub txt_input_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles txt_input.Leave
            txt_input.Text = ""
        End Sub

        ''' <summary>
        ''' A non-empty text restarts the debounce timer, while an empty one ends search mode and
        ''' puts back the stored group selection.
        ''' </summary>
        Private Sub txt_input_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txt_input.TextChanged
            _timer.[Stop]()
            If Not String.IsNullOrEmpty(txt_input.Text.Trim()) Then
                _timer.Start()
            Else
                _search_now = ""
                If _old_selected_group_tmp IsNot Nothing Then
                    SelectedGroup = _old_selected_group_tmp
                    ShowSelectedItem()
                    _old_selected_group_tmp = Nothing
                End If
            End If
        End Sub

        Public Property DeviceLeftColor() As Color
        Public Property FormatLeftColor() As Color
        Public Property Group_item_height() As Int32
        Public Property Group_mouseOnImage() As Image

        Public Property Group_pan_left() As Int32
        Public Property Group_pan_minHeight() As Int32

        ''' <summary>
        ''' Sets both group panels to the same width; the getter reads the format panel.
        ''' </summary>
        Public Property Group_pan_width() As Int32
            Get
                Return pan_format.Width
            End Get
            Set(ByVal value As Int32)
                pan_device.Width = value
                pan_format.Width = pan_device.Width
            End Set
        End Property

        Public Property Group_selectedImage() As Image

        Public Property LineColor() As Color
            Get
                Return _pen_line.Color
            End Get
            Set(ByVal value As Color)
                ' Replacing the pen affects only painting done after the next repaint.
                _pen_line = New Pen(value)
            End Set
        End Property

        Public Property MaxHeight() As Int32

        Public Property MinHeight() As Int32

        ''' <summary>
        ''' The field is assigned before the new item's Selected is set, so the SelectedChanged
        ''' raised by that item comes back here with the same value and stops at the identity check.
        ''' </summary>
        Public Property SelectedGroup() As ProfileBoxItem
            Get
                Return _selectedGroup
            End Get
            Set(ByVal value As ProfileBoxItem)
                If _selectedGroup IsNot value Then
                    If _selectedGroup IsNot Nothing Then _selectedGroup.Selected = False
                    _selectedGroup = value
                    If _selectedGroup IsNot Nothing Then _selectedGroup.Selected = True
                    OnSelectedGroupChanged(EventArgs.Empty)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same pattern as SelectedGroup: the old item is deselected, the field is assigned, the
        ''' new item is selected, and the event is raised only for a real change.
        ''' </summary>
        Public Property SelectedSubItem() As ProfileBoxItem
            Get
                Return _selectedSubItem
            End Get
            Set(ByVal value As ProfileBoxItem)
                If _selectedSubItem IsNot value Then
                    If _selectedSubItem IsNot Nothing Then _selectedSubItem.Selected = False
                    _selectedSubItem = value
                    If _selectedSubItem IsNot Nothing Then _selectedSubItem.Selected = True
                    OnSelectedSubItemChanged(EventArgs.Empty)
                End If
            End Set
        End Property

        Public Property Sub_item_height() As Int32

        Public Property Sub_mouseOnImage() As Image

        ''' <summary>
        ''' Changes only the right panel's width; ChangeLayouts sets its left edge from the group
        ''' column.
        ''' </summary>
        Public Property Sub_pan_width() As Int32
            Get
                Return pan_sub.Width
            End Get
            Set(ByVal value As Int32)
                pan_sub.Width = value
            End Set
        End Property

        Public Property Sub_selectedImage() As Image
    End Class
End Namespace
