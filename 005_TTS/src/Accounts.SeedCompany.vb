' Seeds a new account with its starting reference data: a default location, a standard time-off
' policy with six time-off types, a holiday type, three working types, a working-day schedule, a
' per-hour billing type, a first employee with a role and a billing-rate history row, an
' organization record, three project types, and a default tax zone with six tax codes. Each method
' builds one entity from the account's id, time zone and interface language. It saves that entity
' through the matching collection class, and when a later step needs the new id, it keeps that id
' in a class field such as gudLocationId or gudTaxZoneId. Those shared fields make the call order
' matter. The location, time-off, holiday, working, working-day and billing methods must run
' before SaveEmployee, which reads their ids. SaveEmployee must run before SaveEmployeeRole, and
' SaveTaxZone before SaveTaxCode.
Imports System.Data.SqlClient

Partial Public Class Accounts
    Inherits BaseTable

#Region "    Save"

    ''' <summary>
    ''' Creates the account's one default location with ID 1 and stores the id returned by Save in
    ''' gudLocationId, which SaveEmployee copies into the first employee's LocationId. If this runs
    ''' after SaveEmployee, the employee gets whatever gudLocationId held before.
    ''' </summary>
    Private Sub SaveLocation(ByVal objAccount As Account)
        Dim Locationobj As Location = New Location
        Dim LocationObjs As Locations = New Locations
        Locationobj.AccountId = objAccount.AccountId
        Locationobj.CreatedById = New Guid("00000000-0000-0000-0000-000000000000")
        ' Now is the server's local time, and ConvertTime shifts it into the account's zone.
        ' FindSystemTimeZoneById throws if TimeZoneValue is not a zone id the machine knows, which
        ' stops this step and every later one. Each date field in this file repeats the conversion
        ' separately, so two stamps on one record can differ by a few ticks.
        Locationobj.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(objAccount.TimeZone.TimeZoneValue))
        Locationobj.ID = 1
        ' The language id is compared as text against ru-RU. A neutral ru, or any other culture,
        ' falls into the English branch. The same two-way switch picks the names in every method
        ' below.
        Select Case objAccount.UserInterfaceLanguageId.ToString
            Case "ru-RU"
                Locationobj.Name = "Расположение по умолчанию"
            Case Else
                Locationobj.Name = "Default Location"
        End Select

        Locationobj.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(objAccount.TimeZone.TimeZoneValue))
        ' Every record built in this file gets this same StatusId, except the employee role and
        ' the billing-rate history row, which set none.
        Locationobj.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
        ' Save hands back the stored location, and the id is read from that returned object, not
        ' from the one built above.
        Locationobj = LocationObjs.Save(Locationobj)
        gudLocationId = Locationobj.LocationId
    End Sub

    ''' <summary>
    ''' Saves the standard time-off policy first, then six time-off types, and after each type one
    ''' policy-detail row linking it to that policy, so all six types share a single policy id.
    ''' Holiday and Sick Leave (I = 1 and I = 4) are saved with IsRequestRequired False, and the
    ''' other four are saved with True.
    ''' </summary>
    Private Sub SaveTimeOffType(ByVal ObjAccount As Account)
        Dim gudPolicyId As Guid = SaveTimeOffPolicy(ObjAccount)
        Dim ObjTimeOffObjs As TimeOffTypes = New TimeOffTypes
        For I = 1 To 6
            Dim ObjTimeOff As TimeOffType = New TimeOffType
            ObjTimeOff.AccountId = ObjAccount.AccountId
            ObjTimeOff.CreatedById = New Guid("00000000-0000-0000-0000-000000000000")
            ObjTimeOff.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
            Select Case ObjAccount.UserInterfaceLanguageId.ToString
                Case "ru-RU"
                    Select Case I
                        Case 1
                            ObjTimeOff.Name = "праздник"
                            ObjTimeOff.IsRequestRequired = False
                        Case 2
                            ObjTimeOff.Name = "другие"
                            ObjTimeOff.IsRequestRequired = True
                        Case 3
                            ObjTimeOff.Name = "Личная Оставить"
                            ObjTimeOff.IsRequestRequired = True
                        Case 4
                            ObjTimeOff.Name = "Отпуск по болезни"
                            ObjTimeOff.IsRequestRequired = False
                        Case 5
                            ObjTimeOff.Name = "обучение"
                            ObjTimeOff.IsRequestRequired = True
                        Case 6
                            ObjTimeOff.Name = "отпуск"
                            ObjTimeOff.IsRequestRequired = True
                    End Select
                Case Else
                    Select Case I
                        Case 1
                            ObjTimeOff.Name = "Holiday"
                            ObjTimeOff.IsRequestRequired = False
                        Case 2
                            ObjTimeOff.Name = "Other"
                            ObjTimeOff.IsRequestRequired = True
                        Case 3
                            ObjTimeOff.Name = "Personal Leave"
                            ObjTimeOff.IsRequestRequired = True
                        Case 4
                            ObjTimeOff.Name = "Sick Leave"
                            ObjTimeOff.IsRequestRequired = False
                        Case 5
                            ObjTimeOff.Name = "Training"
                            ObjTimeOff.IsRequestRequired = True
                        Case 6
                            ObjTimeOff.Name = "Vacation"
                            ObjTimeOff.IsRequestRequired = True
                    End Select
            End Select
            ObjTimeOff.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
            ObjTimeOff.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
            ObjTimeOff = ObjTimeOffObjs.Save(ObjTimeOff)
            ' The detail row needs the TimeOffTypeId carried by the saved object, so it is written
            ' only after Save, from the returned instance.
            SaveTimeOffPolicyDetial(ObjAccount, ObjTimeOff, gudPolicyId)
            ObjTimeOff = Nothing
        Next
    End Sub

    ''' <summary>
    ''' Saves one policy named Standard, or its Russian form, and returns the new id. It also keeps
    ''' the id in gudTimeOffPolicyId, which SaveEmployee copies into EmployeeTimeOffPolicyId, so the
    ''' first employee is put on this policy.
    ''' </summary>
    Private Function SaveTimeOffPolicy(ByVal ObjAccount As Account) As Guid
        Dim ObjTimeOffPolicy As TimeOffPolicy = New TimeOffPolicy
        Dim ObjTimeOffPolicyObjs As TimeOffPolicys = New TimeOffPolicys
        ObjTimeOffPolicy.AccountId = ObjAccount.AccountId
        ObjTimeOffPolicy.CreatedById = New Guid("00000000-0000-0000-0000-000000000000")
        ObjTimeOffPolicy.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        Select Case ObjAccount.UserInterfaceLanguageId.ToString
            Case "ru-RU"
                ObjTimeOffPolicy.Name = "стандарт"

            Case Else
                ObjTimeOffPolicy.Name = "Standard"
        End Select
        ObjTimeOffPolicy.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        ObjTimeOffPolicy.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
        ObjTimeOffPolicy.TimeOffPolicyId = New Guid("00000000-0000-0000-0000-000000000000")
        ObjTimeOffPolicy = ObjTimeOffPolicyObjs.Save(ObjTimeOffPolicy)
        gudTimeOffPolicyId = ObjTimeOffPolicy.TimeOffPolicyId
        Return ObjTimeOffPolicy.TimeOffPolicyId
    End Function

    ''' <summary>
    ''' Writes the accrual settings for one time-off type under one policy. EarnPeriodId and
    ''' ResetAtId both receive the same fixed id, and every detail row created by SaveTimeOffType
    ''' gets identical hour values, so the six types differ only in their TimeOffTypeId.
    ''' </summary>
    Private Sub SaveTimeOffPolicyDetial(ByVal ObjAccount As Account, ByVal ObjTimeOffType As TimeOffType, ByVal ObjTimeOffPolicyId As Guid)
        Dim ObjTimeOffPolicyDetial As TimeOffPolicyDetial = New TimeOffPolicyDetial
        Dim ObjTimeOffPolicyDetialObjs As TimeOffPolicyDetials = New TimeOffPolicyDetials
        ObjTimeOffPolicyDetial.AccountId = ObjAccount.AccountId
        ObjTimeOffPolicyDetial.CreatedById = New Guid("00000000-0000-0000-0000-000000000000")
        ObjTimeOffPolicyDetial.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        ObjTimeOffPolicyDetial.EarnPeriodId = New Guid("a98755fe-331f-4d5a-a687-ddda44619aa6")
        ObjTimeOffPolicyDetial.EffectiveDate = New Date(1900, 1, 1)
        ' InitialSetToHours, MaximumAvailableHour and ResetHours are all 80, so the starting
        ' level, the cap and the reset level coincide. Against the 8 HoursPerDay set in
        ' SaveWorkingDayType, 80 hours works out to 10 days for each type.
        ObjTimeOffPolicyDetial.InitialSetToHours = 80
        ObjTimeOffPolicyDetial.MaximumAvailableHour = 80
        ObjTimeOffPolicyDetial.ResetAtId = New Guid("a98755fe-331f-4d5a-a687-ddda44619aa6")
        ObjTimeOffPolicyDetial.ResetHours = 80
        ObjTimeOffPolicyDetial.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        ObjTimeOffPolicyDetial.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
        ObjTimeOffPolicyDetial.TimeOffPolicyId = ObjTimeOffPolicyId
        ObjTimeOffPolicyDetial.TimeOffTypeId = ObjTimeOffType.TimeOffTypeId
        ObjTimeOffPolicyDetialObjs.Save(ObjTimeOffPolicyDetial)
    End Sub

    ''' <summary>
    ''' Creates one holiday type named US, or its Russian form, and keeps the returned id in
    ''' gudHolidayTypeId, which SaveEmployee uses for the employee's HolidayTypeId.
    ''' </summary>
    Private Sub SaveHolidayType(ByVal ObjAccount As Account)
        Dim ObjHolidayType As HolidayType = New HolidayType
        Dim ObjHolidayTypeObjs As HolidayTypes = New HolidayTypes
        ObjHolidayType.AccountId = ObjAccount.AccountId
        ObjHolidayType.CreatedById = New Guid("00000000-0000-0000-0000-000000000000")
        ObjHolidayType.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        Select Case ObjAccount.UserInterfaceLanguageId.ToString
            Case "ru-RU"
                ObjHolidayType.Name = "США"

            Case Else
                ObjHolidayType.Name = "US"
        End Select

        ObjHolidayType.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        ObjHolidayType.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
        ObjHolidayType = ObjHolidayTypeObjs.Save(ObjHolidayType)
        gudHolidayTypeId = ObjHolidayType.HolidayTypeId
    End Sub

    ''' <summary>
    ''' Saves three working types with IDs 1 to 3 and codes ST, OT and TR; the codes are the same in
    ''' both languages. gudWorkingTypeId is overwritten on each pass, so after the loop it holds the
    ''' id of the third record, Travel, and that is the WorkTypeId SaveEmployee gives the first
    ''' employee.
    ''' </summary>
    Private Sub SaveWorkingType(ByVal ObjAccount As Account)
        Dim ObjWorkingTypeObjs As WorkingTypes = New WorkingTypes
        For I = 1 To 3
            Dim ObjWorkingType As WorkingType = New WorkingType
            ObjWorkingType.AccountId = ObjAccount.AccountId
            ObjWorkingType.CreatedById = New Guid("00000000-0000-0000-0000-000000000000")
            ObjWorkingType.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
            Select Case ObjAccount.UserInterfaceLanguageId.ToString
                Case "ru-RU"
                    Select Case I
                        Case 1
                            ObjWorkingType.Name = "стандарт"
                            ObjWorkingType.Code = "ST"
                            ObjWorkingType.ID = 1
                        Case 2
                            ObjWorkingType.Name = "дополнительное время"
                            ObjWorkingType.Code = "OT"
                            ObjWorkingType.ID = 2
                        Case 3
                            ObjWorkingType.Name = "путешествовать"
                            ObjWorkingType.Code = "TR"
                            ObjWorkingType.ID = 3
                    End Select
                Case Else
                    Select Case I
                        Case 1
                            ObjWorkingType.Name = "Standard"
                            ObjWorkingType.Code = "ST"
                            ObjWorkingType.ID = 1
                        Case 2
                            ObjWorkingType.Name = "Over Time"
                            ObjWorkingType.Code = "OT"
                            ObjWorkingType.ID = 2
                        Case 3
                            ObjWorkingType.Name = "Travel"
                            ObjWorkingType.Code = "TR"
                            ObjWorkingType.ID = 3
                    End Select
            End Select
            ObjWorkingType.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
            ObjWorkingType.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
            ObjWorkingType = ObjWorkingTypeObjs.Save(ObjWorkingType)
            gudWorkingTypeId = ObjWorkingType.WorkingTypeId
            ObjWorkingType = Nothing
        Next
    End Sub

    ''' <summary>
    ''' Builds the account's standard working-day rules: 8 hours per day within a 0 to 24 range, 0
    ''' to 60 hours per period, Monday to Friday marked as working days, no timesheet locking, and
    ''' fixed week-start and timesheet-period ids. The saved id goes to gudWorkingDayTypeId for
    ''' SaveEmployee.
    ''' </summary>
    Private Sub SaveWorkingDayType(ByVal ObjAccount As Account)
        Dim ObjWorkingDayType As WorkingDayType = New WorkingDayType
        Dim ObjWorkingDayTypeObjs As WorkingDayTypes = New WorkingDayTypes
        ObjWorkingDayType.AccountId = ObjAccount.AccountId
        ObjWorkingDayType.CreatedById = New Guid("00000000-0000-0000-0000-000000000000")
        ObjWorkingDayType.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        ObjWorkingDayType.EnableBalanceValidationForTimeOff = True
        ObjWorkingDayType.HoursPerDay = 8
        ObjWorkingDayType.MaximumHoursPerDay = 24
        ObjWorkingDayType.MinimumHoursPerDay = 0
        Select Case ObjAccount.UserInterfaceLanguageId.ToString
            Case "ru-RU"
                ObjWorkingDayType.Name = "стандарт"

            Case Else
                ObjWorkingDayType.Name = "Standard"
        End Select
        ObjWorkingDayType.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        ObjWorkingDayType.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
        ObjWorkingDayType.TimesheetPeriodTypeId = New Guid("00000000-0000-0000-0000-000000000000")
        ObjWorkingDayType.MaximumHoursPerPeriod = 60
        ObjWorkingDayType.MinimumHoursPerPeriod = 0
        ObjWorkingDayType.LockAllNextTimesheets = False
        ObjWorkingDayType.LockAllPeriodExceptNext = 0
        ObjWorkingDayType.LockAllPeriodExceptPrevious = 0
        ' This second assignment comes after the True set above, so the value saved for
        ' EnableBalanceValidationForTimeOff is False.
        ObjWorkingDayType.EnableBalanceValidationForTimeOff = False
        ObjWorkingDayType.WorkingDayMonday = True
        ObjWorkingDayType.WorkingDayTuesday = True
        ObjWorkingDayType.WorkingDayWednesday = True
        ObjWorkingDayType.WorkingDayThursday = True
        ObjWorkingDayType.WorkingDayFriday = True
        ObjWorkingDayType.WeekStartDayId = New Guid("58d58796-91ba-4506-acf0-491a3f1e8818")
        ' This replaces the TimesheetPeriodTypeId assigned earlier in the method, and the parsed
        ' value is the one saved.
        ObjWorkingDayType.TimesheetPeriodTypeId = Guid.Parse("08098381-335f-4a03-b224-e7a19e1d6aa0")
        ObjWorkingDayType = ObjWorkingDayTypeObjs.Save(ObjWorkingDayType)
        gudWorkingDayTypeId = ObjWorkingDayType.WorkingDayTypeId
    End Sub

    ''' <summary>
    ''' Saves one per-hour billing type. Both language branches give it the same billing category
    ''' id, and the branch only changes its name.
    ''' </summary>
    Private Sub SaveBillingType(ByVal ObjAccount As Account)
        Dim ObjBillingType As BillingType
        Dim ObjBillingTypeObjs As BillingTypes = New BillingTypes
        ObjBillingType = New BillingType
        ObjBillingType.AccountId = ObjAccount.AccountId
        ObjBillingType.CreatedById = New Guid("00000000-0000-0000-0000-000000000000")
        ObjBillingType.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        ObjBillingType.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
        Select Case ObjAccount.UserInterfaceLanguageId.ToString
            Case "ru-RU"
                ObjBillingType.Name = "В Час"
                ObjBillingType.BillingCategoryId = New Guid("3f28c80e-37ea-441e-996b-08381a985617")
            Case Else
                ObjBillingType.Name = "Per Hour"
                ObjBillingType.BillingCategoryId = New Guid("3f28c80e-37ea-441e-996b-08381a985617")
        End Select
        gudBillingTypeId = ObjBillingType.BillingTypeId
        ObjBillingType = ObjBillingTypeObjs.Save(ObjBillingType)
        ObjBillingType = Nothing
    End Sub

    ''' <summary>
    ''' Creates the account's first employee from the owner's contact details on the account and the
    ''' ids left in class fields by the earlier save methods. gudDepartmentId and gudEmployeeTypeId
    ''' are read here but not assigned anywhere in this file, so they must already hold the intended
    ''' ids. After saving, it adds the employee's time-off status records and first billing-rate
    ''' history row, and sends an email for one account type. It returns the saved employee, whose
    ''' EmployeeId is also kept in gudEmployeeId for SaveEmployeeRole.
    ''' </summary>
    Private Function SaveEmployee(ByVal ObjAccount As Account, Optional ByVal strMonthlyPackage As String = "") As Employee
        Dim ObjEmployee As Employee = New Employee
        Dim ObjEmployeeObjs As Employees = New Employees
        ObjEmployee.BillingRateCurrencyId = ObjAccount.CurrencyId
        ObjEmployee.EmployeeTypeId = gudEmployeeTypeId
        ObjEmployee.AccountId = ObjAccount.AccountId
        ObjEmployee.Address1 = ObjAccount.Address1
        ObjEmployee.Address2 = ObjAccount.Address2
        ' The billing and employee rates both start at 0, in the account's currency, from the
        ' current time in the account's zone. SaveEmployeeBillingRateHistory copies these values
        ' into the first history row.
        ObjEmployee.BillingRate = 0
        ObjEmployee.BillingRateStartDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        ObjEmployee.BillingTypeId = gudBillingTypeId
        ObjEmployee.City = ObjAccount.City
        ObjEmployee.Color = "teal"
        ObjEmployee.CreatedById = New Guid("00000000-0000-0000-0000-000000000000")
        ObjEmployee.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        ObjEmployee.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        ObjEmployee.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
        ObjEmployee.CountryId = ObjAccount.CountryId
        ObjEmployee.DepartmentId = gudDepartmentId
        ObjEmployee.EmailAddress = ObjAccount.EmailAddress
        ObjEmployee.EmployeeRate = 0
        ObjEmployee.EmployeeRateCurrencyId = ObjAccount.CurrencyId
        ObjEmployee.EmployeeTimeOffPolicyId = gudTimeOffPolicyId
        ObjEmployee.FirstName = ObjAccount.FirstName
        ObjEmployee.HiredDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        ObjEmployee.HolidayTypeId = gudHolidayTypeId
        ObjEmployee.ID = 1
        ObjEmployee.LastName = ObjAccount.LastName
        ObjEmployee.LocationId = gudLocationId
        ObjEmployee.Layout = "default"
        ObjEmployee.LayoutTop = "default"
        ' The login id is the account's email address, and the password is copied from the account
        ' exactly as the account object holds it.
        ObjEmployee.LoginId = ObjAccount.EmailAddress
        ObjEmployee.MiddleInitial = ObjAccount.MiddleName
        ObjEmployee.Password = ObjAccount.Password
        ObjEmployee.State = ObjAccount.StateProvince
        ' The id of the account's time-off approval chain, which SaveApproval saves under it.
        gudApprovalId = Guid.NewGuid()
        ' NewGuid produces a new id on every call, so calling SaveEmployee a second time gives
        ' that employee a different approval id and overwrites gudApprovalId.
        ObjEmployee.TimeOffApprovalTypeId = gudApprovalId
        ObjEmployee.TimezoneId = ObjAccount.TimeZoneId
        ObjEmployee.WorkingDayTypeId = gudWorkingDayTypeId
        ObjEmployee.Zip = ObjAccount.ZipCode
        ObjEmployee.WorkTypeId = gudWorkingTypeId
        ' Save comes before the status, history and email steps because each of them needs the
        ' EmployeeId found on the returned employee.
        ObjEmployee = ObjEmployeeObjs.Save(ObjEmployee)
        gudEmployeeId = ObjEmployee.EmployeeId
        ' Receives the saved employee, which already carries the EmployeeTimeOffPolicyId taken
        ' from gudTimeOffPolicyId.
        SaveSetEmployeeTimeOffStatusRecords(ObjEmployee)

        SaveEmployeeBillingRateHistory(ObjEmployee)

        ' The email is sent only when the account type id, as text, equals this one id. Other
        ' account types are seeded without it, and strMonthlyPackage is not used in that case.
        If ObjAccount.AccountTypeId.ToString = "6c4255f1-91c1-46b0-b0f9-dd183e6426bb" Then
            SendEmail(ObjEmployee, ObjAccount, strMonthlyPackage)
        End If

        Return ObjEmployee
    End Function

    ''' <summary>
    ''' Opens the employee's billing-rate history with one row copying the current billing rate,
    ''' employee rate and rate start and end dates. SaveEmployee passes in the saved employee, so
    ''' EmployeeId is already filled in.
    ''' </summary>
    Private Sub SaveEmployeeBillingRateHistory(ByVal objEmployee As Employee)
        Dim obj As EmployeeBillingRateHistory = New EmployeeBillingRateHistory
        Dim objs As EmployeeBillingRateHistorys = New EmployeeBillingRateHistorys
        obj.EmployeeId = objEmployee.EmployeeId
        obj.BillingRate = objEmployee.BillingRate
        obj.EmployeeRate = objEmployee.EmployeeRate
        obj.StartDate = objEmployee.BillingRateStartDate
        ' BillingRateEndDate is not assigned in SaveEmployee, so this copies whatever value the
        ' saved employee carries for it.
        obj.EnadDate = objEmployee.BillingRateEndDate
        objs.Save(obj)
    End Sub

    ''' <summary>
    ''' Gives the employee in gudEmployeeId one fixed role id, so this must run after SaveEmployee.
    ''' Run earlier, it would attach the role to whatever id the field held at that time.
    ''' </summary>
    Private Sub SaveEmployeeRole(ByVal ObjAccount As Account)
        Dim ObjEmployeeRole As EmployeeRole = New EmployeeRole
        Dim ObjEmployeeRoleObjs As EmployeeRoles = New EmployeeRoles
        ObjEmployeeRole.AccountId = ObjAccount.AccountId
        ObjEmployeeRole.EmployeeId = gudEmployeeId
        ObjEmployeeRole.RoleId = New Guid("40660cae-ea8f-420c-966f-eb0d1eb4a023")
        ObjEmployeeRoleObjs.Save(ObjEmployeeRole)
    End Sub

    ''' <summary>
    ''' Copies the account's address, contact and time-zone fields into one organization record
    ''' named after the account's FirstName. Nothing later reads the organization's id, so the
    ''' object returned by Save is not kept.
    ''' </summary>
    Private Sub SaveOrganization(ByVal ObjAccount As Account)
        Dim ObjOrganization As Organization = New Organization
        Dim ObjOrganizationObjs As Organizations = New Organizations
        ObjOrganization.AccountId = ObjAccount.AccountId
        ObjOrganization.Address1 = ObjAccount.Address1
        ObjOrganization.Address2 = ObjAccount.Address2
        ObjOrganization.City = ObjAccount.City
        ObjOrganization.CountryId = ObjAccount.CountryId
        ObjOrganization.CreatedById = New Guid("00000000-0000-0000-0000-000000000000")
        ObjOrganization.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        ObjOrganization.Email = ObjAccount.EmailAddress
        ObjOrganization.Fax = ObjAccount.Fax
        ' The organization name comes from FirstName, not from any company-name field, so it
        ' matches the first employee's first name.
        ObjOrganization.Name = ObjAccount.FirstName
        ObjOrganization.Telephones = ObjAccount.Telephone
        ObjOrganization.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        ObjOrganization.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
        ObjOrganization.TimeZoneId = ObjAccount.TimeZoneId
        ObjOrganization.ZipCode = ObjAccount.ZipCode
        ObjOrganizationObjs.Save(ObjOrganization)
    End Sub

    ''' <summary>
    ''' Saves three project types with IDs 1 to 3, named Technology, Marketing and Training in
    ''' English. No later step reads their ids, so none is kept.
    ''' </summary>
    Private Sub SaveProjectType(ByVal ObjAccount As Account)
        Dim ObjProjectTypeObjs As ProjectTypes = New ProjectTypes
        For I = 1 To 3
            Dim ObjProjectType As ProjectType = New ProjectType
            ObjProjectType.AccountId = ObjAccount.AccountId
            ObjProjectType.CreatedById = New Guid("00000000-0000-0000-0000-000000000000")
            ObjProjectType.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
            ObjProjectType.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
            ObjProjectType.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
            Select Case ObjAccount.UserInterfaceLanguageId.ToString
                Case "ru-RU"
                    Select Case I
                        Case 1
                            ObjProjectType.ID = 1
                            ObjProjectType.Name = "технология"
                        Case 2
                            ObjProjectType.ID = 2
                            ObjProjectType.Name = "маркетинг"
                        Case 3
                            ObjProjectType.ID = 3
                            ObjProjectType.Name = "обучение"
                    End Select
                Case Else
                    Select Case I
                        Case 1
                            ObjProjectType.ID = 1
                            ObjProjectType.Name = "Technology"
                        Case 2
                            ObjProjectType.ID = 2
                            ObjProjectType.Name = "Marketing"
                        Case 3
                            ObjProjectType.ID = 3
                            ObjProjectType.Name = "Training"
                    End Select
            End Select
            ObjProjectTypeObjs.Save(ObjProjectType)
            ObjProjectType = Nothing
        Next
    End Sub

    ''' <summary>
    ''' Saves one tax zone named Default and keeps the returned id in gudTaxZoneId. SaveTaxCode
    ''' files every tax code under that id, so this method must run first.
    ''' </summary>
    Private Sub SaveTaxZone(ByVal ObjAccount As Account)
        Dim ObjTaxZone As TaxZone = New TaxZone
        Dim ObjTaxZoneObjs As TaxZones = New TaxZones
        ObjTaxZone.AccountId = ObjAccount.AccountId
        ObjTaxZone.CreatedById = New Guid("00000000-0000-0000-0000-000000000000")
        ObjTaxZone.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        ObjTaxZone.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        ObjTaxZone.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
        Select Case ObjAccount.UserInterfaceLanguageId.ToString
            Case "ru-RU"
                ObjTaxZone.Name = "По Умолчанию"
            Case Else
                ObjTaxZone.Name = "Default"
        End Select
        ObjTaxZone = ObjTaxZoneObjs.Save(ObjTaxZone)
        gudTaxZoneId = ObjTaxZone.TaxZoneId
    End Sub

    ''' <summary>
    ''' Saves six tax codes with IDs 1 to 6 under the zone in gudTaxZoneId. GST, PST and VAT keep
    ''' the same names in both languages. Five codes carry formula text that scales Net by a rate:
    ''' GST at Net * 0.05 on a Net of 200 gives 10, and VAT at Net * 0.15 on the same Net gives 30.
    ''' </summary>
    Private Sub SaveTaxCode(ByVal ObjAccount As Account)
        Dim ObjTaxCodeObjs As TaxCodes = New TaxCodes
        For I = 1 To 6
            Dim ObjTaxCode As TaxCode = New TaxCode
            ObjTaxCode.AccountId = ObjAccount.AccountId
            ObjTaxCode.CreatedById = New Guid("00000000-0000-0000-0000-000000000000")
            ObjTaxCode.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
            ObjTaxCode.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
            ObjTaxCode.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
            ObjTaxCode.TaxZoneId = gudTaxZoneId
            Select Case ObjAccount.UserInterfaceLanguageId.ToString
                Case "ru-RU"
                    Select Case I
                        Case 1
                            ObjTaxCode.ID = 1
                            ObjTaxCode.Name = "Налог аэропорта"
                            ' Airport Tax is given the plain number 10.0 rather than an expression
                            ' in Net, and both language branches do the same.
                            ObjTaxCode.Formula = 10.0
                        Case 2
                            ObjTaxCode.ID = 2
                            ObjTaxCode.Name = "GST"
                            ObjTaxCode.Formula = "Net * 0.05"
                        Case 3
                            ObjTaxCode.ID = 3
                            ObjTaxCode.Name = "Налоговый Отель"
                            ObjTaxCode.Formula = "Net * 0.06"
                        Case 4
                            ObjTaxCode.ID = 4
                            ObjTaxCode.Name = "PST"
                            ObjTaxCode.Formula = "Net * 0.07"
                        Case 5
                            ObjTaxCode.ID = 5
                            ObjTaxCode.Name = "Налог на продажу, общий"
                            ObjTaxCode.Formula = "Net * 0.065"
                        Case 6
                            ObjTaxCode.ID = 6
                            ObjTaxCode.Name = "VAT"
                            ObjTaxCode.Formula = "Net * 0.15"
                    End Select
                Case Else
                    Select Case I
                        Case 1
                            ObjTaxCode.ID = 1
                            ObjTaxCode.Name = "Airport Tax"
                            ObjTaxCode.Formula = 10.0
                        Case 2
                            ObjTaxCode.ID = 2
                            ObjTaxCode.Name = "GST"
                            ObjTaxCode.Formula = "Net * 0.05"
                        Case 3
                            ObjTaxCode.ID = 3
                            ObjTaxCode.Name = "Hotel Tax"
                            ObjTaxCode.Formula = "Net * 0.06"
                        Case 4
                            ObjTaxCode.ID = 4
                            ObjTaxCode.Name = "PST"
                            ObjTaxCode.Formula = "Net * 0.07"
                        Case 5
                            ObjTaxCode.ID = 5
                            ObjTaxCode.Name = "State Sale Tax"
                            ObjTaxCode.Formula = "Net * 0.065"
                        Case 6
                            ObjTaxCode.ID = 6
                            ObjTaxCode.Name = "VAT"
                            ObjTaxCode.Formula = "Net * 0.15"
                    End Select
            End Select
            ' The saved tax code's id is not needed afterwards, so the object returned by Save is
            ' not kept.
            ObjTaxCodeObjs.Save(ObjTaxCode)
            ObjTaxCode = Nothing
        Next
    End Sub

#End Region

End Class
