' Checks the registration state; each test starts with the registration key removed from the
' current user's registry, and a wrong or empty code must leave the user unregistered with no key
' written.
Imports Microsoft.Win32

Public Class RegistrationTests
    Public Sub New()
        Registry.CurrentUser.DeleteSubKeyTree(ReleaseInfo.KeyPath, False)
    End Sub

    <Fact>
    Public Sub FreshInstall_StartsUnregistered()
        ' Starting from 0 shows that CheckRegister itself sets the unregistered value 1.
        SysSetInfo.SysUserSetInfo.IsRegist = 0
        RegistInfo.CheckRegister()
        Assert.Equal(1, SysSetInfo.SysUserSetInfo.IsRegist)
    End Sub

    <Theory>
    <InlineData("user", "WRONG-CODE")>
    <InlineData("user", "")>
    Public Sub Regist_RefusesAWrongCode_AndStoresNothing(ByVal name As String, ByVal code As String)
        RegistInfo.Regist(name, code)
        Assert.NotEqual(0, SysSetInfo.SysUserSetInfo.IsRegist)
        Assert.Null(Registry.CurrentUser.OpenSubKey(ReleaseInfo.KeyPath))
    End Sub
End Class
