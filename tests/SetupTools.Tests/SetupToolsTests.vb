' 001's Submit and 002's Load, run on their own forms. The forms need an X display (xvfb-run).
' HKLM is a registry folder this class makes: Mono reads MONO_REGISTRY_PATH at its first registry use.
Public Class SetupToolsTests

    Private Shared ReadOnly strRoot As String = MakeRegistry()
    Private Const strConfig As String = "<configuration><appSettings><add key=""connString"" value=""old"" /><add key=""Other"" value=""keep"" /></appSettings>" &
        "<connectionStrings><add name=""BraveTraGuidConnectionString"" connectionString=""old"" /></connectionStrings></configuration>"

    Private Shared Function MakeRegistry() As String
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "setuptools-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(strDir, "registry"))
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(strDir, "registry"))
        Return strDir
    End Function

    ' A site folder of its own, named by the registry value as the start scripts do (trailing slash).
    Private Shared Function NewSite() As String
        Dim strSite As String = Path.Combine(strRoot, Guid.NewGuid().ToString("N")) & "/"
        Directory.CreateDirectory(strSite & "App_Data")
        Using objKey As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\BraveTra Inc.\BraveTra Download\")
            objKey.SetValue("Path", strSite)
        End Using
        Return strSite
    End Function

    ' Shows the form (its Load runs), does objAction, and closes and counts the message boxes it shows.
    Private Shared Function ShowClosingBoxes(frmForm As Form, objAction As Action) As Integer
        Dim intBoxes As Integer = 0
        Dim objTimer As New Timer With {.Interval = 300}
        AddHandler objTimer.Tick, Sub()
                                      For Each frmOpen As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                          If frmOpen IsNot frmForm Then intBoxes += 1 : frmOpen.Close()
                                      Next
                                  End Sub
        objTimer.Start()
        frmForm.Show()
        objAction()
        objTimer.Stop()
        Return intBoxes
    End Function

    <Fact>
    Public Sub Submit_WritesTheInstanceToWebConfigAndUpdateConfig()
        Dim strSite As String = NewSite()
        File.WriteAllText(strSite & "Web.config", strConfig)
        Dim frmUpdate As New UpDateWebConfig.Update
        Assert.Equal(0, ShowClosingBoxes(frmUpdate, Sub()
                                                        frmUpdate.Controls("txtInstanceName").Text = "127.0.0.1,1433"
                                                        CType(frmUpdate.Controls("btnSubmit"), Button).PerformClick()
                                                    End Sub))
        Dim objXml As New Xml.XmlDocument
        objXml.Load(strSite & "Web.config")
        Dim strNew As String = "Data Source=127.0.0.1,1433;Database=BraveTraV2;Integrated Security=True"
        Assert.Equal(strNew, objXml.SelectSingleNode("//add[@key='connString']/@value").Value)
        Assert.Equal(strNew, objXml.SelectSingleNode("//add[@name='BraveTraGuidConnectionString']/@connectionString").Value)
        Assert.Equal("keep", objXml.SelectSingleNode("//add[@key='Other']/@value").Value)
        Assert.Equal({"127.0.0.1,1433"}, File.ReadAllLines(strSite & "UpdateConfig.txt"))
    End Sub

    <Fact>
    Public Sub Submit_WithoutTheRegistryPath_ShowsAMessageAndWritesNothing()
        Dim strSite As String = NewSite()
        Registry.LocalMachine.DeleteSubKey("Software\BraveTra Inc.\BraveTra Download\")
        File.WriteAllText(strSite & "Web.config", strConfig)
        Dim frmUpdate As New UpDateWebConfig.Update
        Assert.Equal(1, ShowClosingBoxes(frmUpdate, Sub() CType(frmUpdate.Controls("btnSubmit"), Button).PerformClick()))
        Assert.Equal(strConfig, File.ReadAllText(strSite & "Web.config"))
        Assert.False(File.Exists(strSite & "UpdateConfig.txt"))
    End Sub

    <Fact>
    Public Sub Load_RunsSqlcmdOnTheSiteScript()
        Dim strSite As String = NewSite()
        File.WriteAllText(strSite & "UpdateConfig.txt", "127.0.0.1,1433" & vbLf)
        File.WriteAllText(strSite & "App_Data/BraveTraDataBaseScript.sql", "SELECT 'SetupTools' AS Name" & vbLf & "GO" & vbLf)
        Dim strRepo As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until Directory.Exists(Path.Combine(strRepo, "stubs", "SQLCMD"))
            strRepo = Path.GetDirectoryName(strRepo.TrimEnd("/"c))
        Loop
        Environment.SetEnvironmentVariable("PATH", Path.Combine(strRepo, "stubs", "SQLCMD") & ":" & Environment.GetEnvironmentVariable("PATH"))
        Assert.Equal(0, ShowClosingBoxes(New Global.SQLConfiguration.SQLConfiguration, Sub() Return))
        ' The form does not wait for SQLCMD.
        Dim strOutput As String = strSite & "App_Data/SQLOutput.txt"
        Dim datEnd As Date = Now.AddSeconds(60)
        Do Until (File.Exists(strOutput) AndAlso File.ReadAllText(strOutput).Contains("SetupTools")) OrElse Now > datEnd
            Threading.Thread.Sleep(200)
        Loop
        Assert.Contains("SetupTools", File.ReadAllText(strOutput))
    End Sub

    <Fact>
    Public Sub Load_WithoutUpdateConfig_ShowsAMessageAndRunsNothing()
        Dim strSite As String = NewSite()
        File.WriteAllText(strSite & "App_Data/BraveTraDataBaseScript.sql", "SELECT 1" & vbLf)
        Assert.Equal(1, ShowClosingBoxes(New Global.SQLConfiguration.SQLConfiguration, Sub() Return))
        Assert.False(File.Exists(strSite & "App_Data/SQLOutput.txt"))
    End Sub

End Class
