Namespace VideoConverter.ProFile.Controls
Partial Class ProfileBoxItem
    ''' <summary>
    ''' Places the thumbnail at the left, centred in height, and the text beside it: the title
    ''' centred alone, or in the upper half above the description.
    ''' </summary>
    Private Sub ChangeControlLayouts()
        _imageRe.Location = New Point(6, (Height - _imageRe.Height) \ 2)
        Dim textLeft As Integer = _imageRe.Right + 6
        If ShowDescription Then
            _titleLocation = New Point(textLeft, 2)
            _descriptionLocation = New Point(textLeft, Height \ 2)
        Else
            _titleLocation = New Point(textLeft, (Height - Font.Height) \ 2)
        End If
        Invalidate()
    End Sub
End Class
End Namespace
