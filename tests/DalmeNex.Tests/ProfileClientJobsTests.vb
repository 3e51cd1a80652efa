' Dashboard, own profile, employees and clients jobs over HTTP.
<Collection("site")>
Public Class ProfileClientJobsTests
    Private Shared ReadOnly gudActive As New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
    Private Shared ReadOnly objCrypt As New Encryption.RijndaelEnhancedEncryptionForPassword

    Private Shared objMine As TTS.Employee
    Private ReadOnly objSite As SiteFixture

    ' An account of these tests' own (SiteFixture.MakeAccount), so other classes' data stays out.
    Public Sub New(ByVal objSite As SiteFixture)
        If objMine Is Nothing Then objMine = objSite.MakeAccount()
        Me.objSite = objSite
    End Sub

    Private Shared Function Shown(ByVal strPage As String, ByVal strId As String) As String
        Return Regex.Match(strPage, "<span id=""" & strId & """[^>]*>([^<]*)<").Groups(1).Value
    End Function

    Private Shared Function LogIn(ByVal objEmployee As TTS.Employee) As Browser
        Dim objBrowser As New Browser()
        objBrowser.Get("TestSession.ashx?EmployeeId=" & objEmployee.EmployeeId.ToString())
        Return objBrowser
    End Function

    ' A second administrator of the fixture's account, with its password "secret".
    Private Function MakeEmployee() As TTS.Employee
        Dim objEmployee As TTS.Employee = New TTS.Employees().GetById(objMine.EmployeeId.ToString())
        objEmployee.EmployeeId = Guid.NewGuid() : objEmployee.ID = New TTS.Employees().IDCheck(objEmployee.AccountId.ToString()) + 1
        objEmployee.LoginId = "p" & DateTime.Now.Ticks & "@example.test"
        Call New TTS.Employees().Save(objEmployee, False, True)
        Call New TTS.EmployeeRoles().Save(New TTS.EmployeeRole With {.AccountId = objEmployee.AccountId, .EmployeeId = objEmployee.EmployeeId, .RoleId = New Guid("40660cae-ea8f-420c-966f-eb0d1eb4a023")})
        Return objEmployee
    End Function

    ' Calls a method of EmployeeLayout.asmx as a page script does (JSON), in the session TestSession.ashx
    ' makes from strSession ("" calls with no session).
    Private Shared Sub CallLayout(ByVal strSession As String, ByVal strMethod As String, ByVal strJson As String)
        Dim objCookies As New CookieContainer
        If strSession <> "" Then
            Dim objLogIn As HttpWebRequest = CType(WebRequest.Create(SiteFixture.strBase & "TestSession.ashx?" & strSession), HttpWebRequest)
            objLogIn.CookieContainer = objCookies
            objLogIn.GetResponse().Close()
        End If
        Dim objRequest As HttpWebRequest = CType(WebRequest.Create(SiteFixture.strBase & "EmployeeLayout.asmx/" & strMethod), HttpWebRequest)
        objRequest.CookieContainer = objCookies
        objRequest.Method = "POST" : objRequest.ContentType = "application/json"
        Dim bytBody As Byte() = Encoding.UTF8.GetBytes(strJson)
        objRequest.GetRequestStream().Write(bytBody, 0, bytBody.Length)
        objRequest.GetResponse().Close()
    End Sub

    Private Shared Function Reload(ByVal objEmployee As TTS.Employee) As TTS.Employee
        Return New TTS.Employees().GetById(objEmployee.EmployeeId.ToString())
    End Function

    Private Function MakeClient() As TTS.Client
        Dim objClient As New TTS.Client With {.ClientId = Guid.NewGuid(), .ClientName = "Cl" & DateTime.Now.Ticks, .StatusId = gudActive, .StatusChangeDate = Now, .CreationDate = Now, .ModificationDate = Now, .AccountId = objMine.AccountId}
        Call New TTS.Clients().Save(objClient, False, True)
        Return objClient
    End Function

    <Fact>
    Public Sub SeeDashboardAndUpdateATaskFromIt()
        Dim objEmployee As TTS.Employee = MakeEmployee()
        Dim objProject As New TTS.Project With {.AccountId = objEmployee.AccountId, .StatusId = gudActive, .StatusChangeDate = Now, .CreationDate = Now, .ProjectCode = "D1", .ProjectName = "Dash project", .ProjectDescription = "", .StartDate = Today, .DueDate = Today.AddMonths(1), .TeamLeadId = objEmployee.EmployeeId}
        objProject = New TTS.Projects().Save(objProject, True, True)
        Call New TTS.ProjectTeams().Save(New TTS.ProjectTeam With {.AccountId = objEmployee.AccountId, .EmployeeId = objEmployee.EmployeeId, .ProjectId = objProject.ProjectId, .StatusId = gudActive, .StatusChangeDate = Now, .CreationDate = Now}, True, True)
        Dim objTask As New TTS.Task With {.AccountId = objEmployee.AccountId, .StatusId = gudActive, .StatusChangeDate = Now, .CreationDate = Now, .ProjectId = objProject.ProjectId, .ID = 1, .TaskCode = "T1", .TaskName = "Dash task", .TaskDesciption = "d", .StartDate = Today, .DueDate = Today.AddDays(10), .BillingRateStartDate = Today, .BillingRateEndDate = Today, .Duration = 8}
        objTask = New TTS.Tasks().Save(objTask, True, True)
        Call New TTS.TaskTeams().Save(New TTS.TaskTeam With {.AccountId = objEmployee.AccountId, .EmployeeId = objEmployee.EmployeeId, .TaskId = objTask.TaskId, .StatusId = gudActive, .StatusChangeDate = Now, .CreationDate = Now}, False, True)
        Dim objBrowser As Browser = LogIn(objEmployee)
        Dim strPage As String = objBrowser.Get("Dashboard.aspx")
        Assert.Contains("TaskUpdate.aspx?TaskId=" & objTask.TaskId.ToString(), strPage)
        objBrowser.Get("TaskUpdate.aspx?TaskId=" & objTask.TaskId.ToString())
        strPage = objBrowser.PostForm("TaskUpdate.aspx?TaskId=" & objTask.TaskId.ToString(), "txtTaskName", "Dash task renamed", "txtCompletedPersentage", "40", "imgupdate", "Update")
        Assert.Contains("<span id=""tagHeader_labHeader"">Dashboard</span>", strPage)
        Assert.Contains("Dash task renamed", strPage)
        Assert.Equal("Dash task renamed", New TTS.Tasks().GetById(objTask.TaskId.ToString()).TaskName)
        ' a blank ID (as shown for ID 0) updates and keeps the team member's creation record
        objBrowser.Get("TaskUpdate.aspx?TaskId=" & objTask.TaskId.ToString())
        Assert.Contains("Dashboard</span>", objBrowser.PostForm("TaskUpdate.aspx?TaskId=" & objTask.TaskId.ToString(), "txtID", "", "txtTaskName", "Dash task blank id", "imgupdate", "Update"))
        Assert.Equal(0, New TTS.Tasks().GetById(objTask.TaskId.ToString()).ID)
        Assert.Equal(Guid.Empty, CType(New TTS.TaskTeams().GetTaskTeams(True, "", objTask.TaskId.ToString())(0), TTS.TaskTeam).CreatedById)
    End Sub
    <Fact>
    Public Sub KeepMyProfilePasswordAndLayout()
        Dim objEmployee As TTS.Employee = MakeEmployee()
        Dim objBrowser As Browser = LogIn(objEmployee)
        objBrowser.Get("EmployeeProfile.aspx")
        Dim bytImage As Byte() = {137, 80, 78, 71, 13, 10, 26, 10}
        objBrowser.PostFile("EmployeeProfile.aspx", "afuPicture", "me.png", bytImage)
        objBrowser.PostFile("EmployeeProfile.aspx", "afuSignature", "sign.png", bytImage.Reverse().ToArray())
        Assert.Equal("Record updated", Shown(objBrowser.PostForm("EmployeeProfile.aspx", "txtEmployeeId", "77", "txtCity", "Springfield", "imgupdate", "Update"), "labupdate"))
        Assert.Equal("Springfield", Reload(objEmployee).City)
        Dim objPic As TTS.EmployeePic = New TTS.EmployeePics().GetById(objEmployee.EmployeeId.ToString())
        Assert.Equal(bytImage, objPic.Picture)
        Assert.Equal(bytImage.Reverse(), objPic.Signature)
        ' an employee number that another active employee has is refused
        Assert.Contains("LabEmployeeId", objBrowser.PostForm("EmployeeProfile.aspx", "txtEmployeeId", objMine.ID.ToString(), "imgupdate", "Update"))
        Assert.Equal(77, Reload(objEmployee).ID)
        ' an empty or non-numeric number is refused and saves nothing
        For Each strNumber As String In {"", "abc"}
            Assert.NotEqual("Record updated", Shown(objBrowser.PostForm("EmployeeProfile.aspx", "txtEmployeeId", strNumber, "txtCity", "Shelbyville", "imgupdate", "Update"), "labupdate"))
        Next
        Assert.Equal("Springfield", Reload(objEmployee).City)
        Assert.Equal(77, Reload(objEmployee).ID)
        objBrowser.Get("ChangePassword.aspx")
        Assert.Contains("LabCurrent", objBrowser.PostForm("ChangePassword.aspx", "txtCurrentPassword", "wrong", "TxtNewPassword", "new1", "TxtConfirmNewPassword", "new1", "imgupdate", "Update"))
        ' a confirmation that differs from the new password changes nothing
        objBrowser.PostForm("ChangePassword.aspx", "txtCurrentPassword", "secret", "TxtNewPassword", "new1", "TxtConfirmNewPassword", "new2", "imgupdate", "Update")
        Assert.Equal("secret", objCrypt.PerformDecryption(Reload(objEmployee).Password))
        Assert.Equal("Record updated", Shown(objBrowser.PostForm("ChangePassword.aspx", "txtCurrentPassword", "secret", "TxtNewPassword", "new1", "TxtConfirmNewPassword", "new1", "imgupdate", "Update"), "labupdate"))
        Assert.Equal("new1", objCrypt.PerformDecryption(Reload(objEmployee).Password))
        ' the colour changes only in the employee's own session
        Dim strColor As String = Reload(objEmployee).Color
        Dim strJson As String = "{""sColor"":""olive"",""nEmployeeId"":""" & objEmployee.EmployeeId.ToString() & """}"
        CallLayout("", "GetColor", strJson)
        CallLayout("EmployeeId=" & objMine.EmployeeId.ToString(), "GetColor", strJson)
        Assert.Equal(strColor, Reload(objEmployee).Color)
        CallLayout("EmployeeId=" & objEmployee.EmployeeId.ToString(), "GetColor", strJson)
        Assert.Equal("olive", Reload(objEmployee).Color)
    End Sub

    <Fact>
    Public Sub LockTheScreenThenSignOut()
        Dim objEmployee As TTS.Employee = MakeEmployee()
        Dim objBrowser As Browser = LogIn(objEmployee)
        Const strLock As String = "LockScreen.aspx?PageName=EmployeeProfile&Query="
        objBrowser.Get(strLock)
        Assert.Contains("id=""txtPassword""", objBrowser.Get("Dashboard.aspx"))
        objBrowser.Get(strLock)
        Assert.Contains("labInvalidLogin", objBrowser.PostForm(strLock, "txtPassword", "secretXYZ", "btnLogin", "Login"))
        Assert.Contains("tagHeader_labHeader"">Employee Profile<", objBrowser.PostForm(strLock, "txtPassword", "secret", "btnLogin", "Login"))
        ' after unlocking, the session still holds the stored password, so saving the profile keeps it
        objBrowser.PostForm("EmployeeProfile.aspx", "imgupdate", "Update")
        Assert.Equal("secret", objCrypt.PerformDecryption(Reload(objEmployee).Password))
        objBrowser.Get("SignOut.aspx")
        Assert.Contains("id=""btnLogin""", objBrowser.Get("Dashboard.aspx"))
    End Sub

    <Fact>
    Public Sub GiveAnEmployeeProjectsRolesAndRates()
        Dim objBrowser As Browser = LogIn(MakeEmployee())
        Dim strLogin As String = "n" & DateTime.Now.Ticks & "@example.test"
        objBrowser.Get("Employees.aspx")
        objBrowser.PostForm("Employees.aspx", "btnAdd", "Add New")
        Dim strPage As String = objBrowser.PostForm("Employees.aspx", "txtFirstName", "Nina", "txtLastName", "New", "txtLoginId", strLogin, "txtPassword", "pw", "imgSave", "Save")
        Dim objNew As TTS.Employee = CType(New TTS.Employees().GetEmployees(strLoginId:=strLogin)(0), TTS.Employee)
        Assert.Contains("EmployeeRoles.aspx?EmployeeId=" & objNew.EmployeeId.ToString(), strPage)
        Assert.Equal("pw", objCrypt.PerformDecryption(objNew.Password))
        ' the same number or login again is refused
        objBrowser.PostForm("Employees.aspx", "btnAdd", "Add New")
        strPage = objBrowser.PostForm("Employees.aspx", "txtID", objNew.ID.ToString(), "txtFirstName", "Nina", "txtLoginId", strLogin, "txtPassword", "pw", "imgSave", "Save")
        Assert.Contains("ID already exists", strPage)
        Assert.Contains("Login already in use", strPage)
        Dim strId As String = objNew.EmployeeId.ToString()
        strPage = objBrowser.Get("EmployeeRoles.aspx?EmployeeId=" & strId)
        Dim strBox As String = Regex.Match(strPage, "<td>Manager</td>.*?name=""([^""]+)""", RegexOptions.Singleline).Groups(1).Value
        Assert.Contains("Nina New", objBrowser.PostForm("EmployeeRoles.aspx?EmployeeId=" & strId, strBox, "on", "imgupdate", "Update"))
        Assert.True(objNew.IsEmployeeHaveRole("3134980e-432f-4fda-a0b3-8a4196c02d0f", ""))
        ' a client with two departments; the project belongs to the second
        Dim objClient As TTS.Client = MakeClient()
        Dim objDepartment As TTS.ClientDepartment = Nothing
        For Each strDepartment As String In {"Buying", "Selling"}
            objDepartment = New TTS.ClientDepartments().Save(New TTS.ClientDepartment With {.AccountId = objNew.AccountId, .ClientId = objClient.ClientId, .DepartmentName = strDepartment, .StatusId = gudActive, .StatusChangeDate = Now, .CreationDate = Now}, True, True)
        Next
        Dim objProject As New TTS.Project With {.AccountId = objNew.AccountId, .ClientId = objClient.ClientId, .ClientDepartmentId = objDepartment.ClientDepartmentId, .StatusId = gudActive, .StatusChangeDate = Now, .CreationDate = Now, .ProjectCode = "PE", .ProjectName = "Team project", .ProjectDescription = "", .StartDate = Today, .DueDate = Today.AddMonths(1)}
        objProject = New TTS.Projects().Save(objProject, True, True)
        strPage = objBrowser.Get("ProjectEmployee.aspx?EmployeeId=" & strId)
        Assert.Single(Regex.Matches(strPage, "<td>Team project</td>"))
        Assert.Matches("<td>Team project</td>(?:(?!</tr>).)*<td>Selling</td>", strPage)
        strBox = Regex.Match(strPage, "Team project.*?name=""([^""]+chkProject)""", RegexOptions.Singleline).Groups(1).Value
        objBrowser.PostForm("ProjectEmployee.aspx?EmployeeId=" & strId, strBox, "on", "btnAssign", "Assign")
        Assert.Equal(1, New TTS.ProjectTeams().GetProjectTeams(gudProjectId:=objProject.ProjectId.ToString(), gudEmployeeId:=strId).Count)
        Dim strUrl As String = "EmployeeBillingRateHistory.aspx?EmployeeId=" & strId
        objBrowser.Get(strUrl) : objBrowser.PostForm(strUrl, "btnAdd", "Add New")
        strPage = objBrowser.PostForm(strUrl, "txtBillingRate", "55", "txtEmployeeRate", "35", "txtStartDate", "01/01/2026", "txtEnadDate", "12/31/2026", "radStatus", gudActive.ToString(), "imgSave", "Save")
        Assert.Contains("55.00", strPage)
        ' an employee of another account is refused
        Dim objOther As TTS.Employee = objSite.MakeAccount()
        strPage = objBrowser.Get("ProjectEmployee.aspx?EmployeeId=" & objOther.EmployeeId.ToString())
        Assert.Contains("You are not authorized to view this page.", strPage)
        Assert.DoesNotContain(objOther.FullName & " - Project", strPage)
    End Sub

    <Fact>
    Public Sub ManageClientsContactsAndDepartments()
        Dim objBrowser As Browser = LogIn(objMine)
        Dim strName As String = "Acme" & DateTime.Now.Ticks
        objBrowser.Get("Client.aspx")
        objBrowser.PostForm("Client.aspx", "btnAdd", "Add New")
        Dim strPage As String = objBrowser.PostForm("Client.aspx", "txtClientName", strName, "txtEmailAddress", "a@acme.test", "radStatus", gudActive.ToString(), "imgSave", "Save")
        Dim strClientId As String = Regex.Match(strPage, strName & ".*?ClientContact.aspx\?ClientId=([0-9a-f-]+)", RegexOptions.Singleline).Groups(1).Value
        Assert.Equal(strName, New TTS.Clients().GetById(strClientId).ClientName)
        Dim strUrl As String = "ClientContact.aspx?ClientId=" & strClientId
        objBrowser.Get(strUrl) : objBrowser.PostForm(strUrl, "btnAdd", "Add New")
        Assert.Contains("Carla", objBrowser.PostForm(strUrl, "txtFirstName", "Carla", "txtLastName", "Contact", "radStatus", gudActive.ToString(), "imgSave", "Save"))
        strUrl = "ClientDepartment.aspx?ClientId=" & strClientId
        objBrowser.Get(strUrl) : objBrowser.PostForm(strUrl, "btnAdd", "Add New")
        Assert.Contains("Buying", objBrowser.PostForm(strUrl, "txtDepartmentCode", "B1", "txtDepartmentName", "Buying", "radStatus", gudActive.ToString(), "imgSave", "Save"))
        Dim objDepartment As TTS.ClientDepartment = CType(New TTS.ClientDepartments().GetClientDepartments(gudClientId:=strClientId)(0), TTS.ClientDepartment)
        Assert.Equal("Buying", objDepartment.DepartmentName)
    End Sub

    <Fact>
    Public Sub ManageClientEmployeesAndResetTheirPasswords()
        Dim objClient As TTS.Client = MakeClient()
        Dim objBrowser As Browser = LogIn(objMine)
        Dim strLogin As String = "ce" & DateTime.Now.Ticks & "@example.test"
        objBrowser.Get("ClientEmployee.aspx")
        objBrowser.PostForm("ClientEmployee.aspx", "btnAdd", "Add New")
        Dim strPage As String = objBrowser.PostForm("ClientEmployee.aspx", "txtFirstName", "Olga", "txtLastName", "Outside", "ddClient", objClient.ClientId.ToString(), "txtLoginId", strLogin, "txtPassword", "pw1", "txtRePassword", "pw1", "radStatus", gudActive.ToString(), "btnSaveMore", "Save & add more")
        Assert.Contains(strLogin, strPage)
        Dim objCE As TTS.ClientEmployee = CType(New TTS.ClientEmployees().GetClientEmployees(strLoginId:=strLogin)(0), TTS.ClientEmployee)
        Assert.Equal("pw1", objCrypt.PerformDecryption(objCE.Password))
        Dim strCE As String = objCE.ClientEmployeeId.ToString()
        ' the colour changes only in the client employee's own session
        Dim strJson As String = "{""sColor"":""navy"",""nClientEmployeeId"":""" & strCE & """}"
        CallLayout("", "GetClientEmployeeColor", strJson)
        Assert.Equal("teal", New TTS.ClientEmployees().GetById(strCE).Color)
        CallLayout("ClientEmployeeId=" & strCE, "GetClientEmployeeColor", strJson)
        Assert.Equal("navy", New TTS.ClientEmployees().GetById(strCE).Color)
        objBrowser.Get("ResetCustomerPassword.aspx")
        strPage = objBrowser.PostForm("ResetCustomerPassword.aspx", "ddClientEmployee", strCE, "TxtNewPassword", "pw2", "TxtConfirmNewPassword", "pw2", "imgupdate", "Update")
        Assert.Equal("Olga Outside password has been successfully changed.", Shown(strPage, "labupdate"))
        Assert.Equal("pw2", objCrypt.PerformDecryption(New TTS.ClientEmployees().GetById(strCE).Password))
        ' the client employee keeps its own profile and password
        objBrowser = New Browser()
        objBrowser.Get("TestSession.ashx?ClientEmployeeId=" & strCE)
        objBrowser.Get("ClientEmployeeProfile.aspx")
        Assert.Equal("Record updated", Shown(objBrowser.PostForm("ClientEmployeeProfile.aspx", "txtLastName", "Outsider", "imgupdate", "Update"), "labupdate"))
        Assert.Equal("Outsider", New TTS.ClientEmployees().GetById(strCE).LastName)
        objBrowser.Get("ClientEmployeeChangePassword.aspx")
        Assert.Contains("LabCurrent", objBrowser.PostForm("ClientEmployeeChangePassword.aspx", "txtCurrentPassword", "pw1", "TxtNewPassword", "pw3", "TxtConfirmNewPassword", "pw3", "imgupdate", "Update"))
        objBrowser.PostForm("ClientEmployeeChangePassword.aspx", "txtCurrentPassword", "pw2", "TxtNewPassword", "pw3", "TxtConfirmNewPassword", "pw3", "imgupdate", "Update")
        Assert.Equal("pw3", objCrypt.PerformDecryption(New TTS.ClientEmployees().GetById(strCE).Password))
    End Sub

    ' Rule: the rate, rate history and role pages refuse a project, task or employee of another account, and show none of it.
    <Fact>
    Public Sub OtherAccountsRatesAndRolesPagesAreRefused()
        Dim objOther As TTS.Employee = objSite.MakeAccount(), strOther As String = "Other" & DateTime.Now.Ticks
        objOther.FirstName = strOther : Call New TTS.Employees().Save(objOther)
        Dim objProject As New TTS.Project With {.AccountId = objOther.AccountId, .StatusId = gudActive, .StatusChangeDate = Now, .CreationDate = Now, .ProjectCode = "O1", .ProjectName = strOther, .ProjectDescription = "", .StartDate = Today, .DueDate = Today.AddMonths(1)}
        objProject = New TTS.Projects().Save(objProject, True, True)
        Dim objTask As New TTS.Task With {.AccountId = objOther.AccountId, .StatusId = gudActive, .StatusChangeDate = Now, .CreationDate = Now, .ProjectId = objProject.ProjectId, .ID = 1, .TaskCode = "T1", .TaskName = strOther, .TaskDesciption = "d", .StartDate = Today, .DueDate = Today.AddDays(10), .BillingRateStartDate = Today, .BillingRateEndDate = Today, .Duration = 8}
        objTask = New TTS.Tasks().Save(objTask, True, True)
        Dim strProject As String = "ProjectId=" & objProject.ProjectId.ToString(), strEmployee As String = "EmployeeId=" & objOther.EmployeeId.ToString(), strAny As String = Guid.NewGuid().ToString()
        Dim objBrowser As Browser = LogIn(objMine)
        For Each strUrl As String In {"ProjectRoleBillingRateHistory.aspx?" & strProject & "&ProjectRoleId=" & strAny & "&WorkTypeId=" & strAny, "ProjectEmployeeBillingRateHistory.aspx?" & strProject & "&" & strEmployee & "&WorkTypeId=" & strAny,
                                       "EmployeeBillingRateHistory.aspx?" & strEmployee, "TaskBillingRateHistory.aspx?TaskId=" & objTask.TaskId.ToString(), "ProjectEmployeeRate.aspx?" & strProject,
                                       "ProjectRoleRate.aspx?" & strProject, "ProjectEmployeeRole.aspx?" & strProject & "&ProjectRoleRateId=" & strAny, "EmployeeRoles.aspx?" & strEmployee}
            Dim strPage As String = objBrowser.Get(strUrl)
            Assert.Contains("You are not authorized to view this page.", strPage)
            Assert.DoesNotContain(strOther, strPage)
        Next
    End Sub

    ' Rule: Update of a rate history row within the project's dates saves it (the dates are checked against the loaded project).
    <Fact>
    Public Sub RateHistoryRowWithinTheProjectUpdates()
        Dim objProject As New TTS.Project With {.AccountId = objMine.AccountId, .StatusId = gudActive, .StatusChangeDate = Now, .CreationDate = Now, .ProjectCode = "U1", .ProjectName = "Rates" & DateTime.Now.Ticks, .ProjectDescription = "", .StartDate = #1/1/2025#, .DueDate = #12/31/2025#}
        objProject = New TTS.Projects().Save(objProject, True, True)
        Dim strIds As String = "ProjectId=" & objProject.ProjectId.ToString() & "&WorkTypeId=" & Guid.NewGuid().ToString()
        Dim objBrowser As Browser = LogIn(objMine)
        For Each strUrl As String In {"ProjectRoleBillingRateHistory.aspx?" & strIds & "&ProjectRoleId=" & Guid.NewGuid().ToString(), "ProjectEmployeeBillingRateHistory.aspx?" & strIds & "&EmployeeId=" & objMine.EmployeeId.ToString()}
            objBrowser.Get(strUrl) : objBrowser.PostForm(strUrl, "btnAdd", "Add New")
            objBrowser.PostForm(strUrl, "txtBillingRate", "55", "txtEmployeeRate", "35", "txtStartDate", "02/01/2025", "txtEnadDate", "02/28/2025", "radStatus", gudActive.ToString(), "imgSave", "Save")
            objBrowser.PostForm(strUrl, "__EVENTTARGET", "Grd", "__EVENTARGUMENT", "Select$0")
            ' a row within the project's dates is saved by Update, with no date warning
            Assert.DoesNotContain(">after project due date</span>", objBrowser.PostForm(strUrl, "txtBillingRate", "77", "txtEmployeeRate", "35", "txtStartDate", "02/01/2025", "txtEnadDate", "02/28/2025", "radStatus", gudActive.ToString(), "imgupdate", "Update"))
            Assert.Contains("<td>77.00</td>", objBrowser.Get(strUrl))
        Next
    End Sub
End Class
