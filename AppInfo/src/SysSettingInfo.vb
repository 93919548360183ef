' Computes folder and file paths from the user's Documents folder and the startup folder, and
' exposes them as shared properties without touching the disk. The properties hold Nothing until
' LoadSysSetInfo runs. These values are independent of SysSetInfo: here the settings file sits
' directly under the Documents product folder, and the temp folder is named Temps.
Imports System.Security.Cryptography
Public Class SysSettingInfo
#Region "Fields"

    Private Shared _downloadsDirectory As String

    Private Shared _languageDirectory As String

    Private Shared _skinsDirectory As String

    Private Shared _tempFilesDirectory As String
    Private Shared _userConfigInfoFilePath As String

#End Region

#Region "Methods"

    Public Shared Sub LoadSysSetInfo()
        ' userSpecialDir has no trailing backslash, so each path below adds its own. For example,
        ' it yields ...\ProductName\Downloads.
        Dim userSpecialDir As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments) & "\" & ReleaseInfo.CompanyName & "\" & ReleaseInfo.ProductName

        TempFilesDirectory = userSpecialDir & "\Temps"
        DownloadsDirectory = userSpecialDir & "\Downloads"
        UserConfigInfoFilePath = userSpecialDir & "\VideoSetting.bin"
        LanguageDirectory = System.Windows.Forms.Application.StartupPath & "\lang"
        SkinsDirectory = System.Windows.Forms.Application.StartupPath & "\skins"
    End Sub

#End Region

#Region "Properties"

    Public Shared Property DownloadsDirectory() As String
        Get
            Return _downloadsDirectory
        End Get
        Set(ByVal value As String)
            _downloadsDirectory = value
        End Set
    End Property

    Public Shared Property LanguageDirectory() As String
        Get
            Return _languageDirectory
        End Get
        Set(ByVal value As String)
            _languageDirectory = value
        End Set
    End Property

    Public Shared Property SkinsDirectory() As String
        Get
            Return _skinsDirectory
        End Get
        Set(ByVal value As String)
            _skinsDirectory = value
        End Set
    End Property

    Public Shared Property TempFilesDirectory() As String
        Get
            Return _tempFilesDirectory
        End Get
        Set(ByVal value As String)
            _tempFilesDirectory = value
        End Set
    End Property

    Public Shared Property UserConfigInfoFilePath() As String
        Get
            Return _userConfigInfoFilePath
        End Get
        Set(ByVal value As String)
            _userConfigInfoFilePath = value
        End Set
    End Property

#End Region
End Class
