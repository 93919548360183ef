Imports System.IO

''' <summary>
''' The lines of a language file, each "key=value". Keys are matched without regard to case; a
''' line without "=" is kept but has no key.
''' </summary>
Public Class StringList
    Private ReadOnly _lines As New List(Of String)

    ''' <summary>
    ''' Replaces the content with the lines of the file.
    ''' </summary>
    Public Sub LoadFromFile(ByVal fileName As String)
        _lines.Clear()
        _lines.AddRange(File.ReadAllLines(fileName))
    End Sub

    ''' <summary>
    ''' Index of the first line whose key is keyName, or -1.
    ''' </summary>
    Public Function IndexOf(ByVal keyName As String) As Integer
        For i As Integer = 0 To _lines.Count - 1
            Dim pos As Integer = _lines(i).IndexOf("="c)
            If pos > 0 AndAlso String.Equals(_lines(i).Substring(0, pos).Trim(), keyName, StringComparison.OrdinalIgnoreCase) Then
                Return i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' The text after the first "=" of the key's line, or an empty string when the key is missing.
    ''' </summary>
    Public Function GetValue(ByVal keyName As String) As String
        Dim i As Integer = IndexOf(keyName)
        If i < 0 Then Return String.Empty
        Return _lines(i).Substring(_lines(i).IndexOf("="c) + 1)
    End Function
End Class
