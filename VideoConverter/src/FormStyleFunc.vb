' Applies per-form skin and language settings to Windows Forms windows. LoadSkinInfo is the entry
' point: it assigns the shared Icon, then SetAppearanceFrm uses GetFrmSize to read the form's size
' and rounded-corner flag from the skin XML, and may clip the form with CarentRgn. ChangLang then
' loads the English language file and walks the controls, descending into Panels, so FillLangInfo
' can replace captions. Finally ElementObject.StartSetSkin is called. An exception, or a False
' from StartSetSkin, shows a message and closes the form.
Namespace VideoConverter
Friend Class FormStyleFunc
    ''' <summary>
    ''' Builds a 28-point polygon over the form's outer Width and Height, with top corners stepped
    ''' in by 8 pixels and bottom corners by 10, and makes it the form's Region. For a 400x300 form
    ''' the top edge runs from (8,0) to (392,0) and the right edge from (400,8) to (400,290).
    ''' </summary>
    Public Shared Sub CarentRgn(ByVal sender As Form)
        Dim m_Points As New List(Of Point)
        Dim clientWidth As Integer = sender.Width
        Dim clientHeight As Integer = sender.Height
        m_Points.Add(New Point(0, 8))
        m_Points.Add(New Point(1, 6))
        m_Points.Add(New Point(2, 4))
        m_Points.Add(New Point(3, 3))
        m_Points.Add(New Point(4, 2))
        m_Points.Add(New Point(6, 1))
        m_Points.Add(New Point(8, 0))
        m_Points.Add(New Point(clientWidth - 8, 0))
        m_Points.Add(New Point(clientWidth - 7, 1))
        m_Points.Add(New Point(clientWidth - 4, 2))
        m_Points.Add(New Point(clientWidth - 3, 3))
        m_Points.Add(New Point(clientWidth - 2, 5))
        m_Points.Add(New Point(clientWidth - 1, 7))
        m_Points.Add(New Point(clientWidth, 8))
        m_Points.Add(New Point(clientWidth, clientHeight - 10))
        m_Points.Add(New Point(clientWidth - 1, clientHeight - 8))
        m_Points.Add(New Point(clientWidth - 2, clientHeight - 6))
        m_Points.Add(New Point(clientWidth - 4, clientHeight - 4))
        m_Points.Add(New Point(clientWidth - 6, clientHeight - 2))
        m_Points.Add(New Point(clientWidth - 8, clientHeight - 1))
        m_Points.Add(New Point(clientWidth - 10, clientHeight))
        m_Points.Add(New Point(10, clientHeight))
        m_Points.Add(New Point(8, clientHeight - 1))
        m_Points.Add(New Point(6, clientHeight - 2))
        m_Points.Add(New Point(4, clientHeight - 4))
        m_Points.Add(New Point(2, clientHeight - 6))
        m_Points.Add(New Point(1, clientHeight - 8))
        m_Points.Add(New Point(0, clientHeight - 10))
        Dim points() As Point = m_Points.ToArray
        ' The previous region is captured first and disposed only after the new one is assigned,
        ' so the form never holds a disposed region.
        Dim oldRegion As Region = sender.Region
        Using m_GraphicsPath As New System.Drawing.Drawing2D.GraphicsPath
            m_GraphicsPath.AddPolygon(points)
            sender.Region = New Region(m_GraphicsPath)
        End Using
        If oldRegion IsNot Nothing Then oldRegion.Dispose()
    End Sub
    ''' <summary>
    ''' Only Panels are descended into; any other container is handed to FillLangInfo as a single
    ''' control, so its children keep their existing text.
    ''' </summary>
    Private Shared Sub ChangControl(ByVal SelFrm As Form, ByVal control As Windows.Forms.Control, ByVal langList As AppInfo.StringList)
        For i As Integer = 0 To control.Controls.Count - 1
            If TypeOf control.Controls(i) Is Panel Then
                ChangControl(SelFrm, control.Controls(i), langList)
            Else
                FillLangInfo(SelFrm, control.Controls(i), langList)
            End If
        Next
    End Sub
    ''' <summary>
    ''' An empty name falls back to English, which is what LoadSkinInfo always gets because it
    ''' passes no name. The file read is StartupPath\Lang\&lt;name&gt;.lan.
    ''' </summary>
    Private Shared Sub ChangLang(ByVal SelFrm As Form, Optional ByVal LanguageNameStr As String = "")
        If String.IsNullOrEmpty(LanguageNameStr) Then LanguageNameStr = "English"
        Dim langList As New AppInfo.StringList
        langList.LoadFromFile(Application.StartupPath & "\Lang\" & LanguageNameStr & ".lan")
        For i As Integer = 0 To SelFrm.Controls.Count - 1
            If TypeOf SelFrm.Controls.Item(i) Is Panel Then
                ChangControl(SelFrm, SelFrm.Controls.Item(i), langList)
            Else
                FillLangInfo(SelFrm, SelFrm.Controls.Item(i), langList)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Keys have the form "FormName.ControlName.Item"; for example, a form "frmMain" with a control
    ''' "btnOpen" looks up "frmMain.btnOpen.Caption". A missing or empty value leaves the designer
    ''' text unchanged.
    ''' </summary>
    Private Shared Sub FillLangInfo(ByVal SelFrm As Form, ByVal control As System.Windows.Forms.Control, ByVal langList As AppInfo.StringList)
        Dim strFrmCtrl As String = SelFrm.Name & "." & control.Name & "."
        If TypeOf control Is Windows.Forms.RadioButton Then
            Dim strItem As String = strFrmCtrl & "Caption"
            langList.IndexOf(strItem)
            ' RadioButtons are updated only when the key is present in the list, not just when a
            ' non-empty value comes back.
            If langList.IndexOf(strItem) >= 0 Then
                CType(control, Windows.Forms.RadioButton).Text = langList.GetValue(strItem)
            End If
        End If
        If TypeOf control Is Controls.XuImageButton Then
            Dim strValue As String = langList.GetValue(strFrmCtrl & "Caption")
            If Not String.IsNullOrEmpty(strValue) Then CType(control, Controls.XuImageButton).Caption = strValue
            strValue = langList.GetValue(strFrmCtrl & "SetTip")
            If Not String.IsNullOrEmpty(strValue) Then CType(control, Controls.XuImageButton).SetTip = strValue
        ElseIf TypeOf control Is Windows.Forms.Label OrElse TypeOf control Is Windows.Forms.CheckBox Then
            Dim strValue As String = langList.GetValue(strFrmCtrl & "Caption")
            If Not String.IsNullOrEmpty(strValue) Then control.Text = strValue
        End If
    End Sub
    ''' <summary>
    ''' Assigned to every form passed to LoadSkinInfo; if it is still Nothing at that point, the
    ''' form's icon is set to Nothing.
    ''' </summary>
    Public Shared Icon As System.Drawing.Icon
    Public Shared Sub LoadSkinInfo(ByVal frm As Form)
        Try
            frm.Icon = Icon
            SetAppearanceFrm(frm)
            ChangLang(frm)
            If Not ElementObject.StartSetSkin(frm, Nothing, Nothing) Then
                MessageBox.Show("Configuration file might be missing, please re-download the lateset installer file.", "Information")
                frm.Close()
            End If
        Catch ex As Exception
            MessageBox.Show("Configuration file might be missing, please re-download the lateset installer file.", "Information")
            frm.Close()
        End Try
    End Sub
    ''' <summary>
    ''' The outputs are reset to 0, 0 and False, and keep those values unless both the XML and the
    ''' PNG exist for the current skin and form name. The values come from attributes of the first
    ''' /Skin/Item element.
    ''' </summary>
    Private Shared Sub GetFrmSize(ByRef FrmWidth As Integer, ByRef FrmHeight As Integer, ByRef isRang As Boolean, ByVal CurrFrmName As String)
        FrmWidth = 0
        FrmHeight = 0
        isRang = False
        Dim strSkinXmlFile As String = String.Format("{0}\skins\{1}\{2}.xml", Application.StartupPath, AppInfo.SysSetInfo.SysUserSetInfo.Options.SkinStr, CurrFrmName)
        Dim strSkinBgImage As String = String.Format("{0}\skins\{1}\{2}.png", Application.StartupPath, AppInfo.SysSetInfo.SysUserSetInfo.Options.SkinStr, CurrFrmName)
        If System.IO.File.Exists(strSkinXmlFile) AndAlso System.IO.File.Exists(strSkinBgImage) Then
            Dim xmlDoc As New Xml.XmlDocument
            ' With no resolver, external DTDs and entities referenced by the skin file are not
            ' fetched.
            xmlDoc.XmlResolver = Nothing
            xmlDoc.Load(strSkinXmlFile)
            Dim xe As Xml.XmlElement = CType(xmlDoc.SelectSingleNode("/Skin/Item"), Xml.XmlElement)
            FrmWidth = Convert.ToInt32(xe.GetAttribute("FrmWidth"))
            FrmHeight = Convert.ToInt32(xe.GetAttribute("FrmHeight"))
            isRang = Convert.ToBoolean(xe.GetAttribute("RangFrm"))
        End If
    End Sub
    Private Shared Sub SetAppearanceFrm(ByVal frm As Form)
        Dim FrmWidth As Integer, FrmHeight As Integer, isRang As Boolean
        GetFrmSize(FrmWidth, FrmHeight, isRang, frm.Name)
        ' The size is applied only when both dimensions are nonzero and under 2000; for example,
        ' 800x600 is applied but 2400x600 is ignored.
        If FrmWidth <> 0 AndAlso FrmHeight <> 0 AndAlso FrmWidth < 2000 AndAlso FrmHeight < 2000 Then
            frm.Size = New Size(FrmWidth, FrmHeight)
            frm.StartPosition = FormStartPosition.CenterScreen
            frm.WindowState = FormWindowState.Normal
        End If
        ' Runs whether or not the size check passed, and clips to whatever size the form has at
        ' that point.
        If isRang Then CarentRgn(frm)
    End Sub
    Public Shared Sub SetLabelCenterInControl(ByVal lab As Label, ByVal control As Control)
        ' Shifting right by one halves the width difference: a control 300 wide with a label 100
        ' wide gives Left = 100. A wider label gives a negative offset, because -20 >> 1 is -10.
        lab.Left = (control.Width - lab.Width) >> 1
    End Sub
    Public Shared Sub SetRgn(ByVal picMain As PictureBox)
        ' Works on a Bitmap copy of the image, treating the top-left pixel's color as the
        ' background that becomes transparent everywhere it appears.
        Dim bmp As New Bitmap(picMain.Image)
        bmp.MakeTransparent(bmp.GetPixel(0, 0))
        picMain.Image = bmp
    End Sub
End Class
End Namespace
