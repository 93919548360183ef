Namespace VideoConverter.CustContrls
Partial Class CustomListView

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'CustomListView
        '
        Me.Name = "CustomListView"
        Me.Size = New System.Drawing.Size(417, 214)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
