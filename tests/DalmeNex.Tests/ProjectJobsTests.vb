' Project jobs: projects (milestones, files, Gantt), project billing rates and role staffing,
' the tasks of a project, my projects / my tasks, project export; run over HTTP behind the licence check.
<Collection("site")>
Public Class ProjectJobsTests
    Private Shared objMine, objOther As TTS.Employee
    Private ReadOnly objEmployee As TTS.Employee

    ' An account of these tests' own (the fixture's way), so that others' data (e.g. project codes
    ' that are not numbers, which code generation refuses) stays out of these jobs; objOther: a second account.
    Public Sub New(ByVal objSite As SiteFixture)
        If objMine Is Nothing Then objMine = objSite.MakeAccount()
        If objOther Is Nothing Then objOther = objSite.MakeAccount()
        objEmployee = objMine
    End Sub

    Private Function LoggedIn(Optional ByVal objAs As TTS.Employee = Nothing) As Browser
        Dim objBrowser As New Browser()
        objBrowser.Get("TestSession.ashx?EmployeeId=" & If(objAs, objEmployee).EmployeeId.ToString())
        Return objBrowser
    End Function

    ' The href of the first link whose text is strText.
    Private Shared Function Link(ByVal strPage As String, ByVal strText As String) As String
        Return WebUtility.HtmlDecode(Regex.Match(strPage, "href=""([^""]+)"">" & Regex.Escape(strText) & "</a>").Groups(1).Value)
    End Function

    ' A client of the test account, made through 005 (the project form needs one).
    Private Function MakeClient() As TTS.Client
        Dim objClient As New TTS.Client
        objClient.ClientName = "Client" & DateTime.Now.Ticks
        objClient.AccountId = objEmployee.AccountId
        objClient.StatusId = New Guid(strEnable)
        objClient.CountryId = New Guid("6a9e498e-0168-455e-9750-28063d5dc2b4")
        objClient.BillingRateCurrencyId = New Guid("5b5e4c3c-1a9a-4548-8fc9-4c6e31cb935a")
        objClient.CreationDate = Now : objClient.StatusChangeDate = Now
        Return CType(New TTS.Clients().Save(objClient, True, True), TTS.Client)
    End Function

    Private Const strEnable As String = "ac0122d5-3eb2-4d37-adc4-ec6210805968"

    ' Adds a project through Project.aspx (Add New, pick the client, fill, Save) and returns it from the database.
    ' Departments named are first added to the client on ClientDepartment.aspx; the project is saved in the last.
    Private Function AddProject(ByVal objBrowser As Browser, ByVal strName As String, ByVal ParamArray arDepartments As String()) As TTS.Project
        Dim strClientId As String = MakeClient().ClientId.ToString
        Dim strUrl As String = "ClientDepartment.aspx?ClientId=" & strClientId
        For Each strDepartment As String In arDepartments
            objBrowser.Get(strUrl) : objBrowser.PostForm(strUrl, "btnAdd", "Add New")
            objBrowser.PostForm(strUrl, "txtDepartmentCode", strDepartment, "txtDepartmentName", strDepartment, "radStatus", strEnable, "imgSave", "Save")
        Next
        objBrowser.Get("Project.aspx")
        Dim strID As String = Regex.Match(objBrowser.PostBack("Project.aspx", "btnAdd", "Add New"), "value=""(\d+)""[^>]*name=""txtID""").Groups(1).Value
        Dim strPage As String = objBrowser.PostForm("Project.aspx", "__EVENTTARGET", "ddClient", "ddClient", strClientId)
        objBrowser.PostBack("Project.aspx", "txtID", strID, "ddClient", strClientId, "ddClientDepartment", Regex.Match(strPage, "value=""([^""]*)"">" & arDepartments.LastOrDefault() & "</option>").Groups(1).Value,
            "txtProjectName", strName, "txtStartDate", "01/06/2025", "txtDueDate", "03/31/2025", "radStatus", strEnable, "chckEmployees$0", objEmployee.EmployeeId.ToString, "imgSave", "Save")
        Return New TTS.Projects().GetProjects(strProjectName:=strName, gudAccountId:=objEmployee.AccountId.ToString).Cast(Of TTS.Project).Single()
    End Function

    ' Adds a task to the project through Task.aspx and returns it from the database.
    Private Function AddTask(ByVal objBrowser As Browser, ByVal objProject As TTS.Project) As TTS.Task
        Dim strUrl As String = "Task.aspx?ProjectId=" & objProject.ProjectId.ToString
        objBrowser.Get(strUrl)
        objBrowser.PostBack(strUrl, "btnAdd", "Add New")
        objBrowser.PostBack(strUrl, "txtID", "1", "txtTaskName", "Survey", "txtTaskDesciption", "Site survey", "txtStartDate", "01/13/2025", "txtDueDate", "01/24/2025", "txtCompletedPersentage", "40", "txtBillingRate", "90", "txtEmployeeRate", "50", "chkAssignedTo$0", objEmployee.EmployeeId.ToString, "radStatus", strEnable, "imgSave", "Save")
        Return New TTS.Tasks().GetTasks(gudProjectId:=objProject.ProjectId.ToString).Cast(Of TTS.Task).Single()
    End Function

    <Fact>
    Public Sub ManageProjects()
        Dim objBrowser As Browser = LoggedIn()
        Dim objProject As TTS.Project = AddProject(objBrowser, "Bridge" & DateTime.Now.Ticks, "Finance", "Operations")
        ' listed once, under its own department, not once per department of its client
        Assert.Single(Regex.Matches(objBrowser.strPage, "<td>" & objProject.ProjectName & "</td>"))
        Assert.Matches("(?s)<td>" & objProject.ProjectName & "</td>(?:(?!</tr>).)*<td>Operations</td>", objBrowser.strPage)
        Assert.Equal(#3/31/2025#, objProject.DueDate)
        Dim strUrl As String = "ProjectMilestone.aspx?ProjectId=" & objProject.ProjectId.ToString & "&FromProject=1"
        Assert.Contains(WebUtility.HtmlEncode(strUrl), objBrowser.strPage)
        objBrowser.Get(strUrl)
        objBrowser.PostBack(strUrl, "btnAdd", "Add New")
        Assert.Contains("<td>Design done</td>", objBrowser.PostBack(strUrl, "txtID", "2", "txtMilestoneDate", "02/14/2025", "txtMilestoneDescription", "Design done", "radStatus", strEnable, "imgSave", "Save"))
        Assert.Equal(New String() {"Default", "Design done"}, New TTS.ProjectMilestones().GetProjectMilestones(gudProjectId:=objProject.ProjectId.ToString).Cast(Of TTS.ProjectMilestone).Select(Function(o) o.MilestoneDescription).OrderBy(Function(o) o).ToArray())
        ' the PDF export ends at the PDF's own end: no text written after it
        Assert.EndsWith("%%EOF", objBrowser.PostBack(strUrl, "btnPDF.x", "3", "btnPDF.y", "3").TrimEnd())
        strUrl = "ProjectAttachment.aspx?ProjectId=" & objProject.ProjectId.ToString
        objBrowser.Get(strUrl)
        objBrowser.PostBack(strUrl, "btnAdd", "Add New")
        objBrowser.PostFile(strUrl, "afufile", "plan.txt", Encoding.UTF8.GetBytes("the plan"), "txtID", "1", "txtComments", "Plan", "radStatus", strEnable, "imgSave", "Save")
        Assert.Equal("plan.txt", New TTS.ProjectAttachments().GetProjectAttachments(gudProjectId:=objProject.ProjectId.ToString).Cast(Of TTS.ProjectAttachment).Single().FileName)
        Assert.Equal("the plan", objBrowser.Get(Link(objBrowser.strPage, "plan.txt")))
        AddTask(objBrowser, objProject)
        Assert.Contains("g.AddTaskDetail(new Task('1/13/2025', '1/24/2025', 'Survey', 'Web Tester',40));g.Draw();", objBrowser.Get("Gantt.aspx?ProjectId=" & objProject.ProjectId.ToString))
        ' an update adds no second Default milestone; a delete saves no blank project
        Dim intBlank As Integer = New TTS.Projects().GetProjects(gudAccountId:=Guid.Empty.ToString).Count
        objBrowser.Get("Project.aspx")
        objBrowser.PostBack("Project.aspx", "txtSearch", objProject.ProjectName, "btnSearch", "Search")
        objBrowser.PostForm("Project.aspx", "__EVENTTARGET", "Grd", "__EVENTARGUMENT", "Select$0")
        objBrowser.PostForm("Project.aspx", "imgupdate", "Update")
        Assert.Equal(New String() {"Default", "Design done"}, New TTS.ProjectMilestones().GetProjectMilestones(gudProjectId:=objProject.ProjectId.ToString).Cast(Of TTS.ProjectMilestone).Select(Function(o) o.MilestoneDescription).OrderBy(Function(o) o).ToArray())
        objBrowser.PostBack("Project.aspx", "txtSearch", objProject.ProjectName, "btnSearch", "Search")
        objBrowser.PostForm("Project.aspx", "__EVENTTARGET", "Grd", "__EVENTARGUMENT", "Select$0")
        Assert.DoesNotContain("ErrorPage.aspx", objBrowser.PostBack("Project.aspx", "imgDelete", "Delete") & objBrowser.strLastUrl)
        Assert.Empty(New TTS.Projects().GetProjects(strProjectName:=objProject.ProjectName, gudAccountId:=objEmployee.AccountId.ToString))
        Assert.Equal(intBlank, New TTS.Projects().GetProjects(gudAccountId:=Guid.Empty.ToString).Count)
        ' the wizard saves the code it generated
        Dim strName As String = "Wizard" & DateTime.Now.Ticks
        Dim strCode As String = Regex.Match(objBrowser.Get("Project.aspx?wizard=true"), "value=""([^""]*)""[^>]*name=""txtProjectCode""").Groups(1).Value
        Assert.Matches("^\d+$", strCode)
        objBrowser.PostForm("Project.aspx?wizard=true", "txtProjectName", strName, "btnWizardSave", "Save & continue")
        Assert.Equal(strCode, New TTS.Projects().GetProjects(strProjectName:=strName, gudAccountId:=objEmployee.AccountId.ToString).Cast(Of TTS.Project).Single().ProjectCode)
    End Sub

    <Fact>
    Public Sub ManageTasks()
        Dim objBrowser As Browser = LoggedIn()
        Dim objTask As TTS.Task = AddTask(objBrowser, AddProject(objBrowser, "Tasks" & DateTime.Now.Ticks))
        Assert.Contains("<td>Survey</td>", objBrowser.strPage)
        Assert.Equal(40, CInt(objTask.CompletedPersentage))
        Assert.Single(New TTS.TaskTeams().GetTaskTeams(True, "", objTask.TaskId.ToString))
        Dim strUrl As String = Link(objBrowser.strPage, "Billing history")
        Assert.Contains("<td>90.00</td>", objBrowser.Get(strUrl))
        objBrowser.PostBack(strUrl, "btnAdd", "Add New")
        Assert.Contains("<td>100.00</td>", objBrowser.PostBack(strUrl, "txtBillingRate", "100", "txtEmployeeRate", "60", "txtStartDate", "02/01/2025", "txtEnadDate", "02/28/2025", "radStatus", strEnable, "imgSave", "Save"))
        Assert.Contains(New TTS.TaskBillingRateHistorys().GetTaskBillingRateHistorys(gudTaskId:=objTask.TaskId.ToString).Cast(Of TTS.TaskBillingRateHistory), Function(o) o.BillingRate = 100D AndAlso o.EnadDate = #2/28/2025#)
        strUrl = Link(objBrowser.Get("Task.aspx?ProjectId=" & objTask.ProjectId.ToString), "Attachments")
        objBrowser.Get(strUrl)
        objBrowser.PostBack(strUrl, "btnAdd", "Add New")
        Assert.Contains(">spec.txt</a>", objBrowser.PostFile(strUrl, "afufile", "spec.txt", Encoding.UTF8.GetBytes("the spec"), "txtID", "1", "txtComments", "Spec", "radStatus", strEnable, "imgSave", "Save"))
        Assert.Single(New TTS.TaskAttachments().GetTaskAttachments(gudTaskId:=objTask.TaskId.ToString))
        Assert.Equal("the spec", objBrowser.Get(Link(objBrowser.strPage, "spec.txt")))
        ' an update of the comment alone keeps the file; the export keeps the priority and
        ' drops the parent id; a search with * does not fail; a delete saves no blank task
        objBrowser.Get(strUrl)
        objBrowser.PostForm(strUrl, "__EVENTTARGET", "Grd", "__EVENTARGUMENT", "Select$0")
        objBrowser.PostForm(strUrl, "txtComments", "Spec v2", "imgupdate", "Update")
        Assert.Equal("the spec", objBrowser.Get(Link(objBrowser.Get(strUrl), "spec.txt")))
        strUrl = "Task.aspx?ProjectId=" & objTask.ProjectId.ToString
        objBrowser.Get(strUrl)
        Assert.StartsWith("ID,TaskCode,TaskName,ProjectName,ClientName,StartDate,DueDate,TaskStatusName,PriorityName,StatusName," & vbCrLf, objBrowser.PostBack(strUrl, "btnCSV.x", "3", "btnCSV.y", "3"))
        objBrowser.Get(strUrl)
        Assert.DoesNotContain("<td>Survey</td>", objBrowser.PostBack(strUrl, "txtSearch", "Sur*ey", "btnSearch", "Search"))
        Dim intBlank As Integer = New TTS.Tasks().GetTasks(gudAccountId:=Guid.Empty.ToString).Count
        objBrowser.Get(strUrl)
        objBrowser.PostForm(strUrl, "__EVENTTARGET", "Grd", "__EVENTARGUMENT", "Select$0")
        objBrowser.PostBack(strUrl, "imgDelete", "Delete")
        Assert.Empty(New TTS.Tasks().GetTasks(gudProjectId:=objTask.ProjectId.ToString))
        Assert.Equal(intBlank, New TTS.Tasks().GetTasks(gudAccountId:=Guid.Empty.ToString).Count)
    End Sub

    <Fact>
    Public Sub SetRatesAndStaffing()
        Dim objBrowser As Browser = LoggedIn()
        Dim strProjectId As String = AddProject(objBrowser, "Rates" & DateTime.Now.Ticks).ProjectId.ToString
        Dim strUrl As String = "ProjectRoleRate.aspx?ProjectId=" & strProjectId
        Assert.Contains("Administrator", objBrowser.Get(strUrl))
        Dim strRow As String = "grdProjectRole$ctl01$"
        Dim strPage As String = objBrowser.PostBack(strUrl, strRow & "txtNumberOfResources", "1", strRow & "txtBillingRate", "175.40", strRow & "txtEmployeeRate", "110.25", strRow & "txtStartDate", "01/06/2025", strRow & "txtEndDate", "03/31/2025", strRow & "chkStatus", "on", strRow & "chckUpdate", "on", "imgupdate", "Update")
        Dim strStaffUrl As String = Regex.Match(strPage, "ProjectEmployeeRole\.aspx\?[^""]+").Value
        Assert.Contains("ProjectRoleRateId=", strStaffUrl)
        objBrowser.PostBack(WebUtility.HtmlDecode(strStaffUrl), strRow & "ddEmployeeName", objEmployee.EmployeeId.ToString, strRow & "chkStatus", "on", "imgupdate", "Update")
        Assert.True(New TTS.ProjectRoleEmployees().GetProjectRoleEmployees(gudProjectId:=strProjectId, gudEmployeeId:=objEmployee.EmployeeId.ToString).Cast(Of TTS.ProjectRoleEmployee).Single().Selected)
        Dim strHistory As String = WebUtility.HtmlDecode(Regex.Match(objBrowser.Get(strUrl), "href='([^']+)'>History").Groups(1).Value)
        Assert.Contains("value=""175.40""", objBrowser.strPage)
        Assert.Contains("value=""110.25""", objBrowser.strPage)
        Assert.Contains("<td>175.40</td>", objBrowser.Get(strHistory))
        objBrowser.PostBack(strHistory, "btnAdd", "Add New")
        Assert.Contains("<td>130.00</td>", objBrowser.PostBack(strHistory, "txtBillingRate", "130", "txtEmployeeRate", "75", "txtStartDate", "04/01/2025", "txtEnadDate", "04/30/2025", "radStatus", strEnable, "imgSave", "Save"))
        Assert.Equal(2, New TTS.ProjectRoleBillingRateHistorys().GetProjectRoleBillingRateHistoryDataTable(gudAccountId:=objEmployee.AccountId.ToString, gudProjectId:=strProjectId).Rows.Count)
        strUrl = "ProjectEmployeeRate.aspx?ProjectId=" & strProjectId
        Assert.Contains(">Web Tester</span>", objBrowser.Get(strUrl))
        strRow = "grdProjectEmployee$ctl01$"
        objBrowser.PostBack(strUrl, strRow & "txtBillingRate", "130.50", strRow & "txtEmployeeRate", "75.25", strRow & "txtStartDate", "01/06/2025", strRow & "txtEndDate", "03/31/2025", strRow & "chkStatus", "on", strRow & "chckUpdate", "on", "imgupdate", "Update")
        strHistory = WebUtility.HtmlDecode(Regex.Match(objBrowser.Get(strUrl), "href='([^']+)'>History").Groups(1).Value)
        Assert.Contains("value=""75.25""", objBrowser.strPage)
        objBrowser.Get(strHistory)
        objBrowser.PostBack(strHistory, "btnAdd", "Add New")
        Assert.Contains("<td>160.00</td>", objBrowser.PostBack(strHistory, "txtBillingRate", "160", "txtEmployeeRate", "85", "txtStartDate", "04/01/2025", "txtEnadDate", "04/30/2025", "radStatus", strEnable, "imgSave", "Save"))
        Assert.Equal(New Decimal() {130.5D, 160D}, New TTS.ProjectEmployeeBillingRateHistorys().GetProjectEmployeeBillingRateHistorys(gudProjectId:=strProjectId).Cast(Of TTS.ProjectEmployeeBillingRateHistory).Select(Function(o) o.BillingRate).OrderBy(Function(o) o).ToArray())
    End Sub

    <Fact>
    Public Sub WorkOnMyProjectsAndTasks()
        Dim objBrowser As Browser = LoggedIn()
        Dim objProject As TTS.Project = AddProject(objBrowser, "Mine" & DateTime.Now.Ticks)
        Dim intBlank As Integer = New TTS.Projects().GetProjects(gudAccountId:=Guid.Empty.ToString).Count
        Dim strUrl As String = "EmployeeTask.aspx?ProjectId=" & objProject.ProjectId.ToString
        Assert.Contains(strUrl, objBrowser.Get("EmployeeProject.aspx"))
        ' a search finds the project
        Assert.Contains("<td>" & objProject.ProjectName & "</td>", objBrowser.PostBack("EmployeeProject.aspx", "txtSearch", objProject.ProjectName, "btnSearch", "Search"))
        ' save & add more proposes the next number, not 0
        objBrowser.PostBack("EmployeeProject.aspx", "btnAdd", "Add New")
        Assert.Matches("value=""\d+""[^>]*name=""txtID""", objBrowser.PostForm("EmployeeProject.aspx", "ddClient", objProject.ClientId.ToString, "txtProjectName", "More" & DateTime.Now.Ticks, "txtStartDate", "01/06/2025", "txtDueDate", "03/31/2025", "radStatus", strEnable, "btnSaveMore", "Save & add more"))
        objBrowser.Get(strUrl)
        objBrowser.PostBack(strUrl, "btnAdd", "Add New")
        objBrowser.PostBack(strUrl, "txtTaskName", "Wiring", "txtTaskDesciption", "Wire the site", "txtStartDate", "02/03/2025", "txtDueDate", "02/14/2025", "txtCompletedPersentage", "25", "chkAssignedTo$0", objEmployee.EmployeeId.ToString, "radStatus", strEnable, "imgSave", "Save")
        Assert.Contains("<td>Wiring</td>", objBrowser.Get(strUrl))
        strUrl = Link(objBrowser.strPage, "Milestone")
        objBrowser.Get(strUrl)
        Assert.Contains("- Task", objBrowser.PostBack(strUrl, "txtMilestoneDescription", "Wired", "txtMilestoneDate", "02/14/2025", "chkCompleted", "on", "imgupdate", "Update"))
        Assert.True(New TTS.ProjectMilestones().GetProjectMilestones(gudProjectId:=objProject.ProjectId.ToString).Cast(Of TTS.ProjectMilestone).Single().Completed)
        Assert.Contains("'Wiring', 'Web Tester',25));", objBrowser.Get("EmployeeGantt.aspx?ProjectId=" & objProject.ProjectId.ToString))
        ' a task name with markup shows as text after a search or a sort too, as on the first load
        strUrl = "EmployeeTask.aspx?ProjectId=" & objProject.ProjectId.ToString
        objBrowser.Get(strUrl)
        objBrowser.PostBack(strUrl, "btnAdd", "Add New")
        objBrowser.PostBack(strUrl, "txtTaskName", "Cabling", "txtStartDate", "02/03/2025", "txtDueDate", "02/14/2025", "chkAssignedTo$0", objEmployee.EmployeeId.ToString, "radStatus", strEnable, "imgSave", "Save")
        Dim objTask As TTS.Task = New TTS.Tasks().GetTasks(gudProjectId:=objProject.ProjectId.ToString).Cast(Of TTS.Task).Single(Function(o) o.TaskName = "Cabling")
        objTask.TaskName = "<b>Cabling</b>" : Call New TTS.Tasks().Save(objTask)
        Assert.Contains("<td>&lt;b&gt;Cabling&lt;/b&gt;</td>", objBrowser.Get(strUrl))
        Assert.Contains("<td>&lt;b&gt;Cabling&lt;/b&gt;</td>", objBrowser.PostBack(strUrl, "txtSearch", "Cabling", "btnSearch", "Search"))
        Assert.Contains("<td>&lt;b&gt;Cabling&lt;/b&gt;</td>", objBrowser.PostBack(strUrl, "__EVENTTARGET", "Grd", "__EVENTARGUMENT", "Sort$TaskName"))
        ' an update that empties the due date, then the start date, saves them empty and moves no project date
        For Each strField As String In {"txtDueDate", "txtStartDate"}
            objBrowser.PostBack(strUrl, "txtSearch", "Wiring", "btnSearch", "Search")
            objBrowser.PostForm(strUrl, "__EVENTTARGET", "Grd", "__EVENTARGUMENT", "Select$0")
            objBrowser.PostForm(strUrl, strField, "", "imgupdate", "Update")
        Next
        objTask = New TTS.Tasks().GetTasks(gudProjectId:=objProject.ProjectId.ToString).Cast(Of TTS.Task).Single(Function(o) o.TaskName = "Wiring")
        Assert.Equal({#1/1/1900#, #1/1/1900#}, {objTask.StartDate, objTask.DueDate})
        objProject = New TTS.Projects().GetById(objProject.ProjectId.ToString)
        Assert.Equal({#1/6/2025#, #3/31/2025#}, {objProject.StartDate, objProject.DueDate})
        Assert.Equal(intBlank, New TTS.Projects().GetProjects(gudAccountId:=Guid.Empty.ToString).Count)
        ' a task with a parent picked, then Add New: the new task is saved with no parent, as the empty box shows
        Dim objChild As TTS.Task = New TTS.Tasks().GetTasks(gudProjectId:=objProject.ProjectId.ToString).Cast(Of TTS.Task).Single(Function(o) o.TaskName = "<b>Cabling</b>")
        objChild.ParentTaskId = objTask.TaskId : Call New TTS.Tasks().Save(objChild)
        For Each strPage As String In {"EmployeeTask.aspx", "Task.aspx"}
            strUrl = strPage & "?ProjectId=" & objProject.ProjectId.ToString
            objBrowser.Get(strUrl)
            objBrowser.PostBack(strUrl, "txtSearch", "Cabling", "btnSearch", "Search")
            objBrowser.PostForm(strUrl, "__EVENTTARGET", "Grd", "__EVENTARGUMENT", "Select$0")
            objBrowser.PostBack(strUrl, "btnAdd", "Add New")
            objBrowser.PostBack(strUrl, "txtTaskName", strPage, "txtStartDate", "02/03/2025", "txtDueDate", "02/14/2025", "chkAssignedTo$0", objEmployee.EmployeeId.ToString, "radStatus", strEnable, "imgSave", "Save")
            Assert.Equal(Guid.Empty, New TTS.Tasks().GetTasks(gudProjectId:=objProject.ProjectId.ToString).Cast(Of TTS.Task).Single(Function(o) o.TaskName = strPage).ParentTaskId)
        Next
    End Sub

    <Fact>
    Public Sub ExportProject()
        Dim objBrowser As Browser = LoggedIn()
        Dim objProject As TTS.Project = AddProject(objBrowser, "Export" & DateTime.Now.Ticks)
        Dim strPage As String = objBrowser.strPage
        Assert.Contains(""",""" & objProject.ProjectName & """,""Client", objBrowser.PostBack("Project.aspx", "btnCSV.x", "3", "btnCSV.y", "3"))
        objBrowser.strPage = strPage
        Dim strPdf As String = objBrowser.PostBack("Project.aspx", "btnPDF.x", "3", "btnPDF.y", "3")
        Assert.StartsWith("%PDF", strPdf)
        ' nothing may follow the PDF's end marker
        Assert.EndsWith("%%EOF", strPdf.TrimEnd())
        Assert.Contains("id=""form1""", objBrowser.Get("ProjectExport.aspx?ProjectId=" & objProject.ProjectId.ToString))
    End Sub

    <Fact>
    Public Sub ProjectIdThatExistsIsFlagged()
        Dim objBrowser As Browser = LoggedIn()
        Dim objProject As TTS.Project = AddProject(objBrowser, "Twice" & DateTime.Now.Ticks)
        objBrowser.PostBack("Project.aspx", "btnAdd", "Add New")
        Assert.Contains(">ID already exists</span>", objBrowser.PostBack("Project.aspx", "txtID", objProject.ID.ToString))
        objBrowser.PostBack("Project.aspx", "btnAdd", "Add New")
        Assert.DoesNotContain(">ID already exists</span>", objBrowser.PostBack("Project.aspx", "txtID", "9999"))
    End Sub

    <Fact>
    Public Sub RoleRateOutsideProjectDatesIsRefused()
        Dim objBrowser As Browser = LoggedIn()
        Dim strProjectId As String = AddProject(objBrowser, "Early" & DateTime.Now.Ticks).ProjectId.ToString
        Dim strUrl As String = "ProjectRoleRate.aspx?ProjectId=" & strProjectId
        objBrowser.Get(strUrl)
        Dim strRow As String = "grdProjectRole$ctl01$"
        Dim strPage As String = objBrowser.PostBack(strUrl, strRow & "txtBillingRate", "120", strRow & "txtStartDate", "01/01/2025", strRow & "txtEndDate", "04/30/2025", strRow & "chckUpdate", "on", "imgupdate", "Update")
        Assert.Contains(">before project start</span>", strPage)
        Assert.Contains(">after project due date</span>", strPage)
        Assert.Empty(New TTS.ProjectRoleRates().GetProjectRoleRates(True, "", strProjectId))
    End Sub

    ' Rule: a project, a task or their files of another account, opened by its id, is refused on each page and none of it shown.
    <Fact>
    Public Sub OtherAccountsProjectsTasksAndFilesAreRefused()
        Dim strOther As String = "Other" & DateTime.Now.Ticks
        Dim objProject As New TTS.Project With {.ProjectId = Guid.NewGuid(), .ID = 1, .ProjectCode = "P1", .ProjectName = strOther, .StartDate = #3/17/2031#, .DueDate = #3/18/2031#,
            .StatusId = New Guid(strEnable), .StatusChangeDate = Now, .CreationDate = Now, .AccountId = objOther.AccountId}
        Call New TTS.Projects().Save(objProject, False, True)
        Dim objTask As New TTS.Task With {.TaskId = Guid.NewGuid(), .ProjectId = objProject.ProjectId, .ID = 1, .TaskCode = "T1", .TaskName = strOther, .TaskDesciption = "", .StartDate = #3/17/2031#, .DueDate = #3/18/2031#,
            .BillingRateStartDate = Today, .BillingRateEndDate = Today, .StatusId = New Guid(strEnable), .StatusChangeDate = Now, .CreationDate = Now, .AccountId = objOther.AccountId}
        Call New TTS.Tasks().Save(objTask, False, True)
        ' the other account's own files, uploaded as its pages do; their download links
        Dim objOwner As Browser = LoggedIn(objOther), lstLinks As New List(Of String)
        For Each strUrl As String In {"ProjectAttachment.aspx?ProjectId=" & objProject.ProjectId.ToString, "TaskAttachment.aspx?TaskId=" & objTask.TaskId.ToString}
            objOwner.Get(strUrl) : objOwner.PostBack(strUrl, "btnAdd", "Add New")
            lstLinks.Add(Link(objOwner.PostFile(strUrl, "afufile", strOther & ".txt", Encoding.UTF8.GetBytes(strOther), "txtID", "1", "radStatus", strEnable, "imgSave", "Save"), strOther & ".txt"))
            Assert.Equal(strOther, objOwner.Get(lstLinks.Last()))
        Next
        Dim objBrowser As Browser = LoggedIn()
        For Each strUrl As String In lstLinks.Concat({"Task.aspx?ProjectId=", "EmployeeTask.aspx?ProjectId=", "ProjectAttachment.aspx?ProjectId=", "ProjectMilestone.aspx?ProjectId=", "Gantt.aspx?ProjectId=", "EmployeeGantt.aspx?ProjectId="}.Select(Function(o) o & objProject.ProjectId.ToString)).Concat({"TaskAttachment.aspx?TaskId=" & objTask.TaskId.ToString})
            Dim strPage As String = objBrowser.Get(strUrl)
            Assert.Contains("You are not authorized to view this page.", strPage)
            Assert.DoesNotContain(strOther, strPage) : Assert.DoesNotContain("2031", strPage)
        Next
        ' and no file at all without a sign-in
        Assert.DoesNotContain(strOther, New Browser().Get(lstLinks.First()))
    End Sub
End Class
