' A borderless dialog that lets the user choose, for each visible playlist item, whether to split
' it by a number of minutes or into a number of parts. ShowDialog copies each item's split
' settings into a working list whose indices match the shown items and the preview strip. Load
' fills the strip and picks an item, and selecting a preview loads that item's settings into the
' radios and text boxes. The text box handlers check the input and write it back to the working
' list. Only OK copies the working list back to the items, so closing any other way drops the
' edits.
Imports VideoConverter.CustContrls
Imports VideoConverter.Controls
Imports AppInfo

Namespace VideoConverter
Public Class SplitForm

	'为没有边框的窗体实现渐入效果
	Const WM_SIZE As Integer = &H5
	''' <summary>
	''' On a size message whose wParam is 0 (restored), the form is made fully transparent and
	''' StartTimer fades it back in; the base call still runs so the message is handled normally.
	''' </summary>
	Protected Overrides Sub DefWndProc(ByRef m As System.Windows.Forms.Message)
		If m.Msg = WM_SIZE Then
			If m.WParam.ToInt32() = 0 Then
				Me.Opacity = 0
				Me.StartTimer.Enabled = True
			End If

		End If
		MyBase.DefWndProc(m)
	End Sub

	Private _items As List(Of PlayListItem)
	Private _timeLength As Long
	''' <summary>
	''' Pending edits, one per entry of _items at the same index, kept apart from the items until
	''' OK.
	''' </summary>
	Private _splitOption As List(Of SplitOption)
	''' <summary>
	''' Handlers replace a whole entry rather than setting one field, because a structure read
	''' through a List indexer is a copy and its fields cannot be assigned in place.
	''' </summary>
	Private Structure SplitOption
		Sub New(ByVal splitByTime As Integer, ByVal splitByNumber As Integer)
			Me.SplitByTime = splitByTime
			Me.SplitByNumber = splitByNumber
		End Sub
		Public SplitByTime As Integer
		Public SplitByNumber As Integer
	End Structure

	Sub New()
		' 此调用是 Windows 窗体设计器所必需的。
		InitializeComponent()

		' 在 InitializeComponent() 调用之后添加任何初始化。
		FormStyleFunc.LoadSkinInfo(Me)
		' These controls are made children of MainImage, so their transparent backgrounds show the
		' skin image.
		TitleLab.Parent = Me.MainImage
		ExitBtn.Parent = Me.MainImage
		MinBtn.Parent = Me.MainImage
		ImgPreList.Parent = Me.MainImage
		splitByTimeRadio.Parent = Me.MainImage
		splitByNumRadio.Parent = Me.MainImage
		splitByTimeLab1.Parent = Me.MainImage
		splitByNumLab1.Parent = Me.MainImage
		splitByTimeLab2.Parent = Me.MainImage
		splitByNumLab2.Parent = Me.MainImage
		OkBtn.Parent = Me.MainImage
		FileLengthLab.Parent = Me.MainImage
		FileLengthValueLab.Parent = Me.MainImage

		ImgPreList.BackColor = Color.Transparent

		AddHandler Me.TitleLab.TextChanged, AddressOf TitleLab_TextChanged
		AddHandler Me.TitleLab.ParentChanged, AddressOf TitleLab_ParentChanged
		AddHandler Me.TitleLab.Parent.SizeChanged, AddressOf TitleLab_TextChanged
		AddHandler Me.TitleLab.FontChanged, AddressOf TitleLab_TextChanged
		AddHandler Me.TitleLab.SizeChanged, AddressOf TitleLab_TextChanged
	End Sub

	''' <summary>
	''' Shows the split settings of the listed items (not a trimmed item's hidden parent), each starting
	''' from its own split by time or number.
	''' </summary>
	Public Overloads Function ShowDialog(ByVal items As List(Of PlayListItem)) As DialogResult
		' Hidden items are left out, so the index of _items, _splitOption and ImgPreList all refer
		' to the same item.
		_items = items.FindAll(Function(item) item.Visible)
		_splitOption = _items.ConvertAll(Function(item) New SplitOption(item.SplitByTime, item.SplitByNumber))
		' Load fills the preview list again each time the dialog is shown.
		ImgPreList.Clear()
		Return MyBase.ShowDialog()
	End Function

	Private Sub ExitBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitBtn.Click
		Me.Close()
	End Sub

	Private Sub ImgPreList_SelectedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImgPreList.SelectedChanged
		If (Me.ImgPreList.SelectedIndex < Me._items.Count _
				   AndAlso Me.ImgPreList.SelectedIndex >= 0) Then
			' Split times are compared against this as minutes * 60 * 1000000, so the length is
			' treated as microseconds.
			Me._timeLength = _items(ImgPreList.SelectedIndex).GetTotalTime()
			Me.FileLengthValueLab.Text = VideoPlay.FormatTime(_timeLength)

			Dim title As String = Me.TitleLab.Text
			' Any earlier ": name" suffix is cut off, so repeated selections replace the name
			' instead of appending to it.
			Dim len As Integer = title.IndexOf(": ")
			If len = -1 Then
				len = title.Length
			End If
			Me.TitleLab.Text = title.Substring(0, len) & ": " _
				& _items(ImgPreList.SelectedIndex).VideoOutName
			Dim gra As Graphics = Me.CreateGraphics
			Dim [rem] As Integer = 0
			' Characters are dropped from the end until the text fits in 130 pixels, and ".." is
			' added if any were removed. The ".." itself is not measured.
			Do While (gra.MeasureString(Me.TitleLab.Text.Substring(0, Me.TitleLab.Text.Length - [rem]), Me.TitleLab.Font).Width > 130)
				[rem] = [rem] + 1
			Loop
			gra.Dispose()

			Me.TitleLab.Text = Me.TitleLab.Text.Substring(0, Me.TitleLab.Text.Length - [rem]) _
				& If([rem] > 0, "..", "")

			' A stored time of 0 means split by number; a number of 0 or less shows as an empty
			' box.
			If (_splitOption(ImgPreList.SelectedIndex).SplitByTime = 0) Then
				Me.splitByTimeRadio.Checked = False
				Me.splitByNumRadio.Checked = True
				Me.splitByTimeText.Text = ""
				Me.splitByNumText.Text = _splitOption(ImgPreList.SelectedIndex).SplitByNumber
				If (_splitOption(ImgPreList.SelectedIndex).SplitByNumber <= 0) Then
					Me.splitByNumText.Text = ""
				End If
			Else
				Me.splitByTimeRadio.Checked = True
				Me.splitByNumRadio.Checked = False
				Me.splitByNumText.Text = ""

				' Example: a stored 5 minutes (300,000,000) on a 4-minute item fails this test.
				' Clearing the box runs splitByTimeText_TextChanged, which resets that entry's
				' time to 0.
				If (_splitOption(ImgPreList.SelectedIndex).SplitByTime * 60 * 1000000L > Me._timeLength) Then
					ShowMessage.MsgBox.Show("Information", _
						"The durations should not be more " + vbCrLf + "than the original length of video.", _
						ShowMessage.PicType.[error], MessageBoxButtons.OK, False)
					Me.splitByTimeText.Text = ""
					If (_splitOption(ImgPreList.SelectedIndex).SplitByNumber > 0) Then
						Me.splitByNumText.Text = _
							_splitOption(ImgPreList.SelectedIndex).SplitByNumber
					End If
				Else

					Me.splitByTimeText.Text = _
							_splitOption(ImgPreList.SelectedIndex).SplitByTime

				End If

				If (_splitOption(ImgPreList.SelectedIndex).SplitByTime <= 0) Then
					Me.splitByTimeText.Text = ""
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' Accepts only ASCII digits, with no sign. It returns True for an empty string, so callers
	''' check for empty first.
	''' </summary>
	Private Function IsNum(ByVal str As String) As Boolean
		For Each ch As Char In str
			If (ch > "9"c OrElse ch < "0"c) Then
				Return False
			End If
		Next
		Return True
	End Function


	Private Sub MainImage_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MainImage.MouseDown, TitleLab.MouseDown
		If (e.Button = MouseButtons.Left) Then
			UConut.ReleaseCapture()
			' WM_SYSCOMMAND (&H112) with the move-by-caption command lets the user drag the
			' borderless form from the image or title.
			UConut.SendMessage(Me.Handle, &H112, 61458, 0)
		End If
	End Sub

	Private Sub MinBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MinBtn.Click
		Me.WindowState = FormWindowState.Minimized
	End Sub

	Private Sub OkBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkBtn.Click
		' The copy relies on _splitOption matching _items index for index.
		For i As Integer = 0 To Me._items.Count - 1
			Me._items(i).SplitByNumber = Me._splitOption(i).SplitByNumber
			Me._items(i).SplitByTime = Me._splitOption(i).SplitByTime
		Next

		' The item on show is marked Selected, so Load reselects it the next time the dialog
		' opens.
		Me._items(Me.ImgPreList.SelectedIndex).Selected = True
		Me.DialogResult = Windows.Forms.DialogResult.OK
		Me.Close()
	End Sub

	''' <summary>
	''' Valid input is 1 up to the length in whole seconds. For example, a 90,000,000 length allows
	''' 1 to 90 parts. A valid number clears the time choice. Invalid text puts back the stored
	''' value, which runs this handler again, and the text is then selected for retyping.
	''' </summary>
	Private Sub splitByNumText_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles splitByNumText.TextChanged
		If String.IsNullOrEmpty(Me.splitByNumText.Text) Then
			Me._splitOption(ImgPreList.SelectedIndex) = New SplitOption(_splitOption(ImgPreList.SelectedIndex).SplitByTime, 0)
		Else
			If (Me.IsNum(splitByNumText.Text)) Then
				Dim i As Integer = Convert.ToInt32(Me.splitByNumText.Text)
				If (i > 0 AndAlso i <= Me._timeLength / 1000000) Then
					Me._splitOption(ImgPreList.SelectedIndex) = New SplitOption(0, i)
					Return
				End If
			End If

			Me.splitByNumText.Text = _splitOption(ImgPreList.SelectedIndex).SplitByNumber
			If (_splitOption(ImgPreList.SelectedIndex).SplitByNumber <= 0) Then
				Me.splitByNumText.Text = ""
			End If

			Me.splitByNumText.SelectAll()
		End If
	End Sub

	''' <summary>
	''' Clearing the other box runs its TextChanged handler, which zeroes that field in the current
	''' entry.
	''' </summary>
	Private Sub splitByTimeRadio_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles splitByTimeRadio.CheckedChanged
		If (splitByTimeRadio.Checked) Then
			splitByTimeText.Enabled = True
			splitByNumText.Enabled = False
			splitByNumText.Text = ""
		Else
			splitByNumText.Enabled = True
			splitByTimeText.Enabled = False
			splitByTimeText.Text = ""
		End If
	End Sub

	''' <summary>
	''' Valid input is a number of minutes, and i * 60 * 1000000 must not exceed the length. For
	''' example, 3 minutes (180,000,000) needs a length of at least that. A valid value clears the
	''' number choice, and anything else puts back the stored value.
	''' </summary>
	Private Sub splitByTimeText_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles splitByTimeText.TextChanged
		If String.IsNullOrEmpty(Me.splitByTimeText.Text) Then
			Me._splitOption(ImgPreList.SelectedIndex) = New SplitOption(0, _splitOption(ImgPreList.SelectedIndex).SplitByNumber)
		Else
			If (Me.IsNum(splitByTimeText.Text)) Then
				Dim i As Integer = Convert.ToInt32(Me.splitByTimeText.Text)
				If (i > 0) Then
					If (i * 60 * 1000000L <= Me._timeLength) Then
						Me._splitOption(ImgPreList.SelectedIndex) = New SplitOption(i, 0)
						Return
					Else
						ShowMessage.MsgBox.Show("Information", _
							"The durations should not be more " + vbCrLf + "than the original length of video.", _
							ShowMessage.PicType.[error], MessageBoxButtons.OK, False)
					End If
				End If
			End If

			Me.splitByTimeText.Text = _splitOption(ImgPreList.SelectedIndex).SplitByTime
			If (_splitOption(ImgPreList.SelectedIndex).SplitByTime <= 0) Then
				Me.splitByTimeText.Text = ""
			End If

			Me.splitByTimeText.SelectAll()
		End If
	End Sub
	''' <summary>
	''' Each item shows its own thumbnail file if it exists, or else a generic video or audio image.
	''' The last Selected item decides the starting selection, and the first item is used if none is
	''' marked Selected.
	''' </summary>
	Private Sub SplitForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Me.Text = ReleaseInfo.CompanyName & " " & ReleaseInfo.ProductName

		For i As Integer = 0 To (_items.Count - 1)
			Dim path As String = _items.Item(i).ThumbnailImagePath
			If (IO.File.Exists(path)) Then
				Me.ImgPreList.AddImage(path)
			Else
				Dim retImg As Image = If(VideoPlay.IsVideo(_items(i).ItemConfigInfo.MediaItemInfo.FileName), _
										  PlayListView.ListItemsThumbnailVideo, _
										  PlayListView.ListItemsThumbnailAudio)
				Me.ImgPreList.AddImage(retImg)
			End If

			If (_items(i).Selected) Then
				Me.ImgPreList.SelectedIndex = i
			End If
		Next

		If Me.ImgPreList.SelectedIndex = -1 AndAlso Me._items.Count > 0 Then
			ImgPreList.SelectedIndex = 0
		End If
	End Sub

	''' <summary>
	''' Starting from 0, two ticks bring the opacity to 1 and stop the timer.
	''' </summary>
	Private Sub StartTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartTimer.Tick

		Me.Opacity += 0.5
		If (Me.Opacity >= 1.0) Then
			TryCast(sender, Timer).Enabled = False
		End If
	End Sub
	''' <summary>
	''' The handler is hooked to the new parent's SizeChanged so the title stays centred when that
	''' control is resized.
	''' </summary>
	Private Sub TitleLab_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		AddHandler Me.TitleLab.Parent.SizeChanged, AddressOf TitleLab_TextChanged
		FormStyleFunc.SetLabelCenterInControl(TitleLab, MainImage)
	End Sub

	Private Sub TitleLab_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		FormStyleFunc.SetLabelCenterInControl(TitleLab, MainImage)
	End Sub

End Class
End Namespace
