<Collection("site")>
Public Class ExpenseTimeOffJobsTests
    Private Shared ReadOnly gudActive As New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968"), gudApproved As New Guid("0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36")

    Private Shared objMine, objOther As TTS.Employee

    ' An account of these tests' own (SiteFixture.MakeAccount), so other classes' data stays out; objOther: a second account.
    Public Sub New(ByVal objSite As SiteFixture)
        If objMine Is Nothing Then objMine = objSite.MakeAccount()
        If objOther Is Nothing Then objOther = objSite.MakeAccount()
    End Sub

    Private ReadOnly Property strEmployeeId As String
        Get
            Return objMine.EmployeeId.ToString()
        End Get
    End Property

    Private Function SignIn(Optional ByVal strId As String = Nothing) As Browser
        SignIn = New Browser()
        SignIn.Get("TestSession.ashx?EmployeeId=" & If(strId, strEmployeeId))
    End Function

    ' An expense approval chain as an administrator makes it (Approval, ApprovalDetial): 1 this employee, 2 the client employee.
    Private Function MakeApproval(ByVal gudClientEmployeeId As Guid) As Guid
        Dim objApproval As New TTS.Approval With {.ApprovalId = Guid.NewGuid(), .Name = "Chain", .StatusId = gudActive, .AccountId = objMine.AccountId}
        Call New TTS.Approvals().Save(objApproval, False, True)
        For i As Integer = 1 To 2
            Call New TTS.ApprovalDetials().Save(New TTS.ApprovalDetial With {.ApprovalDetialId = Guid.NewGuid(), .ApprovalId = objApproval.ApprovalId, .SequenceOrder = i,
                .ApprovalTypeId = New Guid(If(i = 1, "9d0d9ba4-a49d-4c53-89a9-d3df4137a3d3", "2fc7a72f-3c2e-4839-94b4-a9852bbbe776")),
                .ApprovalBySpecficEmployee = If(i = 1, objMine.EmployeeId, Guid.Empty), .ApprovalbyClientEmployee = If(i = 1, Guid.Empty, gudClientEmployeeId), .StatusId = gudActive, .AccountId = objMine.AccountId}, False, True)
        Next
        Return objApproval.ApprovalId
    End Function

    ' A client with one client employee and a project whose expenses that chain approves, made through 005's classes.
    Private Function MakeProject(ByRef objClientEmployee As TTS.ClientEmployee) As TTS.Project
        Dim gudAccountId As Guid = objMine.AccountId
        Dim objClient As New TTS.Client With {.ClientId = Guid.NewGuid(), .ClientName = "Client" & DateTime.Now.Ticks, .StatusId = gudActive, .AccountId = gudAccountId}
        Call New TTS.Clients().Save(objClient, False, True)
        objClientEmployee = New TTS.ClientEmployee With {.ClientEmployeeId = Guid.NewGuid(), .FirstName = "Clara", .ClientId = objClient.ClientId, .TimesZoneId = objMine.TimezoneId, .LoginId = "ce" & DateTime.Now.Ticks & "@example.test", .StatusId = gudActive, .AccountId = gudAccountId}
        Call New TTS.ClientEmployees().Save(objClientEmployee, False, True)
        Call New TTS.ClientEmployeeRoles().Save(New TTS.ClientEmployeeRole With {.ClientEmployeeRoleId = Guid.NewGuid(), .ClientEmployeeId = objClientEmployee.ClientEmployeeId, .RoleId = New Guid("aaa2552d-ac40-45a1-be0c-0a4afec8ceda"), .AccountId = gudAccountId}, False, True)
        Dim objProject As New TTS.Project With {.ProjectId = Guid.NewGuid(), .ID = 1, .ClientId = objClient.ClientId, .ProjectCode = "P1", .ProjectName = "Project" & DateTime.Now.Ticks, .StartDate = Today, .DueDate = Today.AddYears(1),
            .ProjectManagerId = objMine.EmployeeId, .TeamLeadId = objMine.EmployeeId, .ExpenseApprovalTypeId = MakeApproval(objClientEmployee.ClientEmployeeId), .StatusId = gudActive, .AccountId = gudAccountId}
        Call New TTS.Projects().Save(objProject, False, True)
        Return objProject
    End Function

    ' Approves (rbApproved) or rejects (rbRejected) every row of an approval page's grid (or the first row after strRow), then Update.
    Private Shared Function Decide(ByVal objBrowser As Browser, ByVal strUrl As String, ByVal strChoice As String, Optional ByVal strComment As String = "ok", Optional ByVal strRow As String = "") As String
        Dim lstFields As New List(Of String)
        For Each objMatch As Match In Regex.Matches(objBrowser.strPage, If(strRow = "", "", strRow & "[\s\S]*?") & "name=""(Grd\$ctl\d+\$)Approval"" value=""rbApproved""")
            lstFields.AddRange({objMatch.Groups(1).Value & "Approval", strChoice, objMatch.Groups(1).Value & "txtApprovalComment", strComment})
        Next
        Assert.NotEmpty(lstFields)
        lstFields.AddRange({"btnUpdate", "Update"})
        Return objBrowser.PostBack(strUrl, lstFields.ToArray())
    End Function

    Private Shared Function FieldValue(ByVal strPage As String, ByVal strName As String) As String
        Return Regex.Match(strPage, "value=""([^""]*)"" name=""" & strName & """").Groups(1).Value
    End Function

    Private Shared Function OptionValue(ByVal strPage As String, ByVal strSelect As String, ByVal strText As String) As String
        Return Regex.Match(strPage, "name=""" & strSelect & """[\s\S]*?<option[^>]*value=""([^""]+)"">" & strText & "<").Groups(1).Value
    End Function

    ' Job: an expense sheet with two lines (taxi; hotel, taxed with VAT 15 % once the administrator gave the Hotel
    ' type that tax code on ExpenseType), a line refused for the taxi's ID between them, an attachment on the
    ' first line, then submitted. The sheet total is the lines' net amounts. Returns the sheet.
    Private Function EnterAndSubmitSheet(ByVal objBrowser As Browser, ByVal objProject As TTS.Project) As TTS.AccountExpense
        Dim strSheet As String = "Trip" & DateTime.Now.Ticks
        Dim strPage As String = objBrowser.Get("ExpenseType.aspx")
        objBrowser.PostForm("ExpenseType.aspx", "__EVENTTARGET", "Grd", "__EVENTARGUMENT", Regex.Match(strPage, ">Hotel</td>[\s\S]*?(Select\$\d+)").Groups(1).Value)
        objBrowser.PostForm("ExpenseType.aspx", "ddTaxCode", OptionValue(objBrowser.strPage, "ddTaxCode", "VAT"), "imgupdate", "Update")
        objBrowser.Get("AccountExpenseDetail.aspx")
        objBrowser.PostBack("AccountExpenseDetail.aspx", "txtDescriptionExpense", strSheet, "txtExpenseDate", "12/01/2026", "ddEmployee", strEmployeeId, "btnAdd", "Add New")
        Dim intTaxiId As Integer = CInt(FieldValue(objBrowser.strPage, "txtID"))
        For Each strLine As String In {"Taxi|10.50|btnSaveMore|" & intTaxiId, "Hotel|5|btnSaveMore|" & intTaxiId, "Hotel|100|imgSave|" & intTaxiId + 1}
            Dim arLine As String() = strLine.Split("|"c)
            strPage = objBrowser.PostBack("AccountExpenseDetail.aspx", "txtDescriptionExpense", strSheet, "txtExpenseDate", "12/01/2026", "ddEmployee", strEmployeeId, "ddReimbursementCurrency", objMine.Account.CurrencyId.ToString(),
                "txtID", arLine(3), "ddProject", objProject.ProjectId.ToString(), "ddExpense", OptionValue(objBrowser.strPage, "ddExpense", arLine(0)),
                "txtDescription", arLine(0) & " line", "txtExpenseEntryDate", "12/01/2026", "chkReimburse", "on", "ddCurrency", objMine.Account.CurrencyId.ToString(), "txtAmount", arLine(1), "radStatus", gudActive.ToString(), arLine(2), "Save")
            If arLine(1) = "5" Then
                ' refused for the taxi's ID: the stored total stays the taxi's
                Assert.Contains("ID already exists", strPage)
                Assert.Equal(10.5D, CType(New TTS.AccountExpenses().GetAccountExpenses(True, "", strEmployeeId, strSheet)(0), TTS.AccountExpense).TotalReimbursement)
            End If
        Next
        Assert.Contains("Taxi line", strPage) : Assert.Contains("Hotel line", strPage)
        Assert.Equal("125.50", FieldValue(strPage, "txtTotalReimbursement"))
        Dim objSheet As TTS.AccountExpense = CType(New TTS.AccountExpenses().GetAccountExpenses(True, "", strEmployeeId, strSheet)(0), TTS.AccountExpense)
        Dim strUrl As String = Regex.Match(strPage, "AccountExpenseDetailAttachment.aspx\?AccountExpenseDetailId=[0-9a-f-]+").Value
        objBrowser.Get(strUrl)
        objBrowser.PostBack(strUrl, "btnAdd", "Add New")
        strPage = objBrowser.PostFile(strUrl, "afufile", "receipt.txt", Encoding.UTF8.GetBytes("taxi receipt"), "txtID", "1", "txtComments", "Receipt", "radStatus", gudActive.ToString(), "imgSave", "Save")
        Dim strLink As String = WebUtility.HtmlDecode(Regex.Match(strPage, "href=""(AccountExpenseDetailAttachmentDownload[^""]+)""").Groups(1).Value)
        Assert.Equal("taxi receipt", objBrowser.Get(strLink))
        Assert.DoesNotContain("taxi receipt", New Browser().Get(strLink))
        ' a second attachment (ID 2): its update to the first's ID 1 is refused, to a free ID 3 saved
        objBrowser.PostBack(strUrl, "btnAdd", "Add New")
        strPage = objBrowser.PostFile(strUrl, "afufile", "hotel.txt", Encoding.UTF8.GetBytes("hotel receipt"), "txtID", "2", "txtComments", "Hotel bill", "radStatus", gudActive.ToString(), "imgSave", "Save")
        objBrowser.PostForm(strUrl, "__EVENTTARGET", "Grd", "__EVENTARGUMENT", Regex.Match(strPage, "Hotel bill[\s\S]*?(Select\$\d+)").Groups(1).Value)
        Assert.Contains("ID already exists", objBrowser.PostForm(strUrl, "txtID", "1", "imgupdate", "Update"))
        Assert.Matches("<td>3</td><td><a[^>]*>hotel.txt</a></td><td>Hotel bill", objBrowser.PostForm(strUrl, "txtID", "3", "imgupdate", "Update"))
        strUrl = "AccountExpenseDetail.aspx?AccountExpenseId=" & objSheet.AccountExpenseId.ToString()
        objBrowser.Get(strUrl)
        Assert.Contains("Submitted", objBrowser.PostBack(strUrl, "btnSubmited", "Submit Expense Sheet"))
        objSheet = CType(New TTS.AccountExpenses().GetById(objSheet.AccountExpenseId.ToString()), TTS.AccountExpense)
        Assert.Equal(125.5D, objSheet.TotalReimbursement)
        Assert.Equal(New Guid("12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5"), objSheet.StatusId)
        Return objSheet
    End Function

    <Fact>
    Public Sub ExpenseSheetWithTwoLinesAndAttachmentIsSubmitted()
        Dim objProject As TTS.Project = MakeProject(Nothing)
        Dim objBrowser As Browser = SignIn()
        EnterAndSubmitSheet(objBrowser, objProject)
        ' a draft sheet that the manager gives to another employee while saving a line keeps that employee on a later sheet update
        Dim strOther As String = AddEmployee(objBrowser, "Standard").EmployeeId.ToString()
        Dim strSheet As String = "For" & DateTime.Now.Ticks
        Dim arLine As String() = {"txtDescriptionExpense", strSheet, "txtExpenseDate", "12/01/2026", "ddReimbursementCurrency", objMine.Account.CurrencyId.ToString(), "ddProject", objProject.ProjectId.ToString(),
            "txtDescription", "Taxi line", "txtExpenseEntryDate", "12/01/2026", "ddCurrency", objMine.Account.CurrencyId.ToString(), "txtAmount", "7", "radStatus", gudActive.ToString(), "imgSave", "Save"}
        Dim strUrl As String = "AccountExpenseDetail.aspx"
        For Each strEmployee As String In {strEmployeeId, strOther}
            objBrowser.Get(strUrl)
            objBrowser.PostBack(strUrl, "txtDescriptionExpense", strSheet, "btnAdd", "Add New")
            objBrowser.PostBack(strUrl, arLine.Concat({"ddEmployee", strEmployee, "txtID", FieldValue(objBrowser.strPage, "txtID"), "ddExpense", OptionValue(objBrowser.strPage, "ddExpense", "Taxi")}).ToArray())
            If strEmployee = strEmployeeId Then strUrl &= "?AccountExpenseId=" & CType(New TTS.AccountExpenses().GetAccountExpenses(True, "", strEmployeeId, strSheet)(0), TTS.AccountExpense).AccountExpenseId.ToString()
        Next
        objBrowser.PostForm(strUrl, "btnUpdateExpense", "Update")
        Assert.Equal(New Guid(strOther), CType(New TTS.AccountExpenses().GetAccountExpenses(True, "", "", strSheet)(0), TTS.AccountExpense).EmployeeId)
        Assert.Contains("<option selected=""selected"" value=""" & strOther & """>", objBrowser.Get(strUrl))
    End Sub

    <Fact>
    Public Sub ExpenseSheetIsAuditedPrintedAndApprovedByEmployeeThenClientEmployee()
        Dim objClientEmployee As TTS.ClientEmployee = Nothing
        Dim objBrowser As Browser = SignIn()
        Dim objSheet As TTS.AccountExpense = EnterAndSubmitSheet(objBrowser, MakeProject(objClientEmployee))
        Dim strId As String = objSheet.AccountExpenseId.ToString()
        Assert.Matches("Status\s*</td><td>Not Submitted</td><td>Submitted", objBrowser.Get("AccountExpenseAudit.aspx?AccountExpenseId=" & strId))
        Dim strPage As String = objBrowser.Get("ExpenseSheetPrint.aspx?AccountExpenseId=" & strId)
        Assert.Contains("Total Reimbursement", strPage) : Assert.Contains("Hotel line", strPage)
        Assert.Contains("ExpenseSheetPrint.aspx?AccountExpenseId=" & strId, objBrowser.Get("AccountExpense.aspx"))
        Assert.StartsWith("%PDF", objBrowser.PostBack("AccountExpense.aspx", "btnPDF.x", "1", "btnPDF.y", "1"))
        Assert.EndsWith("%%EOF", objBrowser.strPage.TrimEnd())
        ' step 1: the employee; step 2: the client employee
        Dim objClient As New Browser()
        objClient.Get("TestSession.ashx?ClientEmployeeId=" & objClientEmployee.ClientEmployeeId.ToString())
        ' rule: a decision without a comment is refused
        objBrowser.Get("ExpenseApproval.aspx")
        Assert.Contains("Comment required", Decide(objBrowser, "ExpenseApproval.aspx", "rbApproved", ""))
        Assert.DoesNotContain("Record updated", objBrowser.strPage)
        For Each objApprover As Browser In {objBrowser, objClient}
            objApprover.Get("ExpenseApproval.aspx")
            Assert.Contains("Record updated", Decide(objApprover, "ExpenseApproval.aspx", "rbApproved"))
        Next
        Assert.Equal(gudApproved, CType(New TTS.AccountExpenses().GetById(strId), TTS.AccountExpense).StatusId)
    End Sub

    ' Job: time off requested (Save) and submitted on EmployeeTimeOffEntry by the signed-in employee. Returns the page after Submit.
    Private Function RequestTimeOff(ByVal objBrowser As Browser, ByVal strDescription As String, ByVal strStart As String, ByVal strEnd As String, Optional ByVal strType As String = "Vacation") As String
        objBrowser.Get("EmployeeTimeOffEntry.aspx")
        Dim strPage As String = objBrowser.PostBack("EmployeeTimeOffEntry.aspx", "btnAdd", "Add New")
        objBrowser.PostBack("EmployeeTimeOffEntry.aspx", "ddTimeOffType", OptionValue(strPage, "ddTimeOffType", strType), "txtStartDate", strStart, "txtEndDate", strEnd, "txtDayOff", "2", "txtHoursOff", "16",
            "ddProjectName", Guid.Empty.ToString(), "txtDescription", strDescription, "ddStatus", "35dcbd01-8b93-4cfa-9039-8d38370c869a", "imgSave", "Save")
        Return objBrowser.PostBack("EmployeeTimeOffEntry.aspx", "btnSubmit", "Submit")
    End Function

    Private Function TimeOff(ByVal strDescription As String, Optional ByVal strId As String = Nothing) As TTS.EmployeeTimeOff
        Return CType(New TTS.EmployeeTimeOffs().GetEmployeeTimeOffs(strDescription:=strDescription, gudEmployeeId:=If(strId, strEmployeeId))(0), TTS.EmployeeTimeOff)
    End Function

    ' Job: the administrator adds an employee on Employees.aspx with the account's own time-off approval and the
    ' time-off policy named strPolicy, and gives it the Employee role on EmployeeRoles. Returns the stored employee.
    Private Function AddEmployee(ByVal objBrowser As Browser, ByVal strPolicy As String) As TTS.Employee
        Dim strLogin As String = "t" & DateTime.Now.Ticks & "@example.test"
        objBrowser.Get("Employees.aspx")
        Dim strPage As String = objBrowser.PostForm("Employees.aspx", "btnAdd", "Add New")
        objBrowser.PostForm("Employees.aspx", "txtFirstName", "Tim", "txtLoginId", strLogin, "txtPassword", "pw", "ddTimeOffApproval", OptionValue(strPage, "ddTimeOffApproval", "Specific Employee &gt;&gt; "),
            "ddTimeOffPolicy", OptionValue(strPage, "ddTimeOffPolicy", strPolicy), "imgSave", "Save")
        AddEmployee = CType(New TTS.Employees().GetEmployees(strLoginId:=strLogin)(0), TTS.Employee)
        Dim strUrl As String = "EmployeeRoles.aspx?EmployeeId=" & AddEmployee.EmployeeId.ToString()
        objBrowser.PostForm(strUrl, Regex.Match(objBrowser.Get(strUrl), "<td>Employee</td>.*?name=""([^""]+)""", RegexOptions.Singleline).Groups(1).Value, "on", "imgupdate", "Update")
    End Function

    ' The first employee and an employee added on Employees.aspx: each request waits for the first employee,
    ' the approver of the time-off chain made with the account.
    <Fact>
    Public Sub TimeOffIsRequestedSubmittedAndAudited()
        For Each strId As String In {strEmployeeId, AddEmployee(SignIn(), "Standard").EmployeeId.ToString()}
            Dim objBrowser As Browser = SignIn(strId)
            Dim strDescription As String = "Trip" & DateTime.Now.Ticks
            Assert.Matches(strDescription & "</td><td>Vacation</td><td>16.00</td><td>Dec 21, 2026</td><td>Dec 22, 2026</td><td>Submitted", RequestTimeOff(objBrowser, strDescription, "12/21/2026", "12/22/2026"))
            Dim objTimeOff As TTS.EmployeeTimeOff = TimeOff(strDescription, strId)
            Assert.Single(New TTS.EmployeeTimeOffAprovals().GetEmployeeTimeOffAprovals(gudEmployeeTimeOffId:=objTimeOff.EmployeeTimeOffId.ToString(), gudApprovedById:=strEmployeeId))
            Assert.Matches("Not Submitted</td><td>Submitted", objBrowser.Get("TimeOffAudit.aspx?TimeOffId=" & objTimeOff.EmployeeTimeOffId.ToString()))
            Assert.Contains(strDescription, SignIn().Get("EmployeeTimeOffApproval.aspx"))
        Next
    End Sub

    ' Job: the approver approves one request and rejects another; approval takes the hours from the balance.
    <Fact>
    Public Sub TimeOffIsApprovedAndRejected()
        Dim objBrowser As Browser = SignIn()
        For Each strChoice As String In {"rbApproved", "rbRejected"}
            Dim strDescription As String = strChoice & DateTime.Now.Ticks
            RequestTimeOff(objBrowser, strDescription, "11/02/2026", "11/03/2026")
            Dim objBalance As TTS.EmployeeTimeOffStatus = Balance(TimeOff(strDescription).TimeOffTypeId)
            objBrowser.Get(WebUtility.HtmlDecode(Regex.Match(objBrowser.Get("EmployeeTimeOffApproval.aspx"), strDescription & "[\s\S]*?href=""(EmployeeTimeOffEntry.aspx\?[^""]+)""").Groups(1).Value))
            Assert.Equal(strDescription, FieldValue(objBrowser.strPage, "txtDescription"))
            objBrowser.Get("EmployeeTimeOffApproval.aspx")
            Assert.Contains("Record updated", Decide(objBrowser, "EmployeeTimeOffApproval.aspx", strChoice, strRow:=strDescription))
            Dim objTimeOff As TTS.EmployeeTimeOff = TimeOff(strDescription)
            Assert.Equal(If(strChoice = "rbApproved", gudApproved, New Guid("8acad98c-b189-40fc-9448-625495d14b75")), objTimeOff.StatusId)
            Assert.Equal(objBalance.Consumed + If(strChoice = "rbApproved", 16, 0), Balance(objTimeOff.TimeOffTypeId).Consumed)
        Next
        ' sick leave needs no request: approved on Save, its hours taken from the balance once, Submit taking none
        Dim strSick As String = "Sick" & DateTime.Now.Ticks
        Dim objSickBalance As TTS.EmployeeTimeOffStatus = Balance(New Guid(OptionValue(objBrowser.Get("EmployeeTimeOffEntry.aspx"), "ddTimeOffType", "Sick Leave")))
        RequestTimeOff(objBrowser, strSick, "11/09/2026", "11/10/2026", "Sick Leave")
        Assert.Equal(objSickBalance.Consumed + 16, Balance(TimeOff(strSick).TimeOffTypeId).Consumed)
    End Sub

    Private Function Balance(ByVal gudTimeOffTypeId As Guid) As TTS.EmployeeTimeOffStatus
        Return CType(New TTS.EmployeeTimeOffStatuss().GetEmployeeTimeOffStatuss(True, "", strEmployeeId, gudTimeOffTypeId.ToString())(0), TTS.EmployeeTimeOffStatus)
    End Function

    ' Rule: an end date before the start date is flagged by the page's validator (a browser stops the post there).
    <Fact>
    Public Sub TimeOffEndingBeforeItStartsIsFlagged()
        Dim objBrowser As Browser = SignIn()
        objBrowser.Get("EmployeeTimeOffEntry.aspx")
        objBrowser.PostBack("EmployeeTimeOffEntry.aspx", "btnAdd", "Add New")
        Assert.Matches("id=""cvToDate""(?![^>]*display:none)[^>]*>End date before start date", objBrowser.PostBack("EmployeeTimeOffEntry.aspx", "txtStartDate", "12/22/2026", "txtEndDate", "12/21/2026", "txtDescription", "Backwards", "imgSave", "Save"))
    End Sub

    ' Job: a time-off policy defined on TimeOffPolicies (a row per time-off type) and given on Employees.aspx to a
    ' new employee and to this one, whose balances are then reset on EmployeeTimeOffStatus: what was available
    ' is carried forward, the policy's earned hours added once, nothing consumed.
    <Fact>
    Public Sub TimeOffPolicyIsDefinedAndBalanceIsCarriedForward()
        Dim objBrowser As Browser = SignIn()
        Dim strPolicy As String = "Policy" & DateTime.Now.Ticks
        objBrowser.Get("TimeOffPolicies.aspx")
        Dim lstFields As New List(Of String)({"txtTimeOffPolicy", strPolicy, "radStatus", gudActive.ToString(), "imgSave", "Save"})
        For Each objMatch As Match In Regex.Matches(objBrowser.PostBack("TimeOffPolicies.aspx", "btnAdd", "Add New"), "name=""(grdTimeOffType\$ctl\d+\$)txtEarnHours""")
            lstFields.AddRange({objMatch.Groups(1).Value & "txtInitialSetToHours", "40", objMatch.Groups(1).Value & "txtEarnHours", "8", objMatch.Groups(1).Value & "txtMaximumAvailableHour", "200", objMatch.Groups(1).Value & "chkStatus", "on"})
        Next
        Assert.Contains(strPolicy, objBrowser.PostBack("TimeOffPolicies.aspx", lstFields.ToArray()))
        Dim objPolicy As TTS.TimeOffPolicy = CType(New TTS.TimeOffPolicys().GetTimeOffPolicys(True, "", strPolicy)(0), TTS.TimeOffPolicy)
        Dim colDetails As ArrayList = New TTS.TimeOffPolicyDetials().GetTimeOffPolicyDetials(True, "", objPolicy.TimeOffPolicyId.ToString())
        Assert.Equal(lstFields.Count \ 8, colDetails.Count)
        Assert.Equal(40D, CType(colDetails(0), TTS.TimeOffPolicyDetial).InitialSetToHours)
        Dim objAdded As TTS.Employee = AddEmployee(objBrowser, strPolicy)
        Assert.Equal(objPolicy.TimeOffPolicyId, objAdded.EmployeeTimeOffPolicyId)
        ' a type made after the policy, in neither the policy nor the balances: Reset passes it by
        Call New TTS.TimeOffTypes().Save(New TTS.TimeOffType With {.TimeOffTypeId = Guid.NewGuid(), .Name = "Study", .StatusId = gudActive, .AccountId = objMine.AccountId}, False, True)
        ' the added employee's status page: the policy's types at their initial hours; Reset adds the earned hours once
        Dim strUrl As String = "EmployeeTimeOffStatus.aspx?EmployeeId=" & objAdded.EmployeeId.ToString()
        Assert.Equal(colDetails.Count, Regex.Matches(objBrowser.Get(strUrl), "<td>[^<]+</td><td>40</td><td>0</td><td>40</td>").Count)
        Assert.Equal(colDetails.Count, Regex.Matches(objBrowser.PostBack(strUrl, "btnResetPolicy", "Reset Policy"), "<td>[^<]+</td><td>48</td><td>0</td><td>48</td><td>40</td>").Count)
        ' a higher maximum on the policy leaves the balance as Reset left it
        Dim strPage As String = objBrowser.Get("TimeOffPolicies.aspx")
        strPage = objBrowser.PostForm("TimeOffPolicies.aspx", "__EVENTTARGET", "Grd", "__EVENTARGUMENT", Regex.Match(strPage, strPolicy & "[\s\S]*?(Select\$\d+)").Groups(1).Value)
        Dim lstChanges As New List(Of String)({"imgupdate", "Update"})
        For Each objMatch As Match In Regex.Matches(strPage, "name=""(grdTimeOffType\$ctl\d+\$txtMaximumAvailableHour)""")
            lstChanges.AddRange({objMatch.Groups(1).Value, "300"})
        Next
        objBrowser.PostForm("TimeOffPolicies.aspx", lstChanges.ToArray())
        Assert.Equal(colDetails.Count, Regex.Matches(objBrowser.Get(strUrl), "<td>[^<]+</td><td>48</td><td>0</td><td>48</td><td>40</td>").Count)
        strPage = objBrowser.Get("Employees.aspx")
        strPage = objBrowser.PostForm("Employees.aspx", "__EVENTTARGET", "Grd", "__EVENTARGUMENT", Regex.Match(strPage, strEmployeeId & "[\s\S]*?(Select\$\d+)").Groups(1).Value)
        Assert.Matches("selected=""selected"" value=""" & objMine.TimeOffApprovalTypeId.ToString() & """>Specific Employee", strPage)
        objBrowser.PostForm("Employees.aspx", "ddTimeOffPolicy", OptionValue(strPage, "ddTimeOffPolicy", strPolicy), "imgupdate", "Update")
        Dim gudVacation As New Guid(OptionValue(objBrowser.Get("EmployeeTimeOffEntry.aspx"), "ddTimeOffType", "Vacation"))
        Dim objBefore As TTS.EmployeeTimeOffStatus = Balance(gudVacation)
        strUrl = "EmployeeTimeOffStatus.aspx?EmployeeId=" & strEmployeeId
        objBrowser.Get(strUrl)
        Dim objCarried As DataTable = New TTS.EmployeeTimeOffCarryFarwords().GetEmployeeTimeOffCarryFarwordDataTable("", strEmployeeId)
        Assert.Contains("Vacation", objBrowser.PostBack(strUrl, "btnResetPolicy", "Reset Policy"))
        Assert.Equal(objCarried.Rows.Count + lstFields.Count \ 8, New TTS.EmployeeTimeOffCarryFarwords().GetEmployeeTimeOffCarryFarwordDataTable("", strEmployeeId).Rows.Count)
        Dim objAfter As TTS.EmployeeTimeOffStatus = Balance(gudVacation)
        Assert.Equal(objBefore.Available, objAfter.CarryForward)
        Assert.Equal(0D, objAfter.Consumed)
        Assert.Equal(objBefore.Available + 8, objAfter.Available)
        Assert.Equal(1, New TTS.EmployeeTimeOffCarryFarwords().GetEmployeeTimeOffCarryFarwordDataTable("", strEmployeeId, #1/1/1900#, gudVacation.ToString(), CInt(objBefore.Available), CInt(objBefore.Available) + 8).Rows.Count)
    End Sub

    ' Rule: an expense sheet (its audit, a line's attachments and an attachment's file) or a time off of another account,
    ' opened by its id, is refused on each page and none of it shown.
    <Fact>
    Public Sub OtherAccountsExpenseSheetAndTimeOffAreRefused()
        Dim strOther As String = "Other" & DateTime.Now.Ticks, gudDraft As New Guid("35dcbd01-8b93-4cfa-9039-8d38370c869a")
        Dim objSheet As New TTS.AccountExpense With {.EmployeeId = objOther.EmployeeId, .Description = strOther, .ExpenseDate = #3/17/2031#,
            .ReimbursementCurrencyId = objOther.Account.CurrencyId, .StatusId = gudDraft, .StatusChangeDate = Now, .CreationDate = Now, .CreatedById = objOther.EmployeeId, .AccountId = objOther.AccountId}
        objSheet = CType(New TTS.AccountExpenses().Save(objSheet, True, True), TTS.AccountExpense)
        Dim objTimeOff As New TTS.EmployeeTimeOff With {.Description = strOther, .StartDate = #3/17/2031#, .EndDate = #3/18/2031#, .EmployeeId = objOther.EmployeeId,
            .StatusId = gudDraft, .StatusChangeDate = Now, .CreationDate = Now, .CreatedById = objOther.EmployeeId, .AccountId = objOther.AccountId}
        objTimeOff = CType(New TTS.EmployeeTimeOffs().Save(objTimeOff, True, True), TTS.EmployeeTimeOff)
        Dim objDetail As New TTS.AccountExpenseDetail With {.AccountExpenseId = objSheet.AccountExpenseId, .Description = strOther, .ExpenseEntryDate = #3/17/2031#, .StatusId = gudDraft, .AccountId = objOther.AccountId}
        objDetail = CType(New TTS.AccountExpenseDetails().Save(objDetail, True, True), TTS.AccountExpenseDetail)
        Dim objAttachment As New TTS.AccountExpenseDetailAttachment With {.AccountExpenseDetailId = objDetail.AccountExpenseDetailId, .FileName = "note.txt", .Comments = strOther, .StatusId = gudDraft, .AccountId = objOther.AccountId}
        objAttachment = CType(New TTS.AccountExpenseDetailAttachments().Save(objAttachment, True, True), TTS.AccountExpenseDetailAttachment)
        Dim strFile As String = objAttachment.AccountExpenseDetailAttachmentId.ToString() & "note.txt"
        Dim strFolder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "BraveTra", "ExpenseAttachment")
        Directory.CreateDirectory(strFolder)
        System.IO.File.WriteAllText(Path.Combine(strFolder, strFile), strOther)
        Dim objBrowser As Browser = SignIn()
        For Each strUrl As String In {"AccountExpenseDetail.aspx?AccountExpenseId=" & objSheet.AccountExpenseId.ToString(), "ExpenseSheetPrint.aspx?AccountExpenseId=" & objSheet.AccountExpenseId.ToString(),
                                       "EmployeeTimeOffEntry.aspx?EmployeeTimeOffId=" & objTimeOff.EmployeeTimeOffId.ToString(), "TimeOffAudit.aspx?TimeOffId=" & objTimeOff.EmployeeTimeOffId.ToString(),
                                       "AccountExpenseAudit.aspx?AccountExpenseId=" & objSheet.AccountExpenseId.ToString(), "AccountExpenseDetailAttachment.aspx?AccountExpenseDetailId=" & objDetail.AccountExpenseDetailId.ToString(),
                                       "AccountExpenseDetailAttachmentDownload.aspx?AccountExpenseDetailId=" & objDetail.AccountExpenseDetailId.ToString() & "&FileName=" & strFile}
            Dim strPage As String = objBrowser.Get(strUrl)
            Assert.Contains("You are not authorized to view this page.", strPage)
            Assert.DoesNotContain(strOther, strPage) : Assert.DoesNotContain("2031", strPage)
        Next
    End Sub
End Class
