Imports System.Windows.Forms
Imports VideoConverter.Controls

Namespace VideoConverter
Partial Class Regist
    Inherits System.Windows.Forms.Form

#Region "Designer Code"

    Private components As System.ComponentModel.IContainer

    Private MessageLab1 As System.Windows.Forms.Label
    Private WithEvents MainImage As System.Windows.Forms.PictureBox
    Private WithEvents TitleLab As System.Windows.Forms.Label

    Private txtRegistrationCode As TextBox
    Private txtLicensedMail As TextBox
    Private RegistrationCode_Label As System.Windows.Forms.Label
    Private LicensedEMail_Label As System.Windows.Forms.Label
    Private WithEvents StartTimer As System.Windows.Forms.Timer

    Private MessageLab2 As System.Windows.Forms.Label
    Private MessageLab3 As System.Windows.Forms.Label
    Private MessageLab4 As System.Windows.Forms.Label
    Private WithEvents BuyNow_Btn As XuImageButton
    Private WithEvents RegistNowBtn As XuImageButton
    Private WithEvents FreeTrail_Btn As XuImageButton
    Private WithEvents ExitBtn As XuImageButton

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MessageLab1 = New System.Windows.Forms.Label()
        Me.MainImage = New System.Windows.Forms.PictureBox()
        Me.TitleLab = New System.Windows.Forms.Label()
        Me.txtRegistrationCode = New System.Windows.Forms.TextBox()
        Me.txtLicensedMail = New System.Windows.Forms.TextBox()
        Me.RegistrationCode_Label = New System.Windows.Forms.Label()
        Me.LicensedEMail_Label = New System.Windows.Forms.Label()
        Me.StartTimer = New System.Windows.Forms.Timer(Me.components)
        Me.MessageLab2 = New System.Windows.Forms.Label()
        Me.MessageLab3 = New System.Windows.Forms.Label()
        Me.MessageLab4 = New System.Windows.Forms.Label()
        Me.BuyNow_Btn = New VideoConverter.Controls.XuImageButton()
        Me.RegistNowBtn = New VideoConverter.Controls.XuImageButton()
        Me.FreeTrail_Btn = New VideoConverter.Controls.XuImageButton()
        Me.ExitBtn = New VideoConverter.Controls.XuImageButton()
        CType(Me.MainImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MessageLab1
        '
        Me.MessageLab1.AutoSize = True
        Me.MessageLab1.BackColor = System.Drawing.Color.Transparent
        Me.MessageLab1.Location = New System.Drawing.Point(103, 68)
        Me.MessageLab1.Name = "MessageLab1"
        Me.MessageLab1.Size = New System.Drawing.Size(71, 12)
        Me.MessageLab1.TabIndex = 59
        Me.MessageLab1.Text = "MessageLab1"
        '
        'MainImage
        '
        Me.MainImage.BackColor = System.Drawing.Color.White
        Me.MainImage.Location = New System.Drawing.Point(35, 179)
        Me.MainImage.Name = "MainImage"
        Me.MainImage.Size = New System.Drawing.Size(124, 72)
        Me.MainImage.TabIndex = 55
        Me.MainImage.TabStop = False
        Me.MainImage.Visible = False
        '
        'TitleLab
        '
        Me.TitleLab.BackColor = System.Drawing.Color.Transparent
        Me.TitleLab.Location = New System.Drawing.Point(19, 8)
        Me.TitleLab.Name = "TitleLab"
        Me.TitleLab.Size = New System.Drawing.Size(58, 12)
        Me.TitleLab.TabIndex = 53
        Me.TitleLab.Text = "TitleLab"
        Me.TitleLab.Visible = False
        '
        'txtRegistrationCode
        '
        Me.txtRegistrationCode.BackColor = System.Drawing.SystemColors.Window
        Me.txtRegistrationCode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtRegistrationCode.Location = New System.Drawing.Point(297, 186)
        Me.txtRegistrationCode.Name = "txtRegistrationCode"
        Me.txtRegistrationCode.Size = New System.Drawing.Size(217, 21)
        Me.txtRegistrationCode.TabIndex = 2
        '
        'txtLicensedMail
        '
        Me.txtLicensedMail.BackColor = System.Drawing.SystemColors.Window
        Me.txtLicensedMail.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtLicensedMail.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLicensedMail.Location = New System.Drawing.Point(299, 158)
        Me.txtLicensedMail.Name = "txtLicensedMail"
        Me.txtLicensedMail.Size = New System.Drawing.Size(217, 21)
        Me.txtLicensedMail.TabIndex = 1
        '
        'RegistrationCode_Label
        '
        Me.RegistrationCode_Label.AutoSize = True
        Me.RegistrationCode_Label.BackColor = System.Drawing.Color.Transparent
        Me.RegistrationCode_Label.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.RegistrationCode_Label.Location = New System.Drawing.Point(204, 189)
        Me.RegistrationCode_Label.Name = "RegistrationCode_Label"
        Me.RegistrationCode_Label.Size = New System.Drawing.Size(87, 13)
        Me.RegistrationCode_Label.TabIndex = 49
        Me.RegistrationCode_Label.Text = "License code:"
        '
        'LicensedEMail_Label
        '
        Me.LicensedEMail_Label.AutoSize = True
        Me.LicensedEMail_Label.BackColor = System.Drawing.Color.Transparent
        Me.LicensedEMail_Label.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LicensedEMail_Label.Location = New System.Drawing.Point(204, 161)
        Me.LicensedEMail_Label.Name = "LicensedEMail_Label"
        Me.LicensedEMail_Label.Size = New System.Drawing.Size(89, 13)
        Me.LicensedEMail_Label.TabIndex = 50
        Me.LicensedEMail_Label.Text = "License name:"
        '
        'StartTimer
        '
        Me.StartTimer.Interval = 1
        '
        'MessageLab2
        '
        Me.MessageLab2.AutoSize = True
        Me.MessageLab2.BackColor = System.Drawing.Color.Transparent
        Me.MessageLab2.Location = New System.Drawing.Point(103, 91)
        Me.MessageLab2.Name = "MessageLab2"
        Me.MessageLab2.Size = New System.Drawing.Size(71, 12)
        Me.MessageLab2.TabIndex = 59
        Me.MessageLab2.Text = "MessageLab2"
        '
        'MessageLab3
        '
        Me.MessageLab3.AutoSize = True
        Me.MessageLab3.BackColor = System.Drawing.Color.Transparent
        Me.MessageLab3.Location = New System.Drawing.Point(103, 103)
        Me.MessageLab3.Name = "MessageLab3"
        Me.MessageLab3.Size = New System.Drawing.Size(71, 12)
        Me.MessageLab3.TabIndex = 59
        Me.MessageLab3.Text = "MessageLab3"
        '
        'MessageLab4
        '
        Me.MessageLab4.AutoSize = True
        Me.MessageLab4.BackColor = System.Drawing.Color.Transparent
        Me.MessageLab4.Location = New System.Drawing.Point(103, 115)
        Me.MessageLab4.Name = "MessageLab4"
        Me.MessageLab4.Size = New System.Drawing.Size(71, 12)
        Me.MessageLab4.TabIndex = 59
        Me.MessageLab4.Text = "MessageLab3"
        '
        'BuyNow_Btn
        '
        Me.BuyNow_Btn.BackColor = System.Drawing.Color.Transparent
        Me.BuyNow_Btn.ButtonIcon = Nothing
        Me.BuyNow_Btn.Caption = "BuyNow_Btn"
        Me.BuyNow_Btn.LabHint = True
        Me.BuyNow_Btn.Location = New System.Drawing.Point(361, 286)
        Me.BuyNow_Btn.MouDisabled = Nothing
        Me.BuyNow_Btn.MouDisabledB = Nothing
        Me.BuyNow_Btn.MouMouseDown = Nothing
        Me.BuyNow_Btn.MouMouseDownB = Nothing
        Me.BuyNow_Btn.MouMouseOn = Nothing
        Me.BuyNow_Btn.MouMouseOnB = Nothing
        Me.BuyNow_Btn.MouNormal = Nothing
        Me.BuyNow_Btn.MouNormalB = Nothing
        Me.BuyNow_Btn.Name = "BuyNow_Btn"
        Me.BuyNow_Btn.SetTip = ""
        Me.BuyNow_Btn.ShowCaption = True
        Me.BuyNow_Btn.ShowIcon = False
        Me.BuyNow_Btn.Size = New System.Drawing.Size(114, 44)
        Me.BuyNow_Btn.TabIndex = 128
        '
        'RegistNowBtn
        '
        Me.RegistNowBtn.BackColor = System.Drawing.Color.Transparent
        Me.RegistNowBtn.ButtonIcon = Nothing
        Me.RegistNowBtn.Caption = "RegistNowBtn"
        Me.RegistNowBtn.LabHint = True
        Me.RegistNowBtn.Location = New System.Drawing.Point(25, 293)
        Me.RegistNowBtn.MouDisabled = Nothing
        Me.RegistNowBtn.MouDisabledB = Nothing
        Me.RegistNowBtn.MouMouseDown = Nothing
        Me.RegistNowBtn.MouMouseDownB = Nothing
        Me.RegistNowBtn.MouMouseOn = Nothing
        Me.RegistNowBtn.MouMouseOnB = Nothing
        Me.RegistNowBtn.MouNormal = Nothing
        Me.RegistNowBtn.MouNormalB = Nothing
        Me.RegistNowBtn.Name = "RegistNowBtn"
        Me.RegistNowBtn.SetTip = ""
        Me.RegistNowBtn.ShowCaption = True
        Me.RegistNowBtn.ShowIcon = False
        Me.RegistNowBtn.Size = New System.Drawing.Size(110, 37)
        Me.RegistNowBtn.TabIndex = 127
        '
        'FreeTrail_Btn
        '
        Me.FreeTrail_Btn.BackColor = System.Drawing.Color.Transparent
        Me.FreeTrail_Btn.ButtonIcon = Nothing
        Me.FreeTrail_Btn.Caption = "FreeTrail_Btn"
        Me.FreeTrail_Btn.LabHint = True
        Me.FreeTrail_Btn.Location = New System.Drawing.Point(207, 290)
        Me.FreeTrail_Btn.MouDisabled = Nothing
        Me.FreeTrail_Btn.MouDisabledB = Nothing
        Me.FreeTrail_Btn.MouMouseDown = Nothing
        Me.FreeTrail_Btn.MouMouseDownB = Nothing
        Me.FreeTrail_Btn.MouMouseOn = Nothing
        Me.FreeTrail_Btn.MouMouseOnB = Nothing
        Me.FreeTrail_Btn.MouNormal = Nothing
        Me.FreeTrail_Btn.MouNormalB = Nothing
        Me.FreeTrail_Btn.Name = "FreeTrail_Btn"
        Me.FreeTrail_Btn.SetTip = ""
        Me.FreeTrail_Btn.ShowCaption = True
        Me.FreeTrail_Btn.ShowIcon = False
        Me.FreeTrail_Btn.Size = New System.Drawing.Size(110, 37)
        Me.FreeTrail_Btn.TabIndex = 127
        '
        'ExitBtn
        '
        Me.ExitBtn.BackColor = System.Drawing.Color.FromArgb(CType(CType(226, Byte), Integer), CType(CType(225, Byte), Integer), CType(CType(226, Byte), Integer))
        Me.ExitBtn.ButtonIcon = Nothing
        Me.ExitBtn.Caption = "ExitBtn"
        Me.ExitBtn.LabHint = True
        Me.ExitBtn.Location = New System.Drawing.Point(496, 8)
        Me.ExitBtn.MouDisabled = Nothing
        Me.ExitBtn.MouDisabledB = Nothing
        Me.ExitBtn.MouMouseDown = Nothing
        Me.ExitBtn.MouMouseDownB = Nothing
        Me.ExitBtn.MouMouseOn = Nothing
        Me.ExitBtn.MouMouseOnB = Nothing
        Me.ExitBtn.MouNormal = Nothing
        Me.ExitBtn.MouNormalB = Nothing
        Me.ExitBtn.Name = "ExitBtn"
        Me.ExitBtn.SetTip = ""
        Me.ExitBtn.ShowCaption = True
        Me.ExitBtn.ShowIcon = False
        Me.ExitBtn.Size = New System.Drawing.Size(50, 38)
        Me.ExitBtn.TabIndex = 126
        Me.ExitBtn.Visible = False
        '
        'Regist
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(558, 378)
        Me.Controls.Add(Me.MessageLab4)
        Me.Controls.Add(Me.MessageLab3)
        Me.Controls.Add(Me.MessageLab2)
        Me.Controls.Add(Me.MessageLab1)
        Me.Controls.Add(Me.BuyNow_Btn)
        Me.Controls.Add(Me.RegistNowBtn)
        Me.Controls.Add(Me.FreeTrail_Btn)
        Me.Controls.Add(Me.ExitBtn)
        Me.Controls.Add(Me.MainImage)
        Me.Controls.Add(Me.TitleLab)
        Me.Controls.Add(Me.txtRegistrationCode)
        Me.Controls.Add(Me.txtLicensedMail)
        Me.Controls.Add(Me.RegistrationCode_Label)
        Me.Controls.Add(Me.LicensedEMail_Label)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "Regist"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Register"
        CType(Me.MainImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If (disposing AndAlso (Not (Me.components) Is Nothing)) Then
            Me.components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

End Class
End Namespace
