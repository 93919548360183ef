Imports Microsoft.Win32

''' <summary>
''' Reads and writes string values under one registry root, named "CURRENT_USER" or
''' "LOCAL_MACHINE". Paths are relative to that root.
''' </summary>
Public Class RegistryKeys
    Private _rootKey As RegistryKey

    Public Sub New(ByVal rootName As String)
        If rootName = "LOCAL_MACHINE" Then
            _rootKey = Registry.LocalMachine
        Else
            _rootKey = Registry.CurrentUser
        End If
    End Sub

    ''' <summary>
    ''' Returns the value, or defaultValue when the key or the value is missing or unreadable.
    ''' </summary>
    Public Function GetRegVal(ByVal keyPath As String, ByVal valueName As String, ByVal defaultValue As String) As String
        Try
            Using key As RegistryKey = _rootKey.OpenSubKey(keyPath)
                If key Is Nothing Then Return defaultValue
                Dim value As Object = key.GetValue(valueName)
                If value Is Nothing Then Return defaultValue
                Return value.ToString()
            End Using
        Catch ex As Exception
            Return defaultValue
        End Try
    End Function

    Public Sub CreateRegKey(ByVal keyPath As String)
        _rootKey.CreateSubKey(keyPath).Close()
    End Sub

    Public Sub SetRegVal(ByVal keyPath As String, ByVal valueName As String, ByVal value As String)
        Using key As RegistryKey = _rootKey.CreateSubKey(keyPath)
            key.SetValue(valueName, value)
        End Using
    End Sub

    Public Sub CloseRootKey()
        _rootKey.Close()
    End Sub
End Class
