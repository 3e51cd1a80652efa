<Collection("site")>
Public Class WebTests
    Private ReadOnly objSite As SiteFixture

    Public Sub New(ByVal objSite As SiteFixture)
        Me.objSite = objSite
    End Sub

    Private Function LogIn(ByVal objBrowser As Browser, ByVal strLogin As String) As String
        objBrowser.Get("Login.aspx")
        Return objBrowser.PostBack("Login.aspx", "txtEmailAddress", strLogin, "txtPassword", "secret", "radType", "1", "btnLogin", "Login")
    End Function

    <Fact>
    Public Sub LoginPageRenders()
        Dim strPage As String = New Browser().Get("Login.aspx")
        Assert.Contains("id=""txtEmailAddress""", strPage)
        Assert.Contains("id=""btnLogin""", strPage)
    End Sub

    <Fact>
    Public Sub UnknownLoginIsInvalid()
        Assert.Contains("<span id=""labInvalidLogin"" class=""error"">Invalid login</span>", LogIn(New Browser(), "nobody" & DateTime.Now.Ticks & "@example.test"))
    End Sub

    <Fact>
    Public Sub EmployeeWithoutLicenceGetsLicenceMessage()
        Dim strPage As String = LogIn(New Browser(), objSite.objEmployee.LoginId)
        Assert.Contains("Your Account has expired", strPage)
        Assert.Contains("id=""txtActivationKey""", strPage)
    End Sub

    <Fact>
    Public Sub ActivationIsRefused()
        Dim objBrowser As New Browser()
        LogIn(objBrowser, objSite.objEmployee.LoginId)
        Dim strPage As String = objBrowser.PostBack("Login.aspx", "txtActivationKey", "KEY-1234-5678", "txtEmailAddress", objSite.objEmployee.LoginId, "txtPassword", "secret", "radType", "1", "btnLogin", "Login")
        Assert.Contains("Invalid Activation Key", strPage)
    End Sub

    <Fact>
    Public Sub DashboardRendersInFrameBehindTheCheck()
        Dim objBrowser As New Browser()
        objBrowser.Get("TestSession.ashx?EmployeeId=" & objSite.objEmployee.EmployeeId.ToString())
        Dim strPage As String = objBrowser.Get("Dashboard.aspx")
        Assert.Contains("<span id=""tagHeader_labHeader"">Dashboard</span>", strPage)
        Assert.Matches("<ul class=""menu""><li[^>]*><span>[^<]+</span><ul><li", strPage)
        Assert.Contains("class=""leftmenu""", strPage)
        Assert.Contains("id=""GrdOpenTimesheetPeriods""", strPage)
    End Sub
End Class
