' Timesheet and attendance jobs over HTTP: weekly and daily timesheets, attendance, review/audit/print,
' approval as an employee and as a client employee.
<Collection("site")>
Public Class TimesheetJobsTests
    Private Shared ReadOnly gudActive As New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
    Private Shared ReadOnly gudSubmitted As New Guid("12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5")

    Private Shared objMine As TTS.Employee
    Private ReadOnly objSite As SiteFixture

    ' An account of these tests' own (SiteFixture.MakeAccount), so other classes' data stays out.
    Public Sub New(ByVal objSite As SiteFixture)
        If objMine Is Nothing Then objMine = objSite.MakeAccount()
        Me.objSite = objSite
    End Sub

    ' A client's project with tasks A and B, the employee on every team, stored as Project.aspx and Task.aspx store them.
    Private Function MakeTasks(ByVal objEmployee As TTS.Employee, ByVal strName As String, Optional ByVal gudApprovalId As Guid = Nothing) As ArrayList
        Dim gudAccountId As Guid = objEmployee.AccountId, gudId As Guid = objEmployee.EmployeeId
        Dim objClient As New TTS.Client With {.ClientId = Guid.NewGuid(), .ClientName = "Client " & strName, .ClientNick = "", .EmailAddress = "", .Address1 = "", .Address2 = "", .State = "", .City = "", .Zipcode = "", .Telephone1 = "", .Telephone2 = "", .Fax = "", .Website = "", .Description = "", .StatusId = gudActive, .StatusChangeDate = Now, .CreationDate = Now, .CreatedById = gudId, .AccountId = gudAccountId}
        Call New TTS.Clients().Save(objClient, False, True)
        Dim objProject As New TTS.Project With {.ProjectId = Guid.NewGuid(), .ClientId = objClient.ClientId, .ProjectCode = strName, .ProjectName = "Project " & strName, .ProjectDescription = "", .StartDate = Today.AddMonths(-1), .DueDate = Today.AddMonths(1),
            .TimesheetApprovalTypeId = gudApprovalId, .StatusId = gudActive, .StatusChangeDate = Now, .CreationDate = Now, .CreatedById = gudId, .AccountId = gudAccountId}
        Call New TTS.Projects().Save(objProject, False, True)
        Call New TTS.ProjectTeams().Save(New TTS.ProjectTeam With {.ProjectTeamId = Guid.NewGuid(), .ProjectId = objProject.ProjectId, .EmployeeId = gudId, .StatusId = gudActive, .StatusChangeDate = Now, .CreationDate = Now, .CreatedById = gudId, .AccountId = gudAccountId}, False, True)
        Dim colTasks As New ArrayList
        For Each strTask As String In {"A", "B"}
            Dim objTask As New TTS.Task With {.TaskId = Guid.NewGuid(), .ProjectId = objProject.ProjectId, .TaskCode = strName & strTask, .TaskName = "Task " & strName & strTask, .TaskDesciption = "", .Billable = True,
                .StartDate = objProject.StartDate, .DueDate = objProject.DueDate, .BillingRateStartDate = objProject.StartDate, .BillingRateEndDate = objProject.StartDate,
                .StatusId = gudActive, .StatusChangeDate = Now, .CreationDate = Now, .CreatedById = gudId, .AccountId = gudAccountId}
            Call New TTS.Tasks().Save(objTask, False, True)
            Call New TTS.TaskTeams().Save(New TTS.TaskTeam With {.TaskTeamId = Guid.NewGuid(), .TaskId = objTask.TaskId, .EmployeeId = gudId, .StatusId = gudActive, .StatusChangeDate = Now, .CreationDate = Now, .CreatedById = gudId, .AccountId = gudAccountId}, False, True)
            colTasks.Add(objTask)
        Next
        Return colTasks
    End Function

    Private Function LogIn(ByVal objEmployee As TTS.Employee) As Browser
        Dim objBrowser As New Browser()
        objBrowser.Get("TestSession.ashx?EmployeeId=" & objEmployee.EmployeeId.ToString())
        Return objBrowser
    End Function

    ' Weeks back from this one (0 = this week) on Timesheet.aspx: task A 08:00 on day 1, task B 04:30 on day 2 (or strDay2, strTotal as its script totals).
    Private Function FillWeek(ByVal objBrowser As Browser, ByVal intWeeksBack As Integer, ByVal colTasks As ArrayList, ByVal bSubmit As Boolean, Optional ByVal strDay2 As String = "04:30", Optional ByVal strTotal As String = "12:30") As String
        objBrowser.Get("Timesheet.aspx")
        For i As Integer = 1 To intWeeksBack
            objBrowser.PostForm("Timesheet.aspx", "imgPrev.x", "1", "imgPrev.y", "1")
        Next
        objBrowser.PostForm("Timesheet.aspx", "Grd$ctl02$ddTask", colTasks(0).TaskId.ToString, "Grd$ctl02$txtDay1Hours", "08:00", _
                        "Grd$ctl03$ddTask", colTasks(1).TaskId.ToString, "Grd$ctl03$txtDay2Hours", strDay2, "txtTotalHours", strTotal, "btnSave", "Save")
        If bSubmit Then objBrowser.PostForm("Timesheet.aspx", "btnSubmit", "Submit")
        Return objBrowser.strPage
    End Function

    ' Job: a week with two rows; first one day over the working-day maximum (refused), then right; totals; submit.
    <Fact>
    Public Sub FillAndSubmitWeeklyTimesheet()
        Dim colTasks As ArrayList = MakeTasks(objMine, "W" & DateTime.Now.Ticks Mod 100000)
        Dim objBrowser As Browser = LogIn(objMine)
        objBrowser.Get("Timesheet.aspx")
        Dim strPage As String = objBrowser.PostForm("Timesheet.aspx", "Grd$ctl02$txtDay1Hours", "25:00", "btnSave", "Save")
        Assert.Contains("Maximum Hours should be 24", strPage)
        Assert.DoesNotContain("_LabTimesheetDetailId"" style=""display:none;"">", strPage.Replace("""></span>", ""))
        objBrowser.Get("Timesheet.aspx")
        Assert.Contains("Maximum Hours should be 24", objBrowser.PostForm("Timesheet.aspx", "Grd$ctl02$txtDay2Hours", "24:30", "btnSave", "Save"))
        ' A week that starts later in the week than today shows the period holding today; lock-all-next leaves a past week open.
        Dim objWeek As TTS.Employee = objSite.MakeAccount(), objWorkingDayType As TTS.WorkingDayType = objWeek.WorkingDayType()
        objWorkingDayType.WeekStartDayId = New Guid({"9c4fb23f-1d80-40be-ba4b-0a6875f0e194", "58d58796-91ba-4506-acf0-491a3f1e8818", "804d2366-7fa4-4b1e-936f-a94d99ed35bd", "7e3574d5-58ca-4bc8-bd76-2a34f01b97cf", "8462fa2a-34f3-49a8-a43f-db382cbb5965", "aad6fe0f-8261-4678-b75f-e7c7957f1974", "276ffcc1-8446-48d3-a8cb-9d4c061bfa11"}(Math.Min(Today.DayOfWeek + 2, 6)))
        objWorkingDayType.LockAllNextTimesheets = True
        Call New TTS.WorkingDayTypes().Save(objWorkingDayType, False, True)
        Dim objWeekBrowser As Browser = LogIn(objWeek)
        Dim strStart As String = Regex.Match(objWeekBrowser.Get("Timesheet.aspx"), "id=""labDate"">([^ <]+)").Groups(1).Value
        Assert.True(Date.Parse(strStart, Globalization.CultureInfo.GetCultureInfo("en-US")) <= Today.AddDays(1), strStart)
        objWeekBrowser.PostForm("Timesheet.aspx", "imgPrev.x", "1", "imgPrev.y", "1")
        objWeekBrowser.PostForm("Timesheet.aspx", "imgPrev.x", "1", "imgPrev.y", "1")
        Assert.DoesNotContain("disabled", Regex.Match(objWeekBrowser.PostForm("Timesheet.aspx", "imgNext.x", "1", "imgNext.y", "1"), "<input[^>]*name=""btnSave""[^>]*>").Value)
        strPage = FillWeek(objBrowser, 0, colTasks, False)
        Assert.Contains("value=""8:0"" name=""Grd$ctl07$txtDay1Hours""", strPage)
        Assert.Contains("value=""4:30"" name=""Grd$ctl07$txtDay2Hours""", strPage)
        Assert.Contains("value=""12:30"" name=""txtTotalHours""", strPage)
        strPage = objBrowser.PostForm("Timesheet.aspx", "btnSubmit", "Submit")
        Assert.Matches("<option selected=""selected"" value=""[^""]+"">Submitted</option>", strPage)
        Dim objTimesheet As TTS.Timesheet = Detail(strPage, 2).Timesheet()
        Assert.Equal(gudSubmitted, objTimesheet.StatusId)
        Assert.Equal(12.5D, objTimesheet.TotalHours)
        Assert.Equal(gudSubmitted, Detail(strPage, 3).StatusId)
        Assert.Equal(4.5D, Detail(strPage, 3).BillableHours)
        strPage = objBrowser.Get("TimesheetStartTimer.aspx?TimesheetId=" & objTimesheet.TimesheetId.ToString & "&Color=&EmployeeId=" & objMine.EmployeeId.ToString & "&AccountId=" & objMine.AccountId.ToString)
        Assert.Contains(">" & colTasks(1).TaskName & "<", strPage)
        Assert.Contains("id=""mapPoint""", objBrowser.Get("MapView.aspx?cord=-33.86$151.2"))
    End Sub

    ' Job: last week's same day on TimesheetDaily.aspx, hours for task A, attendance in and out; a second attendance is refused.
    <Fact>
    Public Sub FillDailyTimesheetAndClockAttendance()
        Dim colTasks As ArrayList = MakeTasks(objMine, "D" & DateTime.Now.Ticks Mod 100000)
        Dim objBrowser As Browser = LogIn(objMine)
        objBrowser.Get("TimesheetDaily.aspx")
        For i As Integer = 1 To 7
            objBrowser.PostForm("TimesheetDaily.aspx", "imgPrev.x", "1", "imgPrev.y", "1")
        Next
        Dim strPage As String = objBrowser.PostForm("TimesheetDaily.aspx", "Grd$ctl02$ddTask", colTasks(0).TaskId.ToString, "Grd$ctl02$txtDay1Hours", "07:15", "btnSave", "Save")
        Assert.Contains("value=""7:15"" name=""Grd$ctl02$txtDay1Hours""", strPage)
        Assert.Equal(7.25D, Detail(strPage, 2).BillableHours)
        Assert.Equal(7.25D, Detail(strPage, 2).Timesheet().TotalHours)
        ' the change of the total hours is audited once
        Assert.Single(Regex.Matches(objBrowser.Get("TimesheetAduit.aspx?TimesheetId=" & Detail(strPage, 2).TimesheetId.ToString), "<td>Total Hours</td>"))
        objBrowser.strPage = strPage
        strPage = objBrowser.PostForm("TimesheetDaily.aspx", "txtAttendanceIn", "09:00", "txtAttendanceOut", "17:30", "radStatus", gudActive.ToString, "imgSave", "Save")
        Assert.Contains("9:00:00 AM 5:30:00 PM Present Enable", Regex.Replace(strPage, "<[^>]+>|\s+", " ").Replace("   ", " ").Replace("  ", " "))
        Dim objAttendance As TTS.EmployeeAttendance = New TTS.EmployeeAttendances().GetEmployeeAttendances(True, "", objMine.EmployeeId.ToString, Today.AddDays(-7))(0)
        Assert.Equal(objAttendance.AttendanceDate.AddHours(17.5), objAttendance.AttendanceOut)
        objBrowser.PostForm("TimesheetDaily.aspx", "btnAdd", "Add New")
        strPage = objBrowser.PostForm("TimesheetDaily.aspx", "txtAttendanceIn", "18:00", "imgSave", "Save")
        Assert.Contains("id=""lblMoreThanOneRecord""", strPage)
        ' two-week periods whose week starts the day after today's weekday (every day a working day): today's
        ' period holds today, and seven steps back (the day before that period) save into the two weeks before it.
        Dim objTwoWeeks As TTS.Employee = objSite.MakeAccount()
        colTasks = MakeTasks(objTwoWeeks, "F" & DateTime.Now.Ticks Mod 100000)
        Dim objDays As TTS.WorkingDayType = New TTS.WorkingDayTypes().GetById(objTwoWeeks.WorkingDayTypeId.ToString)
        objDays.TimesheetPeriodTypeId = New Guid("2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd")
        objDays.WeekStartDayId = New Guid({"9c4fb23f-1d80-40be-ba4b-0a6875f0e194", "58d58796-91ba-4506-acf0-491a3f1e8818", "804d2366-7fa4-4b1e-936f-a94d99ed35bd", "7e3574d5-58ca-4bc8-bd76-2a34f01b97cf", "8462fa2a-34f3-49a8-a43f-db382cbb5965", "aad6fe0f-8261-4678-b75f-e7c7957f1974", "276ffcc1-8446-48d3-a8cb-9d4c061bfa11"}((Today.DayOfWeek + 1) Mod 7))
        objDays.WorkingDaySaturday = True : objDays.WorkingDaySunday = True
        Call New TTS.WorkingDayTypes().Save(objDays, False, True)
        objBrowser = LogIn(objTwoWeeks)
        objBrowser.Get("TimesheetDaily.aspx")
        Dim objPeriod As TTS.Timesheet = Detail(objBrowser.PostForm("TimesheetDaily.aspx", "Grd$ctl02$ddTask", colTasks(0).TaskId.ToString, "Grd$ctl02$txtDay1Hours", "07:15", "btnSave", "Save"), 2).Timesheet()
        Assert.InRange(Today, objPeriod.StartDate, objPeriod.EndDate)
        Assert.Equal(objPeriod.StartDate.AddDays(13), objPeriod.EndDate)
        For i As Integer = 1 To 7
            objBrowser.PostForm("TimesheetDaily.aspx", "imgPrev.x", "1", "imgPrev.y", "1")
        Next
        objPeriod = Detail(objBrowser.PostForm("TimesheetDaily.aspx", "Grd$ctl02$ddTask", colTasks(0).TaskId.ToString, "Grd$ctl02$txtDay1Hours", "07:15", "btnSave", "Save"), 2).Timesheet()
        Assert.InRange(Today.AddDays(-7), objPeriod.StartDate, objPeriod.EndDate)
        Assert.Equal(objPeriod.StartDate.AddDays(13), objPeriod.EndDate)
    End Sub

    ' Job: the timer popup of this week's saved timesheet (own account: the weekly job submits this week): pick the other
    ' client and its task B, start (its script fills the start time and the elapsed 01:30:00), end: 1:30 lands today.
    ' The timer takes the employee and account from the session, not the address; the print page encodes the employee's
    ' name; a user of another account is refused this timesheet on both pages.
    <Fact>
    Public Sub StartAndEndTheTimer()
        Dim objTimer As TTS.Employee = objSite.MakeAccount()
        Dim colTimer As ArrayList = MakeTasks(objTimer, "T" & DateTime.Now.Ticks Mod 100000), objTask As TTS.Task = colTimer(1)
        Dim colTasks As ArrayList = MakeTasks(objTimer, "S" & DateTime.Now.Ticks Mod 100000)
        Dim objBrowser As Browser = LogIn(objTimer)
        Dim strUrl As String = Regex.Match(WebUtility.HtmlDecode(FillWeek(objBrowser, 0, colTasks, False)), "window.open\('(TimesheetStartTimer.aspx[^']+)'").Groups(1).Value
        objBrowser.Get(strUrl)
        objBrowser.PostForm(strUrl, "__EVENTTARGET", "ddClients", "ddClients", objTask.Project().ClientId.ToString)
        Dim strPage As String = objBrowser.PostForm(strUrl, "ddTasks", objTask.TaskId.ToString, "txtStartTime", "09:00:00", "DateTimer", "01:30:00", "Hidden", "5400", "btnEndTimer", "End")
        Assert.Contains("value=""01:30:00"" name=""txtTotalTime""", strPage)
        Dim strTimesheetId As String = Regex.Match(strUrl, "TimesheetId=([^&]+)").Groups(1).Value
        Assert.Equal(1.5D, CDec(New TTS.TimesheetDetails().GetTimesheetDetails(True, "", strTimesheetId, "", "", objTask.TaskId.ToString)(0).BillableHours))
        Assert.Equal(14D, CDec(New TTS.Timesheets().GetById(strTimesheetId).TotalHours))
        strPage = objBrowser.Get("Timesheet.aspx")
        Assert.Contains("value=""14:00"" name=""txtTotalHours""", strPage)
        If Today.DayOfWeek Mod 6 <> 0 Then Assert.Matches("value=""1:30"" name=""Grd\$ctl0\d\$txtDay" & Today.DayOfWeek & "Hours""", strPage)
        ' A second run of task B today adds its 1:30 to today's entry; a first run of task A (00:30) makes its row, whose day shows in the view.
        For Each objRun As TTS.Task In {objTask, colTimer(0)}
            objBrowser.Get(strUrl)
            objBrowser.PostForm(strUrl, "__EVENTTARGET", "ddClients", "ddClients", objTask.Project().ClientId.ToString)
            objBrowser.PostForm(strUrl, "ddTasks", objRun.TaskId.ToString, "txtStartTime", "11:00:00", "DateTimer", If(objRun Is objTask, "01:30:00", "00:30:00"), "Hidden", "5400", "btnEndTimer", "End")
        Next
        Assert.Equal(3D, CDec(New TTS.TimesheetDetails().GetTimesheetDetails(True, "", strTimesheetId, "", "", objTask.TaskId.ToString)(0).BillableHours))
        Assert.Equal(16D, CDec(New TTS.Timesheets().GetById(strTimesheetId).TotalHours))
        Dim objRowA As TTS.TimesheetDetail = New TTS.TimesheetDetails().GetTimesheetDetails(True, "", strTimesheetId, "", "", colTimer(0).TaskId.ToString)(0)
        Assert.Contains("<b>00:30</b>", objBrowser.Get("TimesheetView.aspx?TimesheetId=" & strTimesheetId & "&TimesheetDetailId=" & objRowA.TimesheetDetailId.ToString))
        Assert.Contains("value=""16:00"" name=""txtTotalHours""", objBrowser.Get("Timesheet.aspx"))
        ' A copy from a date of the shown week keeps that week's entries.
        strPage = objBrowser.PostForm("Timesheet.aspx", "txtCopyDate", Today.ToString("MM/dd/yyyy", Globalization.CultureInfo.InvariantCulture), "btnCopy", "Copy")
        Assert.Matches("value=""8:0+"" name=""Grd\$ctl0\d\$txtDay1Hours""", strPage)
        Dim objOther As TTS.Task = MakeTasks(objMine, "O" & DateTime.Now.Ticks Mod 100000)(0)
        strPage = objBrowser.Get(strUrl.Replace(objTimer.AccountId.ToString, objMine.AccountId.ToString).Replace(objTimer.EmployeeId.ToString, objMine.EmployeeId.ToString))
        Assert.Contains(objTask.Project().ClientId.ToString, strPage)
        Assert.DoesNotContain(objOther.Project().ClientId.ToString, strPage)
        objTimer.FirstName = "Tim <b>"
        Call New TTS.Employees().Save(objTimer, False, True)
        Assert.Contains("Tim &lt;b&gt; Tester", objBrowser.Get("TimesheetPrint.aspx?TimesheetId=" & strTimesheetId))
        Dim objMineBrowser As Browser = LogIn(objMine)
        For Each strPage In {objMineBrowser.Get("TimesheetPrint.aspx?TimesheetId=" & strTimesheetId), objMineBrowser.Get(strUrl)}
            Assert.Contains("You are not authorized to view this page.", strPage)
            Assert.DoesNotContain("Tim ", strPage)
            Assert.DoesNotContain(objTask.Project().ClientId.ToString, strPage)
        Next
    End Sub

    ' A client employee and a timesheet approval in three steps: 1 this employee, 2 that client employee, 3 this employee.
    Private Function MakeApproval(ByRef objClientEmployee As TTS.ClientEmployee) As Guid
        Dim gudAccountId As Guid = objMine.AccountId
        objClientEmployee = New TTS.ClientEmployee With {.ClientEmployeeId = Guid.NewGuid(), .FirstName = "Carl", .MiddleInitial = "", .LastName = "Client", .ClientId = Guid.NewGuid(), .TimesZoneId = objMine.TimezoneId, .LoginId = "ts" & DateTime.Now.Ticks & "@example.test", .Password = "secret", .StatusId = gudActive, .StatusChangeDate = Now, .CreationDate = Now, .ModificationDate = Now, .AccountId = gudAccountId, .LayoutLeft = "", .Color = "", .Layout = "", .EmailAddress = "", .LayoutTop = ""}
        Call New TTS.ClientEmployees().Save(objClientEmployee, False, True)
        Call New TTS.ClientEmployeeRoles().Save(New TTS.ClientEmployeeRole With {.ClientEmployeeRoleId = Guid.NewGuid(), .ClientEmployeeId = objClientEmployee.ClientEmployeeId, .RoleId = New Guid("aaa2552d-ac40-45a1-be0c-0a4afec8ceda"), .AccountId = gudAccountId}, False, True)
        Dim objApproval As New TTS.Approval With {.ApprovalId = Guid.NewGuid(), .Name = "Timesheet steps", .StatusId = gudActive, .StatusChangeDate = Now, .CreationDate = Now, .ModificationDate = Now, .AccountId = gudAccountId}
        Call New TTS.Approvals().Save(objApproval, False, True)
        For i As Integer = 1 To 3
            Call New TTS.ApprovalDetials().Save(New TTS.ApprovalDetial With {.ApprovalDetialId = Guid.NewGuid(), .ApprovalId = objApproval.ApprovalId, .SequenceOrder = i,
                .ApprovalTypeId = New Guid(If(i <> 2, "9d0d9ba4-a49d-4c53-89a9-d3df4137a3d3", "2fc7a72f-3c2e-4839-94b4-a9852bbbe776")),
                .ApprovalBySpecficEmployee = If(i <> 2, objMine.EmployeeId, Guid.Empty), .ApprovalbyClientEmployee = If(i <> 2, Guid.Empty, objClientEmployee.ClientEmployeeId),
                .StatusId = gudActive, .StatusChangeDate = Now, .CreationDate = Now, .ModificationDate = Now, .AccountId = gudAccountId}, False, True)
        Next
        Return objApproval.ApprovalId
    End Function

    ' Job: a submitted week (two weeks back) goes through the queue: the employee approves step 1 of both rows (step 3 stays
    ' out of the queue) and views both rows (task B's 02:09 totals 02:09), the client employee sees step 2 (not before), views
    ' the timesheet and rejects one row: the timesheet is rejected, listed once in the periods with its dates.
    <Fact>
    Public Sub ApproveAndRejectTimesheets()
        Dim objClientEmployee As TTS.ClientEmployee = Nothing
        Dim colTasks As ArrayList = MakeTasks(objMine, "A" & DateTime.Now.Ticks Mod 100000, MakeApproval(objClientEmployee))
        Dim objClient As New Browser()
        objClient.Get("TestSession.ashx?ClientEmployeeId=" & objClientEmployee.ClientEmployeeId.ToString)
        Dim objBrowser As Browser = LogIn(objMine)
        Dim objDetail As TTS.TimesheetDetail = Detail(FillWeek(objBrowser, 2, colTasks, True, "02:09", "10:09"), 2)
        Assert.Contains("(No Timesheet", objClient.Get("TimesheetApproval.aspx"))
        ' the submitter with no middle initial (NULL) is named on the list and found by a name search
        Dim objSubmitter As TTS.Employee = New TTS.Employees().GetById(objMine.EmployeeId.ToString)
        objSubmitter.MiddleInitial = Nothing : Call New TTS.Employees().Save(objSubmitter)
        Dim strPage As String = objBrowser.Get("TimesheetApproval.aspx")
        Assert.Equal(2, Regex.Matches(strPage, "value=""rbApproved""").Count)
        Assert.Contains("<td>Web  Tester</td>", strPage)
        Assert.Equal(2, Regex.Matches(objBrowser.PostBack("TimesheetApproval.aspx", "txtSearch", "Tester", "btnSearch", "Search"), "value=""rbApproved""").Count)
        Assert.Contains("08:00", objBrowser.Get(Regex.Match(strPage, "href=""(TimesheetView.aspx[^""]+)""").Groups(1).Value.Replace("&amp;", "&")))
        Assert.Contains("<b>02:09</b>", objBrowser.Get(Regex.Matches(strPage, "href=""(TimesheetView.aspx[^""]+)""")(1).Groups(1).Value.Replace("&amp;", "&")))
        objBrowser.Get("TimesheetApproval.aspx")
        Assert.Contains("(No Timesheet", objBrowser.PostForm("TimesheetApproval.aspx", "Grd$ctl02$Approval", "rbApproved", "Grd$ctl03$Approval", "rbApproved", "btnUpdate", "Update"))
        Assert.Equal(gudSubmitted, New TTS.Timesheets().GetById(objDetail.TimesheetId.ToString).StatusId)
        strPage = objClient.Get("TimesheetApproval.aspx")
        Assert.Contains("TimesheetView.aspx?TimesheetId=" & objDetail.TimesheetId.ToString, strPage)
        Assert.Contains("08:00", objClient.Get(Regex.Match(strPage, "href=""(TimesheetView.aspx[^""]+)""").Groups(1).Value.Replace("&amp;", "&")))
        objClient.Get("TimesheetApproval.aspx")
        strPage = objClient.PostForm("TimesheetApproval.aspx", "Grd$ctl02$Approval", "rbRejected", "Grd$ctl02$txtApprovalComment", "Wrong task", "btnUpdate", "Update")
        Assert.Equal(New Guid("8acad98c-b189-40fc-9448-625495d14b75"), New TTS.Timesheets().GetById(objDetail.TimesheetId.ToString).StatusId)
        objBrowser.Get("Timesheet.aspx")
        strPage = objBrowser.PostForm("Timesheet.aspx", "btnPeriods", "Periods")
        Dim strPeriod As String = Today.AddDays(-14 - (Today.DayOfWeek + 6) Mod 7).ToString("MMM dd, yyyy") & " - "
        Assert.Single(Regex.Matches(strPage, strPeriod))
        Assert.Matches(strPeriod & "[^<]*</td><td>10.15</td><td>Rejected</td><td>\w{3} \d\d, \d{4}</td><td>\w{3} \d\d, \d{4}</td>", strPage)
    End Sub

    ' Job: a submitted week (three weeks back): the periods list, the audit trail with its PDF, the print page (names as text).
    <Fact>
    Public Sub ReviewAuditAndPrintMyTimesheets()
        Dim colTasks As ArrayList = MakeTasks(objMine, "R" & DateTime.Now.Ticks Mod 100000)
        Dim bytImage As Byte() = Convert.FromBase64String("R0lGODlhAQABAIAAAP///wAAACwAAAAAAQABAAACAkQBADs=")
        Dim objPreferences As TTS.GeneralPreferences = New TTS.GeneralPreferencess().GetById(objMine.AccountId.ToString)
        objPreferences.Logo = bytImage
        Call New TTS.GeneralPreferencess().Save(objPreferences, False, True)
        Call New TTS.EmployeePics().Save(New TTS.EmployeePic With {.EmployeeId = objMine.EmployeeId, .AccountId = objMine.AccountId, .Signature = bytImage}, False)
        Dim objBrowser As Browser = LogIn(objMine)
        Dim strTimesheetId As String = Detail(FillWeek(objBrowser, 3, colTasks, True), 2).TimesheetId.ToString
        Dim strPage As String = objBrowser.PostForm("Timesheet.aspx", "btnPeriods", "Periods")
        Assert.Matches(Today.AddDays(-21 - (Today.DayOfWeek + 6) Mod 7).ToString("MMM dd, yyyy") & " - [^<]*</td><td>12.50</td><td>Submitted</td>", strPage)
        Assert.Contains("""" & Today.AddDays(-21 - (Today.DayOfWeek + 6) Mod 7).ToString("MMM dd, yyyy") & " - ", objBrowser.PostForm("TimesheetDetail.aspx", "btnCSV.x", "1", "btnCSV.y", "1"))
        objBrowser.Get("TimesheetDetail.aspx")
        Assert.EndsWith("%%EOF", objBrowser.PostForm("TimesheetDetail.aspx", "btnPDF.x", "1", "btnPDF.y", "1").TrimEnd())
        ' Edit on its row of the periods list opens that timesheet.
        strPage = objBrowser.Get("TimesheetDetail.aspx")
        objBrowser.PostForm("TimesheetDetail.aspx", "__EVENTTARGET", "Grd", "__EVENTARGUMENT", Regex.Match(strPage, Today.AddDays(-21 - (Today.DayOfWeek + 6) Mod 7).ToString("MMM dd, yyyy") & " - .*?&#39;(Select\$\d+)&#39;", RegexOptions.Singleline).Groups(1).Value)
        Assert.EndsWith("/Timesheet.aspx?TimesheetId=" & strTimesheetId, objBrowser.strLastUrl)
        objBrowser.Get("Timesheet.aspx?TimesheetId=" & strTimesheetId)
        strPage = objBrowser.PostForm("Timesheet.aspx", "btnAudit", "Audit")
        Assert.Contains("TimesheetAduit.aspx?TimesheetId=" & strTimesheetId, objBrowser.strLastUrl)
        Assert.Contains("Submitted", strPage)
        ' the audit date (Mon dd, yyyy) keeps its comma inside a quoted CSV field; a search with brackets or an
        ' asterisk is a plain search; the PDF ends with the PDF's own end, nothing written after it.
        Dim strAuditUrl As String = objBrowser.strLastUrl.Replace(SiteFixture.strBase, "")
        Assert.Matches("\r\n""\w{3} \d\d, \d{4}"",""", objBrowser.PostForm(strAuditUrl, "btnCSV.x", "1", "btnCSV.y", "1"))
        objBrowser.Get(strAuditUrl)
        Assert.Contains("id=""txtSearch""", objBrowser.PostForm(strAuditUrl, "txtSearch", "[Status*]", "btnSearch", "Search"))
        Assert.Contains("id=""txtSearchDetail""", objBrowser.PostForm(strAuditUrl, "txtSearchDetail", "[Task*]", "btnSearchDetail", "Search"))
        Assert.StartsWith("%PDF", objBrowser.PostForm(objBrowser.strLastUrl.Replace(SiteFixture.strBase, ""), "btnPDFDetail.x", "1", "btnPDFDetail.y", "1"))
        Assert.EndsWith("%%EOF" & vbLf, objBrowser.strPage)
        Dim objProject As TTS.Project = CType(colTasks(0), TTS.Task).Project() : objProject.ProjectName = "Project <b>"
        Call New TTS.Projects().Save(objProject, False, True)
        objBrowser.Get("Timesheet.aspx?TimesheetId=" & strTimesheetId)
        strPage = objBrowser.PostForm("Timesheet.aspx", "btnPrint", "Print")
        Assert.Contains("TimesheetPrint.aspx", objBrowser.strLastUrl)
        Assert.Contains("12.50", strPage)
        Assert.Contains("<b>04:30</b>", strPage)
        Assert.Contains(">12:30</span>", strPage)
        Assert.Contains(">Project &lt;b&gt;<", strPage)
        For Each strHandler As String In {"ShowCompanyLogo", "GetElectronicSignature"}
            Assert.Contains(strHandler & ".ashx?ID=", strPage)
            Assert.StartsWith("GIF89a", objBrowser.Get(Regex.Match(strPage, "src=""(" & strHandler & ".ashx\?ID=[^""]+)""").Groups(1).Value))
        Next
        ' a day with only minutes keeps its column in the print
        FillWeek(objBrowser, 4, colTasks, False, "00:30", "08:30")
        Assert.Contains("<b>00:30</b>", objBrowser.PostForm("Timesheet.aspx", "btnPrint", "Print"))
    End Sub

    ' Rule: a timesheet of another account, opened by its id (or its row with a timesheet of one's own), is refused on each
    ' page, to an employee and to a client employee, and none of it shown.
    <Fact>
    Public Sub OtherAccountsTimesheetIsRefused()
        Dim objOther As TTS.Employee = objSite.MakeAccount(), strOther As String = "Other" & DateTime.Now.Ticks
        objOther.FirstName = strOther
        Call New TTS.Employees().Save(objOther, False, True)
        Dim objDetail As TTS.TimesheetDetail = Detail(FillWeek(LogIn(objOther), 5, MakeTasks(objOther, "X" & DateTime.Now.Ticks Mod 100000), False, "03:17", "11:17"), 3)
        Dim objBrowser As Browser = LogIn(objMine)
        Dim strMine As String = Detail(FillWeek(objBrowser, 5, MakeTasks(objMine, "Y" & DateTime.Now.Ticks Mod 100000), False), 2).TimesheetId.ToString
        Dim objClientEmployee As TTS.ClientEmployee = Nothing
        MakeApproval(objClientEmployee)
        Dim objClient As New Browser()
        objClient.Get("TestSession.ashx?ClientEmployeeId=" & objClientEmployee.ClientEmployeeId.ToString)
        Dim strId As String = "TimesheetId=" & objDetail.TimesheetId.ToString, strRow As String = "&TimesheetDetailId=" & objDetail.TimesheetDetailId.ToString
        For Each strPage As String In {objBrowser.Get("Timesheet.aspx?" & strId), objBrowser.Get("TimesheetDaily.aspx?" & strId), objBrowser.Get("TimesheetAduit.aspx?" & strId),
                                       objBrowser.Get("TimesheetView.aspx?" & strId & strRow), objClient.Get("TimesheetView.aspx?" & strId & strRow), objBrowser.Get("TimesheetView.aspx?TimesheetId=" & strMine & strRow)}
            Assert.Contains("You are not authorized to view this page.", strPage)
            Assert.DoesNotContain(strOther, strPage) : Assert.DoesNotContain("3:17", strPage) : Assert.DoesNotContain(objDetail.Timesheet().StartDate.ToString("M/d/yyyy"), strPage)
        Next
    End Sub

    ' The saved detail of grid row n (Grd_ctl0n) of the page.
    Private Function Detail(ByVal strPage As String, ByVal intRow As Integer) As TTS.TimesheetDetail
        Return New TTS.TimesheetDetails().GetById(Regex.Match(strPage, "<span id=""Grd_ctl0" & intRow & "_LabTimesheetDetailId""[^>]*>([^<]+)<").Groups(1).Value)
    End Function
End Class
