' Invoice and report jobs over HTTP: invoices from approved timesheets and expenses (create, print, edit,
' receive payment, review the invoiced lines) and the report pages.
<Collection("site")>
Public Class InvoiceReportJobsTests
    Private ReadOnly objEmployee As TTS.Employee
    Private Shared ReadOnly gudEnable As New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
    Private Shared ReadOnly gudApproved As New Guid("0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36")
    Private Shared intInvoiceNo As Integer = 100

    Private Shared objMine, objOther As TTS.Employee

    ' An account of these tests' own (SiteFixture.MakeAccount), so other classes' data stays out; objOther: a second account.
    Public Sub New(ByVal objSite As SiteFixture)
        If objMine Is Nothing Then objMine = objSite.MakeAccount()
        If objOther Is Nothing Then objOther = objSite.MakeAccount()
        objEmployee = objMine
    End Sub

    Private Function LogIn() As Browser
        Dim objBrowser As New Browser()
        objBrowser.Get("TestSession.ashx?EmployeeId=" & objEmployee.EmployeeId.ToString())
        Return objBrowser
    End Function

    ' Saves a record of the test account through its collection class, enabled (or gudStatus), dated now.
    Private Function Save(ByVal objTable As Object, ByVal objRecord As Object, Optional ByVal gudStatus As Guid = Nothing) As Object
        objRecord.AccountId = objEmployee.AccountId
        objRecord.StatusId = If(gudStatus = Guid.Empty, gudEnable, gudStatus)
        objRecord.CreatedById = objEmployee.EmployeeId : objRecord.ModifyById = objEmployee.EmployeeId
        objRecord.CreationDate = Now : objRecord.ModificationDate = Now : objRecord.StatusChangeDate = Now
        Return objTable.Save(objRecord)
    End Function

    ' A client with a project and tasks, and what the approval pages leave behind: a two-day
    ' timesheet approved with two lines (Design 7 + 5 h, Build 3 + 1 h, at 50) and two approved
    ' expense lines (60 and 40), from dtDay.
    Private Function MakeApprovedWork(ByVal dtDay As Date) As TTS.Project
        Dim objClient As TTS.Client = Save(New TTS.Clients, New TTS.Client With {.ClientName = "Client " & Guid.NewGuid.ToString("N").Substring(0, 8), .ClientNick = "C"})
        Dim objProject As TTS.Project = Save(New TTS.Projects, New TTS.Project With {.ClientId = objClient.ClientId, .ProjectName = "Project " & objClient.ClientName, .StartDate = dtDay, .DueDate = dtDay})
        Dim objTimesheet As TTS.Timesheet = Save(New TTS.Timesheets, New TTS.Timesheet With {.EmployeeId = objEmployee.EmployeeId, .StartDate = dtDay, .EndDate = dtDay.AddDays(6), .TotalHours = 16}, gudApproved)
        Dim arExpenses As ArrayList = New TTS.Expenses().GetExpenses(1, "", Nothing, "", "", Nothing, Nothing, Nothing, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", objEmployee.AccountId.ToString, "", "", "")
        Dim objSheet As TTS.AccountExpense = Save(New TTS.AccountExpenses, New TTS.AccountExpense With {.EmployeeId = objEmployee.EmployeeId, .ExpenseDate = dtDay, .Description = "Trip", .TotalReimbursement = 100}, gudApproved)
        For i As Integer = 0 To 1
            Dim objTask As TTS.Task = Save(New TTS.Tasks, New TTS.Task With {.ProjectId = objProject.ProjectId, .TaskName = {"Design", "Build"}(i), .Billable = True})
            Dim objDetail As TTS.TimesheetDetail = Save(New TTS.TimesheetDetails, New TTS.TimesheetDetail With {.TimesheetId = objTimesheet.TimesheetId, .ClientId = objClient.ClientId, .ProjectId = objProject.ProjectId, .TaskId = objTask.TaskId, .BillableHours = {12, 4}(i)}, gudApproved)
            For intDay As Integer = 0 To 1
                Save(New TTS.TimesheetDetailTimes, New TTS.TimesheetDetailTime With {.TimesheetDetailId = objDetail.TimesheetDetailId, .TimesheetDate = dtDay.AddDays(intDay), .TimeHours = {7, 5, 3, 1}(2 * i + intDay), .BillingRate = 50}, gudApproved)
            Next
            Save(New TTS.AccountExpenseDetails, New TTS.AccountExpenseDetail With {.AccountExpenseId = objSheet.AccountExpenseId, .ClientId = objClient.ClientId, .ProjectId = objProject.ProjectId, .ExpenseId = arExpenses(i).ExpenseId, .CurrencyId = objEmployee.Account.CurrencyId, .Amount = {60, 40}(i), .NetAmount = {60, 40}(i), .Quantity = 1, .ExpenseEntryDate = dtDay}, gudApproved)
        Next
        Return objProject
    End Function

    ' Generates invoice strNo on InvoiceAdd for the lines of objProject: rate 50 x 4 h with GST
    ' (Net * 0.05) on each timesheet line, 50 billed on each expense line, with strExpenseTax2 as
    ' the expense lines' second tax when given; returns the Invoice list.
    Private Function GenerateInvoice(ByVal objBrowser As Browser, ByVal objProject As TTS.Project, ByVal strNo As String, ByVal dtDay As Date, Optional ByVal strExpenseTax2 As String = Nothing) As String
        objBrowser.Get("InvoiceAdd.aspx")
        Submit(objBrowser, "InvoiceAdd.aspx", "txtInvoiceNo", strNo, "txtPONumber", "PO" & strNo, "txtInvoiceDate", dtDay.ToString("MM/dd/yyyy"),
            "ddClientName", objProject.ClientId.ToString, "ddProjectName", objProject.ProjectId.ToString, "txtBillingCycleStartDate", dtDay.ToString("MM/dd/yyyy"),
            "txtBillingCycleEndDate", dtDay.AddDays(6).ToString("MM/dd/yyyy"), "txtInvoiceDescription", "Work", "rblReport", "3", "btnPopulate", "Populate")
        Dim strGst As String = Regex.Match(objBrowser.strPage, "<option value=""([^""]+)"">GST</option>").Groups(1).Value
        Dim lstChanges As New List(Of String)
        For Each strRow As String In {"ctl02", "ctl03"}
            lstChanges.AddRange({"grdTimeSheetBillingList$" & strRow & "$txtGridBillingRate", "50", "grdTimeSheetBillingList$" & strRow & "$txtGridBillingHours", "4",
                "grdTimeSheetBillingList$" & strRow & "$ddGridTax1", strGst, "grdExpenseBillingList$" & strRow & "$txtGridBilledAmount", "50"})
            If strExpenseTax2 IsNot Nothing Then lstChanges.AddRange({"grdExpenseBillingList$" & strRow & "$ddGridTax2", Regex.Match(objBrowser.strPage, "<option value=""([^""]+)"">" & strExpenseTax2 & "</option>").Groups(1).Value})
        Next
        Submit(objBrowser, "InvoiceAdd.aspx", lstChanges.ToArray())
        Return Submit(objBrowser, "InvoiceAdd.aspx", "btnSave", "Save")
    End Function

    ' Posts the last page's form back as a browser does: its text boxes, lists and checks as they
    ' stand, changed by arChanges (name, value, …).
    Private Shared Function Submit(ByVal objBrowser As Browser, ByVal strUrl As String, ByVal ParamArray arChanges As String()) As String
        Dim dicFields As New Dictionary(Of String, String)
        For Each objInput As Match In Regex.Matches(objBrowser.strPage, "<input[^>]*>")
            Dim strType As String = Attr(objInput.Value, "type")
            If strType = "text" OrElse (strType = "checkbox" OrElse strType = "radio") AndAlso objInput.Value.Contains("checked=") Then dicFields(Attr(objInput.Value, "name")) = If(strType = "checkbox", "on", Attr(objInput.Value, "value"))
        Next
        For Each objSelect As Match In Regex.Matches(objBrowser.strPage, "<select[^>]*name=""([^""]+)"".*?</select>", RegexOptions.Singleline)
            Dim objOption As Match = Regex.Match(objSelect.Value, "<option selected=""selected"" value=""([^""]*)""")
            If Not objOption.Success Then objOption = Regex.Match(objSelect.Value, "<option[^>]* value=""([^""]*)""")
            dicFields(objSelect.Groups(1).Value) = WebUtility.HtmlDecode(objOption.Groups(1).Value)
        Next
        For i As Integer = 0 To arChanges.Length - 1 Step 2
            dicFields(arChanges(i)) = arChanges(i + 1)
            objBrowser.strPage = Regex.Replace(objBrowser.strPage, "<input type=""hidden"" name=""" & Regex.Escape(arChanges(i)) & """[^>]*>", "")
        Next
        Return objBrowser.PostBack(strUrl, dicFields.SelectMany(Function(x) {x.Key, x.Value}).ToArray())
    End Function

    Private Shared Function Attr(ByVal strTag As String, ByVal strName As String) As String
        Return WebUtility.HtmlDecode(Regex.Match(strTag, "\s" & strName & "=""([^""]*)""").Groups(1).Value)
    End Function

    ' The invoice id in the Print link of the Invoice list row that shows invoice number strNo.
    Private Shared Function InvoiceId(ByVal strPage As String, ByVal strNo As String) As String
        Return Regex.Match(strPage, "<tr>(?:(?!</tr>).)*<td>" & strNo & "</td>(?:(?!</tr>).)*InvoicePrint.aspx\?InvoiceId=([0-9a-f-]{36})", RegexOptions.Singleline).Groups(1).Value
    End Function

    Private Shared Function NextNo() As String
        Return Threading.Interlocked.Increment(intInvoiceNo).ToString
    End Function

    ' Opens a report page, fills its filters and searches; returns the report's HTML table.
    Private Function RunReport(ByVal objBrowser As Browser, ByVal strPage As String, ByVal ParamArray arFilters As String()) As String
        objBrowser.Get(strPage & ".aspx")
        Dim strResult As String = Submit(objBrowser, strPage & ".aspx", arFilters.Concat({"btnsearch", "Search"}).ToArray())
        Return Regex.Match(strResult, "<h2 class=""ReportTitle"">.*?</table>", RegexOptions.Singleline).Value
    End Function

    <Fact>
    Public Sub CreateInvoiceFromApprovedWorkAndPrintIt()
        Dim objBrowser As Browser = LogIn()
        Dim objPreference As TTS.GeneralPreferences = New TTS.GeneralPreferencess().GetById(objEmployee.AccountId.ToString)
        objPreference.Logo = {137, 80, 78, 71} : Call New TTS.GeneralPreferencess().Save(objPreference)
        Call New TTS.EmployeePics().Save(New TTS.EmployeePic With {.EmployeeId = objEmployee.EmployeeId, .Signature = {137, 80, 78, 71}})
        Dim objProject As TTS.Project = MakeApprovedWork(#3/2/2020#)
        Dim strNo As String = NextNo()
        Dim strPage As String = GenerateInvoice(objBrowser, objProject, strNo, #3/2/2020#)
        Assert.Contains("<td>" & strNo & "</td><td>520.00</td>", strPage)
        Dim objInvoice As TTS.Invoice = New TTS.Invoices().GetById(InvoiceId(strPage, strNo))
        Assert.Equal({500D, 20D, 520D}, {objInvoice.SubTotal, objInvoice.Tax1, objInvoice.GrandTotal})
        strPage = objBrowser.Get("InvoicePrint.aspx?InvoiceId=" & objInvoice.InvoiceId.ToString)
        Assert.Contains(objProject.ProjectName, strPage)
        Assert.Contains("value=""520.00"" name=""txtOutOfGrid3GrandTotal""", strPage)
        Assert.Contains("src=""ShowCompanyLogo.ashx?ID=" & objEmployee.AccountId.ToString, strPage)
        Assert.Contains("src=""GetElectronicSignature.ashx?ID=" & objEmployee.EmployeeId.ToString, strPage)
        objBrowser.Get("Invoice.aspx")
        Assert.StartsWith("%PDF", Submit(objBrowser, "Invoice.aspx", "btnPDF.x", "1", "btnPDF.y", "1"))
        Assert.EndsWith("%%EOF", objBrowser.strPage.TrimEnd())
    End Sub

    ' Rule: an invoice, the company logo, a signature or a picture of another account, opened by its id, is refused and none
    ' of it shown; the account's own logo, signature and picture show to its signed-in employee, the logo to no one signed out.
    <Fact>
    Public Sub OtherAccountsInvoiceLogoSignatureAndPictureAreRefused()
        Dim strOther As String = "Other" & DateTime.Now.Ticks, strMine As String = "Mine" & DateTime.Now.Ticks
        Dim objInvoice As TTS.Invoice = New TTS.Invoices().Save(New TTS.Invoice With {.InvoiceNo = 2031, .PONumber = strOther, .Description = strOther, .InvoiceDate = #3/17/2031#, .StatusId = gudEnable, .AccountId = objOther.AccountId})
        For Each objOwner As TTS.Employee In {objOther, objEmployee}
            Dim bytData As Byte() = Encoding.ASCII.GetBytes(If(objOwner Is objOther, strOther, strMine))
            Dim objPreference As TTS.GeneralPreferences = New TTS.GeneralPreferencess().GetById(objOwner.AccountId.ToString)
            objPreference.Logo = bytData : Call New TTS.GeneralPreferencess().Save(objPreference)
            Call New TTS.EmployeePics().Save(New TTS.EmployeePic With {.EmployeeId = objOwner.EmployeeId, .Signature = bytData, .Picture = bytData, .AccountId = objOwner.AccountId})
        Next
        Dim objBrowser As Browser = LogIn()
        For Each strUrl As String In {"InvoiceEdit.aspx?InvoiceId=" & objInvoice.InvoiceId.ToString, "ShowCompanyLogo.ashx?ID=" & objOther.AccountId.ToString,
                                       "GetElectronicSignature.ashx?ID=" & objOther.EmployeeId.ToString, "EmployeePic.aspx?EmployeeId=" & objOther.EmployeeId.ToString}
            Dim strPage As String = objBrowser.Get(strUrl)
            Assert.Contains("You are not authorized to view this page.", strPage)
            Assert.DoesNotContain(strOther, strPage) : Assert.DoesNotContain("2031", strPage)
        Next
        Assert.Equal(strMine, objBrowser.Get("ShowCompanyLogo.ashx?ID=" & objEmployee.AccountId.ToString))
        Assert.Equal(strMine, objBrowser.Get("GetElectronicSignature.ashx?ID=" & objEmployee.EmployeeId.ToString))
        Assert.Equal(strMine, objBrowser.Get("EmployeePic.aspx?EmployeeId=" & objEmployee.EmployeeId.ToString))
        Assert.DoesNotContain(strMine, New Browser().Get("ShowCompanyLogo.ashx?ID=" & objEmployee.AccountId.ToString))
    End Sub

    <Fact>
    Public Sub UsedInvoiceNumberIsRefused()
        Dim objBrowser As Browser = LogIn()
        Dim objProject As TTS.Project = MakeApprovedWork(#10/5/2020#)
        Dim strNo As String = NextNo()
        GenerateInvoice(objBrowser, objProject, strNo, #10/5/2020#)
        Assert.Contains(">Invoice No already exists</span>", GenerateInvoice(objBrowser, objProject, strNo, #10/5/2020#))
        Assert.Equal(1, New TTS.Invoices().GetInvoices(True, "", CInt(strNo), "", #1/1/1900#, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", objEmployee.AccountId.ToString).Count)
    End Sub

    <Fact>
    Public Sub EditInvoiceAndRecordItsPayment()
        Dim objBrowser As Browser = LogIn()
        Dim strNo As String = NextNo()
        Dim strId As String = InvoiceId(GenerateInvoice(objBrowser, MakeApprovedWork(#4/6/2020#), strNo, #4/6/2020#), strNo)
        Dim strPage As String = objBrowser.Get("InvoiceEdit.aspx?InvoiceId=" & strId)
        ' each line's figures, in either order
        Dim Shown = Function(strField As String) String.Join(" ", Regex.Matches(strPage, "value=""([^""]*)""[^>]* name=""grd\w+\$ctl0\d\$" & strField & """").Cast(Of Match).Select(Function(o) o.Groups(1).Value).OrderBy(Function(o) o))
        Assert.Equal("12.00 4.00", Shown("txtGridActualHours"))
        Assert.Equal("50.00 50.00", Shown("txtGridActualBillingRate"))
        Assert.Equal("200.00 200.00", Shown("txtGridTotalAmount"))
        Assert.Equal("40.00 60.00", Shown("txtGridActualAmount"))
        strPage = Submit(objBrowser, "InvoiceEdit.aspx?InvoiceId=" & strId, "grdTimeSheetBillingList$ctl02$txtGridBillingHours", "6", "txtInvoiceDescription", "Edited", "txtPONumber", "PO-EDIT", "btnSave", "Save")
        Assert.Contains("<td>Edited</td><td>" & strNo & "</td><td>620.00</td>", strPage)
        Assert.Equal("PO-EDIT", New TTS.Invoices().GetById(strId).PONumber)
        Assert.Equal({200D, 300D}, New TTS.InvoiceTimesheets().GetInvoiceTimesheets(gudInvoiceId:=strId).Cast(Of TTS.InvoiceTimesheet).Select(Function(o) o.TotalAmount).OrderBy(Function(o) o))
        objBrowser.Get("InvoiceReceivable.aspx?InvoiceId=" & strId)
        strPage = Submit(objBrowser, "InvoiceReceivable.aspx?InvoiceId=" & strId, "txtReceiveAmount", "200", "imgupdate", "Update")
        Assert.Contains("<td>" & strNo & "</td><td>620.00</td><td>200", strPage)
        Dim objReceivable As TTS.InvoiceReceivable = New TTS.InvoiceReceivables().GetInvoiceReceivable(strId, objEmployee.AccountId.ToString)
        Assert.Equal({620D, 200D, 420D}, {objReceivable.TotalAmount, objReceivable.ReceiveAmount, objReceivable.BalanceAmount})
        Assert.False(objReceivable.PaymentRecevied)
        ' a first receivable is created enabled, by the signed-in employee
        Assert.Equal({gudEnable, objEmployee.EmployeeId}, {objReceivable.StatusId, objReceivable.CreatedById})
    End Sub

    <Fact>
    Public Sub ReviewInvoicedTimesheetAndExpenseLines()
        Dim objBrowser As Browser = LogIn()
        Dim objProject As TTS.Project = MakeApprovedWork(#5/4/2020#)
        Dim strNo As String = NextNo()
        Dim strId As String = InvoiceId(GenerateInvoice(objBrowser, objProject, strNo, #5/4/2020#, "PST"), strNo)
        Dim strPage As String = objBrowser.Get("InvoiceTimesheet.aspx")
        Dim strRow As String = Regex.Match(strPage, "<tr>(?:(?!</tr>).)*<td>Design</td><td>" & strNo & "</td>(?:(?!</tr>).)*</tr>", RegexOptions.Singleline).Value
        Assert.Matches("^<tr>\s*<td>04 May 2020</td>", strRow)
        Assert.Contains("<td>" & objProject.ProjectName & "</td><td>Design</td>", strRow)
        Assert.Contains("<td>50.00</td><td>12.00</td>", strRow)
        Submit(objBrowser, "InvoiceTimesheet.aspx", "__EVENTTARGET", "Grd", "__EVENTARGUMENT", "Select$" & Regex.Matches(strPage.Substring(0, strPage.IndexOf(strRow)), "Select\$").Count)
        Assert.Contains("value=""" & strNo & """ name=""txtInvoiceNo""", objBrowser.strPage)
        strPage = objBrowser.Get("InvoiceExpense.aspx")
        Assert.Matches("<td>" & Regex.Escape(objProject.ProjectName) & "</td>(?:(?!</tr>).)*<td>" & strNo & "</td><td>50.00</td>", strPage)
        ' an expense line's second tax is printed as its own, not as a copy of the first
        Assert.Contains("<td>PST</td>", objBrowser.Get("InvoicePrint.aspx?InvoiceId=" & strId))
    End Sub

    <Fact>
    Public Sub RunMasterDataReports()
        Dim objBrowser As Browser = LogIn()
        Dim objProject As TTS.Project = MakeApprovedWork(#6/1/2020#)
        Dim objClient As TTS.Client = New TTS.Clients().GetById(objProject.ClientId.ToString)
        Save(New TTS.ClientEmployees, New TTS.ClientEmployee With {.ClientId = objClient.ClientId, .FirstName = "Ext", .LastName = "User", .LoginId = "ext" & objClient.ClientName.Substring(7), .EmailAddress = "ext@example.test"})
        Assert.Contains("<td>" & objClient.ClientName & "</td>", RunReport(objBrowser, "AllClientsReport"))
        Assert.Contains("<td>Default</td><td>Default Department</td>", RunReport(objBrowser, "AllDepartmentsReport"))
        Assert.Contains("<td>" & objEmployee.LoginId & "</td>", RunReport(objBrowser, "AllEmployeesReport"))
        Assert.Contains("<td>Ext User</td>", RunReport(objBrowser, "AllExternalUsersReport", "ddClients", objClient.ClientId.ToString))
        Assert.Contains("<td>Default Location</td>", RunReport(objBrowser, "AllLocationsReport"))
        Assert.Contains("<td>" & objProject.ProjectName & "</td>", RunReport(objBrowser, "AllProjectsofOrganization"))
    End Sub

    <Fact>
    Public Sub RunAttendanceAbsenceAndTimeOffReports()
        Dim objBrowser As Browser = LogIn()
        Dim gudEmployee As Guid = objEmployee.EmployeeId
        Save(New TTS.EmployeeAttendances, New TTS.EmployeeAttendance With {.EmployeeId = gudEmployee, .AttendanceDate = #7/6/2020#, .AbsenceTypeId = New Guid("cb0fb1d8-6f7d-4cfe-9f2b-967c53aa7412")})
        Save(New TTS.EmployeeAttendances, New TTS.EmployeeAttendance With {.EmployeeId = gudEmployee, .AttendanceDate = #7/7/2020#, .AttendanceIn = #7/7/2020 9:00:00 AM#, .AttendanceOut = #7/7/2020 5:00:00 PM#, .AbsenceTypeId = New Guid("63beb4c0-89db-4ca2-a94d-a52a7f010c06")})
        Dim objTimeOff As TTS.EmployeeTimeOff = Save(New TTS.EmployeeTimeOffs, New TTS.EmployeeTimeOff With {.EmployeeId = gudEmployee, .StartDate = #7/7/2020#, .EndDate = #7/8/2020#, .DayOff = 2, .Description = "Leave"})
        Call New TTS.TimeOffAudits().Save(New TTS.TimeOffAudit With {.TimeOffId = objTimeOff.EmployeeTimeOffId, .UpdateDate = #7/6/2020#, .FieldName = "Status", .OldValue = "Submitted", .NewValue = "TimeOffApproved", .UpdateById = gudEmployee, .AccountId = objEmployee.AccountId})
        Dim arFilters As String() = {"ddEmployee", gudEmployee.ToString, "txtStartDate", "07/01/2020", "TxtEndDate", "07/31/2020"}
        For Each strReport As String In {"AbsenceSummaryReport", "EmployeeAbsenceDetailReport", "AttendanceDetailReport"}
            Assert.Contains("<td>Absent</td>", RunReport(objBrowser, strReport, arFilters))
        Next
        Assert.Contains("<td>7/7/2020 9:00:00 AM</td><td>7/7/2020 5:00:00 PM</td><td>Present</td>", RunReport(objBrowser, "EmployeeAttendanceSummaryReport", arFilters))
        Assert.Contains("<td>TimeOffApproved</td>", RunReport(objBrowser, "EmployeeTimeOffAuditReport", arFilters))
        ' a start date the page can't read (day first) leaves that end open
        Assert.Contains("<td>Absent</td>", RunReport(objBrowser, "AttendanceDetailReport", "ddEmployee", gudEmployee.ToString, "txtStartDate", "31/07/2020", "TxtEndDate", "07/31/2020"))
    End Sub

    <Fact>
    Public Sub RunAuditTrailReports()
        Dim objBrowser As Browser = LogIn()
        Dim gudEmployee As Guid = objEmployee.EmployeeId
        Dim objTimesheet As TTS.Timesheet = Save(New TTS.Timesheets, New TTS.Timesheet With {.EmployeeId = gudEmployee, .StartDate = #8/3/2020#, .EndDate = #8/9/2020#})
        Call New TTS.TimesheetAudits().Save(New TTS.TimesheetAudit With {.TimesheetId = objTimesheet.TimesheetId, .UpdateDate = #8/10/2020#, .FieldName = "Status", .OldValue = "Open", .NewValue = "SheetSubmitted", .UpdateById = gudEmployee, .AccountId = objEmployee.AccountId})
        Dim objSheet As TTS.AccountExpense = Save(New TTS.AccountExpenses, New TTS.AccountExpense With {.EmployeeId = gudEmployee, .ExpenseDate = #8/4/2020#, .Description = "Taxi"})
        Call New TTS.AccountExpenseAudits().Save(New TTS.AccountExpenseAudit With {.AccountExpenseId = objSheet.AccountExpenseId, .UpdateDate = #8/10/2020#, .FieldName = "Status", .OldValue = "Open", .NewValue = "ExpenseSubmitted", .UpdateById = gudEmployee, .AccountId = objEmployee.AccountId})
        Dim arFilters As String() = {"ddEmployee", gudEmployee.ToString, "txtStartDate", "08/01/2020", "TxtEndDate", "08/31/2020"}
        Assert.Contains("<td>SheetSubmitted</td>", RunReport(objBrowser, "TimesheetAuditTrailReport", arFilters))
        Assert.Contains("<td>ExpenseSubmitted</td>", RunReport(objBrowser, "ExpenseSheetAuditTrailReport", arFilters))
        ' a date range that ends before the change leaves it out
        Assert.DoesNotContain("SheetSubmitted", RunReport(objBrowser, "TimesheetAuditTrailReport", "ddEmployee", gudEmployee.ToString, "txtStartDate", "08/01/2020", "TxtEndDate", "08/09/2020"))
        ' a start date the page can't read (day first) leaves that end open
        Assert.Contains("<td>SheetSubmitted</td>", RunReport(objBrowser, "TimesheetAuditTrailReport", "ddEmployee", gudEmployee.ToString, "txtStartDate", "31/08/2020", "TxtEndDate", "08/31/2020"))
        ' all employees and only an end date
        Assert.Contains("<td>ExpenseSubmitted</td>", RunReport(objBrowser, "ExpenseSheetAuditTrailReport", "ddEmployee", Guid.Empty.ToString, "TxtEndDate", "08/31/2020"))
    End Sub

    <Fact>
    Public Sub StatusFilterLeavesOutEnabledClients()
        Dim objClient As TTS.Client = New TTS.Clients().GetById(MakeApprovedWork(#9/7/2020#).ClientId.ToString)
        Dim strReport As String = RunReport(LogIn(), "AllClientsReport", "radStatus", "c641060a-18cc-4b9d-8ff5-c4a602d22477")
        Assert.Contains("All Clients Report</h2>", strReport)
        Assert.DoesNotContain(objClient.ClientName, strReport)
    End Sub

    <Fact>
    Public Sub ReportEndBeforeStartIsPointedOut()
        Dim objBrowser As Browser = LogIn()
        objBrowser.Get("AbsenceSummaryReport.aspx")
        Dim strPage As String = Submit(objBrowser, "AbsenceSummaryReport.aspx", "txtStartDate", "07/31/2020", "TxtEndDate", "07/01/2020", "btnsearch", "Search")
        Assert.Matches("<span id=""cvToDate""[^>]*>End date must not be before start date</span>", strPage)
        Assert.DoesNotMatch("<span id=""cvToDate""[^>]*display:none", strPage)
    End Sub
End Class
