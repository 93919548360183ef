' Declares Win32 entry points from user32 and shell32, plus constants for window messages, system
' commands, sizing and hit-testing. The class holds no state, so its shared members can be used
' directly and in any order.
Imports System.Runtime.InteropServices

Namespace VideoConverter
Class UConut

    <DllImport("user32.dll", EntryPoint:="SendMessage")> _
    Public Shared Function SendMessage(ByVal hwnd As System.IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Boolean
    End Function

    <DllImport("user32.dll", EntryPoint:="ReleaseCapture")> _
    Public Shared Function ReleaseCapture() As Boolean
    End Function


    ''' <summary>
    ''' Returns a handle-sized value rather than a Boolean, which matches the Win32 signature of
    ''' this shell call.
    ''' </summary>
    <DllImport("shell32.dll", EntryPoint:="ShellExecute")> _
    Public Shared Function ShellExecute(ByVal hwnd As System.IntPtr, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As System.IntPtr
    End Function

    Public Const WM_SYSCOMMAND As Integer = &H112
    Public Const WM_SIZE As Integer = &H5
    Public Const SC_CLOSE As Long = &HF060
    Public Const SC_RESTORE As Integer = &HF120
    Public Const SC_MINIMIZE As Long = &HF020
    Public Const SC_MAXIMIZE As Long = &HF030

    Public Const SC_MOVE As Integer = &HF010

    Public Const SC_SIZE As Integer = &HF000
    ''' <summary>
    ''' Each edge code adds a border number to SC_SIZE. For example, SC_SIZE + 2 gives &amp;HF002
    ''' for the right edge.
    ''' </summary>
    Public Const WMSZ_RIGHT As Integer = SC_SIZE + 2
    Public Const WMSZ_LEFT As Integer = SC_SIZE + 1
    Public Const WMSZ_TOP As Integer = SC_SIZE + 3
    Public Const WMSZ_TOPRIGHT As Integer = SC_SIZE + 5
    Public Const WMSZ_TOPLEFT As Integer = SC_SIZE + 4
    Public Const WMSZ_BOTTOM As Integer = SC_SIZE + 6
    Public Const WMSZ_BOTTOMRIGHT As Integer = SC_SIZE + 8
    Public Const WMSZ_BOTTOMLEFT As Integer = SC_SIZE + 7

    Public Const HTCAPTION As Integer = 2
End Class
End Namespace
