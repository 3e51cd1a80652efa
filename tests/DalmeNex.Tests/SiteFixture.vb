' Serves a test copy of the site on 127.0.0.1:8082 (or $DALMENEX_TEST_PORT) through start/web.sh. The copy is the site
' as it is plus TestSession.ashx and this assembly in its bin (nothing of it goes into the
' product), and an account with its first employee made by Accounts.SaveDownload.
Public Class SiteFixture
    Implements IDisposable

    Public Shared ReadOnly strPort As String = If(Environment.GetEnvironmentVariable("DALMENEX_TEST_PORT"), "8082")
    Public Shared ReadOnly strBase As String = "http://127.0.0.1:" & strPort & "/"
    Public ReadOnly strRoot As String
    Public ReadOnly objEmployee As TTS.Employee

    Public Sub New()
        strRoot = AppDomain.CurrentDomain.BaseDirectory
        Do Until System.IO.File.Exists(Path.Combine(strRoot, "DalmeNex.slnx"))
            strRoot = Path.GetDirectoryName(strRoot.TrimEnd("/"c))
        Loop
        Dim strSite As String = Path.Combine(Path.GetTempPath(), "DalmeNex.TestSite" & strPort)
        RunWeb("stop --port " & strPort)
        If Directory.Exists(strSite) Then Directory.Delete(strSite, True)
        CopyFolder(Path.Combine(strRoot, "004_DalmeNex/src"), strSite)
        System.IO.File.WriteAllText(Path.Combine(strSite, "TestSession.ashx"), "<%@ WebHandler Language=""C#"" Class=""DalmeNex.Tests.TestSession"" %>")
        For Each strDll As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "*.dll")
            Dim strTarget As String = Path.Combine(strSite, "bin", Path.GetFileName(strDll))
            If Not System.IO.File.Exists(strTarget) Then System.IO.File.Copy(strDll, strTarget)
        Next
        RunWeb("--site " & strSite & " --port " & strPort)
        objEmployee = MakeAccount()
    End Sub

    ' An in-house (download) account and its administrator, as first-run activation stores them
    ' (a package of its account type, the password encrypted as the licence server hands it).
    Public Function MakeAccount() As TTS.Employee
        Dim objAccount As New TTS.Account
        Dim strEmail As String = "web" & DateTime.Now.Ticks & "@example.test"
        objAccount.AccountId = Guid.NewGuid()
        objAccount.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
        objAccount.AccountTypeId = New Guid("a1b12e00-02a0-41ad-a751-6f7d1bef48a8")
        objAccount.StatusChangeDate = Now : objAccount.CreationDate = Now
        objAccount.StartDate = Today : objAccount.ExpiryDate = Today.AddYears(1)
        objAccount.NumberOfUser = 5
        objAccount.LoginId = strEmail : objAccount.EmailAddress = strEmail
        objAccount.PackageId = New Guid("a8007e3f-8fea-40cf-9a53-53f1b35398ba")
        objAccount.Password = New Encryption.RijndaelEnhancedEncryptionForPassword().PerformEncryption("secret")
        objAccount.FirstName = "Web" : objAccount.LastName = "Tester"
        objAccount.MiddleName = "" : objAccount.InitialKey = "" : objAccount.OrganizationInformation = ""
        objAccount.Address1 = "" : objAccount.Address2 = "" : objAccount.StateProvince = "" : objAccount.City = ""
        objAccount.Telephone = "" : objAccount.Fax = "" : objAccount.CompanyURL = "" : objAccount.ZipCode = ""
        objAccount.CountryId = New Guid("6a9e498e-0168-455e-9750-28063d5dc2b4")
        objAccount.CurrencyId = New Guid("5b5e4c3c-1a9a-4548-8fc9-4c6e31cb935a")
        objAccount.UserInterfaceLanguageId = New Guid("afae9d5c-3c05-4a20-8ea1-5b7abc2530cd")
        objAccount.TimeZoneId = New Guid("91b096ec-d78c-501c-8e30-381ec841fd8f")
        Return CType(New TTS.Accounts().SaveDownload(objAccount, True, True), TTS.Employee)
    End Function

    Private Sub RunWeb(ByVal strArguments As String)
        Dim objInfo As New ProcessStartInfo("bash", Path.Combine(strRoot, "start/web.sh") & " " & strArguments)
        objInfo.UseShellExecute = False
        objInfo.RedirectStandardOutput = True
        Using objProcess As Process = Process.Start(objInfo)
            Dim strOutput As String = objProcess.StandardOutput.ReadToEnd()
            objProcess.WaitForExit()
            If objProcess.ExitCode <> 0 Then Throw New Exception("start/web.sh " & strArguments & " failed: " & strOutput)
        End Using
    End Sub

    Private Shared Sub CopyFolder(ByVal strFrom As String, ByVal strTo As String)
        Directory.CreateDirectory(strTo)
        For Each strFile As String In Directory.GetFiles(strFrom)
            System.IO.File.Copy(strFile, Path.Combine(strTo, Path.GetFileName(strFile)))
        Next
        For Each strDir As String In Directory.GetDirectories(strFrom)
            If Path.GetFileName(strDir) <> "obj" Then CopyFolder(strDir, Path.Combine(strTo, Path.GetFileName(strDir)))
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        RunWeb("stop --port " & strPort)
    End Sub
End Class

<CollectionDefinition("site")>
Public Class SiteCollection
    Implements ICollectionFixture(Of SiteFixture)
End Class
