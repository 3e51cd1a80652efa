' Seeds a new account with default lookup data: expense types, expenses, payment methods, project
' roles, a timesheet setup, a time-off approval and its detail step, holidays, email-notification
' links and a task type. Each Private Sub takes the Account, fills new entity objects field by
' field and passes each one to its collection class's Save. Names come from a Russian list when
' the account's UserInterfaceLanguageId is "ru-RU" and from an English list otherwise, and
' timestamps are Now converted into the account's own time zone. SaveExpense finds each expense's
' type by name, so SaveExpenseType must already have run for the account in the same language.
' SaveApprovalDetial reads gudApprovalId, which SaveApproval writes back after saving, and it also
' reads gudEmployeeId; that field and gudHolidayTypeId are read here but not assigned by these
' methods.
Imports System.Data.SqlClient
Imports System.Xml.Serialization
Imports TTSL

Partial Public Class Accounts
    Inherits BaseTable
#Region "Member Varaiables"
#End Region

#Region "Expense Types"
    ''' <summary>
    ''' Saves thirteen expense types for the account, one per pass of the loop, with ID equal to the
    ''' loop counter. Only Air Travel, Hotel, Food and Entertainment (Case 1, 2, 10 and 12, and
    ''' their Russian counterparts) get a TaxCodeId; Hotel, Food and Entertainment share one value.
    ''' The other types keep whatever TaxCodeId a new ExpenseType starts with. The names saved here
    ''' are the keys SaveExpense looks up later, so renaming a type here means renaming the matching
    ''' expense there.
    ''' </summary>
    Private Sub SaveExpenseType(ByVal ObjAccount As Account)
        Dim objExpenseTypes As New ExpenseTypes
        ' The loop bound must equal the number of Case branches. A value of i with no Case would
        ' reach Save with only the shared fields set and no ID or Name.
        For i As Integer = 1 To 13
            ' A fresh ExpenseType is built on every pass so that nothing from an earlier case
            ' carries over. For example, the TaxCodeId set for Air Travel when i = 1 is not on
            ' Auto Rental when i = 3.
            Dim objExpenseType As New ExpenseType
            objExpenseType.AccountId = ObjAccount.AccountId
            objExpenseType.CreatedById = New Guid("00000000-0000-0000-0000-000000000000")
            ' Converts the server's local Now into the account's time zone. FindSystemTimeZoneById
            ' throws if TimeZoneValue is not a zone id known to the machine, and the exception
            ' leaves the method before this record is saved. CreationDate and StatusChangeDate
            ' each make their own call, so the two values can differ by a few ticks.
            objExpenseType.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
            objExpenseType.IsShowQuantity = True
            objExpenseType.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
            ' All seeded records in this file except the email-notification links get this same
            ' StatusId value.
            objExpenseType.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
            objExpenseType.QuantityCaption = ""
            ' The branch depends on the exact text "ru-RU". Any other language id, including a
            ' bare "ru", gets the English names. Both branches use the same Case numbering and
            ' IDs, so a type has the same ID in either language.
            If ObjAccount.UserInterfaceLanguageId.ToString = "ru-RU" Then
                Select Case i
                    Case 1
                        objExpenseType.ID = 1
                        objExpenseType.Name = "Воздушные путешествия"
                        objExpenseType.TaxCodeId = New Guid("883b9fb1-1eac-4b5d-b68f-c2b7db19857a")
                    Case 2
                        objExpenseType.ID = 2
                        objExpenseType.Name = "отель"
                        objExpenseType.TaxCodeId = New Guid("40db6a71-f7e6-4f1b-b23c-71f34d955fff")
                    Case 3
                        objExpenseType.ID = 3
                        objExpenseType.Name = "Авто Прокат"
                    Case 4
                        objExpenseType.ID = 4
                        objExpenseType.Name = "такси"
                    Case 5
                        objExpenseType.ID = 5
                        objExpenseType.Name = "телефон"
                    Case 6
                        objExpenseType.ID = 6
                        objExpenseType.Name = "парковка"
                    Case 7
                        objExpenseType.ID = 7
                        objExpenseType.Name = "Платные"
                    Case 8
                        objExpenseType.ID = 8
                        objExpenseType.Name = "Автомобиль Пробег"
                    Case 9
                        objExpenseType.ID = 9
                        objExpenseType.Name = "газ"
                    Case 10
                        objExpenseType.ID = 10
                        objExpenseType.Name = "еда"
                        objExpenseType.TaxCodeId = New Guid("40db6a71-f7e6-4f1b-b23c-71f34d955fff")
                    Case 11
                        objExpenseType.ID = 11
                        objExpenseType.Name = "принадлежностей"
                    Case 12
                        objExpenseType.ID = 12
                        objExpenseType.Name = "развлечения"
                        objExpenseType.TaxCodeId = New Guid("40db6a71-f7e6-4f1b-b23c-71f34d955fff")
                    Case 13
                        objExpenseType.ID = 13
                        objExpenseType.Name = "Другие"

                End Select
            Else
                Select Case i
                    Case 1
                        objExpenseType.ID = 1
                        objExpenseType.Name = "Air Travel"
                        objExpenseType.TaxCodeId = New Guid("883b9fb1-1eac-4b5d-b68f-c2b7db19857a")
                    Case 2
                        objExpenseType.ID = 2
                        objExpenseType.Name = "Hotel"
                        objExpenseType.TaxCodeId = New Guid("40db6a71-f7e6-4f1b-b23c-71f34d955fff")
                    Case 3
                        objExpenseType.ID = 3
                        objExpenseType.Name = "Auto Rental"
                    Case 4
                        objExpenseType.ID = 4
                        objExpenseType.Name = "Taxi"
                    Case 5
                        objExpenseType.ID = 5
                        objExpenseType.Name = "Telephone"
                    Case 6
                        objExpenseType.ID = 6
                        objExpenseType.Name = "Parking"
                    Case 7
                        objExpenseType.ID = 7
                        objExpenseType.Name = "Toll"
                    Case 8
                        objExpenseType.ID = 8
                        objExpenseType.Name = "Car Mileage"
                    Case 9
                        objExpenseType.ID = 9
                        objExpenseType.Name = "Gas"
                    Case 10
                        objExpenseType.ID = 10
                        objExpenseType.Name = "Food"
                        objExpenseType.TaxCodeId = New Guid("40db6a71-f7e6-4f1b-b23c-71f34d955fff")
                    Case 11
                        objExpenseType.ID = 11
                        objExpenseType.Name = "Supplies"
                    Case 12
                        objExpenseType.ID = 12
                        objExpenseType.Name = "Entertainment"
                        objExpenseType.TaxCodeId = New Guid("40db6a71-f7e6-4f1b-b23c-71f34d955fff")
                    Case 13
                        objExpenseType.ID = 13
                        objExpenseType.Name = "Others"

                End Select
            End If
            ' One ExpenseTypes instance saves all thirteen records, one Save call per pass.
            objExpenseTypes.Save(objExpenseType)
            objExpenseType = Nothing
        Next
    End Sub
#End Region

#Region "Expenses"

    ''' <summary>
    ''' Saves thirteen expenses, one for each expense type. Each is linked to its type by looking up
    ''' the name it was just given through GetExpenseTypeIdByName. Every expense starts billable,
    ''' with a DefaultExpenseRate of 0 and rate editing left enabled.
    ''' </summary>
    Private Sub SaveExpense(ByVal ObjAccount As Account)
        Dim objExpenses As New Expenses
        ' Each pass sets Name before the lookup reads it, so the order of the two assignments
        ' inside every Case matters.
        For i As Integer = 1 To 13
            Dim objExpense As New Expense
            objExpense.AccountId = ObjAccount.AccountId
            objExpense.Billable = True
            objExpense.CreatedById = New Guid("00000000-0000-0000-0000-000000000000")
            objExpense.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
            objExpense.DefaultExpenseRate = 0
            objExpense.DisabledEditingOfRate = False
            objExpense.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
            objExpense.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
            ' Uses the same test as SaveExpenseType, so both methods pick the same language for
            ' the same account and the names they use agree.
            If ObjAccount.UserInterfaceLanguageId.ToString = "ru-RU" Then
                Select Case i
                    Case 1
                        objExpense.ID = 1
                        objExpense.Name = "Воздушные путешествия"
                        ' Every Case repeats this lookup, so seeding expenses costs one
                        ' GetExpenseTypes query per expense. Each Russian name here has to be
                        ' spelled exactly as in SaveExpenseType; for example, "еда" here must
                        ' match "еда" there, or the lookup finds nothing.
                        objExpense.ExpenseTypeId = GetExpenseTypeIdByName(ObjAccount.AccountId.ToString, objExpense.Name)
                    Case 2
                        objExpense.ID = 2
                        objExpense.Name = "Авто Прокат"
                        objExpense.ExpenseTypeId = GetExpenseTypeIdByName(ObjAccount.AccountId.ToString, objExpense.Name)
                    Case 3
                        objExpense.ID = 3
                        objExpense.Name = "Автомобиль Пробег"
                        objExpense.ExpenseTypeId = GetExpenseTypeIdByName(ObjAccount.AccountId.ToString, objExpense.Name)
                    Case 4
                        objExpense.ID = 4
                        objExpense.Name = "развлечения"
                        objExpense.ExpenseTypeId = GetExpenseTypeIdByName(ObjAccount.AccountId.ToString, objExpense.Name)
                    Case 5
                        objExpense.ID = 5
                        objExpense.Name = "еда"
                        objExpense.ExpenseTypeId = GetExpenseTypeIdByName(ObjAccount.AccountId.ToString, objExpense.Name)
                    Case 6
                        objExpense.ID = 6
                        objExpense.Name = "газ"
                        objExpense.ExpenseTypeId = GetExpenseTypeIdByName(ObjAccount.AccountId.ToString, objExpense.Name)
                    Case 7
                        objExpense.ID = 7
                        objExpense.Name = "отель"
                        objExpense.ExpenseTypeId = GetExpenseTypeIdByName(ObjAccount.AccountId.ToString, objExpense.Name)
                    Case 8
                        objExpense.ID = 8
                        objExpense.Name = "парковка"
                        objExpense.ExpenseTypeId = GetExpenseTypeIdByName(ObjAccount.AccountId.ToString, objExpense.Name)
                    Case 9
                        ' From here on the ID stops following the case number. Cases 9 to 12 get
                        ' IDs 10 to 13, and Case 13 gets ID 9.
                        objExpense.ID = 10
                        objExpense.Name = "принадлежностей"
                        objExpense.ExpenseTypeId = GetExpenseTypeIdByName(ObjAccount.AccountId.ToString, objExpense.Name)
                    Case 10
                        objExpense.ID = 11
                        objExpense.Name = "такси"
                        objExpense.ExpenseTypeId = GetExpenseTypeIdByName(ObjAccount.AccountId.ToString, objExpense.Name)
                    Case 11
                        objExpense.ID = 12
                        objExpense.Name = "телефон"
                        objExpense.ExpenseTypeId = GetExpenseTypeIdByName(ObjAccount.AccountId.ToString, objExpense.Name)
                    Case 12
                        objExpense.ID = 13
                        objExpense.Name = "Платные"
                        objExpense.ExpenseTypeId = GetExpenseTypeIdByName(ObjAccount.AccountId.ToString, objExpense.Name)
                    Case 13
                        ' Example: when i = 13 the expense Другие is saved with ID 9, and when i =
                        ' 9 принадлежностей is saved with ID 10. A new entry needs an ID that this
                        ' mapping does not already use.
                        objExpense.ID = 9
                        objExpense.Name = "Другие"
                        objExpense.ExpenseTypeId = GetExpenseTypeIdByName(ObjAccount.AccountId.ToString, objExpense.Name)
                End Select
            Else
                Select Case i
                    Case 1
                        objExpense.ID = 1
                        objExpense.Name = "Air Travel"
                        objExpense.ExpenseTypeId = GetExpenseTypeIdByName(ObjAccount.AccountId.ToString, objExpense.Name)
                    Case 2
                        objExpense.ID = 2
                        objExpense.Name = "Auto Rental"
                        objExpense.ExpenseTypeId = GetExpenseTypeIdByName(ObjAccount.AccountId.ToString, objExpense.Name)
                    Case 3
                        objExpense.ID = 3
                        objExpense.Name = "Car Mileage"
                        objExpense.ExpenseTypeId = GetExpenseTypeIdByName(ObjAccount.AccountId.ToString, objExpense.Name)
                    Case 4
                        objExpense.ID = 4
                        objExpense.Name = "Entertainment"
                        objExpense.ExpenseTypeId = GetExpenseTypeIdByName(ObjAccount.AccountId.ToString, objExpense.Name)
                    Case 5
                        objExpense.ID = 5
                        objExpense.Name = "Food"
                        objExpense.ExpenseTypeId = GetExpenseTypeIdByName(ObjAccount.AccountId.ToString, objExpense.Name)
                    Case 6
                        objExpense.ID = 6
                        objExpense.Name = "Gas"
                        objExpense.ExpenseTypeId = GetExpenseTypeIdByName(ObjAccount.AccountId.ToString, objExpense.Name)
                    Case 7
                        objExpense.ID = 7
                        objExpense.Name = "Hotel"
                        objExpense.ExpenseTypeId = GetExpenseTypeIdByName(ObjAccount.AccountId.ToString, objExpense.Name)
                    Case 8
                        objExpense.ID = 8
                        objExpense.Name = "Parking"
                        objExpense.ExpenseTypeId = GetExpenseTypeIdByName(ObjAccount.AccountId.ToString, objExpense.Name)
                    Case 9
                        ' The English branch uses the same ID mapping as the Russian one, so
                        ' Supplies gets ID 10 here just as принадлежностей does there.
                        objExpense.ID = 10
                        objExpense.Name = "Supplies"
                        objExpense.ExpenseTypeId = GetExpenseTypeIdByName(ObjAccount.AccountId.ToString, objExpense.Name)
                    Case 10
                        objExpense.ID = 11
                        objExpense.Name = "Taxi"
                        objExpense.ExpenseTypeId = GetExpenseTypeIdByName(ObjAccount.AccountId.ToString, objExpense.Name)
                    Case 11
                        objExpense.ID = 12
                        objExpense.Name = "Telephone"
                        objExpense.ExpenseTypeId = GetExpenseTypeIdByName(ObjAccount.AccountId.ToString, objExpense.Name)
                    Case 12
                        objExpense.ID = 13
                        objExpense.Name = "Toll"
                        objExpense.ExpenseTypeId = GetExpenseTypeIdByName(ObjAccount.AccountId.ToString, objExpense.Name)
                    Case 13
                        ' Others is saved last but with ID 9, the ID the Russian branch gives
                        ' Другие.
                        objExpense.ID = 9
                        objExpense.Name = "Others"
                        objExpense.ExpenseTypeId = GetExpenseTypeIdByName(ObjAccount.AccountId.ToString, objExpense.Name)
                End Select
            End If


            ' A new Expense is built on every pass, so each saved record carries only the fields
            ' its own Case set.
            objExpenses.Save(objExpense)
            objExpense = Nothing
        Next


    End Sub
    ''' <summary>
    ''' Returns the id of the first expense type that GetExpenseTypes returns for the given name and
    ''' account. If nothing is found, it returns the ExpenseTypeId of the new ExpenseType created on
    ''' the first line, so the caller gets no error and saves the expense with that value.
    ''' </summary>
    Private Function GetExpenseTypeIdByName(ByVal strAccountId As String, ByVal strExpenseName As String) As Guid
        Dim objExpenseType As New ExpenseType
        Dim objExpenseTypes As New ExpenseTypes
        Dim arrExpenseTypes As New ArrayList
        ' Of the seventeen arguments, only the expense name (fourth) and the account id
        ' (fourteenth) carry search values. The other string arguments are empty, the numeric one
        ' is 0, and all three date arguments are #1/1/1900#.
        arrExpenseTypes = objExpenseTypes.GetExpenseTypes(True, "", 0, strExpenseName, "", False, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", strAccountId, "", "", "")
        ' When several types in the account share the name, only element 0 is used, so the order
        ' in which GetExpenseTypes returns them decides which id comes back.
        If arrExpenseTypes.Count > 0 Then
            objExpenseType = arrExpenseTypes(0)
        End If
        ' When the list is empty, objExpenseType is still the object built on the method's first
        ' line, so this line always has an object to read.
        Return objExpenseType.ExpenseTypeId
    End Function


#End Region

#Region "Payment Method"
    ''' <summary>
    ''' Saves four payment methods for the account, with IDs 1 to 4 in the same order in both
    ''' languages. Only ID and Name change from pass to pass; the account, creator, timestamps and
    ''' status are the same for all four.
    ''' </summary>
    Private Sub SavePaymentMethod(ByVal ObjAccount As Account)
        Dim objPaymentMethods As New PaymentMethods
        ' The loop bound of 4 has to match the four Case branches in each language.
        For i As Integer = 1 To 4
            Dim objPaymentMethod As New PaymentMethod
            objPaymentMethod.AccountId = ObjAccount.AccountId
            objPaymentMethod.CreatedById = New Guid("00000000-0000-0000-0000-000000000000")
            objPaymentMethod.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
            objPaymentMethod.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
            objPaymentMethod.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
            If ObjAccount.UserInterfaceLanguageId.ToString = "ru-RU" Then
                Select Case i
                    Case 1
                        objPaymentMethod.ID = 1
                        objPaymentMethod.Name = "Американ Экспресс"

                    Case 2
                        objPaymentMethod.ID = 2
                        objPaymentMethod.Name = "наличные"

                    Case 3
                        objPaymentMethod.ID = 3
                        objPaymentMethod.Name = "Мастер Кард"

                    Case 4
                        objPaymentMethod.ID = 4
                        objPaymentMethod.Name = "виза"

                End Select
            Else
                Select Case i
                    Case 1
                        objPaymentMethod.ID = 1
                        objPaymentMethod.Name = "American Express"

                    Case 2
                        objPaymentMethod.ID = 2
                        objPaymentMethod.Name = "Cash"

                    Case 3
                        objPaymentMethod.ID = 3
                        objPaymentMethod.Name = "Master Card"

                    Case 4
                        objPaymentMethod.ID = 4
                        objPaymentMethod.Name = "Visa"

                End Select
            End If
            ' One PaymentMethods instance saves all four records, and each pass saves a new
            ' PaymentMethod.
            objPaymentMethods.Save(objPaymentMethod)
            objPaymentMethod = Nothing
        Next

    End Sub
#End Region

#Region "Project Roles"
    ''' <summary>
    ''' Saves seven project roles for the account. Unlike the other seeders, these records get no
    ''' ID, CreatedById or CreationDate here; only the status fields, AccountId, Name and, for three
    ''' roles, LDAPRole are set. Every other field is left as a new ProjectRole has it.
    ''' </summary>
    Private Sub SaveProjectRole(ByVal ObjAccount As Account)
        Dim objProjectRoles As New ProjectRoles
        For i As Integer = 1 To 7
            Dim objProjectRole As New ProjectRole
            objProjectRole.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
            objProjectRole.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
            objProjectRole.AccountId = ObjAccount.AccountId
            ' The Case numbers pair each Russian role with its English counterpart; for example,
            ' Case 6 is the time-entry approver in both branches. This keeps the same three cases
            ' (2, 3 and 6) carrying an LDAPRole in either language.
            If ObjAccount.UserInterfaceLanguageId.ToString = "ru-RU" Then
                Select Case i
                    Case 1
                        objProjectRole.Name = "администратор"
                    Case 2
                        objProjectRole.Name = "Счет запись утверждающего"
                        ' LDAPRole is "BraveTra " followed by the role name, so renaming a
                        ' role means changing both strings together. Only the two approver roles
                        ' and External User carry one.
                        objProjectRole.LDAPRole = "BraveTra Счет запись утверждающего"
                    Case 3
                        objProjectRole.Name = "Внешний пользователь"
                        objProjectRole.LDAPRole = "BraveTra Внешний пользователь"
                    Case 4
                        objProjectRole.Name = "Менеджер проекта"
                    Case 5
                        objProjectRole.Name = "Руководитель команды"
                    Case 6
                        objProjectRole.Name = "Время записи утверждающего"
                        objProjectRole.LDAPRole = "BraveTra Время записи утверждающего"
                    Case 7
                        objProjectRole.Name = "Пользователь"
                End Select
            Else
                Select Case i
                    Case 1
                        objProjectRole.Name = "Administrator"
                    Case 2
                        objProjectRole.Name = "Expense Entry Approver"
                        objProjectRole.LDAPRole = "BraveTra Expense Entry Approver"
                    Case 3
                        objProjectRole.Name = "External User"
                        objProjectRole.LDAPRole = "BraveTra External User"
                    Case 4
                        objProjectRole.Name = "Project Manager"
                    Case 5
                        objProjectRole.Name = "Team Lead"
                    Case 6
                        objProjectRole.Name = "Time Entry Approver"
                        objProjectRole.LDAPRole = "BraveTra Time Entry Approver"
                    Case 7
                        objProjectRole.Name = "User"
                End Select
            End If
            ' Each pass saves a new ProjectRole, so an LDAPRole set in Case 2 does not leak into
            ' Case 4 or any later role.
            objProjectRoles.Save(objProjectRole)
            objProjectRole = Nothing
        Next

    End Sub
#End Region

#Region "Timesheet Setups"

    ''' <summary>
    ''' Saves one timesheet setup for the account. Language plays no part here, so every account
    ''' gets identical settings apart from AccountId and the timestamps. The numeric defaults are
    ''' three blank rows per timesheet and a TimesheetPeriodsOverdue of 30. The Guid-valued fields
    ''' are fixed ids, the same for every account.
    ''' </summary>
    Private Sub SaveTimesheetSetup(ByVal ObjAccount As Account)
        Dim objTimesheetSetup As New TimesheetSetup
        Dim objTimesheetSetups As New TimesheetSetups

        objTimesheetSetup.AccountId = ObjAccount.AccountId
        objTimesheetSetup.CalculateTaskPercentageAutomatically = True
        objTimesheetSetup.CreatedById = New Guid("00000000-0000-0000-0000-000000000000")
        objTimesheetSetup.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        objTimesheetSetup.EnableOfflineTimesheet = True
        objTimesheetSetup.NumberOfBlankRowsinTimesheet = 3
        objTimesheetSetup.ShowAdditionalProjectInformationTypeinTimesheetId = New Guid("3bab0849-d979-48d4-adf8-57cb7a6e725a")
        objTimesheetSetup.ShowAdditionalTaskInformationTypeinTimesheetId = New Guid("c70d5f62-abd9-4846-abbe-fe9423ed329a")
        objTimesheetSetup.ShowAllinApprovalPopup = True
        objTimesheetSetup.ShowClientinTimesheet = False
        objTimesheetSetup.ShowClockStartEnd = False
        objTimesheetSetup.ShowCompletedProjectinTimesheet = True
        objTimesheetSetup.ShowCompletedTaskinTimeSheet = True
        objTimesheetSetup.ShowCopyActivitiesButtonInTimesheet = True
        objTimesheetSetup.ShowCopyTimesheetButton = False
        objTimesheetSetup.ShowCostCenterinTimeSheet = False
        objTimesheetSetup.ShowCostCenterInTimesheetById = New Guid("dfc411ad-d667-4460-a251-4133c1acc260")
        objTimesheetSetup.ShowDescriptioninWeekView = False
        objTimesheetSetup.ShowTaskPercentageInTimesheet = False
        objTimesheetSetup.ShowTimeOffinTimesheet = True
        objTimesheetSetup.ShowWorkTypeinTimeSheet = False
        objTimesheetSetup.SortTimesheetById = New Guid("6d290ad7-de42-40d9-b359-c6ad2d6525f5")
        objTimesheetSetup.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        objTimesheetSetup.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
        objTimesheetSetup.TimeEntryClockFormatId = New Guid("44005edc-a909-42e1-b463-1e982e0d818f")
        objTimesheetSetup.TimeEntryHoursFormatId = New Guid("1dc040f6-6398-4640-b06c-c90c698337dc")
        objTimesheetSetup.TimeEntryModeId = New Guid("79a310f4-d604-49d2-b583-0dd6aa5b33ba")
        ' Changing a default here only affects accounts seeded afterwards, because this method
        ' only creates a record and never updates an existing one.
        objTimesheetSetup.TimesheetPeriodsOverdue = 30
        objTimesheetSetup.TimesheetPrintFooter = ""
        objTimesheetSetups.Save(objTimesheetSetup)
    End Sub

#End Region

#Region "Approval"
    ''Save approval  
    Private Sub SaveApproval(ByVal ObjAccount As Account)
        ' Builds the single time-off approval, whose name is "Specific Employee >> " or the
        ' Russian equivalent, trailing separator included.
        Dim objApproval As New Approval
        Dim objApprovals As New Approvals
        objApproval.AccountId = ObjAccount.AccountId
        objApproval.CreatedById = New Guid("00000000-0000-0000-0000-000000000000")
        objApproval.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        objApproval.IsTimeOff = True
        If ObjAccount.UserInterfaceLanguageId.ToString = "ru-RU" Then
            objApproval.Name = "Конкретного сотрудника >> "
        Else
            objApproval.Name = "Specific Employee >> "
        End If
        objApproval.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        objApproval.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
        ' Saved under gudApprovalId, the id SaveEmployee gave the first employee as its time-off
        ' approval, which SaveApprovalDetial then reads.
        objApproval.ApprovalId = gudApprovalId
        ' Save returns an Approval, and that returned object replaces the local one. The
        ' ApprovalId read from the returned object, not the one sent in, is what the next line
        ' stores.
        objApproval = objApprovals.Save(objApproval)
        ' SaveApprovalDetial reads gudApprovalId, so it must run after this method for the detail
        ' step to point at this approval.
        gudApprovalId = objApproval.ApprovalId
    End Sub

    ''Save approval Detial
    Private Sub SaveApprovalDetial(ByVal ObjAccount As Account)
        ' Saves the first and only step (SequenceOrder 1) of the approval that SaveApproval
        ' stored. The step names gudEmployeeId as the approving employee, so both gudApprovalId
        ' and gudEmployeeId must hold the intended values before this runs.
        Dim objApprovalDetial As New ApprovalDetial
        Dim objApprovalDetials As New ApprovalDetials
        objApprovalDetial.AccountId = ObjAccount.AccountId
        objApprovalDetial.ApprovalbyClientEmployee = New Guid("00000000-0000-0000-0000-000000000000")
        objApprovalDetial.CreatedById = New Guid("00000000-0000-0000-0000-000000000000")
        objApprovalDetial.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        objApprovalDetial.SequenceOrder = 1
        objApprovalDetial.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        objApprovalDetial.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
        objApprovalDetial.ApprovalBySpecficEmployee = gudEmployeeId
        objApprovalDetial.ApprovalId = gudApprovalId
        ' ApprovalTypeId is a fixed id, the same for every account, and is not affected by the
        ' language branch used elsewhere.
        objApprovalDetial.ApprovalTypeId = New Guid("9d0d9ba4-a49d-4c53-89a9-d3df4137a3d3")
        objApprovalDetials.Save(objApprovalDetial)
    End Sub
#End Region

#Region "Holidays"
    ''' <summary>
    ''' Saves four holidays, all of the holiday type held in gudHolidayTypeId, which has to be set
    ''' before this runs. The date strings are the same in both language branches; only Description
    ''' is translated.
    ''' </summary>
    Private Sub SaveHoliday(ByVal ObjAccount As Account)
        Dim objHolidays As New Holidays
        For i As Integer = 1 To 4
            Dim objHoliday As New Holiday
            objHoliday.AccountId = ObjAccount.AccountId
            objHoliday.CreatedById = New Guid("00000000-0000-0000-0000-000000000000")
            objHoliday.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
            objHoliday.HolidayTypeId = gudHolidayTypeId
            objHoliday.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
            objHoliday.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
            If ObjAccount.UserInterfaceLanguageId.ToString = "ru-RU" Then
                Select Case i
                    Case 1
                        objHoliday.Description = "День труда"
                        ' HolidayDate is assigned a string literal, so the value stored depends on
                        ' how the HolidayDate property handles a string. The English Case with the
                        ' same number uses the identical literal.
                        objHoliday.HolidayDate = "09/06/2015"
                    Case 2
                        objHoliday.Description = "Новый год день"
                        objHoliday.HolidayDate = "01/01/2015"
                    Case 3
                        objHoliday.Description = "День независимости"
                        objHoliday.HolidayDate = "07/04/2015"
                    Case 4
                        objHoliday.Description = "День Рождества"
                        objHoliday.HolidayDate = "12/25/2015"
                End Select
            Else
                Select Case i
                    Case 1
                        objHoliday.Description = "Labour Day"
                        objHoliday.HolidayDate = "09/06/2015"
                    Case 2
                        objHoliday.Description = "New Year's Day"
                        objHoliday.HolidayDate = "01/01/2015"
                    Case 3
                        objHoliday.Description = "Independence Day"
                        objHoliday.HolidayDate = "07/04/2015"
                    Case 4
                        objHoliday.Description = "Christmas Day"
                        objHoliday.HolidayDate = "12/25/2015"
                End Select
            End If

            ' Each holiday is a new object saved on its own, and one Holidays instance handles all
            ' four Save calls.
            objHolidays.Save(objHoliday)
            objHoliday = Nothing
        Next

    End Sub
#End Region

#Region "Email Notification Accounts"
    ''' <summary>
    ''' Links the account to every email notification that GetEmailNotifications returns when called
    ''' with two empty arguments, creating one EmailNotificationAccount per notification. An empty
    ''' result saves nothing. Notifications added later are not linked by this method.
    ''' </summary>
    Private Sub SaveEmailNotificationAccount(ByVal ObjAccount As Account)
        Dim objEmailNotificationAccounts As New EmailNotificationAccounts
        Dim objEmailNotification As New EmailNotification
        Dim objEmailNotifications As New EmailNotifications
        Dim arrEmailNotifications As New ArrayList
        arrEmailNotifications = objEmailNotifications.GetEmailNotifications("", "")
        ' The For Each replaces the EmailNotification created on the declaration line. Each
        ' ArrayList element is converted to EmailNotification as it is read, so an element of
        ' another type would throw at this point.
        For Each objEmailNotification In arrEmailNotifications
            Dim objEmailNotificationAccount As New EmailNotificationAccount
            objEmailNotificationAccount.AccountId = ObjAccount.AccountId
            objEmailNotificationAccount.EmailNotificationId = objEmailNotification.EmailNotificationId
            ' Only AccountId and EmailNotificationId are set on each link; status and timestamps
            ' are not set here, unlike the other seeded records.
            objEmailNotificationAccounts.Save(objEmailNotificationAccount)
            objEmailNotificationAccount = Nothing
        Next

    End Sub
#End Region

#Region "Task Type"
    ''' <summary>
    ''' Saves one task type with ID 1, named Standard or its Russian equivalent, using the same
    ''' timestamp and status pattern as the other seeders.
    ''' </summary>
    Private Sub SaveTaskType(ByVal ObjAccount As Account)
        Dim objTaskType As New TaskType
        Dim objTaskTypes As New TaskTypes
        objTaskType.AccountId = ObjAccount.AccountId
        objTaskType.CreatedById = New Guid("00000000-0000-0000-0000-000000000000")
        objTaskType.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        objTaskType.ID = 1
        ' Uses the same exact "ru-RU" test as the other seeders, so the task type's language
        ' always matches the rest of the account's seeded names.
        If ObjAccount.UserInterfaceLanguageId.ToString = "ru-RU" Then
            objTaskType.Name = "Стандарт"
        Else
            objTaskType.Name = "Standard"
        End If
        objTaskType.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone.TimeZoneValue))
        objTaskType.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
        objTaskTypes.Save(objTaskType)
    End Sub
#End Region

End Class
