Imports System.Data.SqlClient
''' <summary>
''' Data-access class for invoice timesheet rows, built on BaseTable. Every query here is assembled
''' as SQL text and run through the inherited GetDataSet or Search helpers. Caller values are
''' embedded as quoted literals after doubling any single quote, so "O'Brien" is written as
''' 'O''Brien'.
''' </summary>
Public Class InvoiceTimesheets
    Inherits BaseTable

    Public Sub New()
        ' Hands BaseTable a fresh InvoiceTimesheet. The filter methods below read their table name
        ' from objBaseRecordObject.GetTableName and never hard-code it.
        MyBase.New(New InvoiceTimesheet)
    End Sub
#Region "Customer Implementation"

    ''' <summary>
    ''' Returns the lines of one invoice for printing. Project, task and both tax-code columns are
    ''' resolved to display names, and rows carrying the fixed status id below are left out. All
    ''' four joins are LEFT OUTER, so a line with no project, task or tax code is still returned and
    ''' those name columns come back NULL.
    ''' </summary>
    Public Function GetInvoiceTimeSheetByDataTableForPrintVersion(ByVal strInvoiceId As String, ByVal strAccountId As String) As DataTable
        Dim DT As New DataTable
        Dim strSQL As String = ""
        ' Rows with this status id are excluded. GetInvoiceTimesheetDataTable and
        ' GetInvoiceTimesheets exclude the same literal when bWithOutDelete is True, so the print
        ' list matches their default listing.
        Dim StrStatus As String = "30c0ecbb-ef4c-405f-96c1-e18f5be92439"

        ' tblTaxCode is joined twice, with the second copy aliased as tblTaxCode_1, because a line
        ' has two tax-code columns (TaxCodeId and TaxCodeId1). Each copy supplies its own Name, as
        ' TaxCode1 and TaxCode2. The account filter keeps one account's invoice id from pulling in
        ' another account's rows.
        strSQL = " SELECT dbo.tblProject.ProjectName, dbo.tblTask.TaskName, " _
                    & "dbo.tblTaxCode.Name AS TaxCode1, tblTaxCode_1.Name AS TaxCode2, dbo.tblInvoiceTimesheet.Description, " _
                    & "dbo.tblInvoiceTimesheet.ActualBillingRate,  " _
                    & "dbo.tblInvoiceTimesheet.BillingRate, dbo.tblInvoiceTimesheet.ActualHours, dbo.tblInvoiceTimesheet.BillHours, " _
                    & "dbo.tblInvoiceTimesheet.TotalAmount, dbo.tblInvoiceTimesheet.InvoiceId, dbo.tblInvoiceTimesheet.StatusId  " _
                    & " FROM  dbo.tblInvoiceTimesheet LEFT OUTER JOIN dbo.tblProject ON dbo.tblInvoiceTimesheet.ProjectId = dbo.tblProject.ProjectId LEFT OUTER JOIN " _
                    & " dbo.tblTask ON dbo.tblInvoiceTimesheet.TaskId = dbo.tblTask.TaskId" _
                    & " LEFT OUTER JOIN dbo.tblTaxCode ON dbo.tblInvoiceTimesheet.TaxCodeId = dbo.tblTaxCode.TaxCodeId LEFT OUTER JOIN dbo.tblTaxCode AS tblTaxCode_1" _
                    & " ON dbo.tblInvoiceTimesheet.TaxCodeId1 = tblTaxCode_1.TaxCodeId" _
                    & " WHERE (dbo.tblInvoiceTimesheet.InvoiceId = '" & Replace(strInvoiceId, "'", "''") & "') and (dbo.tblInvoiceTimesheet.StatusId <> '" & StrStatus & "') and dbo.tblInvoiceTimesheet.AccountId='" & Replace(strAccountId, "'", "''") & "'"


        ' Ascending CreationDate keeps the printed lines in the order they were created.
        strSQL = strSQL & " ORDER BY dbo.tblInvoiceTimesheet.CreationDate "

        ' Only the first result table is used, since the query returns a single result set.
        DT = GetDataSet(strSQL).Tables(0)
        Return DT
    End Function


    ''' <summary>
    ''' Collects unbilled timesheet work for one client, with one row per project and task pair, as
    ''' candidate invoice lines. A project or parent task equal to the all-zero GUID text means "no
    ''' filter on that column". An empty date string means "no bound on that side". None of the
    ''' string arguments may be Nothing, because their Length or value is read directly.
    ''' </summary>
    Public Function GetInvoiceTimesheetbyDataTable(ByVal strAccountId As String, ByVal strClinetId As String, ByVal strProjectId As String, ByVal strParentTaskId As String, ByVal strBillingCycleStartDate As String, ByVal strBillingCycleEndDate As String) As DataTable
        Dim DT As New DataTable
        Dim strSQL As String = ""
        ' Only timesheet detail rows with this fixed status id are gathered.
        ' GetInvoiceExpenseByDataTable selects expense details by the same literal.
        Dim StrStatus As String = "0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36"

        ' BillableHours counts a time row's TimeHours only when its detail has BillableHours > 0.
        ' Example: a detail with BillableHours 3 and time rows of 1.5 and 1.5 adds 3.0, while a
        ' detail with BillableHours 0 adds nothing whatever its time rows hold. ClientId uses Max
        ' only so it can appear alongside GROUP BY; it is a single value because the WHERE fixes
        ' the client. TimesheetDate is the latest timesheet StartDate in the group. BillingRate is
        ' the highest rate among the time rows, with NULL counted as 0.
        strSQL = "SELECT  Max(dbo.tblTimesheetDetail.ClientId) AS ClientId, dbo.tblTimesheetDetail.ProjectId , dbo.tblTimesheetDetail.TaskId , Max(dbo.tblTimesheet.StartDate) AS TimesheetDate, " _
                    & " SUM(CASE WHEN dbo.tblTimesheetDetail.BillableHours > 0 THEN dbo.tblTimesheetDetailTime.TimeHours ELSE 0 END) AS BillableHours, SUM(dbo.tblTimesheetDetail.NonBillableHours) AS NonBillableHours, " _
                    & " Max(isnull(dbo.tblTimesheetDetailtime.BillingRate,0)) AS BillingRate" _
                    & " FROM dbo.tblTimesheetDetail left outer JOIN dbo.tblTimesheetDetailTime ON dbo.tblTimesheetDetail.TimesheetDetailId = dbo.tblTimesheetDetailTime.TimesheetDetailId" _
                    & " left outer JOIN dbo.tblTimesheet ON dbo.tblTimesheetDetail.TimesheetId = dbo.tblTimesheet.TimesheetId left outer JOIN " _
                    & " dbo.tblTask on dbo.tblTimesheetDetail.TaskId = dbo.tblTask.TaskId" _
                    & " where dbo.tblTimesheetDetail.StatusId = '" & StrStatus & "' AND dbo.tblTimesheetDetail.AccountId='" & Replace(strAccountId, "'", "''") & "' AND dbo.tblTimesheetDetail.ClientId ='" & Replace(strClinetId, "'", "''") & "'"

        ' The all-zero GUID text is the "all projects" value. Any other text, including an empty
        ' string, is added as an equality filter.
        If strProjectId <> "00000000-0000-0000-0000-000000000000" Then
            strSQL = strSQL & " and dbo.tblTimesheetDetail.ProjectId = '" & Replace(strProjectId, "'", "''") & "'"
        End If
        ' This filters on the task's ParentTaskId, so only tasks directly under the given parent
        ' are included, not the parent task itself. It relies on the tblTask join from the FROM
        ' clause.
        If strParentTaskId <> "00000000-0000-0000-0000-000000000000" Then
            strSQL = strSQL & " and dbo.tblTask.ParentTaskId = '" & Replace(strParentTaskId, "'", "''") & "'"
        End If
        ' Both date bounds are compared against tblTimesheetDetailtime.TimesheetDate and are
        ' inclusive. Once either bound is set, a detail with no matching time row drops out,
        ' because its NULL TimesheetDate fails the comparison.
        If strBillingCycleStartDate.Length > 0 Then
            strSQL = strSQL & " and dbo.tblTimesheetDetailtime.TimesheetDate >= '" & Replace(strBillingCycleStartDate, "'", "''") & "'"
        End If
        ' The end bound is passed as the caller's string. If the column holds times, a value like
        ' '2020-01-31' ends at the start of that day.
        If strBillingCycleEndDate.Length > 0 Then
            strSQL = strSQL & " and dbo.tblTimesheetDetailtime.TimesheetDate <='" & Replace(strBillingCycleEndDate, "'", "''") & "'"
        End If

        ' Grouping by ProjectId and TaskId alone merges all matching timesheets and days for the
        ' client into one row per project/task pair. Example: two weeks of time on one task give a
        ' single row with the summed hours.
        strSQL = strSQL & " GROUP BY dbo.tblTimesheetDetail.ProjectId, dbo.tblTimesheetDetail.TaskId"
        DT = GetDataSet(strSQL).Tables(0)
        Return DT
    End Function

    ''' <summary>
    ''' Returns approved-status expense detail lines for one client as candidate invoice items.
    ''' There is one row per expense detail, with no grouping and no ORDER BY, so row order is
    ''' whatever the server returns. The project, date and currency filters follow the same "empty
    ''' string or all-zero GUID means no filter" convention as the timesheet query above.
    ''' </summary>
    Public Function GetInvoiceExpenseByDataTable(ByVal strAccountId As String, ByVal strClinetId As String, ByVal strProjectId As String, ByVal strBillingCycleStartDate As String, ByVal strBillingCycleEndDate As String, StrCurrencyId As String) As DataTable
        Dim DT As New DataTable
        Dim strSQL As String = ""
        ' Same fixed status id as the timesheet gathering query, so expenses and time are picked
        ' under the same status.
        Dim StrStatus As String = "0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36"

        ' Amount is exposed as NetAmount. ExpenseDate comes from the parent tblAccountExpense row,
        ' so the date filters below apply to the expense header's date, not to the detail line.
        strSQL = " SELECT dbo.tblAccountExpenseDetail.ClientId, dbo.tblAccountExpenseDetail.ProjectId,(dbo.tblAccountExpenseDetail.CurrencyId) AS CurrencyId, (dbo.tblAccountExpenseDetail.Amount) AS NetAmount, (dbo.tblExpense.ExpenseId) AS ExpenseId, (dbo.tblExpense.ExpenseTypeId)  AS ExpenseTypeId, " _
            & "(dbo.tblAccountExpense.ExpenseDate) AS ExpenseDate" _
            & " FROM dbo.tblAccountExpenseDetail Left Outer JOIN dbo.tblExpense ON dbo.tblAccountExpenseDetail.ExpenseId = dbo.tblExpense.ExpenseId Left Outer JOIN dbo.tblAccountExpense ON dbo.tblAccountExpenseDetail.AccountExpenseId = dbo.tblAccountExpense.AccountExpenseId" _
            & " where dbo.tblAccountExpenseDetail.AccountId='" & Replace(strAccountId, "'", "''") & "' AND dbo.tblAccountExpenseDetail.StatusId = '" & StrStatus & "' AND dbo.tblAccountExpenseDetail.ClientId='" & Replace(strClinetId, "'", "''") & "'"

        ' The all-zero GUID text means every project of the client; anything else must match the
        ' detail's ProjectId exactly.
        If strProjectId <> "00000000-0000-0000-0000-000000000000" Then
            strSQL = strSQL & " and dbo.tblAccountExpenseDetail.ProjectId = '" & Replace(strProjectId, "'", "''") & "'"
        End If
        ' Both date bounds are compared with ExpenseDate and are inclusive. A detail whose header
        ' row is missing has a NULL date and is dropped whenever a bound is given.
        If strBillingCycleStartDate.Length > 0 Then
            strSQL = strSQL & " and dbo.tblAccountExpense.ExpenseDate> = '" & Replace(strBillingCycleStartDate, "'", "''") & "'"
        End If
        If strBillingCycleEndDate.Length > 0 Then
            strSQL = strSQL & " and dbo.tblAccountExpense.ExpenseDate <='" & Replace(strBillingCycleEndDate, "'", "''") & "'"
        End If

        ' With a currency id given, only details in that currency are returned. A caller building
        ' a single-currency invoice can pass the invoice currency here; an empty string returns
        ' every currency.
        If StrCurrencyId.Length > 0 Then
            strSQL = strSQL & " and dbo.tblAccountExpenseDetail.CurrencyId ='" & Replace(StrCurrencyId, "'", "''") & "'"
        End If

        ' Only the first table of the returned DataSet is used.
        DT = GetDataSet(strSQL).Tables(0)

        Return DT
    End Function

    ''' <summary>
    ''' General search over this class's table that returns a DataTable. Every optional argument
    ''' left at its default adds no condition. Non-default arguments are combined with AND. String
    ''' ids match exactly, Description matches by substring, and the name arguments (strInvoice to
    ''' strEmployee) match through LIKE subqueries on the related tables. strfield picks the SELECT
    ''' columns, and strJoin adds raw join clauses after the FROM table. Any filter added here
    ''' should also go into GetInvoiceTimesheets, which repeats the same condition logic.
    ''' </summary>
    Public Function GetInvoiceTimesheetDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudInvoiceTimesheetId As String = "", _
                Optional ByVal gudInvoiceId As String = "", _
                Optional ByVal gudProjectId As String = "", _
                Optional ByVal gudTaskId As String = "", _
                Optional ByVal strDescription As String = "", _
                Optional ByVal dcActualBillingRate As Decimal = 0, _
                Optional ByVal dcBillingRate As Decimal = 0, _
                Optional ByVal dcActualHours As Decimal = 0, _
                Optional ByVal dcBillHours As Decimal = 0, _
                Optional ByVal gudTaxCodeId As String = "", _
                Optional ByVal gudTaxCodeId1 As String = "", _
                Optional ByVal dcTotalAmount As Decimal = 0, _
                Optional ByVal gudStatusId As String = "", _
                Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, _
                Optional ByVal dtCreationDate As Date = #1/1/1900#, _
                Optional ByVal gudCreatedById As String = "", _
                Optional ByVal dtModificationDate As Date = #1/1/1900#, _
                Optional ByVal gudModifyById As String = "", _
                Optional ByVal gudAccountId As String = "", _
                Optional ByVal gudEmployeeId As String = "", _
                Optional ByVal dtTimesheetDate As Date = #1/1/1900#, _
                 Optional ByVal strInvoice As String = "", _
                  Optional ByVal strProject As String = "", _
                  Optional ByVal strTask As String = "", _
                  Optional ByVal strTaxCode As String = "", _
                   Optional ByVal strTaxCodeI As String = "", _
                  Optional ByVal strStatus As String = "", _
                   Optional ByVal strAccount As String = "", _
                    Optional ByVal strEmployee As String = "", _
            Optional ByVal strfield() As String = Nothing, _
            Optional ByVal strJoin() As String = Nothing) As DataTable

        Dim dt As DataTable
        ' The query is grown in this order: column list, FROM table, joins, then WHERE, then ORDER
        ' BY. Joins must be appended before the WHERE text.
        Dim strSQLQuery As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strCondition As String = ""


        ' With no field list, every column of the base table is selected. When strJoin is also
        ' given, "*" returns the joined tables' columns as well.
        If strfield Is Nothing Then
            strSQLQuery &= " * FROM " & objBaseRecordObject.GetTableName
        Else
            Dim i As Integer = 0
            For Each item As String In strfield
                ' "FROM table" is written only after the last item, so strfield needs at least one
                ' entry for the query to have a FROM clause. Example: {"a", "b"} becomes " SELECT
                ' a, b FROM " followed by the table name.
                If i = strfield.Count - 1 Then
                    strSQLQuery &= item & " FROM " & objBaseRecordObject.GetTableName
                Else
                    strSQLQuery &= item & ", "
                End If
                i += 1
            Next
        End If

        ' Each join text is added verbatim with a leading space and must be a complete clause,
        ' such as "LEFT JOIN x ON ...". Conditions below qualify every column with strTableName,
        ' so joined tables with columns of the same name do not make them ambiguous.
        If strJoin IsNot Nothing Then
            For Each item As String In strJoin
                strSQLQuery &= " " & item
            Next
        End If

        ' Empty-string defaults mean "not filtered". A caller passing Nothing instead would fail
        ' on Length.
        If gudInvoiceTimesheetId.Length > 0 Then
            ' " and " is added only when a condition already exists, so the first condition
            ' carries no leading "and". The same two-line pattern is used for every filter below.
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".InvoiceTimesheetId = '" & Replace(gudInvoiceTimesheetId, "'", "''") & "'"
        End If

        If gudInvoiceId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".InvoiceId = '" & Replace(gudInvoiceId, "'", "''") & "'"
        End If

        If gudProjectId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".ProjectId = '" & Replace(gudProjectId, "'", "''") & "'"
        End If

        If gudTaskId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".TaskId = '" & Replace(gudTaskId, "'", "''") & "'"
        End If

        If strDescription.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            ' Description uses LIKE '%text%', so it matches anywhere in the column. Only quotes
            ' are doubled, so a % or _ typed by the caller still acts as a wildcard.
            strCondition = strCondition & " " & strTableName & ".Description like '%" & Replace(strDescription, "'", "''") & "%'"
        End If

        ' Numeric filters apply only when the value is above 0, so zero or negative amounts cannot
        ' be searched for. The decimal is inserted unquoted, using VB's conversion of the value to
        ' text.
        If dcActualBillingRate > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".ActualBillingRate = " & (dcActualBillingRate) & ""
        End If

        If dcBillingRate > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".BillingRate = " & (dcBillingRate) & ""
        End If

        If dcActualHours > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".ActualHours = " & (dcActualHours) & ""
        End If

        If dcBillHours > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".BillHours = " & (dcBillHours) & ""
        End If

        If gudTaxCodeId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".TaxCodeId = '" & Replace(gudTaxCodeId, "'", "''") & "'"
        End If

        If gudTaxCodeId1.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".TaxCodeId1 = '" & Replace(gudTaxCodeId1, "'", "''") & "'"
        End If

        If dcTotalAmount > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".TotalAmount = " & (dcTotalAmount) & ""
        End If

        If gudStatusId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".StatusId = '" & Replace(gudStatusId, "'", "''") & "'"
        End If

        ' #1/1/1900# is the "no date" default for every date filter. A real date is formatted by
        ' Utilities.SqlDate and compared with "=", so it only matches a stored value equal to that
        ' exact value.
        If dtStatusChangeDate <> #1/1/1900# Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        If dtCreationDate <> #1/1/1900# Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        If gudCreatedById.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".CreatedById = '" & Replace(gudCreatedById, "'", "''") & "'"
        End If

        If dtModificationDate <> #1/1/1900# Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        If gudModifyById.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".ModifyById = '" & Replace(gudModifyById, "'", "''") & "'"
        End If

        If gudAccountId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".AccountId = '" & Replace(gudAccountId, "'", "''") & "'"
        End If

        If gudEmployeeId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".EmployeeId = '" & Replace(gudEmployeeId, "'", "''") & "'"
        End If

        If dtTimesheetDate <> #1/1/1900# Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".TimesheetDate = '" & Utilities.SqlDate(dtTimesheetDate) & "'"
        End If

        ' Name filters search the related table and keep rows whose id is in the result. Example:
        ' strProject "Web" keeps rows whose ProjectId belongs to any project with "Web" anywhere
        ' in ProjectName.
        If strInvoice.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".InvoiceId in (Select InvoiceId from tblInvoice where Name like '%" & Replace(strInvoice, "'", "''") & "%')"
        End If
        If strProject.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".ProjectId in (Select ProjectId from tblProject where ProjectName like '%" & Replace(strProject, "'", "''") & "%')"
        End If
        If strTask.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".TaskId in (Select TaskId from tblTask where Name like '%" & Replace(strTask, "'", "''") & "%')"
        End If
        If strTaxCode.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".TaxCodeId in (Select TaxCodeId from tblTaxCode where Name like '%" & Replace(strTaxCode, "'", "''") & "%')"
        End If
        If strTaxCodeI.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".TaxCodeId1 in (Select TaxCodeId from tblTaxCode where Name like '%" & Replace(strTaxCodeI, "'", "''") & "%')"
        End If
        If strStatus.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & Replace(strStatus, "'", "''") & "%')"
        End If
        If strAccount.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & Replace(strAccount, "'", "''") & "%')"
        End If
        If strEmployee.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            ' Employee names are matched against FirstName + ' ' + LastName. For example, "Ann
            ' Lee" finds FirstName Ann and LastName Lee, and "n L" also matches that name.
            strCondition = strCondition & " " & strTableName & ".EmployeeId in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" & Replace(strEmployee, "'", "''") & "%')"
        End If
        ' On by default, so callers get rows with this fixed status id excluded unless they pass
        ' False. With every other filter empty, this alone produces the WHERE clause.
        If bWithOutDelete = True Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        ' Each condition begins with a space, so " where" followed by " tbl.InvoiceId = 'x' and
        ' tbl.StatusId <> '...'" forms valid text. With no conditions, no WHERE is written at all.
        strSQLQuery &= IIf(strCondition = "", "", " where") & strCondition
        ' Ascending creation order, qualified by table name so it remains unambiguous when strJoin
        ' adds tables.
        strSQLQuery &= " ORDER BY " & strTableName & ".CreationDate "

        ' The function's result is set through its name, so the value assigned here is what the
        ' caller receives.
        dt = GetDataSet(strSQLQuery).Tables(0)
        GetInvoiceTimesheetDataTable = dt


    End Function

    ''' <summary>
    ''' Builds the same filters as GetInvoiceTimesheetDataTable, but always selects every column of
    ''' the base table with no joins. The query goes to the inherited Search, which returns an
    ''' ArrayList instead of a DataTable. Its conditions must be kept in step with that method, so
    ''' both return the same rows for the same arguments.
    ''' </summary>
    Public Function GetInvoiceTimesheets(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudInvoiceTimesheetId As String = "", _
                Optional ByVal gudInvoiceId As String = "", _
                Optional ByVal gudProjectId As String = "", _
                Optional ByVal gudTaskId As String = "", _
                Optional ByVal strDescription As String = "", _
                Optional ByVal dcActualBillingRate As Decimal = 0, _
                Optional ByVal dcBillingRate As Decimal = 0, _
                Optional ByVal dcActualHours As Decimal = 0, _
                Optional ByVal dcBillHours As Decimal = 0, _
                Optional ByVal gudTaxCodeId As String = "", _
                Optional ByVal gudTaxCodeId1 As String = "", _
                Optional ByVal dcTotalAmount As Decimal = 0, _
                Optional ByVal gudStatusId As String = "", _
                Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, _
                Optional ByVal dtCreationDate As Date = #1/1/1900#, _
                Optional ByVal gudCreatedById As String = "", _
                Optional ByVal dtModificationDate As Date = #1/1/1900#, _
                Optional ByVal gudModifyById As String = "", _
                Optional ByVal gudAccountId As String = "", _
                Optional ByVal gudEmployeeId As String = "", _
                Optional ByVal dtTimesheetDate As Date = #1/1/1900#, _
                 Optional ByVal strInvoice As String = "", _
                  Optional ByVal strProject As String = "", _
                  Optional ByVal strTask As String = "", _
                  Optional ByVal strTaxCode As String = "", _
                   Optional ByVal strTaxCodeI As String = "", _
                  Optional ByVal strStatus As String = "", _
                   Optional ByVal strAccount As String = "", _
                    Optional ByVal strEmployee As String = "") As ArrayList

        ' SELECT * over the base table only. There are no strfield or strJoin parameters here, so
        ' the column set is fixed.
        Dim strSQLQuery As String = " SELECT * FROM " & objBaseRecordObject.GetTableName
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strCondition As String = ""

        ' As in the DataTable version, an empty string skips a filter and each added condition
        ' after the first is preceded by " and ".
        If gudInvoiceTimesheetId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".InvoiceTimesheetId = '" & Replace(gudInvoiceTimesheetId, "'", "''") & "'"
        End If

        If gudInvoiceId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".InvoiceId = '" & Replace(gudInvoiceId, "'", "''") & "'"
        End If

        If gudProjectId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".ProjectId = '" & Replace(gudProjectId, "'", "''") & "'"
        End If

        If gudTaskId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".TaskId = '" & Replace(gudTaskId, "'", "''") & "'"
        End If

        If strDescription.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".Description like '%" & Replace(strDescription, "'", "''") & "%'"
        End If

        ' Only positive values filter. The decimal goes into the SQL unquoted, exactly as in the
        ' DataTable version.
        If dcActualBillingRate > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".ActualBillingRate = " & (dcActualBillingRate) & ""
        End If

        If dcBillingRate > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".BillingRate = " & (dcBillingRate) & ""
        End If

        If dcActualHours > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".ActualHours = " & (dcActualHours) & ""
        End If

        If dcBillHours > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".BillHours = " & (dcBillHours) & ""
        End If

        If gudTaxCodeId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".TaxCodeId = '" & Replace(gudTaxCodeId, "'", "''") & "'"
        End If

        If gudTaxCodeId1.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".TaxCodeId1 = '" & Replace(gudTaxCodeId1, "'", "''") & "'"
        End If

        If dcTotalAmount > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".TotalAmount = " & (dcTotalAmount) & ""
        End If

        If gudStatusId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".StatusId = '" & Replace(gudStatusId, "'", "''") & "'"
        End If

        If dtStatusChangeDate <> #1/1/1900# Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        If dtCreationDate <> #1/1/1900# Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        If gudCreatedById.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".CreatedById = '" & Replace(gudCreatedById, "'", "''") & "'"
        End If

        If dtModificationDate <> #1/1/1900# Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        If gudModifyById.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".ModifyById = '" & Replace(gudModifyById, "'", "''") & "'"
        End If

        If gudAccountId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".AccountId = '" & Replace(gudAccountId, "'", "''") & "'"
        End If

        If gudEmployeeId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".EmployeeId = '" & Replace(gudEmployeeId, "'", "''") & "'"
        End If

        If dtTimesheetDate <> #1/1/1900# Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".TimesheetDate = '" & Utilities.SqlDate(dtTimesheetDate) & "'"
        End If

        ' Name-based filters resolve ids through LIKE subqueries on the related tables, the same
        ' way as in GetInvoiceTimesheetDataTable.
        If strInvoice.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".InvoiceId in (Select InvoiceId from tblInvoice where Name like '%" & Replace(strInvoice, "'", "''") & "%')"
        End If
        If strProject.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".ProjectId in (Select ProjectId from tblProject where ProjectName like '%" & Replace(strProject, "'", "''") & "%')"
        End If
        If strTask.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".TaskId in (Select TaskId from tblTask where Name like '%" & Replace(strTask, "'", "''") & "%')"
        End If
        If strTaxCode.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".TaxCodeId in (Select TaxCodeId from tblTaxCode where Name like '%" & Replace(strTaxCode, "'", "''") & "%')"
        End If
        If strTaxCodeI.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".TaxCodeId1 in (Select TaxCodeId from tblTaxCode where Name like '%" & Replace(strTaxCodeI, "'", "''") & "%')"
        End If
        If strStatus.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & Replace(strStatus, "'", "''") & "%')"
        End If
        If strAccount.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & Replace(strAccount, "'", "''") & "%')"
        End If
        If strEmployee.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".EmployeeId in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" & Replace(strEmployee, "'", "''") & "%')"
        End If
        ' With the default True, rows carrying the same fixed status id excluded by the print
        ' query are left out.
        If bWithOutDelete = True Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        ' " where" is added only when at least one condition exists; the leading space of each
        ' condition separates it from the keyword.
        strSQLQuery &= IIf(strCondition = "", "", " where") & strCondition
        strSQLQuery &= " ORDER BY " & strTableName & ".CreationDate "

        ' Search runs the finished SQL and returns its ArrayList. The rows come back in ascending
        ' CreationDate order.
        Return Search(strSQLQuery)
    End Function
#End Region
End Class
