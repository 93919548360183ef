' Shows a read-only property dialog for the playlist item selected in the owning main form,
' filling labels with its output name, clip length and video and audio settings. The constructor
' applies the skin, then reparents the labels and button onto the background image and wires
' handlers that keep the title centered. The load handler reads the selection through mainForm, so
' that field must be set before the dialog is shown. Pressing the left button on the image or
' title drags the window.
Imports VideoConverter.Convercer
Imports VideoConverter.Convercer.ConverterManager
Imports VideoConverter.CustContrls
Imports VideoConverter.ProFile.Controls

Namespace VideoConverter
Public Class PropertForm
	''' <summary>
	''' Must be assigned by the caller before Load runs, since the load handler reads the current
	''' selection from it.
	''' </summary>
	Public mainForm As MainForm

#Region "Contrust"


	Public Sub New()

		' 此调用是 Windows 窗体设计器所必需的。
		InitializeComponent()
		' 在 InitializeComponent() 调用之后添加任何初始化。
		Call FormStyleFunc.LoadSkinInfo(Me)
		' Pushing the image to the back keeps the reparented controls drawn in front of it.
		Me.MainImage.SendToBack()
		Me.Audio_Bitrate_Lab.Parent = Me.MainImage
		Me.Channel_Lab.Parent = Me.MainImage
		Me.Frame_Lab.Parent = Me.MainImage
		Me.Length_Lab.Parent = Me.MainImage
		Me.Name_Lab.Parent = Me.MainImage
		Me.Resolution_Lab.Parent = Me.MainImage
		Me.Sample_Lab.Parent = Me.MainImage
		Me.TitleLab.Parent = Me.MainImage
		Me.Vdeo_Vitrate_Lab.Parent = Me.MainImage
		Me.NameVal_Lab.Parent = Me.MainImage
		Me.LengthVal_Lab.Parent = Me.MainImage
		Me.Ok_Btn.Parent = Me.MainImage
		Me.VideoEncoderLab.Parent = Me.MainImage
		Me.VideoEncoderText.Parent = Me.MainImage
		Me.AudioEncoderLab.Parent = Me.MainImage
		Me.AudioEncoderText.Parent = Me.MainImage
		AddHandler Me.TitleLab.TextChanged, AddressOf TitleLab_TextChanged
		AddHandler Me.TitleLab.ParentChanged, AddressOf TitleLab_ParentChanged
		' TitleLab's parent is MainImage by now, so resizing the image re-centers the title.
		AddHandler Me.TitleLab.Parent.SizeChanged, AddressOf TitleLab_TextChanged
		AddHandler Me.TitleLab.FontChanged, AddressOf TitleLab_TextChanged
		AddHandler Me.TitleLab.SizeChanged, AddressOf TitleLab_TextChanged

	End Sub

	''' <summary>
	''' Both buttons only close the dialog; nothing shown here is edited or saved.
	''' </summary>
	Private Sub ExitBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExitBtn.Click, Ok_Btn.Click
		Me.Close()
	End Sub
#End Region


#Region "Caption"

	Private Sub MainImage_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MainImage.MouseDown, TitleLab.MouseDown
		If e.Button = Windows.Forms.MouseButtons.Left Then
			UConut.ReleaseCapture()
			' Releasing capture and then sending WM_SYSCOMMAND (274) with a move-by-caption code
			' lets the form be dragged from the image or title.
			UConut.SendMessage(Me.Handle, 274, 61458, 0)
		End If
	End Sub

#End Region

#Region "Event"
	Private Sub PropertForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
		Dim item As PlayListItem
		item = Me.mainForm.playListView.SelectedItem
		Me.NameVal_Lab.Text = item.VideoOutName
		' The shown length is the trimmed span, end position minus start position.
		Me.LengthVal_Lab.Text = VideoPlay.FormatTime(item.ItemConfigInfo.MediaItemInfo.MediaEndPos - item.ItemConfigInfo.MediaItemInfo.MediaStartPos)
		Dim lstTag As List(Of TagConfigItem)
		lstTag = ConverterManager.ConvertProFile.GetProfileInfo(item.ConverterTypeId).CusConfigList
		Me.Resolution_Edt.Text = item.ItemConfigInfo.MediaItemInfo.Info.m_Width & "*" & item.ItemConfigInfo.MediaItemInfo.Info.m_Height
		Dim m_FrameRateNum As Double
		m_FrameRateNum = item.ItemConfigInfo.MediaItemInfo.Info.m_FrameRateNum
		Dim Frame As Double
		' For example, 30000 / 1001 gives 29.97 fps; a result that is not above zero is shown as
		' "0 fps".
		Frame = m_FrameRateNum / item.ItemConfigInfo.MediaItemInfo.Info.m_FrameRateDen
		If Frame > 0 Then
			Me.Frame_Edt.Text = String.Format("{0:f2}", Frame) & " fps"
		Else
			Me.Frame_Edt.Text = "0 fps"
		End If
		' VB "/" divides as floating point, so 128000 shows as "128 kbps" and 1500 as "1.5 kbps".
		Me.Vdeo_Vitrate_Edt.Text = CType(item.ItemConfigInfo.ConvertOptionInfo.video_bitrate / 1000, String) & " kbps"
		Me.VideoEncoderText.Text = item.ItemConfigInfo.ConvertOptionInfo.vcodec
		Me.Sample_Edt.Text = item.ItemConfigInfo.ConvertOptionInfo.audio_sample_rate & " Hz"
		Me.Channel_Edt.Text = item.ItemConfigInfo.ConvertOptionInfo.audio_channels & " Channel"
		Me.Audio_Bitrate_Edt.Text = CType(item.ItemConfigInfo.ConvertOptionInfo.audio_bitrate / 1000, String) & " kbps"
		Me.AudioEncoderText.Text = item.ItemConfigInfo.ConvertOptionInfo.acodec
		' Here the title is centered against the whole form, while the other handlers center it
		' against MainImage.
		FormStyleFunc.SetLabelCenterInControl(Me.TitleLab, Me)
	End Sub
#End Region

	Private Sub TitleLab_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		' Subscribes to the new parent's resize so the title follows whichever control now holds
		' it.
		AddHandler Me.TitleLab.Parent.SizeChanged, AddressOf TitleLab_TextChanged
		FormStyleFunc.SetLabelCenterInControl(Me.TitleLab, Me.MainImage)
	End Sub
	Private Sub TitleLab_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		FormStyleFunc.SetLabelCenterInControl(Me.TitleLab, Me.MainImage)
	End Sub

End Class
End Namespace
