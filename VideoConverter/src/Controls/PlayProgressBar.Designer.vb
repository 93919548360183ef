Namespace VideoConverter.Controls
Partial Public Class PlayProgressBar
    Inherits System.Windows.Forms.UserControl

    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        SuspendLayout()
        ' 
        ' PlayProgressBar
        ' 
        AutoScaleDimensions = New Drawing.SizeF(6F, 12F)
        AutoScaleMode = Windows.Forms.AutoScaleMode.Font
        DoubleBuffered = True
        Name = "PlayProgressBar"
        Size = New Drawing.Size(150, 138)
        ResumeLayout(False)
    End Sub

End Class
End Namespace
