Namespace VideoConverter.Controls

    Partial Class XuImageButton
        Inherits System.Windows.Forms.UserControl

#Region "组件设计器生成的代码"
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private components As System.ComponentModel.IContainer

        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Me.label1 = New System.Windows.Forms.Label()
            Me.toolTip1 = New System.Windows.Forms.ToolTip(Me.components)
            Me.SuspendLayout()
            '
            'label1
            '
            Me.label1.AutoSize = True
            Me.label1.BackColor = System.Drawing.Color.Transparent
            Me.label1.Location = New System.Drawing.Point(52, 44)
            Me.label1.Name = "label1"
            Me.label1.Size = New System.Drawing.Size(35, 13)
            Me.label1.TabIndex = 1
            Me.label1.Text = "label1"
            '
            'XuImageButton
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.Controls.Add(Me.label1)
            Me.DoubleBuffered = True
            Me.Name = "XuImageButton"
            Me.Size = New System.Drawing.Size(144, 108)
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub

        Private WithEvents label1 As System.Windows.Forms.Label
        Private toolTip1 As System.Windows.Forms.ToolTip
#End Region

    End Class

End Namespace
