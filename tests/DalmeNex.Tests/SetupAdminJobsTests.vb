' Set-up, administration, account and import/export jobs, run over HTTP through the test site.
<Collection("site")>
Public Class SetupAdminJobsTests
    Private Const strActive As String = "ac0122d5-3eb2-4d37-adc4-ec6210805968"
    Private Const strCsv As String = "92ee277e-7818-42e3-8590-9443f3fdfffd"
    Private Const strCsvDepartment As String = "e86f82ea-072d-4138-a16c-0ecf784c891f"
    Private Shared objMine, objOther As TTS.Employee

    ' An account of these tests' own, so that others' data (e.g. project codes that are not
    ' numbers, which the MS Project import's code generation refuses) stays out of these jobs; objOther: a second account.
    Public Sub New(ByVal objSite As SiteFixture)
        If objMine Is Nothing Then objMine = objSite.MakeAccount()
        If objOther Is Nothing Then objOther = objSite.MakeAccount()
    End Sub

    Private ReadOnly Property strAccountId As String
        Get
            Return objMine.AccountId.ToString()
        End Get
    End Property

    Private Function Open(ByVal strPage As String) As Browser
        Dim objBrowser As New Browser()
        objBrowser.Get("TestSession.ashx?EmployeeId=" & objMine.EmployeeId.ToString())
        objBrowser.Get(strPage)
        Return objBrowser
    End Function

    ' Add New, fill the form, Save: the page as it comes back.
    Private Function AddRecord(ByVal strPage As String, ByVal ParamArray arFields As String()) As String
        Dim objBrowser As Browser = Open(strPage)
        objBrowser.PostBack(strPage, "btnAdd", "Add New")
        Return objBrowser.PostBack(strPage, arFields.Concat({"imgSave", "Save"}).ToArray())
    End Function

    Private Shared Function Png() As Byte()
        Using objBitmap As New System.Drawing.Bitmap(8, 8), objStream As New MemoryStream()
            objBitmap.Save(objStream, System.Drawing.Imaging.ImageFormat.Png)
            Return objStream.ToArray()
        End Using
    End Function

    <Fact>
    Public Sub OrganisationAndPreferencesWithLogo()
        Dim objBrowser As Browser = Open("Preference.aspx")
        Dim strPage As String = objBrowser.PostFile("Preference.aspx", "afuLogoPicture", "logo.png", Png())
        strPage = objBrowser.PostFile("Preference.aspx", "x", "none.txt", {}, "txtSessionTimeOut", "45", "btnGeneralPreferences", "Save")
        Assert.Contains("id=""LabGeneralPreferences""", strPage)
        Dim objPreferences As TTS.GeneralPreferences = New TTS.GeneralPreferencess().GetById(strAccountId)
        Assert.Equal(45, CInt(objPreferences.SessionTimeOut))
        Assert.NotEmpty(objPreferences.Logo)
        Assert.Contains("<td>Sales</td>", AddRecord("Department.aspx", "txtID", "7", "txtCode", "SL", "txtName", "Sales", "radStatus", strActive))
        Assert.Contains("<td>Paris</td>", AddRecord("Location.aspx", "txtID", "7", "txtName", "Paris", "radStatus", strActive))
        ' the PDF export begins with the PDF header, no byte order mark before it
        Assert.StartsWith("%PDF-", Open("Location.aspx").PostBack("Location.aspx", "btnPDF.x", "1", "btnPDF.y", "1"))
        Assert.Equal(1, New TTS.Departments().GetDepartmentDataTable(strName:="Sales", gudAccountId:=strAccountId).Rows.Count)
    End Sub

    <Fact>
    Public Sub DepartmentExportsPdf()
        Dim objBrowser As Browser = Open("Department.aspx")
        ' the page writes a UTF-16 byte order mark before the PDF, so the reader took it for text
        Assert.Contains("%PDF-", Encoding.ASCII.GetString(Encoding.Unicode.GetBytes(objBrowser.PostBack("Department.aspx", "btnPDF.x", "1", "btnPDF.y", "1"))))
    End Sub

    <Fact>
    Public Sub HolidaysOfAHolidayType()
        Dim objBrowser As Browser = Open("Holidaytype.aspx")
        Dim strHolidayTypeId As String = Regex.Match(objBrowser.strPage, "Holiday.aspx\?HolidayTypeId=([0-9a-f-]+)").Groups(1).Value
        Dim strUrl As String = "Holiday.aspx?HolidayTypeId=" & strHolidayTypeId
        Assert.Contains("Dec 24, 2026", AddRecord(strUrl, "txtDate", "12/24/2026", "txtDescription", "Christmas Eve"))
        Assert.Single(New TTS.Holidays().GetHolidays(strDescription:="Christmas Eve", gudAccountId:=strAccountId))
        ' the CSV export quotes the date, which holds a comma
        Assert.Contains("""Christmas Eve"",""Dec 24, 2026""", Open(strUrl).PostBack(strUrl, "btnCSV.x", "1", "btnCSV.y", "1"))
        ' the same date again: the page says so and stores nothing
        Assert.Matches("<span id=""labDataExits""[^>]*>", AddRecord(strUrl, "txtDate", "12/24/2026", "txtDescription", "Again"))
        Assert.Empty(New TTS.Holidays().GetHolidays(strDescription:="Again", gudAccountId:=strAccountId))
    End Sub

    <Fact>
    Public Sub ApprovalWorkflowRefusesARepeatedStep()
        Dim intSteps As Integer = New TTS.ApprovalDetials().GetApprovalDetials(gudAccountId:=strAccountId).Count
        Dim objBrowser As Browser = Open("Approval.aspx")
        objBrowser.PostBack("Approval.aspx", "btnAdd", "Add New")
        objBrowser.PostBack("ApprovalDetial.aspx", "ddApprovalType", "b626ac64-a426-47b6-b119-b73d3a57c36d", "txtSequenceOrder", "1", "imgSave", "Save")
        objBrowser.PostBack("ApprovalDetial.aspx", "ddApprovalType", "85d172c0-6afc-4f13-bae7-740c6be51f18", "txtSequenceOrder", "2", "imgSave", "Save")
        Assert.Contains("<td>Project Manager</td>", objBrowser.strPage)
        Dim strPage As String = objBrowser.PostBack("ApprovalDetial.aspx", "ddApprovalType", "b626ac64-a426-47b6-b119-b73d3a57c36d", "txtSequenceOrder", "3", "imgSave", "Save")
        Assert.Contains("This approval type is already in the list", strPage)
        Assert.Equal(intSteps + 2, New TTS.ApprovalDetials().GetApprovalDetials(gudAccountId:=strAccountId).Count)
        ' Update Approval on a new approval, clicked twice, makes one approval
        Dim intApprovals As Integer = New TTS.Approvals().GetApprovals(gudAccountId:=strAccountId).Count
        objBrowser = Open("ApprovalDetial.aspx")
        objBrowser.PostBack("ApprovalDetial.aspx", "txtName", "Twice", "btnUpdateApproval", "Update Approval")
        objBrowser.PostBack("ApprovalDetial.aspx", "txtName", "Twice", "btnUpdateApproval", "Update Approval")
        Assert.Equal(intApprovals + 1, New TTS.Approvals().GetApprovals(gudAccountId:=strAccountId).Count)
    End Sub

    ' Rule: a holiday type, an approval or a client of another account, opened by its id, is refused on each page and none of it shown.
    <Fact>
    Public Sub OtherAccountsHolidayTypeApprovalAndClientAreRefused()
        Dim strOther As String = "Other" & DateTime.Now.Ticks
        Dim objHolidayType As New TTS.HolidayType With {.HolidayTypeId = Guid.NewGuid(), .Name = strOther, .StatusId = New Guid(strActive), .AccountId = objOther.AccountId}
        Call New TTS.HolidayTypes().Save(objHolidayType, False, True)
        Dim objApproval As New TTS.Approval With {.ApprovalId = Guid.NewGuid(), .Name = strOther, .StatusId = New Guid(strActive), .AccountId = objOther.AccountId}
        Call New TTS.Approvals().Save(objApproval, False, True)
        Dim objClient As New TTS.Client With {.ClientId = Guid.NewGuid(), .ClientName = strOther, .StatusId = New Guid(strActive), .AccountId = objOther.AccountId}
        Call New TTS.Clients().Save(objClient, False, True)
        For Each strUrl As String In {"Holiday.aspx?HolidayTypeId=" & objHolidayType.HolidayTypeId.ToString(), "ApprovalDetial.aspx?ApprovalId=" & objApproval.ApprovalId.ToString(),
                                       "ClientContact.aspx?ClientId=" & objClient.ClientId.ToString(), "ClientDepartment.aspx?ClientId=" & objClient.ClientId.ToString()}
            Dim strPage As String = Open(strUrl).strPage
            Assert.Contains("You are not authorized to view this page.", strPage)
            Assert.DoesNotContain(strOther, strPage)
        Next
    End Sub

    <Fact>
    Public Sub TimesheetListsAndProjectLists()
        Assert.Contains("<td>Onsite</td>", AddRecord("WorkingType.aspx", "txtID", "9", "txtCode", "ON", "txtName", "Onsite", "txtSortOrder", "1", "radStatus", strActive))
        Assert.Contains("<td>Operations</td>", AddRecord("CostCenter.aspx", "txtID", "9", "txtCode", "OP", "txtName", "Operations", "txtSortOrder", "1", "radStatus", strActive))
        ' exports: the PDF ends at its %%EOF, and a name with a comma stays one quoted CSV field
        Assert.Contains("<td>Ops, North</td>", AddRecord("CostCenter.aspx", "txtID", "10", "txtCode", "ON", "txtName", "Ops, North", "radStatus", strActive))
        Assert.EndsWith("%%EOF", Open("CostCenter.aspx").PostBack("CostCenter.aspx", "btnPDF.x", "1", "btnPDF.y", "1").TrimEnd())
        Assert.Contains(",ON,""Ops, North"",", Open("CostCenter.aspx").PostBack("CostCenter.aspx", "btnCSV.x", "1", "btnCSV.y", "1"))
        Assert.Contains("<td>Fixed price</td>", AddRecord("ProjectType.aspx", "txtID", "9", "txtName", "Fixed price", "radStatus", strActive))
        ' a search of the project roles lists the match
        Assert.Contains("<td>Administrator</td>", Open("ProjectRole.aspx").PostBack("ProjectRole.aspx", "txtSearch", "Administrator", "btnSearch", "Search"))
        Assert.Contains("<td>Top urgent</td>", AddRecord("Priority.aspx", "txtID", "9", "txtName", "Top urgent", "txtPriorityOrder", "1", "radStatus", strActive))
        Assert.Equal(1, New TTS.Prioritys().GetPriorityDataTable(strName:="Top urgent", gudAccountId:=strAccountId).Rows.Count)
        ' a period type's initial day (Mon dd, yyyy) keeps its comma inside a quoted CSV field; the PDF ends with its own end.
        Call New TTS.TimesheetPeriodTypes().Save(New TTS.TimesheetPeriodType With {.TimesheetPeriodTypeId = Guid.NewGuid(), .Name = "Fortnight", .InitialDayPeriod = #3/3/2025#, .InitialDayMonth = #1/1/1900#, .StatusId = New Guid(strActive), .StatusChangeDate = Now, .CreationDate = Now, .ModificationDate = Now, .AccountId = objMine.AccountId}, False, True)
        Dim objBrowser As Browser = Open("TimesheetPeriodType.aspx")
        Assert.Contains(vbCrLf & """Fortnight"",""Mar 03, 2025"",", objBrowser.PostForm("TimesheetPeriodType.aspx", "btnCSV.x", "1", "btnCSV.y", "1"))
        objBrowser = Open("TimesheetPeriodType.aspx")
        Assert.EndsWith("%%EOF" & vbLf, objBrowser.PostForm("TimesheetPeriodType.aspx", "btnPDF.x", "1", "btnPDF.y", "1"))
        ' the PDF exports end with the PDF trailer, nothing after it
        Assert.Matches("%%EOF\s*$", Open("Priority.aspx").PostBack("Priority.aspx", "btnPDF.x", "1", "btnPDF.y", "1"))
        Assert.Matches("%%EOF\s*$", Open("WorkingType.aspx").PostBack("WorkingType.aspx", "btnPDF.x", "1", "btnPDF.y", "1"))
        ' a search text with an asterisk is matched as it is
        Assert.DoesNotContain("<td>Top urgent</td>", Open("Priority.aspx").PostBack("Priority.aspx", "txtSearch", "Top*urgent", "btnSearch", "Search"))
    End Sub

    <Fact>
    Public Sub BillingExpensesAndTaxes()
        Assert.Contains("<td>Sales tax 9</td>", AddRecord("TaxCode.aspx", "txtID", "9", "txtName", "Sales tax 9", "txtFormula", "20", "ddTaxZone", "d9e6c1f5-f3b3-438a-a2a6-695805d08856", "radStatus", strActive))
        Assert.Contains("<td>Taxi</td>", AddRecord("Expense.aspx", "txtID", "9", "txtName", "Taxi", "ddExpenseType", "417a1cd3-0af8-4944-8341-1eb34e5f75a8", "txtDefaultExpenseRate", "12.5", "radStatus", strActive))
        Assert.Contains("<td>Cheque</td>", AddRecord("PaymentMethod.aspx", "txtID", "9", "txtName", "Cheque", "radStatus", strActive))
        ' a new account has the Others expense, of the Others type
        Assert.Contains("<td>9</td><td>Others</td><td>Others</td>", Open("Expense.aspx").PostBack("Expense.aspx", "txtSearch", "Others", "btnSearch", "Search"))
        Assert.Equal(1, New TTS.TaxCodes().GetTaxCodeDataTable(strName:="Sales tax 9", gudAccountId:=strAccountId).Rows.Count)
        ' a required field left empty is refused in the browser by its validator
        Assert.Contains("id=""rfvName""", Open("TaxCode.aspx").PostBack("TaxCode.aspx", "btnAdd", "Add New"))
    End Sub

    <Fact>
    Public Sub EmailSetUpAndNotificationLandsInPickupFolder()
        Dim objBrowser As Browser = Open("EmailServerInfo.aspx")
        Assert.Contains("Record updated", objBrowser.PostBack("EmailServerInfo.aspx", "txtSMTPServerName", "127.0.0.1", "txtAdministratorEmailAddress", "admin@localhost", "txtRequestMailTo", "admin@localhost", "chkAllowEmail", "on", "txtSMTPPort", "25", "imgupdate", "Update"))
        Dim strFolder As String = "/tmp/DalmeNex/mail"
        Dim intBefore As Integer = Directory.GetFiles(strFolder).Length
        Dim objMessage As New TTS.OutgoingMessage
        objMessage.EmailTemplateId = New Guid("68da25e7-d620-4086-abca-5353bbf02fe2")
        objMessage.RecipientId = objMine.EmployeeId
        objMessage.RecipientTypeId = New Guid("fdfc3c2d-4923-4502-91c4-e0a70b78ffae")
        objMessage.SendTime = Now
        objMessage.ParameterString = "<Parameter><Name>Lead</Name><TaskName>Move desks</TaskName><ProjectName>Office</ProjectName></Parameter>"
        TTS.eLib.Process(objMessage, strAccountId)
        For i As Integer = 1 To 40
            If Directory.GetFiles(strFolder).Length > intBefore Then Exit For
            Threading.Thread.Sleep(250)
        Next
        Assert.Contains(Directory.GetFiles(strFolder).Select(Function(f) System.IO.File.ReadAllText(f)), Function(s) s.Contains(objMine.LoginId))
    End Sub

    <Fact>
    Public Sub SeededTemplateIsUpdated()
        ' a template row as the database script seeds it (dates from GETDATE()): Update stores it
        Dim strId As String = "8d7249ca-24a2-45f6-ae91-d81e1d0deb6c"
        Dim strUrl As String = "EmailNotificationTemplate.aspx?EmailNotificationId=" & strId
        Assert.Contains("Record updated", Open(strUrl).PostBack(strUrl, "txtSubject", "Time off rejected", "txtBody", "Dear /*EmployeeFirstName*/, your time off was rejected.", "imgupdate", "Update"))
        Assert.Equal("Time off rejected", CType(New TTS.EmailNotificationTemplates().GetById(strId), TTS.EmailNotificationTemplate).Subject)
    End Sub

    <Fact>
    Public Sub AdministerMenusAndPasswords()
        Dim strPage As String = AddRecord("MenuGroup.aspx", "txtName", "Tools", "txtDescription", "Tools menu", "txtSequenceOrder", "99")
        Dim strGroupId As String = Regex.Match(strPage, "<td>Tools</td>.*?MenuItem.aspx\?MenuGroupId=([0-9a-f-]+)", RegexOptions.Singleline).Groups(1).Value
        Assert.Contains("<td>Tool box</td>", AddRecord("MenuItem.aspx?MenuGroupId=" & strGroupId, "txtName", "Tool box", "txtDescription", "d", "txtSequenceOrder", "1"))
        Dim objBrowser As Browser = Open("MenuItem.aspx")
        Assert.Contains("No access", objBrowser.strPage)
        Dim strType As String = "Type" & DateTime.Now.Ticks
        Assert.Contains("<td>" & strType & "</td>", AddRecord("AccountType.aspx", "txtName", strType))
        objBrowser = Open("AccountType.aspx")
        objBrowser.PostForm("AccountType.aspx", "txtSearch", strType, "btnSearch", "Search")
        objBrowser.PostForm("AccountType.aspx", "__EVENTTARGET", "Grd", "__EVENTARGUMENT", "Select$0")
        Assert.DoesNotContain("<td>" & strType & "</td>", objBrowser.PostForm("AccountType.aspx", "imgDelete", "Delete"))
        Assert.Empty(New TTS.AccountTypes().GetAccountTypes(strName:=strType))
        strPage = Open("ReSetEmployeePassword.aspx").PostBack("ReSetEmployeePassword.aspx", "ddEmployee", objMine.EmployeeId.ToString(), "TxtNewPassword", "secret", "TxtConfirmNewPassword", "secret", "imgupdate", "Update")
        Assert.Contains("password has been successfully changed", strPage)
        Dim objEmployee As TTS.Employee = New TTS.Employees().GetById(objMine.EmployeeId.ToString())
        Assert.Equal("secret", New Encryption.RijndaelEnhancedEncryptionForPassword().PerformDecryption(objEmployee.Password))
        ' a confirmation that differs is refused and the password stays
        strPage = Open("ReSetEmployeePassword.aspx").PostBack("ReSetEmployeePassword.aspx", "ddEmployee", objMine.EmployeeId.ToString(), "TxtNewPassword", "secret2", "TxtConfirmNewPassword", "secret3", "imgupdate", "Update")
        Assert.DoesNotContain("password has been successfully changed", strPage)
        objEmployee = New TTS.Employees().GetById(objMine.EmployeeId.ToString())
        Assert.Equal("secret", New Encryption.RijndaelEnhancedEncryptionForPassword().PerformDecryption(objEmployee.Password))
    End Sub

    <Fact>
    Public Sub LicenceRenewalIsRefused()
        Dim objAccounts As New TTS.Accounts
        Dim objAccount As TTS.Account = objAccounts.GetById(strAccountId)
        Dim strPage As String = Open("Account.aspx").PostBack("Account.aspx", "txtActivationKey", "KEY-1234-5678", "btnUpdate", "Update")
        Assert.Contains("Invalid Activation Key", strPage)
        Assert.Equal(objAccount.ExpiryDate, CType(objAccounts.GetById(strAccountId), TTS.Account).ExpiryDate)
    End Sub

    <Fact>
    Public Sub CsvExportImportRoundTrip()
        AddRecord("Department.aspx", "txtID", "8", "txtCode", "RT", "txtName", "Round trip", "radStatus", strActive)
        Dim objBrowser As Browser = Open("AccountImportExport.aspx")
        objBrowser.PostBack("AccountImportExport.aspx", "radImportExport", "Export", "radFileType", strCsv)
        Dim strCsvText As String = objBrowser.PostBack("AccountImportExport.aspx", "radImportExport", "Export", "radFileType", strCsv, "ddDataSource", strCsvDepartment, "btnProceed", "Proceed")
        Assert.StartsWith("ID,Code,Name,DepartmentStatus", strCsvText)
        Assert.Contains(",RT,Round trip,Enable", strCsvText)
        objBrowser = Open("AccountImportExport.aspx")
        Dim strPage As String = objBrowser.PostFile("AccountImportExport.aspx", "x", "none.txt", {}, "radImportExport", "Import")
        strPage = objBrowser.PostFile("AccountImportExport.aspx", "x", "none.txt", {}, "radImportExport", "Import", "radFileType", strCsv)
        strPage = objBrowser.PostFile("AccountImportExport.aspx", "FileUpload2", "departments.csv", Encoding.UTF8.GetBytes(strCsvText.Replace("Round trip", "Imported")), "radImportExport", "Import", "radFileType", strCsv, "ddDataSource", strCsvDepartment, "btnProceed", "Proceed")
        Assert.Contains("<span id=""LabUpdate"">", strPage)
        Assert.Equal(1, New TTS.Departments().GetDepartmentDataTable(strName:="Imported", gudAccountId:=strAccountId).Rows.Count)
        ' Employees: after the policy and job title, the name of the employee's time-off approval (tblApproval).
        objBrowser = Open("AccountImportExport.aspx")
        objBrowser.PostBack("AccountImportExport.aspx", "radImportExport", "Export", "radFileType", strCsv)
        strCsvText = objBrowser.PostBack("AccountImportExport.aspx", "radImportExport", "Export", "radFileType", strCsv, "ddDataSource", "9c72ca57-a23b-4674-a72f-987730814314", "btnProceed", "Proceed")
        Dim strPolicy As String = CType(New TTS.TimeOffPolicys().GetById(objMine.EmployeeTimeOffPolicyId.ToString()), TTS.TimeOffPolicy).Name
        Dim strApproval As String = CType(New TTS.Approvals().GetById(objMine.TimeOffApprovalTypeId.ToString()), TTS.Approval).Name
        Assert.Contains("," & strPolicy & "," & objMine.JobTitle & "," & strApproval & "," & objMine.CountryId.ToString(), strCsvText)
        ' the QuickBooks employee list spaces the parts of the name
        objBrowser = Open("AccountImportExport.aspx")
        objBrowser.PostBack("AccountImportExport.aspx", "radImportExport", "Export", "radFileType", "35eee98e-4a3f-4a3b-a839-b71fbd596868")
        Assert.Contains("EMP" & vbTab & objMine.FirstName & " " & objMine.LastName & vbTab, objBrowser.PostBack("AccountImportExport.aspx", "radImportExport", "Export", "radFileType", "35eee98e-4a3f-4a3b-a839-b71fbd596868", "ddDataSource", "76bd1778-afa8-4692-a4ae-7ab072b8722f", "btnProceed", "Proceed"))
    End Sub

    <Fact>
    Public Sub MsProjectPlanImport()
        Dim objBrowser As Browser = Open("AccountImportExport.aspx")
        Dim strPage As String = objBrowser.PostFile("AccountImportExport.aspx", "x", "none.txt", {}, "radImportExport", "Import")
        strPage = objBrowser.PostFile("AccountImportExport.aspx", "FileUpload", "plan.mpp", Encoding.UTF8.GetBytes("ID,Name,OutlineLevel,Start,Finish,Duration" & vbLf & "0,Office move,0,2026-03-02,2026-03-27,20d" & vbLf & "1,Planning,1,2026-03-02,2026-03-06,5d" & vbLf & "2,Moving,1,2026-03-09,2026-03-20,2w" & vbLf), "radImportExport", "Import", "radFileType", "170ab591-ab34-4e56-b445-cd4ac47230a2", "ddDataSource", "45724f01-a4b0-41a9-920e-b3e848646b0a", "btnProceed", "Proceed")
        Assert.Contains("<span id=""LabUpdate"">", strPage)
        Assert.Single(New TTS.Tasks().GetTasks(strTaskName:="Planning", gudAccountId:=strAccountId))
        ' the plan's project is saved once (so its number stays 1), and a duration in weeks is kept (2w = 80 hours)
        Assert.Equal(1, New TTS.Projects().GetProjects(strProjectName:="Office move", gudAccountId:=strAccountId).Cast(Of TTS.Project).Single().ID)
        Assert.Equal(80, CInt(New TTS.Tasks().GetTasks(strTaskName:="Moving", gudAccountId:=strAccountId).Cast(Of TTS.Task).Single().Duration))
    End Sub
End Class
