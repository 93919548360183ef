' Checks how BuyInfo.getBuyNowUrl picks its purchase address from registry values under the
' current user. The tests cover the default address, the one given for the argument False, an
' affiliate number taken from the stored installer name, and a stored address that replaces the
' built one. The constructor deletes both keys, so each test starts with neither present. Tests
' that write a key delete it again in Finally.
Imports Microsoft.Win32

Public Class BuyInfoTests
    Private ReadOnly _settingKey As String = "Software\" & ReleaseInfo.CompanyName & "\" & ReleaseInfo.RegistryName & "\setting"
    Private ReadOnly _buyKey As String = "SOFTWARE\Digital River\SoftwarePassport\" & ReleaseInfo.CompanyName & "\" & ReleaseInfo.RegistryName & "\0"

    Public Sub New()
        ' Passing False makes DeleteSubKeyTree return quietly when the key is absent, so a machine
        ' that never had these keys works too.
        Registry.CurrentUser.DeleteSubKeyTree(_settingKey, False)
        Registry.CurrentUser.DeleteSubKeyTree(_buyKey, False)
    End Sub

    <Fact>
    Public Sub BuyNowUrl_GivesThePurchaseAddress()
        Dim url As String = BuyInfo.getBuyNowUrl()
        Assert.StartsWith("https://www.regnow.com/checkout/cart/new/41948-1?linkid=is-sw-1-214_drabetocom_", url)
        Assert.StartsWith("https://usd.swreg.org/cgi-bin/s.cgi?s=41948&p=41948-1&q=1&v=0&d=0&t=is-sw-1-214_drabetocom_", BuyInfo.getBuyNowUrl(False))
    End Sub

    <Fact>
    Public Sub BuyNowUrl_TakesTheAffiliateOfTheInstallerName()
        ' The value is a quoted executable name followed by an argument; from the name
        ' tvc-r123.exe the test expects affiliate=123 in the address.
        Registry.CurrentUser.CreateSubKey(_settingKey).SetValue("InstallName", """tvc-r123.exe"" /silent")
        Try
            Assert.Contains("41948-1?affiliate=123&linkid=", BuyInfo.getBuyNowUrl())
        Finally
            Registry.CurrentUser.DeleteSubKeyTree(_settingKey, False)
        End Try
    End Sub

    <Fact>
    Public Sub BuyNowUrl_AStoredUrlWins()
        ' A BuyURL value under the numbered purchase key is expected to come back unchanged in
        ' place of any built address.
        Registry.CurrentUser.CreateSubKey(_buyKey).SetValue("BuyURL", "https://shop.example/buy")
        Try
            Assert.Equal("https://shop.example/buy", BuyInfo.getBuyNowUrl())
        Finally
            Registry.CurrentUser.DeleteSubKeyTree(_buyKey, False)
        End Try
    End Sub
End Class
