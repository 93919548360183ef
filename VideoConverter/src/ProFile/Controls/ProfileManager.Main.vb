Imports System.Xml

Namespace VideoConverter.ProFile.Controls
Partial Public Class ProfileManager
    ''' <summary>
    ''' Fills info from the children of a profile's Main node, each element named after the field
    ''' it sets. Elements with a lang attribute count only in English. Sizes read "320x240".
    ''' Unknown elements are skipped; a bad number throws, and InitInfo then skips the file.
    ''' </summary>
    Public Sub GetProfileInfo(ByVal nodes As XmlNodeList, ByVal info As ProfileInfo)
        For Each node As XmlNode In nodes
            Dim element As XmlElement = TryCast(node, XmlElement)
            If element Is Nothing OrElse (element.HasAttribute("lang") AndAlso element.GetAttribute("lang") <> "English") Then
                Continue For
            End If
            Dim value As String = element.InnerText.Trim()
            Select Case element.LocalName
                Case "Id" : info.Id = Convert.ToInt32(value)
                Case "Name" : info.Name = value
                Case "DisplayName" : info.DisplayName = value
                Case "Description" : info.Description = value
                Case "ExtName" : info.ExtName = value
                Case "Format" : info.Format = value
                Case "GroupID" : info.GroupID = Convert.ToInt32(value)
                Case "IconName" : info.IconName = value
                Case "Device" : info.Device = value
                Case "Type" : info.Type = value
                Case "IsSysProfile" : info.IsSysProfile = Convert.ToInt32(value)
                Case "Enabled" : info.Enabled = Convert.ToBoolean(value)
                Case "MinResolution" : info.MinResolution = ParseSize(value)
                Case "MaxResolution" : info.MaxResolution = ParseSize(value)
            End Select
        Next
    End Sub

    Private Shared Function ParseSize(ByVal value As String) As Size
        Dim parts As String() = value.Split("x"c)
        Return New Size(Convert.ToInt32(parts(0)), Convert.ToInt32(parts(1)))
    End Function
End Class
End Namespace
