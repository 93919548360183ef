' Applies an XML-described skin to a Windows Forms form. StartSetSkin builds an instance for a
' skin and language, and ChangeFrm loads the form's XML file and up to three sprite sheets, then
' walks the form's controls. For each control whose Name matches a node under FileS,
' GetElementInfo parses that node into shared per-element fields, and SetConSkinPro applies
' position, visibility, font, colors and images cut from a sheet by GetPicBmp, GetPicBmpT and
' KiCut. Every control's settings pass through the same instance fields, so each node must be
' parsed immediately before its control is styled. A panel recurses into its children only after
' its own settings are applied. The sheets are disposed when StartSetSkin finishes, whether it
' returns True, returns False or throws.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Xml
Imports System.Windows.Forms
Imports System.IO
Namespace VideoConverter
''' <summary>
''' 皮肤转换类 传入窗体名称 与  窗体控件集合   实现皮肤转化
''' </summary>
''' <remarks></remarks>


Public Class ElementObject

    ''' <summary>
    ''' Only StyleId is read when styling: 0 clears a XuImageButton's images, 1 cuts one four-state
    ''' set, and 2 cuts two sets.
    ''' </summary>
    Private ElementStyle As RElementStyle   '窗体及各元件的配色方案账号一般用同一
    ''' <summary>
    ''' Reset to the defaults in InitElFont before every node is parsed, so font values never carry
    ''' over from the previous control.
    ''' </summary>
    Private ElementFont As RElementFont     '元件字体等样式信息
    ''' <summary>
    ''' Placed onto the control unless it is docked Fill. GetPicBmp also falls back to its Width or
    ''' Height as the frame size when a strip does not split evenly into four.
    ''' </summary>
    Private ElementPos As RElement          '元件位置信息、宽高信息
    ''' <summary>
    ''' A source rectangle on the chosen sheet. A PictureBox, XuImageButton, PlayProgressBar,
    ''' NewRadioButton or NewCheckButton gets images only when this has a positive width and height.
    ''' </summary>
    Private EImage As RElement              '元件图片位置信息、宽高信息
    ''' <summary>
    ''' Read only for a PlayProgressBar's foreground image. ClearData(True) does not reset it.
    ''' </summary>
    Private EImageL As RElement             '进度条等前景图片位置信息、宽高信息
    ''' <summary>
    ''' The second four-state strip: the StyleId 2 button set, the progress-bar knob, the radio
    ''' button's "No" states and the check button's "Yes" states.
    ''' </summary>
    Private EImageR As RElement             '图片位置信息、宽高信息
    ''' <summary>
    ''' Cut for Panel and PlayListView backgrounds. An empty rectangle yields Nothing, which
    ''' replaces any background already set.
    ''' </summary>
    Private BackgroundImage As RElement     '背景图片位置信息、宽高信息
    ''' <summary>
    ''' Handed from ChangeFrm to every SetConSkinPro call, including the recursive calls for panel
    ''' children.
    ''' </summary>
    Private ParElementDefult As RElement = New RElement()

    Private Structure RElementStyle
        Public BackGroundColor As Color '背景色 用于窗体
        Public SelectColor As Color     '选中背景色
        Public GridLineColor As Color   '网格线颜色 用于panel中的自画线
        Public StyleId As Integer
    End Structure

    Private Structure RElementFont
        Public EFontName As String      '字体
        Public EFontSize As Single      '字体大小
        Public EFontColor As Color      '字体前景色
        Public EFrameColor As Color     '字体输入 前景色
        Public EFontStyle As FontStyle  '字体样式 粗体、斜体等
    End Structure

    ''' <summary>
    ''' Used both for where a control sits on its parent and for a pixel region cut from a skin
    ''' sheet. In the XML it is written as "left,top,width,height".
    ''' </summary>
    Private Structure RElement
        Public left As Integer  '距离窗体左端距离
        Public Top As Integer   '距离窗体上端距离
        Public Width As Integer
        Public Height As Integer
    End Structure


    Private ElementVisable As Boolean '元件默认是否可见
    Private ElementEnable As Boolean  '元件默认是否可用

    Private ElementMoveText As Boolean  '按钮文字移动 移动量在api.BtnTextMove中设置 只在新版按钮xuimagebutton中有效
    Private ElementShowCaption As Boolean '是否显示文字 只在新版按钮xuimagebutton有效

    ''' <summary>
    ''' Kept as the raw XML text and translated with ColorTranslator.FromHtml only when the control
    ''' is styled. An empty value means the control's color is left alone, and ClearData empties it
    ''' for each element.
    ''' </summary>
    Private BackColor As String '要设置的背景色
    ''' <summary>
    ''' Unlike BackColor, this is never cleared between nodes. A TrimListView node without its own
    ''' SelectedItemBackColor therefore takes the last value read from any earlier node.
    ''' </summary>
    Private SelectedItemBackColor As String '要设置的选中背景色

    ''' <summary>
    ''' Holds the children of /Skin/Item/FileS, which GetSelXmlN matches to controls by their Name
    ''' attribute.
    ''' </summary>
    Private NodeList As XmlNodeList '当前窗体的xml_dom配置节点NodeList

    ''' <summary>
    ''' The slot is the position of the PicPath child, not its Id. A slot whose Id is outside 1 to 3
    ''' stays Nothing, so File.Exists fails and no bitmap is loaded for it.
    ''' </summary>
    Private PicPathStr(2) As String                     '图片路径 0=最小化 1=最大化 2=样式主图片集路径
    ''' <summary>
    ''' Filled in LoadXmlPro and disposed by ClearBmp at the end of StartSetSkin. A slot stays
    ''' Nothing when its file does not exist, and any cut from that slot then comes back as Nothing.
    ''' </summary>
    Private PicArray(2) As Bitmap                       '当前窗体需要使用到的图片数组

    Private skinName As String = ""
    Private targetForm As Form '影响窗体指针
    Private XmlPath As String = ""

    ''' <summary>
    ''' Any nonzero value means vertical, because Convert.ToBoolean treats every nonzero integer as
    ''' True.
    ''' </summary>
    Private PicGetTag As Integer '获取主图片的方向 0=水平取 1=垂直取
    ''' <summary>
    ''' Read as one-based: a value of n selects PicArray(n - 1), which is the sheet from the nth
    ''' PicPath child.
    ''' </summary>
    Private ElementPicType As Integer     '元件的主图片来自于PictureType中的哪张 0=最小化 1=最大化 2=样式主图片组

    ''' <summary>
    ''' GetPicBmp divides a strip by this to get one frame when the strip's length is a multiple of
    ''' four.
    ''' </summary>
    Private Const BtnShowStatCount As Integer = 4 '按钮状态数
    ''' <summary>
    ''' These are the frame indexes within a four-state strip. The styling code passes the matching
    ''' literals 0 to 3 to GetPicBmp.
    ''' </summary>
    Private Const ENormal As Integer = 0
    Private Const EMouseHover As Integer = 1
    Private Const EMouseDown As Integer = 2
    Private Const EDisabled As Integer = 3

    ''' <summary>
    ''' These -1 defaults reach TrimListView unchanged when no node sets them. GetElementInfo does
    ''' not reset them, so once set, a value stays for later nodes too.
    ''' </summary>
    Private ElementTITtileL As Integer = -1   'ListView标头字体左
    Private ElementTIStartL As Integer = -1   'ListView标头开始时间字体左
    Private ElementTIEndL As Integer = -1     'ListView标头结束时间字体左
    Private ElementTILengthL As Integer = -1  'ListView标头时间计算长度字体左

    Private Const LangNameTital As String = "Lang_"

    ''' <summary>
    ''' Parsed from "width,height" and copied to an ImagePreviewList together with ElementSpacing.
    ''' </summary>
    Private ElementImgSize As Size  '图片列表中元件大小 预览图片宽 预览图片高
    Private ElementSpacing As Integer  '图片列表中元件间间隔

    Private langName As String '要设置的语言名称

    Private ElementLineSpacing As Integer '行与行间隔
    Private ElementColumnSpancing As Integer '列与列间隔

    ''' <summary>
    ''' Each ElementLI rectangle is used when a PlayListView is styled. GetPicBmpT cuts most of them
    ''' whole, and GetPicBmp splits the list-item button strips into four states.
    ''' </summary>
    Private ElementLIOutName As RElement '标题设置
    Private ElementLIFileTime As RElement '时长设置
    Private ElementLIViewSize As RElement '分辨率设置
    Private ElementLIAudioInfo As RElement '音频信息设置
    Private ElementLISubTitle As RElement '字幕设置
    Private ElementLIOperation As RElement '下部操作栏背景框
    Private ElementLIAudioStreamBtn As RElement '音频按钮 选中 进入音频流提取界面
    Private ElementLIDelete As RElement  '删除按钮
    Private ElementLIUp As RElement '向上按钮
    Private ElementLIDown As RElement '向下按钮
    Private ElementLIAudioStreamPic As RElement '音视转换按钮
    Private ElementLIStopB As RElement '停止按钮或开始转换按钮
    Private ElementLIStop As RElement '中间按钮
    Private ElementLIProBack As RElement '进度条背景
    Private ElementLIProFore As RElement '进度条前景
    Private ElementLIThumbnailVideo As RElement '视频文件缩略图背景
    Private ElementLIThumbnailAudio As RElement '音频文件缩略图背景
    Private ElementLITypeMO As RElement '音视转换按钮 鼠标划过
    Private ElementLITypeMD As RElement '音视转换按钮 鼠标点击
    Private ElementLIStateSuccess As RElement '转换状态 成功
    Private ElementLIStateFailed As RElement '转换状态 失败
    Private ElementLIBack As RElement '列表项背景
    ''' <summary>
    ''' The ElementIPImg rectangles are sheet regions for an ImagePreviewList. ElementIPL,
    ''' ElementIPR, ElementIPRoll and ElementIPPan are the sizes and positions of its inner parts.
    ''' </summary>
    Private ElementIPImgL As RElement
    Private ElementIPImgR As RElement
    Private ElementIPImgRoll As RElement
    Private ElementIPImgSelected As RElement
    Private ElementIPImgPan As RElement
    Private ElementIPR As RElement
    Private ElementIPRoll As RElement
    Private ElementIPPan As RElement
    Private ElementIPL As RElement
    ''' <summary>
    ''' Holds the ImageList rectangles in XML order. SetConSkinPro cuts each one for a DRMImageList.
    ''' </summary>
    Private lstIMG As New List(Of RElement)
    ''' <summary>
    ''' 皮肤转换类 构造函数 初始化传入配置文件路径
    ''' </summary>
    ''' <param name="skinName">所用的皮肤名称</param>
    ''' <param name="langName">所是用的语言</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal skinName As String, ByVal langName As String)
        ' Skins live under the application's startup folder, one subfolder per skin name, with one
        ' XML file per form.
        XmlPath = Application.StartupPath & "\skins\"
        ' Nothing means the saved user option is used. An empty string is kept as given.
        Me.skinName = If(skinName Is Nothing, AppInfo.SysSetInfo.SysUserSetInfo.Options.SkinStr, skinName)
        ' An empty language name later turns off the language-specific sheet substitution in
        ' LoadXmlPro.
        Me.langName = If(langName Is Nothing, AppInfo.SysSetInfo.SysUserSetInfo.Options.LangStr, langName)
    End Sub

    ''' <summary>
    ''' 应用皮肤配置 循环设置控件属性
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ChangeFrm() As Boolean
        ' If the XML file is absent or cannot be read, the method stops here before any control is
        ' touched, so the form keeps its designer look.
        If Not LoadXmlPro() Then
            Return False
        End If
        Dim Count As Integer = targetForm.Controls.Count()
        ' Only the form's direct children are visited. Nested controls are reached only through
        ' the Panel branch of SetConSkinPro, so children of other containers such as a GroupBox
        ' keep their designer settings.
        For Each Control As Control In targetForm.Controls
            '设置指定的属性
            SetConSkinPro(Control, ParElementDefult)
        Next
        Return True
    End Function

    ''' <summary>
    ''' 释放资源
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClearBmp()
        ' Runs once at the end of StartSetSkin. Slots that were never loaded are Nothing and are
        ' skipped.
        For Each BM As Bitmap In PicArray
            If Not BM Is Nothing Then
                BM.Dispose()
            End If
        Next
    End Sub
    ''' <summary>
    ''' 清空元件属性信息
    ''' </summary>
    ''' <param name="p">是否初始化所有属性值</param>
    ''' <remarks></remarks>
    Private Sub ClearData(Optional ByVal p As Boolean = False)
        ' The full reset runs only when p is True. GetElementInfo calls this without p, so for
        ' each element only the two assignments after this block run.
        If p Then
            For P1 As Integer = 0 To 2
                ' vbNullChar is not a valid path, so File.Exists returns False for a cleared slot
                ' and no bitmap is loaded.
                PicPathStr(P1) = vbNullChar
            Next
            ElementPos.left = 0
            ElementPos.Top = 0
            ElementPos.Width = 0
            ElementPos.Height = 0
            EImage.left = 0
            EImage.Top = 0
            EImage.Width = 0
            EImage.Height = 0
            EImageR.left = 0
            EImageR.Top = 0
            EImageR.Width = 0
            EImageR.Height = 0
            ElementStyle.BackGroundColor = Color.Black
            ElementStyle.SelectColor = Color.Black
            ElementStyle.GridLineColor = Color.Black
            ElementStyle.StyleId = 0
            ElementVisable = False
            ElementEnable = False
            ElementPicType = 0
            PicGetTag = 0
        End If
        BackColor = ""
        ElementMoveText = False
    End Sub

    ''' <summary>
    ''' 获取元件属性信息
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetElementInfo(ByVal SelNodeX As XmlNode)
        ' Font defaults are set first so that FontStyleBold and FontStyleItalic, which only add
        ' flags, start from Regular for every node.
        Call InitElFont()
        ' Only the font, BackColor, MoveText, ShowCaption and the ImageList rectangles are reset for each element. Position,
        ' picture rectangles, style, visibility and enabled state keep the previous control's
        ' values unless this node sets them, so a node should give every value its control uses.
        Call ClearData()
        ElementShowCaption = False
        lstIMG.Clear()
        ' Children are matched by their Name attribute, not their element name, and handled in
        ' document order, so a repeated plain setting overwrites the earlier one. Unknown names
        ' are ignored. A malformed number or color throws, and nothing here catches the exception.
        For Each x1 As XmlNode In SelNodeX.ChildNodes
            Dim sTag As String
            ' Every child must carry a Name attribute. Without one, the lookup returns Nothing and
            ' reading Value throws.
            sTag = x1.Attributes("Name").Value

            If sTag = "Enabled" Then
                ' Convert.ToBoolean on a string accepts only "True" or "False", in any letter
                ' case. Text such as "1" throws.
                ElementEnable = Convert.ToBoolean(x1.InnerText)
            ElseIf sTag = "ShowCaption" Then
                ElementShowCaption = Convert.ToBoolean(x1.InnerText)
            ElseIf sTag = "Visible" Then
                ElementVisable = Convert.ToBoolean(x1.InnerText)
            ElseIf sTag = "PicName" Then
                ' Stored as given. GetPicBmp and GetPicBmpT subtract one to index PicArray, so 1
                ' to 3 are the usable values.
                ElementPicType = Convert.ToInt32(x1.InnerText)
            ElseIf sTag = "PicGetTag" Then
                PicGetTag = Convert.ToInt32(x1.InnerText)
            ElseIf sTag = "Left" Then
                ElementPos.left = Convert.ToInt32(x1.InnerText)
            ElseIf sTag = "Top" Then
                ElementPos.Top = Convert.ToInt32(x1.InnerText)
            ElseIf sTag = "Width" Then
                ElementPos.Width = Convert.ToInt32(x1.InnerText)
            ElseIf sTag = "Height" Then
                ElementPos.Height = Convert.ToInt32(x1.InnerText)
            ElseIf sTag = "PicPosLeft" Then
                EImage.left = Convert.ToInt32(x1.InnerText)
            ElseIf sTag = "PicPosTop" Then
                EImage.Top = Convert.ToInt32(x1.InnerText)
            ElseIf sTag = "PicPosWidth" Then
                EImage.Width = Convert.ToInt32(x1.InnerText)
            ElseIf sTag = "PicPosHeight" Then
                EImage.Height = Convert.ToInt32(x1.InnerText)
            ElseIf sTag = "PicBarLeftL" Then
                EImageL.left = Convert.ToInt32(x1.InnerText)
            ElseIf sTag = "PicBarTopL" Then
                EImageL.Top = Convert.ToInt32(x1.InnerText)
            ElseIf sTag = "PicBarWidthL" Then
                EImageL.Width = Convert.ToInt32(x1.InnerText)
            ElseIf sTag = "PicBarHeightL" Then
                EImageL.Height = Convert.ToInt32(x1.InnerText)
            ElseIf sTag = "PicBarPosLeft" Then
                EImageR.left = Convert.ToInt32(x1.InnerText)
            ElseIf sTag = "PicBarPosTop" Then
                EImageR.Top = Convert.ToInt32(x1.InnerText)
            ElseIf sTag = "PicBarPosWidth" Then
                EImageR.Width = Convert.ToInt32(x1.InnerText)
            ElseIf sTag = "PicBarPosHeight" Then
                EImageR.Height = Convert.ToInt32(x1.InnerText)
            ElseIf sTag = "MoveText" Then
                ElementMoveText = Convert.ToBoolean(x1.InnerText)
            ElseIf sTag = "FontSize" Then
                ' Parsed as an integer, so the size must be a whole number such as 9; "9.5"
                ' throws.
                ElementFont.EFontSize = Convert.ToInt32(x1.InnerText)
            ElseIf sTag = "FontName" Then
                ElementFont.EFontName = x1.InnerText
            ElseIf sTag = "FontStyleBold" Then
                ' A False value leaves the style unchanged rather than clearing the flag. Because
                ' InitElFont starts every node at Regular, the flag can only come from this node.
                If Convert.ToBoolean(x1.InnerText) Then
                    ElementFont.EFontStyle = ElementFont.EFontStyle Or FontStyle.Bold
                End If
            ElseIf sTag = "FontStyleItalic" Then
                If Convert.ToBoolean(x1.InnerText) Then
                    ElementFont.EFontStyle = ElementFont.EFontStyle Or FontStyle.Italic
                End If
            ElseIf sTag = "FontColor" Then
                ' FromHtml accepts forms such as "#RRGGBB" or a known color name such as "Red".
                ElementFont.EFontColor = System.Drawing.ColorTranslator.FromHtml(x1.InnerText)
            ElseIf sTag = "FrameColor" Then
                ElementFont.EFrameColor = System.Drawing.ColorTranslator.FromHtml(x1.InnerText)
            ElseIf sTag = "BackGroundColor" Then
                ElementStyle.BackGroundColor = System.Drawing.ColorTranslator.FromHtml(x1.InnerText)
            ElseIf sTag = "SelectColor" Then
                ElementStyle.SelectColor = System.Drawing.ColorTranslator.FromHtml(x1.InnerText)
            ElseIf sTag = "GridLineColor" Then
                ElementStyle.GridLineColor = System.Drawing.ColorTranslator.FromHtml(x1.InnerText)
            ElseIf sTag = "StyleId" Then
                ElementStyle.StyleId = Convert.ToInt32(x1.InnerText)
            ElseIf sTag = "ImageList" Then
                ' Entries are "left,top,width,height" joined by ';'. An empty entry, such as one
                ' after a trailing ';', fails in Convert.ToInt32. lstIMG is cleared for each
                ' element, so it holds only this node's ImageList entries.
                For Each sData As String In x1.InnerText.Split(";"c)
                    ' For example, "0,0,40,20;40,0,40,20" yields two rectangles, and the second
                    ' one starts at x 40.
                    Dim DD() As String = sData.Split(","c)
                    Dim EL As RElement
                    EL.left = Convert.ToInt32(DD(0))
                    EL.Top = Convert.ToInt32(DD(1))
                    EL.Width = Convert.ToInt32(DD(2))
                    EL.Height = Convert.ToInt32(DD(3))
                    lstIMG.Add(EL)
                Next
            ElseIf sTag = "ElementIPImgL" Then
                ' Each four-value setting is "left,top,width,height". Fewer than four parts throws
                ' IndexOutOfRangeException, and extra parts are ignored.
                Dim DD() As String = x1.InnerText.Split(","c)
                ElementIPImgL.left = Convert.ToInt32(DD(0))
                ElementIPImgL.Top = Convert.ToInt32(DD(1))
                ElementIPImgL.Width = Convert.ToInt32(DD(2))
                ElementIPImgL.Height = Convert.ToInt32(DD(3))
            ElseIf sTag = "ElementIPImgR" Then
                Dim DD() As String = x1.InnerText.Split(","c)
                ElementIPImgR.left = Convert.ToInt32(DD(0))
                ElementIPImgR.Top = Convert.ToInt32(DD(1))
                ElementIPImgR.Width = Convert.ToInt32(DD(2))
                ElementIPImgR.Height = Convert.ToInt32(DD(3))
            ElseIf sTag = "ElementIPImgRoll" Then
                Dim DD() As String = x1.InnerText.Split(","c)
                ElementIPImgRoll.left = Convert.ToInt32(DD(0))
                ElementIPImgRoll.Top = Convert.ToInt32(DD(1))
                ElementIPImgRoll.Width = Convert.ToInt32(DD(2))
                ElementIPImgRoll.Height = Convert.ToInt32(DD(3))
            ElseIf sTag = "ElementIPImgPan" Then
                Dim DD() As String = x1.InnerText.Split(","c)
                ElementIPImgPan.left = Convert.ToInt32(DD(0))
                ElementIPImgPan.Top = Convert.ToInt32(DD(1))
                ElementIPImgPan.Width = Convert.ToInt32(DD(2))
                ElementIPImgPan.Height = Convert.ToInt32(DD(3))
            ElseIf sTag = "ElementIPImgSelected" Then
                Dim DD() As String = x1.InnerText.Split(","c)
                ElementIPImgSelected.left = Convert.ToInt32(DD(0))
                ElementIPImgSelected.Top = Convert.ToInt32(DD(1))
                ElementIPImgSelected.Width = Convert.ToInt32(DD(2))
                ElementIPImgSelected.Height = Convert.ToInt32(DD(3))
            ElseIf sTag = "ElementIPL" Then
                Dim DD() As String = x1.InnerText.Split(","c)
                ElementIPL.left = Convert.ToInt32(DD(0))
                ElementIPL.Top = Convert.ToInt32(DD(1))
                ElementIPL.Width = Convert.ToInt32(DD(2))
                ElementIPL.Height = Convert.ToInt32(DD(3))
            ElseIf sTag = "ElementIPR" Then
                Dim DD() As String = x1.InnerText.Split(","c)
                ElementIPR.left = Convert.ToInt32(DD(0))
                ElementIPR.Top = Convert.ToInt32(DD(1))
                ElementIPR.Width = Convert.ToInt32(DD(2))
                ElementIPR.Height = Convert.ToInt32(DD(3))
            ElseIf sTag = "ElementIPRoll" Then
                Dim DD() As String = x1.InnerText.Split(","c)
                ElementIPRoll.left = Convert.ToInt32(DD(0))
                ElementIPRoll.Top = Convert.ToInt32(DD(1))
                ElementIPRoll.Width = Convert.ToInt32(DD(2))
                ElementIPRoll.Height = Convert.ToInt32(DD(3))
            ElseIf sTag = "ElementIPPan" Then
                Dim DD() As String = x1.InnerText.Split(","c)
                ElementIPPan.left = Convert.ToInt32(DD(0))
                ElementIPPan.Top = Convert.ToInt32(DD(1))
                ElementIPPan.Width = Convert.ToInt32(DD(2))
                ElementIPPan.Height = Convert.ToInt32(DD(3))
            ElseIf sTag = "ElementImgSize" Then
                ' Takes two values, "width,height", for the preview image size.
                Dim DD() As String = x1.InnerText.Split(","c)
                ElementImgSize.Width = Convert.ToInt32(DD(0))
                ElementImgSize.Height = Convert.ToInt32(DD(1))
            ElseIf sTag = "ElementSpacing" Then
                ElementSpacing = Convert.ToInt32(x1.InnerText)
            ElseIf sTag = "ElementLIStateFailed" Then
                Dim DD() As String = x1.InnerText.Split(","c)
                ElementLIStateFailed.left = Convert.ToInt32(DD(0))
                ElementLIStateFailed.Top = Convert.ToInt32(DD(1))
                ElementLIStateFailed.Width = Convert.ToInt32(DD(2))
                ElementLIStateFailed.Height = Convert.ToInt32(DD(3))
            ElseIf sTag = "ElementLIStateSuccess" Then
                Dim DD() As String = x1.InnerText.Split(","c)
                ElementLIStateSuccess.left = Convert.ToInt32(DD(0))
                ElementLIStateSuccess.Top = Convert.ToInt32(DD(1))
                ElementLIStateSuccess.Width = Convert.ToInt32(DD(2))
                ElementLIStateSuccess.Height = Convert.ToInt32(DD(3))
            ElseIf sTag = "ElementLIThumbnailVideo" Then
                Dim DD() As String = x1.InnerText.Split(","c)
                ElementLIThumbnailVideo.left = Convert.ToInt32(DD(0))
                ElementLIThumbnailVideo.Top = Convert.ToInt32(DD(1))
                ElementLIThumbnailVideo.Width = Convert.ToInt32(DD(2))
                ElementLIThumbnailVideo.Height = Convert.ToInt32(DD(3))
            ElseIf sTag = "ElementLIThumbnailAudio" Then
                Dim DD() As String = x1.InnerText.Split(","c)
                ElementLIThumbnailAudio.left = Convert.ToInt32(DD(0))
                ElementLIThumbnailAudio.Top = Convert.ToInt32(DD(1))
                ElementLIThumbnailAudio.Width = Convert.ToInt32(DD(2))
                ElementLIThumbnailAudio.Height = Convert.ToInt32(DD(3))
            ElseIf sTag = "ElementLITypeMO" Then
                Dim DD() As String = x1.InnerText.Split(","c)
                ElementLITypeMO.left = Convert.ToInt32(DD(0))
                ElementLITypeMO.Top = Convert.ToInt32(DD(1))
                ElementLITypeMO.Width = Convert.ToInt32(DD(2))
                ElementLITypeMO.Height = Convert.ToInt32(DD(3))
            ElseIf sTag = "ElementLITypeMD" Then
                Dim DD() As String = x1.InnerText.Split(","c)
                ElementLITypeMD.left = Convert.ToInt32(DD(0))
                ElementLITypeMD.Top = Convert.ToInt32(DD(1))
                ElementLITypeMD.Width = Convert.ToInt32(DD(2))
                ElementLITypeMD.Height = Convert.ToInt32(DD(3))
            ElseIf sTag = "ElementLIAudioStreamPic" Then
                Dim DD() As String = x1.InnerText.Split(","c)
                ElementLIAudioStreamPic.left = Convert.ToInt32(DD(0))
                ElementLIAudioStreamPic.Top = Convert.ToInt32(DD(1))
                ElementLIAudioStreamPic.Width = Convert.ToInt32(DD(2))
                ElementLIAudioStreamPic.Height = Convert.ToInt32(DD(3))
            ElseIf sTag = "ElementLIOutName" Then
                Dim DD() As String = x1.InnerText.Split(","c)
                ElementLIOutName.left = Convert.ToInt32(DD(0))
                ElementLIOutName.Top = Convert.ToInt32(DD(1))
                ElementLIOutName.Width = Convert.ToInt32(DD(2))
                ElementLIOutName.Height = Convert.ToInt32(DD(3))
            ElseIf sTag = "ElementLIFileTime" Then
                Dim DD() As String = x1.InnerText.Split(","c)
                ElementLIFileTime.left = Convert.ToInt32(DD(0))
                ElementLIFileTime.Top = Convert.ToInt32(DD(1))
                ElementLIFileTime.Width = Convert.ToInt32(DD(2))
                ElementLIFileTime.Height = Convert.ToInt32(DD(3))
            ElseIf sTag = "ElementLIViewSize" Then
                Dim DD() As String = x1.InnerText.Split(","c)
                ElementLIViewSize.left = Convert.ToInt32(DD(0))
                ElementLIViewSize.Top = Convert.ToInt32(DD(1))
                ElementLIViewSize.Width = Convert.ToInt32(DD(2))
                ElementLIViewSize.Height = Convert.ToInt32(DD(3))
            ElseIf sTag = "ElementLIAudioInfo" Then
                Dim DD() As String = x1.InnerText.Split(","c)
                ElementLIAudioInfo.left = Convert.ToInt32(DD(0))
                ElementLIAudioInfo.Top = Convert.ToInt32(DD(1))
                ElementLIAudioInfo.Width = Convert.ToInt32(DD(2))
                ElementLIAudioInfo.Height = Convert.ToInt32(DD(3))
            ElseIf sTag = "ElementLISubTitle" Then
                Dim DD() As String = x1.InnerText.Split(","c)
                ElementLISubTitle.left = Convert.ToInt32(DD(0))
                ElementLISubTitle.Top = Convert.ToInt32(DD(1))
                ElementLISubTitle.Width = Convert.ToInt32(DD(2))
                ElementLISubTitle.Height = Convert.ToInt32(DD(3))
            ElseIf sTag = "ElementLIOperation" Then
                Dim DD() As String = x1.InnerText.Split(","c)
                ElementLIOperation.left = Convert.ToInt32(DD(0))
                ElementLIOperation.Top = Convert.ToInt32(DD(1))
                ElementLIOperation.Width = Convert.ToInt32(DD(2))
                ElementLIOperation.Height = Convert.ToInt32(DD(3))
            ElseIf sTag = "ElementLIBack" Then
                Dim DD() As String = x1.InnerText.Split(","c)
                ElementLIBack.left = Convert.ToInt32(DD(0))
                ElementLIBack.Top = Convert.ToInt32(DD(1))
                ElementLIBack.Width = Convert.ToInt32(DD(2))
                ElementLIBack.Height = Convert.ToInt32(DD(3))
            ElseIf sTag = "ElementLIProBack" Then
                Dim DD() As String = x1.InnerText.Split(","c)
                ElementLIProBack.left = Convert.ToInt32(DD(0))
                ElementLIProBack.Top = Convert.ToInt32(DD(1))
                ElementLIProBack.Width = Convert.ToInt32(DD(2))
                ElementLIProBack.Height = Convert.ToInt32(DD(3))
            ElseIf sTag = "ElementLIProFore" Then
                Dim DD() As String = x1.InnerText.Split(","c)
                ElementLIProFore.left = Convert.ToInt32(DD(0))
                ElementLIProFore.Top = Convert.ToInt32(DD(1))
                ElementLIProFore.Width = Convert.ToInt32(DD(2))
                ElementLIProFore.Height = Convert.ToInt32(DD(3))
            ElseIf sTag = "BackgroundImage" Then
                Dim DD() As String = x1.InnerText.Split(","c)
                BackgroundImage.left = Convert.ToInt32(DD(0))
                BackgroundImage.Top = Convert.ToInt32(DD(1))
                BackgroundImage.Width = Convert.ToInt32(DD(2))
                BackgroundImage.Height = Convert.ToInt32(DD(3))
            ElseIf sTag = "ElementLineSpacing" Then
                ElementLineSpacing = Convert.ToInt32(x1.InnerText)
            ElseIf sTag = "ElementColumnSpancing" Then
                ElementColumnSpancing = Convert.ToInt32(x1.InnerText)
            ElseIf sTag = "ElementLIUp" Then
                Dim DD() As String = x1.InnerText.Split(","c)
                ElementLIUp.left = Convert.ToInt32(DD(0))
                ElementLIUp.Top = Convert.ToInt32(DD(1))
                ElementLIUp.Width = Convert.ToInt32(DD(2))
                ElementLIUp.Height = Convert.ToInt32(DD(3))
            ElseIf sTag = "ElementLIDown" Then
                Dim DD() As String = x1.InnerText.Split(","c)
                ElementLIDown.left = Convert.ToInt32(DD(0))
                ElementLIDown.Top = Convert.ToInt32(DD(1))
                ElementLIDown.Width = Convert.ToInt32(DD(2))
                ElementLIDown.Height = Convert.ToInt32(DD(3))
            ElseIf sTag = "ElementLIDelete" Then
                Dim DD() As String = x1.InnerText.Split(","c)
                ElementLIDelete.left = Convert.ToInt32(DD(0))
                ElementLIDelete.Top = Convert.ToInt32(DD(1))
                ElementLIDelete.Width = Convert.ToInt32(DD(2))
                ElementLIDelete.Height = Convert.ToInt32(DD(3))
            ElseIf sTag = "ElementLIAudioStream" Then
                Dim DD() As String = x1.InnerText.Split(","c)
                ElementLIAudioStreamBtn.left = Convert.ToInt32(DD(0))
                ElementLIAudioStreamBtn.Top = Convert.ToInt32(DD(1))
                ElementLIAudioStreamBtn.Width = Convert.ToInt32(DD(2))
                ElementLIAudioStreamBtn.Height = Convert.ToInt32(DD(3))
            ElseIf sTag = "ElementLIStop" Then
                Dim DD() As String = x1.InnerText.Split(","c)
                ElementLIStop.left = Convert.ToInt32(DD(0))
                ElementLIStop.Top = Convert.ToInt32(DD(1))
                ElementLIStop.Width = Convert.ToInt32(DD(2))
                ElementLIStop.Height = Convert.ToInt32(DD(3))
            ElseIf sTag = "ElementLIStopB" Then
                Dim DD() As String = x1.InnerText.Split(","c)
                ElementLIStopB.left = Convert.ToInt32(DD(0))
                ElementLIStopB.Top = Convert.ToInt32(DD(1))
                ElementLIStopB.Width = Convert.ToInt32(DD(2))
                ElementLIStopB.Height = Convert.ToInt32(DD(3))
            ElseIf sTag = "BackColor" Then
                ' Kept as text. SetConSkinPro translates it later, and an empty string means no
                ' color change.
                BackColor = x1.InnerText
            ElseIf sTag = "SelectedItemBackColor" Then
                SelectedItemBackColor = x1.InnerText
            ElseIf sTag = "ElementTITtileL" Then
                ' These are the header text left positions for TrimListView. A node that omits one
                ' keeps the value from whichever node last set it, or -1.
                ElementTITtileL = Convert.ToInt32(x1.InnerText)
            ElseIf sTag = "ElementTIStartL" Then
                ElementTIStartL = Convert.ToInt32(x1.InnerText)
            ElseIf sTag = "ElementTIEndL" Then
                ElementTIEndL = Convert.ToInt32(x1.InnerText)
            ElseIf sTag = "ElementTILengthL" Then
                ElementTILengthL = Convert.ToInt32(x1.InnerText)
            End If
        Next
    End Sub

    ''' <summary>
    ''' 获取主图片中根据坐标 和 号码规则 返回 Bitmap
    ''' </summary>
    ''' <param name="ENormal">获取主图片上哪个状态的图片 0=Normal 1=MouseOn 2=MouseDown 3=Disable</param>
    ''' <param name="Eimage">主图标的坐标 宽高</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetPicBmp(ByVal ENormal As Integer, ByVal Eimage As RElement) As Bitmap
        ' Cuts one state frame from a four-frame strip on the sheet chosen by ElementPicType. The
        ' strip runs across when PicGetTag is 0 and down otherwise. For example, across: a strip
        ' 100 wide at left 10 splits into frames 25 wide, so state 2 starts at x = 10 + 2 * 25 =
        ' 60.
        Dim Temp As Bitmap = Nothing
        ' If this sheet failed to load it is Nothing here, and KiCut then returns Nothing, leaving
        ' the target image empty.
        Dim TempPic As Bitmap = PicArray(ElementPicType - 1) '取到的主图片
        Dim tempWidth As Integer = 0   '一个主图片宽高的1/4 例如宽 ＝ 100 / 4 = 宽25px
        If Convert.ToBoolean(PicGetTag) Then
            '从上到下
            Dim Temp1 As Bitmap = Nothing
            ' When the strip height is not a multiple of four, the frame height comes from the
            ' control's own Height instead. For example, a strip 90 high on a control 22 high
            ' gives frames at offsets 0, 22, 44 and 66.
            If Eimage.Height Mod BtnShowStatCount = 0 Then
                tempWidth = Eimage.Height \ BtnShowStatCount
            Else
                tempWidth = ElementPos.Height
            End If
            KiCut(Temp1, TempPic, Eimage.left, Eimage.Top + ENormal * tempWidth, Eimage.Width, tempWidth)
            Return Temp1
        Else
            If Eimage.Width Mod BtnShowStatCount = 0 Then
                tempWidth = Eimage.Width \ BtnShowStatCount
            Else
                tempWidth = ElementPos.Width
            End If
            ' The frame keeps the full strip height; only the x offset moves with the state.
            KiCut(Temp, TempPic, Eimage.left + ENormal * tempWidth, Eimage.Top, tempWidth, Eimage.Height)
            Return Temp
        End If
    End Function
    ''' <summary>
    ''' 获取主图片中指定区域的图片
    ''' </summary>
    ''' <param name="EImage">需要切图的区域</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetPicBmpT(ByVal EImage As RElement) As Image
        Dim Temp As Bitmap = Nothing
        ' An empty or negative rectangle means the XML gave no image. Returning Nothing here also
        ' avoids touching PicArray, so such controls do not need a PicName value.
        If EImage.Width <= 0 OrElse EImage.Height <= 0 Then
            Return Nothing
        End If
        Dim TempPic As Bitmap = PicArray(ElementPicType - 1) '取到的主图片
        ' Unlike GetPicBmp, this copies the whole rectangle as one image, clipped to the sheet by
        ' KiCut.
        KiCut(Temp, TempPic, EImage.left, EImage.Top, EImage.Width, EImage.Height)
        Return Temp
    End Function

    ''' <summary>
    ''' 从当前窗体的全部元件xml节点 中找到需要的元件xml节点
    ''' </summary>
    ''' <param name="p">Xml节点名称</param>
    ''' <returns>找到的xml节点</returns>
    ''' <remarks></remarks>
    Private Function GetSelXmlN(ByVal p As String) As XmlNode
        ' A linear search: the first node whose Name equals the control's Name wins. Nothing means
        ' the caller leaves the control unstyled.
        For Each xN1 As XmlNode In NodeList
            If xN1.Attributes("Name").Value = p Then
                Return xN1
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' 初始化元件字体信息
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitElFont()
        ' A control whose node names none of these values gets 8.26-point Microsoft Sans Serif,
        ' black text and, for a TextBox, a white background.
        ElementFont.EFontSize = 8.26
        ElementFont.EFontName = "Microsoft Sans Serif"
        ElementFont.EFontColor = Color.Black
        ElementFont.EFontStyle = FontStyle.Regular
        ElementFont.EFrameColor = Color.White
    End Sub

    ''' <summary>
    ''' 裁剪一张图片
    ''' </summary>
    ''' <param name="Temp">返回的图片对象</param>
    ''' <param name="b">图片对象 可在窗体中获取比如 Dim xb as Bitmap = ‘实例化’ me.panel1.BackgroundImage()</param>
    ''' <param name="StartX">从图片中哪个x坐标开始 0～图片总宽-1</param>
    ''' <param name="StartY">从图片中哪个y坐标开始 0～图片总高-1</param>
    ''' <param name="iWidth">宽度不要大于图片总宽-StartX</param>
    ''' <param name="iHeight">高度 不要大于图片总高-StartY</param>
    ''' <remarks></remarks>
    Private Sub KiCut(ByRef Temp As Bitmap, ByVal b As Bitmap, ByVal StartX As Integer, ByVal StartY As Integer, ByVal iWidth As Integer, ByVal iHeight As Integer)
        ' A sheet that failed to load yields Nothing rather than an exception.
        If b Is Nothing Then
            Temp = Nothing
            Exit Sub
        End If
        Dim w As Integer = b.Width
        Dim h As Integer = b.Height
        ' A start at or past the right or bottom edge leaves nothing to copy.
        If ((StartX >= w) OrElse (StartY >= h)) Then
            Temp = Nothing
            Exit Sub
        End If
        ' Oversized regions are clipped to the sheet. On a 200-wide sheet, StartX 180 with width
        ' 40 copies 20 columns.
        If StartX + iWidth > w Then
            iWidth = w - StartX
        End If
        If StartY + iHeight > h Then
            iHeight = h - StartY
        End If
        Try
            ' The copy keeps the source pixel format. A zero or negative size makes the Bitmap
            ' constructor throw, and an indexed source format makes Graphics.FromImage throw; both
            ' end in the Catch and return Nothing.
            Temp = New Bitmap(iWidth, iHeight, b.PixelFormat)
            Dim g As Graphics = Graphics.FromImage(Temp)
            g.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
            g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            ' The source and destination rectangles are the same size, so the draw is a one-to-one
            ' pixel copy with no scaling.
            g.DrawImage(b, New Rectangle(0, 0, iWidth, iHeight), New Rectangle(StartX, StartY, iWidth, iHeight), GraphicsUnit.Pixel)
            g.Dispose()

        Catch
            Temp = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' 载入配置文件
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function LoadXmlPro() As Boolean
        Try
            ' For example, skin "Blue" on a form named FrmMain reads the startup folder's
            ' skins\Blue\FrmMain.xml. Sheet paths in the XML are relative to the Blue folder.
            Dim SkinPath As String = XmlPath & skinName & "\"
            Dim xmlPath2 As String = SkinPath & targetForm.Name & ".xml" '窗体自定义配置Xml
            ' A form with no XML file returns False without loading anything.
            If Not File.Exists(xmlPath2) Then Return False
            Dim Xdo As New XmlDocument()
            Xdo.Load(xmlPath2)

            Dim xN1 As XmlNodeList
            ' A PicPath node that is absent or has fewer than three children throws inside this
            ' Try, and the method returns False.
            xN1 = Xdo.SelectSingleNode("/Skin/Item/PicPath").ChildNodes
            Dim eee As XmlElement
            Dim SizeP As Integer
            For Temp1 As Integer = 0 To 2
                eee = DirectCast(xN1.Item(Temp1), XmlElement)
                '只有当图片id值在1～3时 才使用此图片
                SizeP = Convert.ToInt32(eee.GetAttribute("Id"))
                If SizeP < 4 AndAlso SizeP > 0 Then
                    PicPathStr(Temp1) = SkinPath & eee.GetAttribute("path")
                    ' Id 2 marks the language-specific sheet. With langName "en" and Type "png",
                    ' the path becomes SkinPath followed by "Lang_en.png" and the path attribute
                    ' is not used. With an empty langName the path attribute is kept.
                    If SizeP = 2 AndAlso Not langName = "" Then
                        PicPathStr(Temp1) = SkinPath & LangNameTital & langName & "." & eee.GetAttribute("Type")
                    End If
                End If
            Next

            Dim xN2 As XmlNode
            xN2 = Xdo.SelectSingleNode("/Skin/Item/FileS")
            ' GetSelXmlN reads this list, so it must be set before any SetConSkinPro call. An
            ' absent FileS node throws here and the method returns False.
            NodeList = xN2.ChildNodes()
            For P1 As Integer = 0 To 2
                '获取图片数组
                If (P1 = 1 OrElse P1 = 2) AndAlso (PicArray(P1) IsNot Nothing) Then
                Else
                    If File.Exists(PicPathStr(P1)) Then
                        ' Backslashes are swapped for the platform separator, which leaves the
                        ' path unchanged on Windows.
                        PicArray(P1) = New Bitmap(PicPathStr(P1).Replace("\"c, IO.Path.DirectorySeparatorChar))
                    End If
                End If
            Next
            Return True
        Catch

            ' Any failure while reading the XML or a sheet file ends here as False. Sheets already
            ' loaded stay in PicArray until ClearBmp runs.
            Return False
        End Try
    End Function
    ''' <summary>
    ''' 设置指定元件的字体信息
    ''' </summary>
    ''' <param name="control">窗体控件</param>
    ''' <remarks></remarks>
    Private Sub SetConFontPro(ByVal control As Control)
        ' A new Font is built for every styled control from the values GetElementInfo left in
        ' ElementFont.
        control.ForeColor = ElementFont.EFontColor
        control.Font = New Font(ElementFont.EFontName, ElementFont.EFontSize, ElementFont.EFontStyle)

        '设置新版按钮的文字样式
        If TypeOf control Is Controls.XuImageButton Then
            Dim c1 As Controls.XuImageButton = DirectCast(control, Controls.XuImageButton)
            ' ShowCaption is False unless this control's node sets it, because GetElementInfo
            ' resets it for each element.
            c1.ShowCaption = ElementShowCaption
        End If
        '设置文本框背景色
        If TypeOf control Is TextBox Then
            Dim c1 As TextBox = DirectCast(control, TextBox)
            ' For a TextBox, EFrameColor becomes the background, which is white by default.
            c1.BackColor = ElementFont.EFrameColor
        End If
    End Sub

    ''' <summary>
    ''' 把窗体上的指定元件设置样式
    ''' </summary>
    ''' <param name="control">控件对象</param>
    ''' <remarks></remarks>
    Private Sub SetConSkinPro(ByVal control As Control, ByVal ParElementDefult As RElement)
        ' Controls without a matching node are skipped entirely, and so are all the children of
        ' such a panel.
        Dim xN As XmlNode = GetSelXmlN(control.Name) '获取指定元件的Xml节点
        If xN Is Nothing Then
            Exit Sub
        End If


        '根据元件的xml文件节点 匹配元件属性值
        GetElementInfo(xN)

        ' Everything below reads the fields GetElementInfo just filled, so that call must stay
        ' first. A Fill-docked control keeps its size and position because its dock layout sets
        ' them.
        If control.Dock <> DockStyle.Fill Then
            ' Fields that neither this node nor any earlier node has set are still 0, so a node
            ' without Width and Height gives the control zero size.
            control.Width = ElementPos.Width
            control.Height = ElementPos.Height
            control.Left = ElementPos.left
            control.Top = ElementPos.Top
        End If

        control.Enabled = ElementEnable
        If control.Visible <> ElementVisable Then
            control.Visible = ElementVisable
        End If

        '设置字体样式
        SetConFontPro(control)

        '设置背景色
        If Not String.IsNullOrEmpty(BackColor) Then
            ' Every control type gets the translated color here; the TrimListView branch applies
            ' it again.
            control.BackColor = System.Drawing.ColorTranslator.FromHtml(BackColor)
        End If
        '样式设置 - 把截取的元件图片 填充到指定的控件上
        If TypeOf control Is PictureBox Then

            ' Without a picture rectangle, the PictureBox keeps whatever Image it already had.
            If EImage.Width >= 1 AndAlso EImage.Height >= 1 Then
                Dim PonL As PictureBox = DirectCast(control, PictureBox)
                PonL.Image = GetPicBmpT(EImage)
            End If

        ElseIf TypeOf control Is Panel Then
            Dim PonL As Panel = DirectCast(control, Panel)
            ' Unlike a PictureBox, the panel's background is always replaced, with Nothing when
            ' the BackgroundImage rectangle is empty.
            PonL.BackgroundImage = GetPicBmpT(BackgroundImage)
            ' Children are styled after the panel's own settings are applied, because each child's
            ' GetElementInfo call overwrites the shared fields. Each child is visited once, in the
            ' order of the panel's Controls collection.
            For I As Integer = 0 To PonL.Controls.Count - 1
                SetConSkinPro(PonL.Controls(I), ParElementDefult)
            Next
        ElseIf TypeOf control Is Controls.XuImageButton Then
            If EImage.Width >= 1 AndAlso EImage.Height >= 1 Then
                Dim BtX_Btm As Controls.XuImageButton = DirectCast(control, Controls.XuImageButton)
                ' TextMove is set only when EImage has a size, so a button node without a picture
                ' rectangle keeps its existing TextMove.
                BtX_Btm.TextMove = ElementMoveText
                ' StyleId 1 cuts one four-state set from EImage. StyleId 2 also cuts a second set
                ' from EImageR into the B properties. StyleId 0 clears the main set, and any other
                ' id leaves the images as they were.
                If ElementStyle.StyleId = 1 Then
                    BtX_Btm.MouNormal = GetPicBmp(0, EImage)
                    BtX_Btm.MouMouseOn = GetPicBmp(1, EImage)
                    BtX_Btm.MouMouseDown = GetPicBmp(2, EImage)
                    BtX_Btm.MouDisabled = GetPicBmp(3, EImage)
                ElseIf ElementStyle.StyleId = 2 Then
                    BtX_Btm.MouNormal = GetPicBmp(0, EImage)
                    BtX_Btm.MouMouseOn = GetPicBmp(1, EImage)
                    BtX_Btm.MouMouseDown = GetPicBmp(2, EImage)
                    BtX_Btm.MouDisabled = GetPicBmp(3, EImage)
                    BtX_Btm.MouNormalB = GetPicBmp(0, EImageR)
                    BtX_Btm.MouMouseOnB = GetPicBmp(1, EImageR)
                    BtX_Btm.MouMouseDownB = GetPicBmp(2, EImageR)
                    BtX_Btm.MouDisabledB = GetPicBmp(3, EImageR)
                ElseIf ElementStyle.StyleId = 0 Then
                    BtX_Btm.MouNormal = Nothing
                    BtX_Btm.MouMouseOn = Nothing
                    BtX_Btm.MouMouseDown = Nothing
                    BtX_Btm.MouDisabled = Nothing
                End If
            End If
        ElseIf TypeOf control Is Controls.PlayProgressBar Then
            If EImage.Width >= 1 AndAlso EImage.Height >= 1 Then
                Dim PPB As Controls.PlayProgressBar = DirectCast(control, Controls.PlayProgressBar)
                ' The back and fore images are whole regions, while the value knob is a four-state
                ' strip taken from EImageR.
                PPB.ProgressBackImage = DirectCast(GetPicBmpT(EImage), Bitmap)
                ' EImageL is checked only inside GetPicBmpT, so an empty foreground rectangle
                ' gives Nothing while the back image is still set.
                PPB.ForeImage = DirectCast(GetPicBmpT(EImageL), Bitmap)
                PPB.ValueImageBtnDefault = GetPicBmp(0, EImageR)
                PPB.ValueImageBtnOn = GetPicBmp(1, EImageR)
                PPB.ValueImageBtnDown = GetPicBmp(2, EImageR)
                PPB.ValueImageBtnDisabled = GetPicBmp(3, EImageR)
            End If
        ElseIf TypeOf control Is Controls.NewRadioButton Then
            If EImage.Width >= 1 AndAlso EImage.Height >= 1 Then
                Dim Nrb As Controls.NewRadioButton = DirectCast(control, Controls.NewRadioButton)
                ' For the radio button, EImage holds the selected ("Yes") states and EImageR holds
                ' the unselected ones.
                Nrb.YesBtnNormal = GetPicBmp(0, EImage)
                Nrb.YesBtnMouseOn = GetPicBmp(1, EImage)
                Nrb.YesBtnMouseDown = GetPicBmp(2, EImage)
                Nrb.YesBtnDisabled = GetPicBmp(3, EImage)
                Nrb.NoBtnNormal = GetPicBmp(0, EImageR)
                Nrb.NoBtnMouseOn = GetPicBmp(1, EImageR)
                Nrb.NoBtnMouseDown = GetPicBmp(2, EImageR)
                Nrb.NoBtnDisabled = GetPicBmp(3, EImageR)
            End If
        ElseIf TypeOf control Is Controls.NewCheckButton Then
            If EImage.Width >= 1 AndAlso EImage.Height >= 1 Then
                Dim Nrb As Controls.NewCheckButton = DirectCast(control, Controls.NewCheckButton)
                ' Here EImageR feeds the "Yes" states and EImage the "No" states, the reverse of
                ' NewRadioButton.
                Nrb.YesBtnNormal = GetPicBmp(0, EImageR)
                Nrb.YesBtnMouseOn = GetPicBmp(1, EImageR)
                Nrb.YesBtnMouseDown = GetPicBmp(2, EImageR)
                Nrb.YesBtnDisabled = GetPicBmp(3, EImageR)
                Nrb.NoBtnNormal = GetPicBmp(0, EImage)
                Nrb.NoBtnMouseOn = GetPicBmp(1, EImage)
                Nrb.NoBtnMouseDown = GetPicBmp(2, EImage)
                Nrb.NoBtnDisabled = GetPicBmp(3, EImage)
            End If
        ElseIf TypeOf control Is CustContrls.ImagePreviewList Then
            ' No size guard applies here: every part is assigned. With a valid PicName, empty
            ' rectangles give Nothing images and zero sizes.
            Dim tempIPL As CustContrls.ImagePreviewList = DirectCast(control, CustContrls.ImagePreviewList)

            '设置前后按钮、滚动图片、预览右边框、预览图、划过主图片
            tempIPL.LeftBtn.MouNormal = GetPicBmp(0, ElementIPImgL)
            tempIPL.LeftBtn.MouMouseOn = GetPicBmp(1, ElementIPImgL)
            tempIPL.LeftBtn.MouMouseDown = GetPicBmp(2, ElementIPImgL)
            tempIPL.LeftBtn.MouDisabled = GetPicBmp(3, ElementIPImgL)
            ' The buttons' image regions come from the ElementIPImg fields, but their size and
            ' position come from ElementIPL and ElementIPR.
            tempIPL.LeftBtn.Size = New Size(ElementIPL.Width, ElementIPL.Height)
            tempIPL.LeftBtn.Location = New Point(ElementIPL.left, ElementIPL.Top)

            tempIPL.RightBtn.MouNormal = GetPicBmp(0, ElementIPImgR)
            tempIPL.RightBtn.MouMouseOn = GetPicBmp(1, ElementIPImgR)
            tempIPL.RightBtn.MouMouseDown = GetPicBmp(2, ElementIPImgR)
            tempIPL.RightBtn.MouDisabled = GetPicBmp(3, ElementIPImgR)
            tempIPL.RightBtn.Size = New Size(ElementIPR.Width, ElementIPR.Height)
            tempIPL.RightBtn.Location = New Point(ElementIPR.left, ElementIPR.Top)

            tempIPL.RollPic.Image = GetPicBmpT(ElementIPImgRoll)
            tempIPL.RollPic.Size = New Size(ElementIPRoll.Width, ElementIPRoll.Height)
            tempIPL.RollPic.Location = New Point(ElementIPRoll.left, ElementIPRoll.Top)

            tempIPL.ShowPicPanel.BackgroundImage = GetPicBmpT(ElementIPImgPan)
            ' The panel image goes to ShowPicPanel, while the size and position from ElementIPPan
            ' go to ImageBorderPan.
            tempIPL.ImageBorderPan.Size = New Size(ElementIPPan.Width, ElementIPPan.Height)
            tempIPL.ImageBorderPan.Location = New Point(ElementIPPan.left, ElementIPPan.Top)

            tempIPL.BtPicBorderBox.Image = GetPicBmpT(ElementIPImgSelected)

            tempIPL.ElementSpacing = ElementSpacing
            tempIPL.ElementImgSize = ElementImgSize
        ElseIf TypeOf control Is CustContrls.PlayListView Then
            Dim TempListView As CustContrls.PlayListView = DirectCast(control, CustContrls.PlayListView)
            TempListView.ElementLineSpacing = ElementLineSpacing
            TempListView.ElementColumnSpancing = ElementColumnSpancing
            ' The list background comes from the shared BackgroundImage rectangle, the same field
            ' a Panel node uses.
            TempListView.BackgroundImage = GetPicBmpT(BackgroundImage) '设置 ListView 背景
            TempListView.ListItemsBackImage = DirectCast(GetPicBmpT(ElementLIBack), Bitmap) '设置 列表背景
            ' These two thumbnails are set through the type name, so they are shared by every
            ' PlayListView, and the last list view styled decides them.
            CustContrls.PlayListView.ListItemsThumbnailVideo = DirectCast(GetPicBmpT(ElementLIThumbnailVideo), Bitmap) '设置视频缩略图背景
            CustContrls.PlayListView.ListItemsThumbnailAudio = DirectCast(GetPicBmpT(ElementLIThumbnailAudio), Bitmap)
            TempListView.ListItemsAudioStreamImage = DirectCast(GetPicBmpT(ElementLIAudioStreamPic), Bitmap) '设置音柱
            TempListView.ListItemsOutNameImage = DirectCast(GetPicBmpT(ElementLIOutName), Bitmap) '设置标题框
            TempListView.ListItemsFileTimeImage = DirectCast(GetPicBmpT(ElementLIFileTime), Bitmap) '设置时长框
            TempListView.ListItemsViewSizeImage = DirectCast(GetPicBmpT(ElementLIViewSize), Bitmap) '设置分辨率框
            TempListView.ListItemsOperationPanelBackImage = DirectCast(GetPicBmpT(ElementLIOperation), Bitmap) '设置列表项下部操作栏背景框
            TempListView.ListItemsAudioInfoImage = DirectCast(GetPicBmpT(ElementLIAudioInfo), Bitmap) '设置音频信息背景
            TempListView.ListItemsSubTitleImage = DirectCast(GetPicBmpT(ElementLISubTitle), Bitmap) '设置字幕设置背景
            TempListView.ListItemsProgressBackImage = DirectCast(GetPicBmpT(ElementLIProBack), Bitmap) '设置进度条背景
            TempListView.ListItemsProgressForeImage = DirectCast(GetPicBmpT(ElementLIProFore), Bitmap) '设置进度条前景
            TempListView.ListItemsConvertTypeMouseOnImage = DirectCast(GetPicBmpT(ElementLITypeMO), Bitmap) '设置音视转换按钮划过
            TempListView.ListItemsConvertTypeMouseDownImage = DirectCast(GetPicBmpT(ElementLITypeMD), Bitmap) '设置音视转换按钮点击
            TempListView.ListItemsConvertStateSuccessImage = DirectCast(GetPicBmpT(ElementLIStateSuccess), Bitmap) '设置转换状态成功按钮
            TempListView.ListItemsConvertStateFailedImage = DirectCast(GetPicBmpT(ElementLIStateFailed), Bitmap) '设置转换状态失败按钮
            '列表项 - 音频按钮
            TempListView.ListItemsAudioStreamBtnImage = New CustContrls.PlayListView.BtnBmp()
            ' Each list-item button gets a fresh BtnBmp with four frames cut from its strip by
            ' GetPicBmp, replacing any earlier set.
            TempListView.ListItemsAudioStreamBtnImage.Normal = GetPicBmp(0, ElementLIAudioStreamBtn)
            TempListView.ListItemsAudioStreamBtnImage.MouseOn = GetPicBmp(1, ElementLIAudioStreamBtn)
            TempListView.ListItemsAudioStreamBtnImage.MouseDown = GetPicBmp(2, ElementLIAudioStreamBtn)
            TempListView.ListItemsAudioStreamBtnImage.Disabled = GetPicBmp(3, ElementLIAudioStreamBtn)
            '列表项 - X 删除按钮
            TempListView.ListItemsDeleteBtnImage = New CustContrls.PlayListView.BtnBmp()
            TempListView.ListItemsDeleteBtnImage.Normal = GetPicBmp(0, ElementLIDelete)
            TempListView.ListItemsDeleteBtnImage.MouseOn = GetPicBmp(1, ElementLIDelete)
            TempListView.ListItemsDeleteBtnImage.MouseDown = GetPicBmp(2, ElementLIDelete)
            TempListView.ListItemsDeleteBtnImage.Disabled = GetPicBmp(3, ElementLIDelete)
            '列表项 - 向上按钮
            TempListView.ListItemsMoveUpBtnImage = New CustContrls.PlayListView.BtnBmp()
            TempListView.ListItemsMoveUpBtnImage.Normal = GetPicBmp(0, ElementLIUp)
            TempListView.ListItemsMoveUpBtnImage.MouseOn = GetPicBmp(1, ElementLIUp)
            TempListView.ListItemsMoveUpBtnImage.MouseDown = GetPicBmp(2, ElementLIUp)
            TempListView.ListItemsMoveUpBtnImage.Disabled = GetPicBmp(3, ElementLIUp)
            '列表项 - 向下按钮
            TempListView.ListItemsMoveDownBtnImage = New CustContrls.PlayListView.BtnBmp()
            TempListView.ListItemsMoveDownBtnImage.Normal = GetPicBmp(0, ElementLIDown)
            TempListView.ListItemsMoveDownBtnImage.MouseOn = GetPicBmp(1, ElementLIDown)
            TempListView.ListItemsMoveDownBtnImage.MouseDown = GetPicBmp(2, ElementLIDown)
            TempListView.ListItemsMoveDownBtnImage.Disabled = GetPicBmp(3, ElementLIDown)
            '列表项 - 停止按钮 居中
            TempListView.ListItemsStopBtnImage = New CustContrls.PlayListView.BtnBmp()
            TempListView.ListItemsStopBtnImage.Normal = GetPicBmp(0, ElementLIStop)
            TempListView.ListItemsStopBtnImage.MouseOn = GetPicBmp(1, ElementLIStop)
            TempListView.ListItemsStopBtnImage.MouseDown = GetPicBmp(2, ElementLIStop)
            TempListView.ListItemsStopBtnImage.Disabled = GetPicBmp(3, ElementLIStop)
            '列表项 - 停止按钮 底部居中
            TempListView.ListItemsStopBtnImageB = New CustContrls.PlayListView.BtnBmp()
            TempListView.ListItemsStopBtnImageB.Normal = GetPicBmp(0, ElementLIStopB)
            TempListView.ListItemsStopBtnImageB.MouseOn = GetPicBmp(1, ElementLIStopB)
            TempListView.ListItemsStopBtnImageB.MouseDown = GetPicBmp(2, ElementLIStopB)
            TempListView.ListItemsStopBtnImageB.Disabled = GetPicBmp(3, ElementLIStopB)
        ElseIf TypeOf control Is TrimListView Then
            ' TryCast cannot fail here because the type test above has already passed.
            Dim TrimLV As TrimListView = TryCast(control, TrimListView)
            If Not String.IsNullOrEmpty(BackColor) Then
                TrimLV.BackColor = System.Drawing.ColorTranslator.FromHtml(BackColor)
            End If
            ' Applied only when non-empty; an empty value leaves the list view's selection color
            ' unchanged.
            If Not String.IsNullOrEmpty(SelectedItemBackColor) Then
                TrimLV.SelectedItemColor = System.Drawing.ColorTranslator.FromHtml(SelectedItemBackColor)
            End If

            '设置标头文字位置
            TrimLV.ElementTITtileL = ElementTITtileL
            TrimLV.ElementTIStartL = ElementTIStartL
            TrimLV.ElementTIEndL = ElementTIEndL
            TrimLV.ElementTILengthL = ElementTILengthL
        ElseIf TypeOf control Is CustContrls.DRMImageList Then
            Dim TrimLV As CustContrls.DRMImageList = TryCast(control, CustContrls.DRMImageList)
            ' Replaces the list with the rectangles from this control's ImageList node, in the
            ' order they were read.
            TrimLV.ImageList.Clear()
            For Each ImageE As RElement In lstIMG
                TrimLV.ImageList.Add(GetPicBmpT(ImageE))
            Next
        End If
    End Sub
    ''' <summary>
    ''' 应用皮肤 - 静态方法
    ''' </summary>
    ''' <param name="frm">传入窗体</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function StartSetSkin(ByVal frm As Form, Optional ByVal skinName As String = Nothing, Optional ByVal langName As String = Nothing) As Boolean
        ' Each call builds a new instance, so sheets and per-element fields never carry over
        ' between forms or between calls.
        Dim ElS As ElementObject = New ElementObject(skinName, langName)
        ' This must be set before ChangeFrm because LoadXmlPro builds the XML file name from the
        ' form's Name.
        ElS.targetForm = frm
        With ElS
            Try
                ' False means the XML file was absent or could not be read, and the form is left
                ' as it was. Exceptions from parsing or styling a control are not caught here and
                ' reach the caller after the Finally block.
                If Not .ChangeFrm() Then
                    Return False
                End If
            Finally
                ' Runs after every control has been cut, or after loading or styling stops. The cuts are copies, so disposing the
                ' sources here leaves the controls' images intact and releases the skin files.
                Call .ClearBmp()
            End Try
        End With
        Return True
    End Function
End Class
End Namespace
