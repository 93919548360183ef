' Builds the purchase link the program opens. It chooses between two checkout bases and, for the
' default base, between a buy URL stored in the registry and one assembled from ReleaseInfo's
' vendor and product IDs. Every generated link carries a tracking id made from ReleaseInfo.LinkID
' and the current time, but a URL stored in the registry is returned untouched. When no stored URL
' exists, the installer file name recorded under the current user's setting key can add an
' affiliate number. All registry reads go through RegistryKeys.
Imports System.IO

Public NotInheritable Class BuyInfo
    Private Sub New()
    End Sub

    Private Const Buy_Key_Path As String = "SOFTWARE\Digital River\SoftwarePassport"
    Private Const Buy_Regedit_KeyName As String = "reg"
    Private Const Buy_Setting_KeyName As String = "setting"
    Private Const Buy_Key_Str As String = "BuyURL"
    Private Const Buy_InstallName_Key_Str As String = "InstallName"

    Private Const Reg_ProductRootKey As String = "\Software"
    Private Const Reg_RegisterNameKey As String = "\regname"
    Private Const Reg_LicenseCodeKey As String = "License"
    Private Const STR_GARLEZA_VERSION As String = "0"

    ''' <summary>
    ''' Starts empty and nothing in this class changes it; it sits between the vendor-product pair
    ''' and the link id in the Cus-type link.
    ''' </summary>
    Private Shared TempOutAiffStr As String = ""

    Private Const PRUCHASE_LINK_VIDEO As String = "https://www.regnow.com/checkout/cart/new/"
    Private Const PRUCHASE_LINK_VIDEO_H As String = "https://usd.swreg.org/cgi-bin/s.cgi?s="


#Region "Function about getting installer product link"
    ''' <summary>
    ''' IsR picks the base: True uses the first checkout constant with a linkid= parameter, and
    ''' False uses the second with t= and fixed q, v and d parameters.
    ''' </summary>
    Public Shared Function getBuyNowUrl(Optional ByVal IsR As Boolean = True) As String
        Dim LinkStr As String = String.Empty
        Dim TempLinkID As String = String.Empty

        ' With LinkID set, the id is LinkID, an underscore and the timestamp; with LinkID empty,
        ' the id is only the timestamp.
        If ReleaseInfo.LinkID = "" Then
            TempLinkID = DateTime.Now.ToString("yyyyMMddhhmmssffff")
        Else
            TempLinkID = ReleaseInfo.LinkID & "_" & DateTime.Now.ToString("yyyyMMddhhmmssffff")
        End If

        If IsR Then
            TempLinkID = "linkid=" & TempLinkID
        Else
            TempLinkID = "t=" & TempLinkID
        End If

        If IsR Then
            ' Cus products skip the registry and affiliate lookup entirely.
            If ReleaseInfo.ProductType.Equals("Cus") Then
                Return PRUCHASE_LINK_VIDEO & ReleaseInfo.VendorID & "-" & ReleaseInfo.ProductID & TempOutAiffStr & "&" & TempLinkID
            End If

            Dim translicense As String = String.Empty
            Dim strlist As String = String.Empty
            Dim affiliateStr As String = String.Empty
            Dim digitalRiverRegex As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("^[1-9]\d*|0$")
            Dim r As New RegistryKeys("LOCAL_MACHINE")

            ' The local machine hive is tried first, then the same path under the current user; a
            ' non-empty value from either is returned as is, with no link id added.
            strlist = r.GetRegVal(Buy_Key_Path & "\" & ReleaseInfo.CompanyName & "\" & ReleaseInfo.RegistryName & "\" & "0", Buy_Key_Str, translicense)

            If Not String.IsNullOrEmpty(strlist) Then
                LinkStr = strlist
            Else
                Dim rcu As New RegistryKeys("CURRENT_USER")
                Dim strlistcu As String = rcu.GetRegVal(Buy_Key_Path & "\" & ReleaseInfo.CompanyName & "\" & ReleaseInfo.RegistryName & "\" & "0", Buy_Key_Str, translicense)

                If Not String.IsNullOrEmpty(strlistcu) Then
                    LinkStr = strlistcu
                Else
                    LinkStr = PRUCHASE_LINK_VIDEO & ReleaseInfo.VendorID & "-" & ReleaseInfo.ProductID

                    Dim installName As String
                    ' Only reached when neither hive holds a buy URL; the recorded install name
                    ' decides whether an affiliate parameter is added.
                    installName = rcu.GetRegVal("Software\" & ReleaseInfo.CompanyName & "\" & ReleaseInfo.RegistryName & "\" & "setting", Buy_InstallName_Key_Str, translicense)
                    Dim IsShare As Boolean
                    If Not String.IsNullOrEmpty(installName) Then
                        ' Check affiliateStr
                        installName = installName.Trim
                        ' Only a path wrapped in quotes is parsed; an unquoted path, or one with
                        ' no closing quote, falls through to the plain ?linkid= form.
                        If installName(0) = """"c Then
                            Dim index As Integer = installName.IndexOf(""""c, 1)
                            If index >= 0 Then
                                installName = Path.GetFileName(installName.Substring(1, index - 1))
                                IsShare = False
                                If installName.Contains("-") Then
                                    ' Takes a span starting at the first dash whose length is the
                                    ' gap between the last dash and the last dot, then drops its
                                    ' first two characters. For setup-x123.exe, the dash is at 5
                                    ' and the dot at 10, so the span is -x123 and the number is
                                    ' 123, giving ?affiliate=123&linkid=...
                                    Dim indexRid As String = installName.Substring(installName.IndexOf("-"c), Convert.ToInt32(installName.LastIndexOf("."c)) - Convert.ToInt32(installName.LastIndexOf("-"c)))
                                    If digitalRiverRegex.Match((indexRid.Trim.Substring(2, indexRid.Trim.Length - 2)).ToString).Success Then
                                        IsShare = True
                                        affiliateStr = "?affiliate=" & indexRid.Trim.Substring(2, indexRid.Trim.Length - 2).ToString
                                    End If
                                End If

                                If IsShare Then
                                    ' The affiliate string already opens the query with ?, so the
                                    ' link id joins with &.
                                    LinkStr = LinkStr & affiliateStr & "&" & TempLinkID
                                Else
                                    LinkStr = LinkStr & "?" & TempLinkID
                                End If
                            Else
                                LinkStr = LinkStr & "?" & TempLinkID
                            End If
                        Else
                            LinkStr = LinkStr & "?" & TempLinkID
                        End If
                    Else
                        LinkStr = LinkStr & "?" & TempLinkID
                    End If
                End If
            End If

            r.CloseRootKey()

            Return LinkStr
        Else
            Return PRUCHASE_LINK_VIDEO_H & ReleaseInfo.VendorID & "&p=" & ReleaseInfo.VendorID & "-" & ReleaseInfo.ProductID & "&q=1&v=0&d=0&" & TempLinkID
        End If

    End Function

#End Region

End Class
