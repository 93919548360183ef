Namespace VideoConverter.ProFile.Controls
    Partial Class ProfileBox
        Inherits UserControl

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso (components IsNot Nothing) Then components.Dispose()
            MyBase.Dispose(disposing)
        End Sub

        Private components As System.ComponentModel.IContainer

        Private Sub InitializeComponent()
            pan_format = New Panel()
            pan_device = New Panel()
            pan_sub = New Panel()
            txt_input = New TextBox()
            btn_search = New VideoConverter.Controls.XuImageButton()
            btn_down = New VideoConverter.Controls.XuImageButton()
            btn_up = New VideoConverter.Controls.XuImageButton()
            btn_custom = New VideoConverter.Controls.XuImageButton()
            SuspendLayout()
            ' 
            ' pan_format
            ' 
            pan_format.Location = New Point(3, 31)
            pan_format.Name = "pan_format"
            pan_format.Size = New Size(200, 100)
            pan_format.TabIndex = 0
            ' 
            ' pan_device
            ' 
            pan_device.Location = New Point(3, 137)
            pan_device.Name = "pan_device"
            pan_device.Size = New Size(200, 100)
            pan_device.TabIndex = 1
            ' 
            ' pan_sub
            ' 
            pan_sub.AutoScroll = True
            pan_sub.Location = New Point(209, 3)
            pan_sub.Name = "pan_sub"
            pan_sub.Size = New Size(204, 276)
            pan_sub.TabIndex = 2
            ' 
            ' txt_input
            ' 
            txt_input.Location = New Point(3, 3)
            txt_input.Name = "txt_input"
            txt_input.Size = New Size(100, 21)
            txt_input.TabIndex = 3
            ' 
            ' btn_search
            ' 
            btn_search.Caption = ""
            btn_search.LabHint = True
            btn_search.Location = New Point(109, 9)
            btn_search.MouDisabled = Nothing
            btn_search.MouDisabledB = Nothing
            btn_search.MouMouseDown = Nothing
            btn_search.MouMouseDownB = Nothing
            btn_search.MouMouseOn = Nothing
            btn_search.MouMouseOnB = Nothing
            btn_search.MouNormal = Nothing
            btn_search.MouNormalB = Nothing
            btn_search.Name = "btn_search"
            btn_search.SetTip = Nothing
            btn_search.Size = New Size(38, 15)
            btn_search.TabIndex = 9
            ' 
            ' btn_down
            ' 
            btn_down.Caption = ""
            btn_down.LabHint = True
            btn_down.Location = New Point(142, 243)
            btn_down.MouDisabled = Nothing
            btn_down.MouDisabledB = Nothing
            btn_down.MouMouseDown = Nothing
            btn_down.MouMouseDownB = Nothing
            btn_down.MouMouseOn = Nothing
            btn_down.MouMouseOnB = Nothing
            btn_down.MouNormal = Nothing
            btn_down.MouNormalB = Nothing
            btn_down.Name = "btn_down"
            btn_down.SetTip = Nothing
            btn_down.Size = New Size(61, 15)
            btn_down.TabIndex = 8
            ' 
            ' btn_up
            ' 
            btn_up.Caption = ""
            btn_up.LabHint = True
            btn_up.Location = New Point(109, 243)
            btn_up.MouDisabled = Nothing
            btn_up.MouDisabledB = Nothing
            btn_up.MouMouseDown = Nothing
            btn_up.MouMouseDownB = Nothing
            btn_up.MouMouseOn = Nothing
            btn_up.MouMouseOnB = Nothing
            btn_up.MouNormal = Nothing
            btn_up.MouNormalB = Nothing
            btn_up.Name = "btn_up"
            btn_up.SetTip = Nothing
            btn_up.Size = New Size(38, 15)
            btn_up.TabIndex = 7
            ' 
            ' btn_custom
            ' 
            btn_custom.Caption = "Customize"
            btn_custom.ShowCaption = True
            btn_custom.LabHint = True
            btn_custom.Location = New Point(3, 243)
            btn_custom.MouDisabled = Nothing
            btn_custom.MouDisabledB = Nothing
            btn_custom.MouMouseDown = Nothing
            btn_custom.MouMouseDownB = Nothing
            btn_custom.MouMouseOn = Nothing
            btn_custom.MouMouseOnB = Nothing
            btn_custom.MouNormal = Nothing
            btn_custom.MouNormalB = Nothing
            btn_custom.Name = "btn_custom"
            btn_custom.SetTip = Nothing
            btn_custom.Size = New Size(65, 15)
            btn_custom.TabIndex = 6
            ' 
            ' ProfileBox
            ' 
            BorderStyle = BorderStyle.FixedSingle
            Controls.Add(btn_search)
            Controls.Add(btn_down)
            Controls.Add(btn_up)
            Controls.Add(btn_custom)
            Controls.Add(txt_input)
            Controls.Add(pan_sub)
            Controls.Add(pan_device)
            Controls.Add(pan_format)
            Name = "ProfileBox"
            Size = New Size(415, 280)
            ResumeLayout(False)
            PerformLayout()

        End Sub

        Friend WithEvents btn_custom As VideoConverter.Controls.XuImageButton

        Friend btn_down As VideoConverter.Controls.XuImageButton

        Friend WithEvents btn_search As VideoConverter.Controls.XuImageButton

        Friend btn_up As VideoConverter.Controls.XuImageButton

        Friend WithEvents pan_device As Panel

        Friend WithEvents pan_format As Panel

        Friend WithEvents pan_sub As Panel

        Friend WithEvents txt_input As TextBox
    End Class
End Namespace
