Imports System.Runtime.InteropServices

Namespace VideoConverter
''' <summary>
''' Structures, enums and codes shared with the media engine EncoderDLL (FuncDLL.vb). The layout is
''' the contract with the native side, which is written in C against it:
''' - every structure is LayoutKind.Sequential with the default packing, i.e. each field at its
'''   natural alignment, as a C compiler lays out the same fields in the same order (x86-64: int64
'''   and double on 8, int32, float and enums on 4; the size rounds up to the largest alignment);
''' - Integer and every enum = int32_t, Long = int64_t, Single = float;
''' - strings are inline, NUL-terminated UTF-16 arrays of fixed length (ByValTStr, CharSet.Unicode):
'''   uint16_t name[N] on the C side (not wchar_t, which is 32-bit on Linux); N is MaxPath (260)
'''   for paths and texts, MaxName (64) for names, codecs and formats;
''' - times are microseconds; MediaItem arrays are laid back to back at a stride of Cbsize, which
'''   callers set to Marshal.SizeOf(MediaItem); ConvertOption.cbSize is its own marshalled size.
''' Field order below is the layout: add nothing in between. Marshal.SizeOf on x86-64 (gcc gives
''' the same): AudioStremInfo 132, MediaInfo 1088, WatermarkInfo 1208, MediaItem 2944 (Info at 528,
''' MediaStartPos at 1616, WaterMarkInfo at 1732), ConvertOption 1504 (m_SplitTime at 968).
''' Not imported project-wide: its FontStyle would clash with System.Drawing.FontStyle.
''' </summary>
Public NotInheritable Class StructDLL

    Public Const MaxPath As Integer = 260
    Public Const MaxName As Integer = 64
    Public Const MaxAudioStreams As Integer = 8

    ''' <summary>
    ''' EffectsArgs.arg1 holding this value marks the 3D effect as off.
    ''' </summary>
    Public Const NoneValue As Integer = -9999
    ''' <summary>
    ''' Default 3D depth on the edit dialog's track scale (track = value * 10, arg1 = value - 20).
    ''' </summary>
    Public Const DefaultDepthValue As Integer = 25

    Public Enum ResultCode
        E_OK = 0
        E_FAIL = 1
        E_OUTOFMEMORY = 2
        E_INVALIDARG = 3
        E_FILE_NOT_FOUND = 4
        E_OPEN_FILE_FAILED = 5
        E_NO_STREAM = 6
        E_UNSUPPORTED_FORMAT = 7
        E_CODEC_NOT_FOUND = 8
        E_WRITE_FILE_FAILED = 9
        E_ABORTED = 10
        E_BUSY = 11
    End Enum

    ''' <summary>
    ''' Names are shown in the edit dialog: "__" becomes ":" and "_" is dropped.
    ''' </summary>
    Public Enum ViewTypes
        Original = 0
        _4__3 = 1
        _16__9 = 2
    End Enum

    Public Enum ViewoMediaTypes
        VIDEO_MEDIA_TYPE_NORMAL = 0
    End Enum

    ''' <summary>
    ''' Clockwise rotation in degrees.
    ''' </summary>
    Public Enum RotateAngles
        ROTATE_ANGLE_0 = 0
        ROTATE_ANGLE_90 = 90
        ROTATE_ANGLE_180 = 180
        ROTATE_ANGLE_270 = 270
    End Enum

    ''' <summary>
    ''' Colour effects; names are shown with "_" as a space.
    ''' </summary>
    Public Enum Effects
        No_Effect = 0
        Gray = 1
        Emboss = 2
        Negative = 3
        Old_Film = 4
        Sharpen = 5
        Blur = 6
    End Enum

    ''' <summary>
    ''' 3D (anaglyph) effects; EffectsArgs.arg1 is the depth (-20 to 20), arg6 the effect.
    ''' </summary>
    Public Enum Effects_3D
        Turn_off_3D_Effect = 0
        Red_Cyan = 1
        Red_Green = 2
        Red_Blue = 3
        Yellow_Blue = 4
        Side_by_Side = 5
        Top_and_Bottom = 6
    End Enum

    Public Enum Water_Type
        WATERMARK_TYPE_NONE = 0
        WATERMARK_TYPE_IMAGE = 1
        WATERMARK_TYPE_TEXT = 2
    End Enum

    ''' <summary>
    ''' What changed in a watermark since the engine last drew it.
    ''' </summary>
    <Flags>
    Public Enum WATERMARK_FLAG
        WATERMARK_FLAG_CHANGE_NONE = 0
        WATERMARK_FLAG_CHANGE_AREA = 1
        WATERMARK_FLAG_CHANGE_IMAGE = 2
        WATERMARK_FLAG_CHANGE_ALL = 3
    End Enum

    ''' <summary>
    ''' Same bits as System.Drawing.FontStyle.
    ''' </summary>
    <Flags>
    Public Enum FontStyle
        FONTSTYLE_NONE = 0
        FONTSTYLE_BOLD = 1
        FONTSTYLE_ITALIC = 2
        FONTSTYLE_UNDERLINE = 4
        FONTSTYLE_STRIKEOUT = 8
    End Enum

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
    Public Structure AudioStremInfo
        ''' <summary>1 when the stream exists.</summary>
        Public m_bAudioStream As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=MaxName)>
        Public m_audioStreamName As String
    End Structure

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
    Public Structure MediaInfo
        Public m_Width As Integer
        Public m_Height As Integer
        Public m_Duration As Long
        ''' <summary>Frame rate = m_FrameRateNum / m_FrameRateDen.</summary>
        Public m_FrameRateNum As Integer
        Public m_FrameRateDen As Integer
        Public m_AudioSteamCnt As Integer
        Public m_defaultAudioStream As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=MaxAudioStreams)>
        Public m_AudioStreamInfo As AudioStremInfo()
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Public Structure EffectsArgs
        Public arg1 As Integer
        Public arg2 As Integer
        Public arg3 As Integer
        Public arg4 As Integer
        Public arg5 As Integer
        Public arg6 As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
    Public Structure WaterFontInfo
        ''' <summary>ARGB, as Color.ToArgb.</summary>
        Public fontColor As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=MaxName)>
        Public fontName As String
        Public fontSize As Integer
        Public fontStyle As StructDLL.FontStyle
    End Structure

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
    Public Structure WatermarkInfo
        Public watermartType As Water_Type
        Public m_changed_flag As WATERMARK_FLAG
        ''' <summary>Area in pixels of the cropped picture.</summary>
        Public water_X As Integer
        Public water_Y As Integer
        Public water_W As Integer
        Public water_H As Integer
        ''' <summary>0 (clear) to 255 (opaque).</summary>
        Public transparency As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=MaxPath)>
        Public waterText As String
        ''' <summary>Image file of an image watermark.</summary>
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=MaxPath)>
        Public waterImage As String
        Public fontInfo As WaterFontInfo
    End Structure

    ''' <summary>
    ''' One input (or one span of an input) with its edits.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
    Public Structure MediaItem
        Public Cbsize As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=MaxPath)>
        Public FileName As String
        Public MediaType As ViewoMediaTypes
        Public Info As MediaInfo
        Public MediaStartPos As Long
        Public MediaEndPos As Long
        Public CropX As Integer
        Public CropY As Integer
        Public CropW As Integer
        Public CropH As Integer
        Public ViewType As ViewTypes
        Public RotateAngle As RotateAngles
        ''' <summary>1 mirrors horizontally (X) or vertically (Y).</summary>
        Public RotateFlip_X As Integer
        Public RotateFlip_Y As Integer
        ''' <summary>-200 to 200, 0 unchanged.</summary>
        Public Brightness As Integer
        Public Contrast As Integer
        Public Satruation As Integer
        Public EffectID As Effects
        Public EffectID_3d As Effects_3D
        Public PEffectArgs_3D As EffectsArgs
        ''' <summary>1 unchanged, up to 3.</summary>
        Public Volume As Single
        ''' <summary>Whole seconds.</summary>
        Public FadeIn_length As Integer
        Public FadeOut_length As Integer
        Public VideoDisable As Integer
        Public AudioDisable As Integer
        Public AudioStreamIndex As Integer
        Public WaterMarkInfo As WatermarkInfo
    End Structure

    ''' <summary>
    ''' Output settings of one conversion. Width/Height 0 keep the input size; frame rate =
    ''' frame_den / frame_num; bitrates in bit/s; m_SplitTime 0 = one file, else a new file every
    ''' so many microseconds; unregistered (1 = unregistered) asks for logofile as trial watermark.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
    Public Structure ConvertOption
        Public cbSize As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=MaxPath)>
        Public outfile As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=MaxName)>
        Public format As String
        Public device As Integer
        Public video_disable As Integer
        Public audio_disable As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=MaxName)>
        Public vcodec As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=MaxName)>
        Public acodec As String
        Public Width As Integer
        Public Height As Integer
        Public aspect_width As Integer
        Public aspect_height As Integer
        Public frame_num As Integer
        Public frame_den As Integer
        Public video_bitrate As Integer
        Public audio_bitrate As Integer
        Public audio_sample_rate As Integer
        Public audio_channels As Integer
        Public audio_sample_bits As Integer
        Public m_SplitTime As Long
        Public unregistered As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=MaxPath)>
        Public logofile As String
    End Structure

    ''' <summary>
    ''' Text for a failed engine call; empty for E_OK and for codes without a text.
    ''' </summary>
    Public Shared Function GetErrorString(ByVal code As ResultCode) As String
        Select Case code
            Case ResultCode.E_FAIL : Return "The operation failed."
            Case ResultCode.E_OUTOFMEMORY : Return "Not enough memory."
            Case ResultCode.E_INVALIDARG : Return "Invalid parameter."
            Case ResultCode.E_FILE_NOT_FOUND : Return "The file was not found."
            Case ResultCode.E_OPEN_FILE_FAILED : Return "The file could not be opened."
            Case ResultCode.E_NO_STREAM : Return "The file holds no audio or video stream."
            Case ResultCode.E_UNSUPPORTED_FORMAT : Return "The file format is not supported."
            Case ResultCode.E_CODEC_NOT_FOUND : Return "No codec was found for the stream."
            Case ResultCode.E_WRITE_FILE_FAILED : Return "The output file could not be written."
            Case ResultCode.E_ABORTED : Return "The operation was stopped."
            Case ResultCode.E_BUSY : Return "The engine is busy."
        End Select
        Return String.Empty
    End Function
End Class
End Namespace
