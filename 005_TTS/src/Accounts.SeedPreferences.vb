' Seeds a newly created account with its default records: a currency exchange rate, a cost center,
' four priorities, general preferences and the invoice, task, project, time off, expense and
' timesheet setups. Each private method builds one entity from the given Account, copying its
' AccountId and fixing the other fields to set defaults, then saves it through a freshly created
' collection object of the matching type. SaveGeneralPreferences saves its own record and then
' calls the six setup methods in a fixed order, so those setups are written only through it.
' Timestamps are shifted into the account's own time zone, and Russian text is chosen only when
' the interface language is exactly "ru-RU".
Imports TTSL

Partial Public Class Accounts
    Inherits BaseTable

#Region " Other Methods "

    ''' <summary>
    ''' Saves an exchange rate whose base currency and target currency are both the account's
    ''' currency, so the account starts with a rate for its own currency.
    ''' </summary>
    Private Sub SaveExchangeRate(ByVal ObjAccount As Account)
        Dim objCurrencyExchange As New CurrencyExchangeRate
        Dim objCurrencyExchanges As New CurrencyExchangeRates

        objCurrencyExchange.AccountId = ObjAccount.AccountId
        objCurrencyExchange.BaseCurrencyId = ObjAccount.CurrencyId
        objCurrencyExchange.CreatedById = System.Guid.Parse("00000000-0000-0000-0000-000000000000")
        ' Now is the server's local time and ConvertTime moves it into the account's zone, so a
        ' server at UTC 12:00 and an account zone of UTC+3 give 15:00. FindSystemTimeZoneById
        ' throws when TimeZoneValue is not a zone id known to the machine, and the record is then
        ' never saved.
        objCurrencyExchange.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        objCurrencyExchange.CurrencyId = ObjAccount.CurrencyId
        ' With a rate of 1 an amount converts to itself, so 250 in the account currency stays 250.
        objCurrencyExchange.ExchangeRate = 1D
        objCurrencyExchange.ID = 1
        ' Now is read again here, so StatusChangeDate can differ from CreationDate by a few ticks.
        objCurrencyExchange.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        objCurrencyExchange.StatusId = System.Guid.Parse("ac0122d5-3eb2-4d37-adc4-ec6210805968")
        objCurrencyExchanges.Save(objCurrencyExchange)
    End Sub

    ''' <summary>
    ''' Saves a single cost center with code, ID and sort order all set to 1, named in the account's
    ''' interface language.
    ''' </summary>
    Private Sub SaveCostCenter(ByVal ObjAccount As Account)
        Dim objCostCenter As New CostCenter
        Dim objCostCenters As New CostCenters

        objCostCenter.AccountId = ObjAccount.AccountId
        objCostCenter.Code = 1
        objCostCenter.CreatedById = System.Guid.Parse("00000000-0000-0000-0000-000000000000")
        objCostCenter.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        objCostCenter.ID = 1
        ' The match is exact and case-sensitive against the string form of the language id, so
        ' "ru-RU" gets the Russian name while "ru", "ru-ru" or "en-US" all fall through to
        ' "Default".
        Select Case ObjAccount.UserInterfaceLanguageId.ToString()
            Case "ru-RU"
                objCostCenter.Name = "По Умолчанию"
            Case Else
                objCostCenter.Name = "Default"
        End Select
        objCostCenter.SortOrder = 1
        objCostCenter.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        objCostCenter.StatusId = System.Guid.Parse("ac0122d5-3eb2-4d37-adc4-ec6210805968")
        objCostCenters.Save(objCostCenter)
    End Sub


    ''' <summary>
    ''' Saves four priorities, one per pass of the loop, each named in the account's interface
    ''' language.
    ''' </summary>
    Private Sub SavePriority(ByVal ObjAccount As Account)
        Dim objPrioritys As New Prioritys
        ' For each pass i, the ID and PriorityOrder are both set to i, so i = 2 gives ID 2, order
        ' 2 and the name "High" (or its Russian form), and i = 4 gives the lowest rank.
        For i As Integer = 1 To 4
            ' Declaring the Priority inside the loop gives each pass a new object, so no field
            ' carries over from the previous priority.
            Dim objPriority As New Priority
            objPriority.AccountId = ObjAccount.AccountId
            objPriority.CreatedById = System.Guid.Parse("00000000-0000-0000-0000-000000000000")
            ' Unlike the other seeded records, a priority gets no CreationDate here, only a
            ' StatusChangeDate.
            objPriority.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
            objPriority.StatusId = System.Guid.Parse("ac0122d5-3eb2-4d37-adc4-ec6210805968")
            ' The language is tested on every pass; it is the same for all four, so all priorities
            ' of one account come out in one language.
            Select Case ObjAccount.UserInterfaceLanguageId.ToString()
                Case "ru-RU"
                    Select Case i
                        Case 1
                            objPriority.ID = 1
                            objPriority.Name = "срочный"
                            objPriority.PriorityOrder = 1
                        Case 2
                            objPriority.ID = 2
                            objPriority.Name = "высший"
                            objPriority.PriorityOrder = 2
                        Case 3
                            objPriority.ID = 3
                            objPriority.Name = "средний"
                            objPriority.PriorityOrder = 3
                        Case 4
                            objPriority.ID = 4
                            objPriority.Name = "низкий"
                            objPriority.PriorityOrder = 4
                    End Select
                Case Else
                    Select Case i
                        Case 1
                            objPriority.ID = 1
                            objPriority.Name = "Urgent"
                            objPriority.PriorityOrder = 1
                        Case 2
                            objPriority.ID = 2
                            objPriority.Name = "High"
                            objPriority.PriorityOrder = 2
                        Case 3
                            objPriority.ID = 3
                            objPriority.Name = "Medium"
                            objPriority.PriorityOrder = 3
                        Case 4
                            objPriority.ID = 4
                            objPriority.Name = "Low"
                            objPriority.PriorityOrder = 4
                    End Select
            End Select

            ' Each priority is saved on its own, so if a later Save throws, the priorities already
            ' saved stay saved and the rest are skipped.
            objPrioritys.Save(objPriority)
            objPriority = Nothing
        Next
    End Sub

    ''' <summary>
    ''' Saves the account's general preferences and then seeds the six module setups, which are
    ''' written only through this call.
    ''' </summary>
    Private Sub SaveGeneralPreferences(ByVal ObjAccount As Account)
        Dim objGeneralPreferences As New GeneralPreferences
        Dim objGeneralPreferencess As New GeneralPreferencess
        objGeneralPreferences.AccountId = ObjAccount.AccountId
        objGeneralPreferences.CreatedById = System.Guid.Parse("00000000-0000-0000-0000-000000000000")
        objGeneralPreferences.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        ' CurrencySymbol takes the account's CurrencyId value as it stands.
        objGeneralPreferences.CurrencySymbol = ObjAccount.CurrencyId
        objGeneralPreferences.PageSizeId = System.Guid.Parse("f7a23380-6ed2-408c-afa2-d4cbfb060c10")
        objGeneralPreferences.ShowAdditionalDepartmentInformationInEmployee = True
        objGeneralPreferences.ShowCompanyOwnLogo = False
        objGeneralPreferences.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        objGeneralPreferences.StatusId = System.Guid.Parse("ac0122d5-3eb2-4d37-adc4-ec6210805968")
        objGeneralPreferences.UseElectronicSignature = False
        objGeneralPreferencess.Save(objGeneralPreferences)
        ' The setups are saved one after another in this order; an exception in any of them stops
        ' the chain, and records already saved are not undone here.
        SaveInvoiceSetupPreferences(ObjAccount)
        SaveTaskSetupPreferences(ObjAccount)
        SaveProjectSetupPreferences(ObjAccount)
        SaveTimeOffSetupPreferences(ObjAccount)
        SaveExpenseSetupPreferences(ObjAccount)
        SaveTimesheetSetupPreferences(ObjAccount)
    End Sub

    ''' <summary>
    ''' Saves the invoice setup with a fixed billing type, a two-line signature footer in the
    ''' account's language, and both the project name and the billing rate shown on the invoice
    ''' report.
    ''' </summary>
    Private Sub SaveInvoiceSetupPreferences(ByVal ObjAccount As Account)
        Dim objInvoiceSetup As New InvoiceSetup
        Dim objInvoiceSetups As New InvoiceSetups
        objInvoiceSetup.AccountId = ObjAccount.AccountId
        objInvoiceSetup.CreatedById = System.Guid.Parse("00000000-0000-0000-0000-000000000000")
        objInvoiceSetup.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        objInvoiceSetup.InvoiceBillingTypeId = System.Guid.Parse("04ee5cb6-86e3-4619-ad37-06ce13ab2724")

        Select Case ObjAccount.UserInterfaceLanguageId.ToString()
            Case "ru-RU"
                ' The run of 27 &nbsp; entities keeps a visible gap between the two signature
                ' lines when the footer is shown as HTML, where plain spaces would collapse to
                ' one. The same footer text is used for expense sheets and timesheets.
                objInvoiceSetup.InvoiceFooter = "представленный : _____________________________ &nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;Утвержденной : ______________________ "
            Case Else
                objInvoiceSetup.InvoiceFooter = "SubmittedBy : _____________________________ &nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;ApprovedBy : ______________________ "
        End Select
        objInvoiceSetup.InvoiceNoPrefix = ""
        ' Both report switches are turned on here, whereas most of the timesheet switches below
        ' start off.
        objInvoiceSetup.ShowProjectNameInInvoiceReport = True
        objInvoiceSetup.ShowBillingRateInInvoiceReport = True
        objInvoiceSetup.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        objInvoiceSetup.StatusId = System.Guid.Parse("ac0122d5-3eb2-4d37-adc4-ec6210805968")
        objInvoiceSetups.Save(objInvoiceSetup)
    End Sub
    ''' <summary>
    ''' Saves the task setup with client and project names shown on tasks and a fixed sort id.
    ''' </summary>
    Private Sub SaveTaskSetupPreferences(ByVal ObjAccount As Account)
        Dim objTaskSetup As New TaskSetup
        Dim objTaskSetups As New TaskSetups
        objTaskSetup.AccountId = ObjAccount.AccountId
        objTaskSetup.CreatedById = System.Guid.Parse("00000000-0000-0000-0000-000000000000")
        objTaskSetup.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        objTaskSetup.ShowClientNameInTask = True
        objTaskSetup.ShowProjectNameInTask = True
        objTaskSetup.SortTaskById = System.Guid.Parse("44f734c1-ba23-4245-8426-877499fc5e1a")
        objTaskSetup.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        objTaskSetup.StatusId = System.Guid.Parse("ac0122d5-3eb2-4d37-adc4-ec6210805968")
        objTaskSetups.Save(objTaskSetup)
    End Sub

    ''' <summary>
    ''' Saves the project setup with project codes generated automatically, no year added to the
    ''' code, and the administrator added to each project team.
    ''' </summary>
    Private Sub SaveProjectSetupPreferences(ByVal ObjAccount As Account)
        Dim objProjectSetup As New ProjectSetup
        Dim objProjectSetups As New ProjectSetups
        objProjectSetup.AccountId = ObjAccount.AccountId
        objProjectSetup.AutoGenerateProjectCode = True
        objProjectSetup.CreatedById = System.Guid.Parse("00000000-0000-0000-0000-000000000000")
        objProjectSetup.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        ' With the year left out, a generated code carries only the prefix set on the line below.
        objProjectSetup.IncludeCurrentYearInProjectCode = False
        objProjectSetup.ProjectCodePrefix = ""
        objProjectSetup.AutomaticallyIncludeAdministratorInProjectTeam = True
        objProjectSetup.ShowClientDepartmentInProject = True
        objProjectSetup.ShowCompletedProjectInProjectList = True
        ' Disabled projects are left out of reports, while completed ones are still listed.
        objProjectSetup.ShowDisableProjectInReport = False
        objProjectSetup.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        objProjectSetup.StatusId = System.Guid.Parse("ac0122d5-3eb2-4d37-adc4-ec6210805968")
        objProjectSetups.Save(objProjectSetup)
    End Sub

    ''' <summary>
    ''' Saves the time off setup with projects hidden on time off and a fixed time off type id.
    ''' </summary>
    Private Sub SaveTimeOffSetupPreferences(ByVal ObjAccount As Account)
        Dim objTimeOffSetup As New TimeOffSetup
        Dim objTimeOffSetups As New TimeOffSetups
        objTimeOffSetup.AccountId = ObjAccount.AccountId
        objTimeOffSetup.CreatedById = System.Guid.Parse("00000000-0000-0000-0000-000000000000")
        objTimeOffSetup.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        objTimeOffSetup.ShowProjectForTimeOff = False
        objTimeOffSetup.ShowTimeOffTypeId = System.Guid.Parse("c786cadc-3cd6-4cc1-a7eb-e071d1e99dfe")
        objTimeOffSetup.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        objTimeOffSetup.StatusId = System.Guid.Parse("ac0122d5-3eb2-4d37-adc4-ec6210805968")
        objTimeOffSetups.Save(objTimeOffSetup)
    End Sub
    ''' <summary>
    ''' Saves the expense setup with a footer matching the invoice footer for the same language, and
    ''' with client and task shown on expense sheets.
    ''' </summary>
    Private Sub SaveExpenseSetupPreferences(ByVal ObjAccount As Account)
        Dim objExpenseSetup As New ExpenseSetup
        Dim objExpenseSetups As New ExpenseSetups
        objExpenseSetup.AccountId = ObjAccount.AccountId
        objExpenseSetup.CreatedById = System.Guid.Parse("00000000-0000-0000-0000-000000000000")
        objExpenseSetup.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        Select Case ObjAccount.UserInterfaceLanguageId.ToString()
            Case "ru-RU"
                objExpenseSetup.ExpenseSheetPrintFooter = "представленный : _____________________________ &nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;Утвержденной : ______________________ "
            Case Else
                objExpenseSetup.ExpenseSheetPrintFooter = "SubmittedBy : _____________________________ &nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;ApprovedBy : ______________________ "
        End Select

        objExpenseSetup.ShowClientInExpenseSheet = True
        objExpenseSetup.ShowTaskinExpenseSheet = True
        objExpenseSetup.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        objExpenseSetup.StatusId = System.Guid.Parse("ac0122d5-3eb2-4d37-adc4-ec6210805968")
        objExpenseSetups.Save(objExpenseSetup)
    End Sub
    ''' <summary>
    ''' Saves the timesheet setup with three blank rows, a 30-period overdue limit, every optional
    ''' column and button switched off, a fixed entry mode id and the same signature footer as
    ''' invoices and expenses.
    ''' </summary>
    Private Sub SaveTimesheetSetupPreferences(ByVal ObjAccount As Account)
        Dim objTimesheetSetup As New TimesheetSetup
        Dim objTimesheetSetups As New TimesheetSetups
        objTimesheetSetup.AccountId = ObjAccount.AccountId
        objTimesheetSetup.CreatedById = System.Guid.Parse("00000000-0000-0000-0000-000000000000")
        objTimesheetSetup.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        ' A new timesheet opens with 3 empty rows ready for entry.
        objTimesheetSetup.NumberOfBlankRowsinTimesheet = 3
        objTimesheetSetup.ShowClientinTimesheet = False
        objTimesheetSetup.ShowClockStartEnd = False
        objTimesheetSetup.ShowDescriptioninWeekView = False
        objTimesheetSetup.ShowWorkTypeinTimeSheet = False
        objTimesheetSetup.ShowCostCenterinTimeSheet = False
        objTimesheetSetup.ShowCopyTimesheetButton = False
        objTimesheetSetup.ShowTaskPercentageInTimesheet = False
        ' Sheets are treated as overdue after 30 periods.
        objTimesheetSetup.TimesheetPeriodsOverdue = 30
        objTimesheetSetup.TimeEntryModeId = System.Guid.Parse(" 79a310f4-d604-49d2-b583-0dd6aa5b33ba")
        ' The same exact "ru-RU" match as the other methods, so any other language gets the
        ' English footer.
        Select Case ObjAccount.UserInterfaceLanguageId.ToString()
            Case "ru-RU"
                objTimesheetSetup.TimesheetPrintFooter = "представленный : _____________________________ &nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;Утвержденной : ______________________ "
            Case Else
                objTimesheetSetup.TimesheetPrintFooter = "SubmittedBy : _____________________________ &nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;ApprovedBy : ______________________ "
        End Select

        ' Unlike the other setups, no StatusId or StatusChangeDate is set before this save, so
        ' both keep whatever values a new TimesheetSetup holds.
        objTimesheetSetups.Save(objTimesheetSetup)
    End Sub

    ''' <summary>
    ''' Sends the account's e-mail on a low priority thread.
    ''' </summary>
    Private Sub SendEmail(ByVal objAccount As Account)
        Dim t As System.Threading.Thread
        ' ParameterizedThreadStart passes a single Object, so the account is wrapped in a
        ' one-element array. SendEmailUsingThread receives that array, not the Account itself.
        Dim args As Object = New Object() {objAccount}
        ' SendEmailUsingThread must accept a single Object parameter to match
        ' ParameterizedThreadStart.
        t = New System.Threading.Thread(AddressOf SendEmailUsingThread)
        ' Lowest priority lets the mail work yield to the other threads in the process.
        t.Priority = Threading.ThreadPriority.Lowest
        ' Start returns at once, so the caller does not wait for the mail to be sent, and an
        ' exception thrown inside the thread never reaches this method.
        t.Start(args)
    End Sub
#End Region

End Class
