Namespace VideoConverter
Partial Class TrimItem
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me.ShowNameLab = New System.Windows.Forms.Label()
        Me.ShowStartTimeLab = New System.Windows.Forms.Label()
        Me.ShowEndTimeLab = New System.Windows.Forms.Label()
        Me.ShowTimeLengthLab = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'ShowNameLab
        '
        Me.ShowNameLab.AutoSize = True
        Me.ShowNameLab.BackColor = System.Drawing.Color.Transparent
        Me.ShowNameLab.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ShowNameLab.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ShowNameLab.Location = New System.Drawing.Point(14, 2)
        Me.ShowNameLab.Name = "ShowNameLab"
        Me.ShowNameLab.Size = New System.Drawing.Size(52, 13)
        Me.ShowNameLab.TabIndex = 2
        Me.ShowNameLab.Text = "itemname"
        '
        'ShowStartTimeLab
        '
        Me.ShowStartTimeLab.AutoSize = True
        Me.ShowStartTimeLab.BackColor = System.Drawing.Color.Transparent
        Me.ShowStartTimeLab.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ShowStartTimeLab.Location = New System.Drawing.Point(176, 2)
        Me.ShowStartTimeLab.Name = "ShowStartTimeLab"
        Me.ShowStartTimeLab.Size = New System.Drawing.Size(49, 13)
        Me.ShowStartTimeLab.TabIndex = 7
        Me.ShowStartTimeLab.Text = "00:00:00"
        '
        'ShowEndTimeLab
        '
        Me.ShowEndTimeLab.AutoSize = True
        Me.ShowEndTimeLab.BackColor = System.Drawing.Color.Transparent
        Me.ShowEndTimeLab.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ShowEndTimeLab.Location = New System.Drawing.Point(336, 2)
        Me.ShowEndTimeLab.Name = "ShowEndTimeLab"
        Me.ShowEndTimeLab.Size = New System.Drawing.Size(49, 13)
        Me.ShowEndTimeLab.TabIndex = 7
        Me.ShowEndTimeLab.Text = "00:00:00"
        '
        'ShowTimeLengthLab
        '
        Me.ShowTimeLengthLab.AutoSize = True
        Me.ShowTimeLengthLab.BackColor = System.Drawing.Color.Transparent
        Me.ShowTimeLengthLab.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ShowTimeLengthLab.Location = New System.Drawing.Point(501, 2)
        Me.ShowTimeLengthLab.Name = "ShowTimeLengthLab"
        Me.ShowTimeLengthLab.Size = New System.Drawing.Size(49, 13)
        Me.ShowTimeLengthLab.TabIndex = 7
        Me.ShowTimeLengthLab.Text = "00:00:00"
        '
        'TrimItem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ShowTimeLengthLab)
        Me.Controls.Add(Me.ShowEndTimeLab)
        Me.Controls.Add(Me.ShowStartTimeLab)
        Me.Controls.Add(Me.ShowNameLab)
        Me.DoubleBuffered = True
        Me.Name = "TrimItem"
        Me.Size = New System.Drawing.Size(618, 18)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents ShowNameLab As System.Windows.Forms.Label
    Private WithEvents ShowStartTimeLab As System.Windows.Forms.Label
    Private WithEvents ShowEndTimeLab As System.Windows.Forms.Label
    Private WithEvents ShowTimeLengthLab As System.Windows.Forms.Label

End Class
End Namespace
