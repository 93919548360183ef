''' <summary>
''' Checks a user name and license through ProjectInfoStruct.checkRegCode and records the outcome in
''' SysSetInfo.SysUserSetInfo.IsRegist. Regist writes the pair under ReleaseInfo.KeyPath for the
''' current user only when the check passes.
''' </summary>
Public Class RegistInfo

    Public Shared Sub CheckRegister(Optional ByVal regionName As String = Nothing, Optional ByVal regionCode As String = Nothing)
        Dim r As New RegistryKeys("CURRENT_USER")
        Dim strlist As String = String.Empty
        ' Stored values are read only when both arguments are Nothing; passing just one leaves the
        ' other Nothing.
        If regionName Is Nothing AndAlso regionCode Is Nothing Then
            regionName = r.GetRegVal(ReleaseInfo.KeyPath, ReleaseInfo.KeyName_Regname, strlist)
            regionCode = r.GetRegVal(ReleaseInfo.KeyPath, ReleaseInfo.KeyName_License, String.Empty)
        End If

        Dim regInfo As ProjectInfoStruct.RegistrationInfo = New ProjectInfoStruct.RegistrationInfo()
        regInfo.companyName = ReleaseInfo.AsemSoft
        regInfo.productName = ReleaseInfo.wEbCAmFORwiN
        regInfo.userName = regionName
        regInfo.md5LicenseCode = regionCode
        Dim result As Integer = ProjectInfoStruct.checkRegCode(regInfo.userName, regInfo.md5LicenseCode)

        ' 10053 maps to -1, 0 maps to 0 and any other code maps to 1; Regist treats only 0 as
        ' success.
        If result = 10053 Then
            SysSetInfo.SysUserSetInfo.IsRegist = -1
        ElseIf result = 0 Then
            SysSetInfo.SysUserSetInfo.IsRegist = 0
        Else
            SysSetInfo.SysUserSetInfo.IsRegist = 1
        End If
    End Sub


    Public Shared Sub Regist(ByVal regionName As String, ByVal regionCode As String)
        CheckRegister(regionName, regionCode)
        ' Nothing is written on failure, so a previously stored pair stays in place.
        If SysSetInfo.SysUserSetInfo.IsRegist = 0 Then
            Dim cr As New RegistryKeys("CURRENT_USER")
            cr.CreateRegKey(ReleaseInfo.KeyPath)
            cr.SetRegVal(ReleaseInfo.KeyPath, ReleaseInfo.KeyName_Regname, regionName)
            cr.SetRegVal(ReleaseInfo.KeyPath, ReleaseInfo.KeyName_License, regionCode)
        End If
    End Sub

End Class
