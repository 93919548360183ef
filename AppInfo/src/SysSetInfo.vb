' Keeps the application's user settings in one shared TSysSetInfo value and moves it between
' memory and a binary file in the user's application-data folder. LoadSysSetInfo must run first.
' It sets the folder paths and the settings file path that LoadSteup and SaveSteup rely on, then
' fills options from the file or from defaults, then lists languages from .Lan files and skins
' from subfolders. Loading uses BinaryFormatter with a binder that accepts only the settings' own
' types, and a file that cannot be read is deleted so defaults apply. ExitApp saves the settings
' and tries to remove the temp folder.
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary

Public NotInheritable Class SysSetInfo

#Region "=============变量定义区================"
    Public Shared LoadSucess As Boolean = False
    ''' <summary>
    ''' Because this is a structure, it starts as its default value rather than a null reference, so
    ''' members can be written before any file is loaded. LoadSteup replaces the whole value.
    ''' </summary>
    Public Shared SysUserSetInfo As TSysSetInfo = Nothing
    ''' <summary>
    ''' Empty until LoadSysSetInfo sets it, so loading or saving before that call works against an
    ''' empty path.
    ''' </summary>
    Private Shared UserSteFilePath As String = String.Empty 'VideoSetting.bin
#End Region

    ''' <summary>
    ''' All members are shared, so the class is never instantiated.
    ''' </summary>
    Private Sub New()
    End Sub

    Public Shared Sub ExitApp()
        Try
            ' Saving runs before the folder removal, and an exception from either step is
            ' swallowed by the empty Catch.
            SaveSteup()
            ' Reading TempFileDir recreates the folder if it is missing. Directory.Delete without
            ' the recursive flag removes only an empty folder, so a folder that still holds files
            ' throws, and the Catch ignores that.
            If Directory.Exists(SysUserSetInfo.TempFileDir) Then
                Directory.Delete(SysUserSetInfo.TempFileDir)
            End If
            Exit Try
        Catch
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Builds three parallel arrays with one entry per .Lan file in the startup lang folder: the
    ''' base name, the LangName value and the SkinName_Default value. Index i of each array refers
    ''' to the same file. If the folder is missing, the arrays keep what loading or the defaults
    ''' left.
    ''' </summary>
    Private Shared Sub LoadLangType()
        Dim Str_LangPath As String = Application.StartupPath & "\lang"
        If (Directory.Exists(Str_LangPath)) Then
            Dim mDiR As New DirectoryInfo(Str_LangPath)
            Dim mFiLeS As FileInfo() = mDiR.GetFiles()

            Dim lstLang As New System.Collections.Generic.List(Of String)
            Dim lstLangCaption As New System.Collections.Generic.List(Of String)
            Dim lstSkinNames As New System.Collections.Generic.List(Of String)

            Dim cfgInfo As New StringList

            For Each mFiLe As FileInfo In mFiLeS
                ' Only .Lan files count. For example, English.Lan adds English to lstLang and its
                ' LangName value to lstLangCaption.
                If Path.GetExtension(mFiLe.ToString()) = ".Lan" Then
                    Dim _filename As String = Path.GetFileName(mFiLe.ToString())
                    lstLang.Add(Path.GetFileNameWithoutExtension(mFiLe.ToString()))

                    cfgInfo.LoadFromFile(Application.StartupPath & "\Lang\" & _filename)
                    lstLangCaption.Add(cfgInfo.GetValue("LangName"))

                    lstSkinNames.Add(cfgInfo.GetValue("SkinName_Default"))

                End If

            Next
            SysUserSetInfo.LangArr = lstLang.ToArray()
            SysUserSetInfo.LangArrCaption = lstLangCaption.ToArray()
            SysUserSetInfo.SkinArrCaption = lstSkinNames.ToArray()
        End If


    End Sub

    ''' <summary>
    ''' Fills SinkArr with each subfolder name of the startup skins folder, in the order
    ''' GetDirectories returns them. The skins folder itself must exist, since GetDirectories throws
    ''' when it is missing.
    ''' </summary>
    Private Shared Sub LoadSkinType()
        Dim mDiR As New DirectoryInfo(Application.StartupPath & "\skins")
        Dim mSkinDirs As DirectoryInfo() = mDiR.GetDirectories()
        If mSkinDirs.Length <= 0 Then
            MessageBox.Show(" The skin files are damaged.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            ' Application.Exit does not stop this method. With zero folders, the array below is
            ' New String(-1) {}, which is empty, and the loop body never runs.
            Application.Exit()
        End If
        SysUserSetInfo.SinkArr = New String(mSkinDirs.Length - 1) {}
        Dim i As Integer = 0
        Dim c As Integer = mSkinDirs.Length - 1
        i = 0
        ' With three skin folders c is 2, so indices 0, 1 and 2 are filled.
        Do While i <= c
            SysUserSetInfo.SinkArr(i) = mSkinDirs(i).Name
            i += 1
        Loop

    End Sub

    ''' <summary>
    ''' Returns True only when the settings file exists and deserializes. On success the shared
    ''' value is replaced whole, including the directory fields set just before by LoadSysSetInfo. A
    ''' Nothing result leaves the default structure.
    ''' </summary>
    Friend Shared Function LoadSteup() As Boolean
        Dim lRetInfo As TSysSetInfo = Nothing
        Dim lLoadFlag As Boolean = False
        If File.Exists(UserSteFilePath) Then
            Dim lStream As Stream = Nothing
            Try
                Dim lFormatter As IFormatter = New BinaryFormatter()
                ' The binder limits which types the file may name. Any other type throws, and
                ' control lands in the Catch.
                lFormatter.Binder = New SettingsBinder()
                lStream = New FileStream(UserSteFilePath, FileMode.Open, FileAccess.Read, FileShare.Read)
                Dim lTmpRet As Object = lFormatter.Deserialize(lStream)
                SysUserSetInfo = If(lTmpRet Is Nothing, lRetInfo, CType(lTmpRet, TSysSetInfo))
                lLoadFlag = True
            Catch
                ' A file that cannot be read is deleted, so the next start goes straight to
                ' defaults, and the method returns False.
                If File.Exists(UserSteFilePath) Then
                    File.Delete(UserSteFilePath)
                End If
            Finally
                If lStream IsNot Nothing Then
                    lStream.Close()
                    lStream.Dispose()
                End If
            End Try
        End If
        Return lLoadFlag
    End Function

    ''' <summary>
    ''' Sets the default output path and then tries the file. If the file is missing or unreadable,
    ''' this fills the default skin, language, picture format, snapshot folder and profile, and
    ''' seeds RecentList. A successful load replaces the structure, so the stored OutPutPath
    ''' overrides the one written first.
    ''' </summary>
    Private Shared Sub LoadSysOptions()
        SysUserSetInfo.Options.OutPutPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\" & ReleaseInfo.CompanyName & "\" & ReleaseInfo.ProductName & "\Media\"
        ' OrElse short-circuits, so LoadSteup is not called when there is no file.
        If File.Exists(UserSteFilePath) = False OrElse LoadSteup() = False Then
            SysUserSetInfo.IsShowMessageNext = True
            SysUserSetInfo.Options.SkinStr = "Default"
            SysUserSetInfo.Options.LangStr = "English"
            ' For example, ...\Media\ plus Picture gives ...\Media\Picture. The setter only stores
            ' the path, and the getter creates the folder.
            SysUserSetInfo.Options.SnapShotDir = SysUserSetInfo.Options.OutPutPath & "Picture"
            SysUserSetInfo.Options.PicFormat = "jpg"
            SysUserSetInfo.VideTypeId = ReleaseInfo.DefaultProfileID
            ' Leaves RecentList as a list holding at least the default profile id.
            If SysUserSetInfo.RecentList Is Nothing Then
                SysUserSetInfo.RecentList = New List(Of Integer)
            End If
            If SysUserSetInfo.RecentList.Count <= 0 Then
                SysUserSetInfo.RecentList.Add(ReleaseInfo.DefaultProfileID)
            End If
            SysUserSetInfo.IsApplyToAll = True
        Else
        End If
    End Sub

    ''' <summary>
    ''' Order matters. Paths come first, then UserSteFilePath, then options (which may replace the
    ''' structure), then languages and skins, which overwrite any arrays read from the file.
    ''' </summary>
    Public Shared Sub LoadSysSetInfo()
        ' Assigning TempFileDir only stores the path. The folder is created the first time the
        ' property is read.
        SysUserSetInfo.TempFileDir = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\" & ReleaseInfo.CompanyName & "\" & ReleaseInfo.ProductName & "\Temp\"
        SysUserSetInfo.SetInfoFileDir = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & ReleaseInfo.CompanyName & "\" & ReleaseInfo.ProductName & "\"
        SysUserSetInfo.FileDownloadsDir = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\" & ReleaseInfo.CompanyName & "\" & ReleaseInfo.ProductName & "\Downloads\"
        If Not Directory.Exists(SysUserSetInfo.FileDownloadsDir) Then
            Directory.CreateDirectory(SysUserSetInfo.FileDownloadsDir)
        End If

        ' SetInfoFileDir ends with a backslash, so this yields ...\ProductName\VideoSetting.bin
        ' under the application-data folder.
        UserSteFilePath = SysUserSetInfo.SetInfoFileDir & "VideoSetting.bin"
        LoadSysOptions()
        LoadLangType()
        LoadSkinType()

    End Sub

    ''' <summary>
    ''' 保存配置信息
    ''' </summary>
    Public Shared Sub SaveSteup()
        ' Overwrites the file with the current shared value, since FileMode.Create truncates it.
        ' Exceptions reach the caller here, although ExitApp swallows them.
        Dim Stream As Stream = Nothing
        Try
            Dim formatter As IFormatter = New BinaryFormatter()
            ' Loading never creates this folder, so on first run it may not exist yet.
            If Not Directory.Exists(SysUserSetInfo.SetInfoFileDir) Then
                Directory.CreateDirectory(SysUserSetInfo.SetInfoFileDir)
            End If
            Stream = New FileStream(UserSteFilePath, FileMode.Create, FileAccess.Write, FileShare.None)
            formatter.Serialize(Stream, SysUserSetInfo)
        Finally
            If Stream IsNot Nothing Then
                Stream.Close()
                Stream.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Only lets the settings file name the types that the settings are made of.
    ''' </summary>
    Private NotInheritable Class SettingsBinder
        Inherits SerializationBinder

        ''' <summary>
        ''' Any field type added to TSysSetInfo or TOptionInfo must be listed here. Otherwise
        ''' loading an existing file throws, LoadSteup deletes the file, and defaults are used.
        ''' </summary>
        Private Shared ReadOnly AllowedTypes As Type() = {GetType(TSysSetInfo), GetType(TOptionInfo), GetType(List(Of Integer)), GetType(Integer()), GetType(String()), GetType(String), GetType(Integer), GetType(Boolean)}

        ''' <summary>
        ''' Matches on the full type name only and ignores assemblyName. For example, System.Int32
        ''' binds to Integer, while any unlisted name throws.
        ''' </summary>
        Public Overrides Function BindToType(assemblyName As String, typeName As String) As Type
            For Each allowedType As Type In AllowedTypes
                If allowedType.FullName = typeName Then
                    Return allowedType
                End If
            Next
            Throw New SerializationException("Unexpected type in settings file: " & typeName)
        End Function
    End Class

#Region "=============类型定义区================"
    ''' <summary>
    ''' 软件设置
    ''' </summary>
    <Serializable()>
    Public Structure TOptionInfo
        ''皮肤名字
        Public SkinStr As String
        ''语言
        Public LangStr As String
        Private snapShotDir_2 As String

        ''截图保存目录 
        Public Property SnapShotDir() As String
            Get
                ' Creates the folder on read. Failures, including a null path, are swallowed and
                ' the path is returned anyway, so callers cannot assume the folder exists.
                If Not Directory.Exists(snapShotDir_2) Then
                    Try
                        Directory.CreateDirectory(snapShotDir_2)
                        Exit Try
                    Catch lEx_1 As UnauthorizedAccessException 'No permission
                    Catch lEx_2 As SystemException
                    End Try
                End If
                Return snapShotDir_2
            End Get
            Set
                snapShotDir_2 = Value
            End Set
        End Property
        Private outPutPath_2 As String
        Public Property OutPutPath() As String
            Get
                ' Same create-on-read behaviour as SnapShotDir.
                If Not Directory.Exists(outPutPath_2) Then
                    Try
                        Directory.CreateDirectory(outPutPath_2)
                    Catch lEx_1 As UnauthorizedAccessException 'No permission
                    Catch lEx_2 As SystemException
                    End Try
                End If
                Return outPutPath_2
            End Get
            Set
                outPutPath_2 = Value
            End Set
        End Property

        '照片保存格式
        Public PicFormat As String

    End Structure

    ''' <summary>
    ''' 软件选项信息
    ''' </summary>
    <Serializable()>
    Public Structure TSysSetInfo
        Private _isRegist As Integer
        Public Property IsRegist() As Integer
            Get
                Return _isRegist
            End Get
            Set
                _isRegist = Value
            End Set
        End Property
        ''' <summary>
        ''' Held by value, so changing a local copy of Options does not change the shared settings.
        ''' </summary>
        Public Options As TOptionInfo

#Region "系统配置"
        Public SetInfoFileDir As String    'user_temp     安装配置文件以及数据缓存文件目录

        Public FileDownloadsDir As String  'user_downloads  下载文件目录
        ''' <summary>
        ''' LangArr, LangArrCaption and SkinArrCaption run parallel, one entry per .Lan file.
        ''' SinkArr comes from the skins folders and need not match them in length.
        ''' </summary>
        Public LangArr As String()
        Public LangArrCaption As String()
        Public SinkArr As String()
        Public SkinArrCaption As String()
        Public VideTypeId As Integer  '改成默认的转换格式id
        Private tempFileDir_2 As String

        Public Property TempFileDir() As String
            Get
                ' Same create-on-read behaviour, so any read of this property, including the check
                ' in ExitApp, may create the folder.
                If Not Directory.Exists(tempFileDir_2) Then
                    Try
                        Directory.CreateDirectory(tempFileDir_2)
                    Catch lEx_1 As UnauthorizedAccessException 'No permission
                    Catch lEx_2 As SystemException
                    End Try
                End If
                Return tempFileDir_2
            End Get
            Set
                tempFileDir_2 = Value
            End Set
        End Property


        ''' <summary>
        ''' Can be Nothing after loading a file that stored none, because LoadSysOptions creates the
        ''' list only on the default path.
        ''' </summary>
        Private _recentList As List(Of Integer)
        Public Property RecentList() As List(Of Integer)
            Get
                Return _recentList
            End Get
            Set
                _recentList = Value
            End Set
        End Property

        Private _isApplyToAll As Boolean
        Public Property IsApplyToAll() As Boolean
            Get
                Return _isApplyToAll
            End Get
            Set
                _isApplyToAll = Value
            End Set
        End Property
        Private _isMergeFiles As Boolean
        Public Property IsMergeFiles() As Boolean
            Get
                Return _isMergeFiles
            End Get
            Set
                _isMergeFiles = Value
            End Set
        End Property

        Private _isShowMessageNext As Boolean
        Public Property IsShowMessageNext() As Boolean
            Get
                Return _isShowMessageNext
            End Get
            Set
                _isShowMessageNext = Value
            End Set
        End Property


#End Region
    End Structure

#End Region

End Class
