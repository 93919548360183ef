' Holds the state and control references for a video editing form. The state covers lists of media
' item settings and playlist entries, flags for timer and watermark handling, a watermark
' selection list and a counter for the volume display. The controls are the form's buttons,
' sliders, numeric boxes, panels and labels, and window message identifiers are declared alongside
' them. Controls declared WithEvents can have their events bound through Handles clauses, while
' plain fields such as labels and panels cannot.
Namespace VideoConverter
Partial Public Class VideoEditForm
    Inherits Form

#Region "变量定义"

    ''' <summary>
    ''' Reference-type fields like these lists start as Nothing until assigned.
    ''' </summary>
    Private _itemOptions As List(Of StructDLL.MediaItem)
    Private _items As List(Of VideoConverter.CustContrls.PlayListItem)
    ''' <summary>
    ''' Constant of 20; being Const, it is fixed at compile time and shared by every instance.
    ''' </summary>
    Private Const _minWidthHeight As Integer = 20
    Private _notNumValueChanged As Boolean
    Private _timerRun As Boolean
    Private isWater As Boolean
    ''' <summary>
    ''' Dim at class level gives the same private access as the Private fields around it.
    ''' </summary>
    Dim _itemWaterSelect As List(Of Integer)
    Private _showVolumeValueTime As Integer
#End Region

#Region "辅助窗体消息"
    ''' <summary>
    ''' These three message values lie above WM_USER (&amp;H400) and below &amp;H8000, the range
    ''' Windows reserves for application-defined messages, so they cannot clash with system
    ''' messages.
    ''' </summary>
    Const MSG_CROP_CHANGE As Integer = &H7EB
    Const MSG_RENDER_END As Integer = &H7EA
    Const MSG_WATERMARK_CHANGE As Integer = &H7EC
    ''' <summary>
    ''' Value 5 is the standard Windows WM_SIZE message, sent when a window's size changes.
    ''' </summary>
    Const WM_SIZE As Integer = 5
#End Region

    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' WithEvents lets methods attach to this button with a Handles clause, and assigning a new
    ''' instance to the field moves those handlers to it.
    ''' </summary>
    Private WithEvents ApplytoallBtn As Controls.XuImageButton
    Private BottomLab As Label
    Private WithEvents BottomNum As NumericUpDown
    Private BrightLab As Label
    Private WithEvents btn_addVol As Controls.XuImageButton
    Private WithEvents btn_audioReset As Controls.XuImageButton
    Private WithEvents btn_effectReset3D As Controls.XuImageButton
    Private WithEvents btn_subVol As Controls.XuImageButton
    Private ContrastLab As Label
    Private WithEvents CropResetBtn As Controls.XuImageButton
    Private DepthLab As Label
    Private WithEvents EffectBox As ComboBox
    Private WithEvents EffectBox_3d As CustContrls.NewCombobox
    Private WithEvents EffectBright_Track As Controls.PlayProgressBar
    Private WithEvents EffectContrast_Track As Controls.PlayProgressBar
    Private WithEvents EffectDepth_Track As Controls.PlayProgressBar
    Private EffectLab As Label
    Private EffectLab_3d As Label
    Private WithEvents EffectResetBtn As Controls.XuImageButton
    Private WithEvents EffectSaturation_Track As Controls.PlayProgressBar
    Private WithEvents ExitBtn As Controls.XuImageButton
    Private WithEvents AntiClockwiseVideoBtn As Controls.XuImageButton
    Private WithEvents ImageWaterBtn As Controls.XuImageButton
    Private IMG_Glasses As CustContrls.DRMImageList
    Private ImgPreList As CustContrls.ImagePreviewList
    Private LeftLab As Label
    Private WithEvents LeftNum As NumericUpDown
    Private WithEvents MainImage As PictureBox
    Private WithEvents MinBtn As Controls.XuImageButton
    Private OutputPanel As Panel
    Private WithEvents OkBtn As Controls.XuImageButton
    Private OriginalPanel As CustContrls.DoubleBufferedPanel
    Private PlayerTimeLab As Label
    Private WithEvents PlayBtn As Controls.XuImageButton
    Private pic_playaudio As PictureBox
    Private WithEvents rbImageType As Controls.NewRadioButton
    Private WithEvents rbNone As Controls.NewRadioButton
    Private WithEvents rbTextType As Controls.NewRadioButton
    Private RightLab As Label
    Private WithEvents RightNum As NumericUpDown
    Private SaturationLab As Label
    Private WithEvents SetFadeInDownBtn As Controls.XuImageButton
    Private WithEvents SetFadeInUpBtn As Controls.XuImageButton
    Private ShowFadeInLab As Label
    Private ShowFadeInPic As PictureBox
    Private ShowFadeOutLab As Label
    Private ShowFadeOutPic As PictureBox
    Private Tab3DEffectPanel As Panel
    Private TabAudioEffectPanel As Panel
    Private TabCropPanel As Panel
    Private TabEffectPanel As Panel
    Private TabWatermarkPanel As Panel
    Private TopLab As Label
    Private TransparencyLab As Label
    Private TransparencyNumLab As Label
    ''' <summary>
    ''' Declared without WithEvents, so no Handles clause can bind to this progress bar; its events
    ''' can only be handled through AddHandler.
    ''' </summary>
    Private VideoTrack_TBar As Controls.PlayProgressBar
    Private VolumeFadeInLab As Label
    Private VolumeFadeOutLab As Label
    Private VolumeLab As Label
    Private VolumeValueLab As Label
    Private ZoomLab As Label
    Private WithEvents HorizontalVideoBtn As Controls.XuImageButton
    Private WithEvents ClockwiseVideoBtn As Controls.XuImageButton

End Class
End Namespace
