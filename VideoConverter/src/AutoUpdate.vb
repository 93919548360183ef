Imports System.Runtime.InteropServices
Imports System.Security.Cryptography

Namespace VideoConverter
''' <summary>
''' What the update timer (MainForm.timer_Tick) works with: the newest installer's file name and
''' MD5, the check of a downloaded file and the shell call that runs it. Nothing fills UpInfo:
''' no update server is asked, and nothing starts the timer.
''' </summary>
Public NotInheritable Class AutoUpdate
    Private Sub New()
    End Sub

    Public Class UpdateInfo
        Public FilesName As String
        Public MD5 As String
    End Class

    Public Shared UpInfo As New UpdateInfo

    ''' <summary>
    ''' The file's MD5 as lower-case hex.
    ''' </summary>
    Public Shared Function GetMD5(ByVal fileName As String) As String
        Using md5 As MD5 = System.Security.Cryptography.MD5.Create(), stream As IO.FileStream = IO.File.OpenRead(fileName)
            Return BitConverter.ToString(md5.ComputeHash(stream)).Replace("-", "").ToLowerInvariant()
        End Using
    End Function

    <DllImport("shell32.dll", EntryPoint:="ShellExecute")>
    Public Shared Function ShellExecute(ByVal hwnd As IntPtr, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As IntPtr
    End Function
End Class

''' <summary>
''' Notice of a newer version, shown by the update timer: its link opens the upgrade page.
''' </summary>
Public Class FrmUpdate
    Inherits Form

    Public Sub New()
        Text = AppInfo.ReleaseInfo.CompanyName & " " & AppInfo.ReleaseInfo.ProductName
        Dim link As New LinkLabel With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter, .Text = "A new version is available: " & AutoUpdate.UpInfo.FilesName}
        AddHandler link.LinkClicked, Sub() Process.Start(AppInfo.ReleaseInfo.UpgradeURL)
        Controls.Add(link)
    End Sub
End Class
End Namespace
