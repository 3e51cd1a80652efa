' Jobs outside the frame: renewing an expired account (AccountActivate) and mailing a forgotten
' password (ForgetPasswords), run over HTTP through the test site.
<Collection("site")>
Public Class AccountEntryJobsTests
    Private Const strMail As String = "/tmp/DalmeNex/mail"
    Private Shared objMine As TTS.Employee

    ' An account of these tests' own, expired since yesterday.
    Public Sub New(ByVal objSite As SiteFixture)
        If objMine IsNot Nothing Then Return
        Dim objEmployee As TTS.Employee = objSite.MakeAccount()
        Dim objAccounts As New TTS.Accounts
        Dim objAccount As TTS.Account = objAccounts.GetById(objEmployee.AccountId.ToString())
        objAccount.ExpiryDate = Today.AddDays(-1)
        objAccounts.Save(objAccount, False, True)
        objMine = objEmployee
    End Sub

    Private Function Post(ByVal strPage As String, ByVal ParamArray arFields As String()) As String
        Dim objBrowser As New Browser()
        objBrowser.Get(strPage)
        Return objBrowser.PostBack(strPage, arFields)
    End Function

    ' Posts the last page's form without following the redirect: where it sends the browser.
    Private Function RedirectOf(ByVal strPage As String, ByVal strLast As String, ByVal ParamArray arFields As String()) As String
        Dim sbBody As New StringBuilder
        For Each objMatch As Match In Regex.Matches(strLast, "<input type=""hidden"" name=""([^""]+)"" id=""[^""]*"" value=""([^""]*)""")
            sbBody.Append(objMatch.Groups(1).Value & "=" & WebUtility.UrlEncode(WebUtility.HtmlDecode(objMatch.Groups(2).Value)) & "&")
        Next
        For i As Integer = 0 To arFields.Length - 1 Step 2
            sbBody.Append(arFields(i) & "=" & WebUtility.UrlEncode(arFields(i + 1)) & "&")
        Next
        Dim objRequest As HttpWebRequest = CType(WebRequest.Create(SiteFixture.strBase & strPage), HttpWebRequest)
        objRequest.Method = "POST" : objRequest.AllowAutoRedirect = False
        objRequest.ContentType = "application/x-www-form-urlencoded"
        Dim bytBody As Byte() = Encoding.UTF8.GetBytes(sbBody.ToString())
        Using objStream As Stream = objRequest.GetRequestStream()
            objStream.Write(bytBody, 0, bytBody.Length)
        End Using
        Using objResponse As WebResponse = objRequest.GetResponse()
            Return objResponse.Headers("Location")
        End Using
    End Function

    <Fact>
    Public Sub ExpiredAccountRenewalShowsItsSubscriptionAndNoLicence()
        Dim strPage As String = Post("AccountActivate.aspx", "txtEmailAddress", objMine.LoginId, "txtPassword", "secret", "btnLogin", "Verify")
        Assert.DoesNotContain("id=""txtPassword""", strPage)
        Assert.Matches("id=""txtExpiryDate""[^>]*value=""[^""]+""|value=""[^""]+""[^>]*id=""txtExpiryDate""", strPage)
        Assert.Matches("<option selected=""selected"" value=""a8007e3f-8fea-40cf-9a53-53f1b35398ba""", strPage)
        ' a package chosen, the page sends the user to the outside payment site (not followed here)
        Dim strTo As String = RedirectOf("AccountActivate.aspx", strPage, "ddMonthlyPackage", "d1451d4f-714e-4961-ab4e-d4573b80ef70", "ddPackageType", "68ac48eb-bc37-4371-8c8c-e20c62128704", "btnUpdate", "Go to payment")
        Assert.StartsWith("https://www.2checkout.com/checkout/purchase?", strTo)
        Assert.Contains("&merchant_order_id=" & objMine.AccountId.ToString() & "&", strTo)
        ' a wrong password is refused with the page's own message
        strPage = Post("AccountActivate.aspx", "txtEmailAddress", objMine.LoginId, "txtPassword", "wrong", "btnLogin", "Verify")
        Assert.Contains(">Invalid login</span>", strPage)
        ' nothing changed: still expired, and Login's licence check still turns the user away
        Dim objAccount As TTS.Account = New TTS.Accounts().GetById(objMine.AccountId.ToString())
        Assert.Equal(Today.AddDays(-1), objAccount.ExpiryDate)
        Assert.Equal(Guid.Empty, New TTS.Employees().LoginVerify(objMine.LoginId, "secret").EmployeeId)
    End Sub

    <Fact>
    Public Sub ForgottenPasswordIsMailed()
        Dim objInfos As New TTS.EmailServerInfos
        Dim objInfo As TTS.EmailServerInfo = objInfos.GetEmailServerInfos()(0)
        Dim bAllow As Boolean = objInfo.AllowEmail
        Dim strHost As String = objInfo.SMTPServerName
        objInfo.AllowEmail = True : objInfo.SMTPServerName = "127.0.0.1"
        objInfos.Save(objInfo, False, True)
        Try
            Directory.CreateDirectory(strMail)
            Dim intBefore As Integer = Directory.GetFiles(strMail).Length
            Assert.Contains("showDialogue();", Post("ForgetPasswords.aspx", "txtEmailAddress", objMine.EmailAddress, "btnLogin", "Send password"))
            For i As Integer = 1 To 40
                If Directory.GetFiles(strMail).Length > intBefore Then Exit For
                Threading.Thread.Sleep(250)
            Next
            Assert.Contains(Directory.GetFiles(strMail).Select(Function(f) System.IO.File.ReadAllText(f)), Function(s) s.Contains("To: " & objMine.EmailAddress) AndAlso s.Contains("Subject: Forgot password notification"))
        Finally
            objInfo.AllowEmail = bAllow : objInfo.SMTPServerName = strHost
            objInfos.Save(objInfo, False, True)
        End Try
    End Sub

    <Fact>
    Public Sub UnknownLoginGetsThePagesMessageAndNoMail()
        Dim strPage As String = Post("ForgetPasswords.aspx", "txtEmailAddress", "nobody" & DateTime.Now.Ticks & "@example.test", "btnLogin", "Send password")
        Assert.Contains(">No active employee has this e-mail address.</span>", strPage)
        Assert.DoesNotContain("showDialogue();", strPage)
    End Sub
End Class
