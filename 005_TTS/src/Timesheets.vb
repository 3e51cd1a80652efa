''' <summary>
''' Reads and writes timesheet records by building SQL text and passing it to the inherited Search,
''' which returns an ArrayList of records, or GetDataSet, whose first table is returned. String
''' filters are quoted through EscapeSql; most dates and numbers go through Utilities.SqlDate and
''' Utilities.SqlNumber, though three lookups use the culture's short date string instead. Optional
''' filters use sentinels for "not supplied": an empty string, the date 1/1/1900, zero hours, or the
''' all-zero GUID text in the export methods. Each supplied filter adds one condition, and the
''' conditions are joined with "and". Save compares an existing record with its stored copy, writes
''' one audit row per changed field, and then calls the base save.
''' </summary>
Public Class Timesheets
    Inherits BaseTable

    ''' <summary>
    ''' Hands the base class a blank Timesheet; the rest of this class treats the items Search
    ''' returns as Timesheet objects.
    ''' </summary>
    Public Sub New()
        MyBase.New(New Timesheet())
    End Sub

    ''' <summary>
    ''' Finds one timesheet for an account that lies wholly inside the given date range, optionally
    ''' limited to those having a detail row for one project. When nothing matches, the result is
    ''' the freshly constructed Timesheet from the first line, not Nothing.
    ''' </summary>
    Public Function GetTimesheetByDateByProjectID(ByVal dtStartDate As Date, ByVal dtEndDate As Date, ByVal strAccountId As String, Optional ByVal strProjectId As String = "") As Timesheet
        Dim objTimesheet As New Timesheet
        Dim strQuery As String
        Dim objTimesheetArraylist As ArrayList

        ' The inner join to tblTimesheetDetail yields one row per detail line, so a timesheet with
        ' several matching details appears several times. Only the first row is kept, so the
        ' repeats do not change the result.
        strQuery = "Select tblTimesheet.* FROM tblTimesheet INNER JOIN tblTimesheetDetail ON tblTimesheet.TimesheetId = tblTimesheetdetail.TimesheetId "
        ' Start must be on or after dtStartDate and end on or before dtEndDate, so only timesheets
        ' fully inside the range match. With a range from day 1 to day 31, a timesheet running
        ' from day 28 to day 3 of the next month is left out. ToShortDateString follows the
        ' current culture's date pattern.
        strQuery = strQuery & " where tblTimesheet.StartDate >= '" & dtStartDate.ToShortDateString() & "' and tblTimesheet.EndDate <= '" & dtEndDate.ToShortDateString() & "' and tblTimesheet.AccountId = '" & EscapeSql(strAccountId) & "' "
        ' The ORDER BY is added only together with the project filter, so newest-first ordering
        ' applies only when a project id is given. Otherwise the database decides which row comes
        ' first.
        If strProjectId.Length > 0 Then
            strQuery = strQuery & " and tblTimesheetDetail.ProjectId = '" & EscapeSql(strProjectId) & "' ORDER BY CreationDate DESC "
        End If
        ' Search runs the SQL text and returns the matching records as an ArrayList.
        objTimesheetArraylist = Search(strQuery)

        ' Only the first record is returned. With the project filter, that is the most recently
        ' created timesheet.
        If objTimesheetArraylist.Count > 0 Then
            objTimesheet = objTimesheetArraylist(0)
        End If

        Return objTimesheet
    End Function

    ''' <summary>
    ''' Same range lookup as above, but against the base table itself with an optional employee
    ''' filter instead of a project join. It also falls back to a blank Timesheet when nothing
    ''' matches.
    ''' </summary>
    Public Function GetTimesheetByDate(ByVal dtStartDate As Date, ByVal dtEndDate As Date, ByVal strAccountId As String, Optional ByVal strEmployeeId As String = "") As Timesheet
        Dim objTimesheet As New Timesheet
        Dim strQuery As String
        Dim objTimesheetArraylist As ArrayList

        ' The table name comes from the base record object rather than being written out, so this
        ' query follows whatever table the Timesheet record maps to.
        strQuery = "Select * FROM " & objBaseRecordObject.GetTableName
        strQuery = strQuery & " where StartDate >= '" & dtStartDate.ToShortDateString() & "' and EndDate <= '" & dtEndDate.ToShortDateString() & "' and AccountId = '" & EscapeSql(strAccountId) & "' "
        ' As in the project version, newest-first ordering is tied to the employee filter. Without
        ' an employee id the query has no ORDER BY.
        If strEmployeeId.Length > 0 Then
            strQuery = strQuery & " and EmployeeId = '" & EscapeSql(strEmployeeId) & "' ORDER BY CreationDate DESC "
        End If
        objTimesheetArraylist = Search(strQuery)
        ' Several timesheets can fall inside one range, for example consecutive weeks within a
        ' month. With an employee id, the newest one is returned.
        If objTimesheetArraylist.Count > 0 Then
            objTimesheet = objTimesheetArraylist(0)
        End If

        Return objTimesheet
    End Function

    ''' <summary>
    ''' Uses the same query as the single-record GetTimesheetByDate but returns every match. The
    ''' result is an empty ArrayList, not a blank Timesheet, when nothing matches.
    ''' </summary>
    Public Function GetTimesheetByDateArrayList(ByVal dtStartDate As Date, ByVal dtEndDate As Date, ByVal strAccountId As String, Optional ByVal strEmployeeId As String = "") As ArrayList
        Dim objTimesheet As New Timesheet
        Dim strQuery As String
        Dim objTimesheetArraylist As ArrayList

        strQuery = "Select * FROM " & objBaseRecordObject.GetTableName
        strQuery = strQuery & " where StartDate >= '" & dtStartDate.ToShortDateString() & "' and EndDate <= '" & dtEndDate.ToShortDateString() & "' and AccountId = '" & EscapeSql(strAccountId) & "' "
        ' Ordering by CreationDate descending is applied only when an employee id is supplied.
        If strEmployeeId.Length > 0 Then
            strQuery = strQuery & " and EmployeeId = '" & EscapeSql(strEmployeeId) & "' ORDER BY CreationDate DESC "
        End If
        objTimesheetArraylist = Search(strQuery)
        Return objTimesheetArraylist
    End Function
    ''' <summary>
    ''' Finds the timesheet whose period contains one day, for one employee and account. The
    ''' employee id is required here, unlike the optional filters in the range overloads.
    ''' </summary>
    Public Function GetTimesheetByDate(ByVal dtDate As Date, ByVal strAccountId As String, ByVal strEmployeeId As String) As Timesheet
        Dim objTimesheet As New Timesheet
        Dim strQuery As String
        Dim objTimesheetArraylist As ArrayList

        ' BETWEEN is inclusive at both ends, so a date equal to StartDate or EndDate matches.
        ' dtDate.Date drops the time part before formatting. Ordering is ascending, so with
        ' overlapping periods the earliest created timesheet wins; the range overloads pick the
        ' newest.
        strQuery = "  SELECT * FROM tblTimesheet  WHERE '" & Utilities.SqlDate(dtDate.Date) & "' between Startdate AND EndDate and AccountId = '" & EscapeSql(strAccountId) & "' " & " and EmployeeId = '" & EscapeSql(strEmployeeId) & "' ORDER BY CreationDate"
        objTimesheetArraylist = Search(strQuery)
        ' When no period covers the date, the caller gets the blank Timesheet created at the top.
        If objTimesheetArraylist.Count > 0 Then
            objTimesheet = objTimesheetArraylist(0)
        End If

        Return objTimesheet
    End Function

    ''' <summary>
    ''' Builds a filtered DataTable query in which every optional argument left at its default adds
    ''' no condition. strfield replaces the default "*" column list, and strJoin clauses are
    ''' appended after the FROM, so filters can refer to joined tables only through those clauses.
    ''' </summary>
    Public Function GetTimesheetDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudTimesheetId As String = "", Optional ByVal gudEmployeeId As String = "", Optional ByVal dtStartDate As Date = #1/1/1900#, Optional ByVal dtEndDate As Date = #1/1/1900#, Optional ByVal dtTimeEntryDate As Date = #1/1/1900#, Optional ByVal dcTotalHours As Decimal = 0, Optional ByVal strDescription As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strEmployee As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing, Optional ByVal gudTimesheetPeriodTypeId As String = "") As DataTable
        Dim objTimesheetTable As DataTable
        Dim strQuery As String
        Dim strWhere As String = ""
        strQuery = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim intCount As Integer
        Dim strFieldName As String
        Dim strjoinTable As String
        ' Without a field list every column of the base table is selected.
        If strfield Is Nothing Then
            strQuery = strQuery & " * FROM " & objBaseRecordObject.GetTableName
        Else
            intCount = 0
            ' The FROM clause is attached after the last field. For the fields "A" and "B" this
            ' gives "SELECT A, B FROM" followed by the table name. Each field text goes in
            ' verbatim.
            For Each strFieldName In strfield
                ' intCount tracks the position, so only the final element gets FROM instead of a
                ' trailing comma.
                If intCount = strfield.Count - 1 Then
                strQuery = strQuery & strFieldName & " FROM " & objBaseRecordObject.GetTableName
                Else
                    strQuery = strQuery & strFieldName & ", "
                End If
                intCount = intCount + 1
            Next
        End If
        ' Each join text is appended verbatim after a space, so callers must pass complete clauses
        ' such as "INNER JOIN x ON ...". They sit between FROM and WHERE.
        If Not strJoin Is Nothing Then
            For Each strjoinTable In strJoin
                strQuery = strQuery & " " & strjoinTable
            Next
        End If
        ' Each filter is prefixed with the table name so it stays unambiguous when strJoin brings
        ' in tables with the same column names. IIf inserts " and " only once strWhere already
        ' holds a condition.
        If gudTimesheetId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".TimesheetId = '" & EscapeSql(gudTimesheetId) & "'"
        End If
        If gudEmployeeId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".EmployeeId = '" & EscapeSql(gudEmployeeId) & "'"
        End If
        ' 1/1/1900 is the "not supplied" marker for every date parameter, so that exact date can
        ' never be used as a filter. Start and end dates are range bounds here; GetTimesheets uses
        ' exact equality instead.
        If dtStartDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".StartDate >= '" & Utilities.SqlDate(dtStartDate) & "'"
        End If
        If dtEndDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".EndDate <= '" & Utilities.SqlDate(dtEndDate) & "'"
        End If
        If dtTimeEntryDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".TimeEntryDate = '" & Utilities.SqlDate(dtTimeEntryDate) & "'"
        End If
        ' Only a positive TotalHours filters. A value of zero, or a negative value, is ignored.
        If dcTotalHours > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".TotalHours = " & Utilities.SqlNumber(dcTotalHours) & ""
        End If
        ' The description is matched as a substring with LIKE. A % or _ typed by the caller still
        ' acts as a wildcard, because EscapeSql only doubles single quotes.
        If strDescription.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".Description like '%" & EscapeSql(strDescription) & "%'"
        End If
        If gudStatusId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusId = '" & EscapeSql(gudStatusId) & "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".CreatedById = '" & EscapeSql(gudCreatedById) & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ModifyById = '" & EscapeSql(gudModifyById) & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".AccountId = '" & EscapeSql(gudAccountId) & "'"
        End If
        If gudTimesheetPeriodTypeId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".TimesheetPeriodTypeId = '" & EscapeSql(gudTimesheetPeriodTypeId) & "'"
        End If
        ' Text searches on employee, status and account names go through subqueries on the lookup
        ' tables. For example, "ann" matches any employee whose "FirstName LastName" contains it.
        If strEmployee.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".EmployeeId in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" & EscapeSql(strEmployee) & "%')"
        End If
        If strStatus.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & EscapeSql(strStatus) & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & EscapeSql(strAccount) & "%')"
        End If
        ' This is on by default: rows whose StatusId equals one fixed GUID are excluded. The
        ' condition is added after all the others, and callers must pass False to see those rows.
        If bWithOutDelete = True Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        ' " where" is added only if at least one condition exists. Since bWithOutDelete defaults
        ' to True, a WHERE clause is normally present.
        strQuery = strQuery & IIf(strWhere = "", "", " where") & strWhere

        ' Results are always in ascending creation order, whatever filters are used.
        strQuery = strQuery & " ORDER BY " & strTableName & ".CreationDate "
        ' Only the first table of the returned DataSet is used.
        objTimesheetTable = GetDataSet(strQuery).Tables(0)

        Return objTimesheetTable
    End Function

    ''' <summary>
    ''' Produces one row per time entry for CSV output, joined with employee, department, project,
    ''' task, client, location, cost center, status and work type names. Employee and project
    ''' default to the all-zero GUID text, which means "no filter". BillingType and StatusId are
    ''' matched as fixed words.
    ''' </summary>
    Public Function GetTimesheetDataTableForCSVExport(Optional ByVal gudEmployeeId As String = "00000000-0000-0000-0000-000000000000", Optional ByVal gudProjectId As String = "00000000-0000-0000-0000-000000000000", Optional ByVal dtStartDate As Date = #1/1/1900#, Optional ByVal dtEndDate As Date = #1/1/1900#, Optional ByVal BillingType As String = "Both", Optional ByVal StatusId As String = "Both", Optional ByVal gudAccountId As String = "") As DataTable
        Dim objTimesheetTable As DataTable
        Dim strQuery As String
        Dim strWhere As String = ""
        ' EmployeeName joins FirstName and LastName with no space between them. TotalHours and
        ' TotalDuration come from the timesheet header, so they repeat on every time-entry row of
        ' the same timesheet.
        strQuery = "SELECT dbo.tblTimesheet.TimeEntryDate, dbo.tblEmployee.FirstName + dbo.tblEmployee.LastName AS EmployeeName, dbo.tblDepartment.Name as DepartmentName, dbo.tblEmployee.ID as EmployeeID, dbo.tblProject.ProjectName, dbo.tblTask.TaskName, dbo.tblTimesheetDetailTime.Description, dbo.tblClient.ClientName,  dbo.tblTimesheet.TotalHours, dbo.tblTimesheet.TotalDuration, dbo.tblTask.Billable, dbo.tblTimesheetDetailTime.BillingRate, dbo.tblWorkingType.Name AS WorkingType, dbo.tblTimesheetDetailTime.TimeIn, dbo.tblTimesheetDetailTime.TimeOut, dbo.tblTimesheetDetailTime.TimeHours, dbo.tblLocation.Name AS Location, dbo.tblCostCenter.Name AS CostCenter, dbo.tblTask.TaskCode, dbo.tblProject.ProjectCode, dbo.tblStatus.Name AS Status "
        ' Timesheet, detail and detail time are inner-joined, so a timesheet without detail time
        ' rows produces no output. Every lookup table is a left outer join, so a missing lookup
        ' gives NULL columns instead of dropping the row.
        strQuery = strQuery + " FROM dbo.tblTimesheet INNER JOIN "
        strQuery = strQuery + " dbo.tblTimesheetDetail ON dbo.tblTimesheet.TimesheetId = dbo.tblTimesheetDetail.TimesheetId INNER JOIN "
        ' The time-entry level sets the row count, so each TimeIn/TimeOut pair is its own CSV
        ' line.
        strQuery = strQuery + " dbo.tblTimesheetDetailTime ON dbo.tblTimesheetDetail.TimesheetDetailId = dbo.tblTimesheetDetailTime.TimesheetDetailId LEFT OUTER JOIN "
        strQuery = strQuery + " dbo.tblEmployee ON dbo.tblTimesheet.EmployeeId = dbo.tblEmployee.EmployeeId LEFT OUTER JOIN "
        strQuery = strQuery + " dbo.tblDepartment ON dbo.tblEmployee.DepartmentId = dbo.tblDepartment.DepartmentId LEFT OUTER JOIN "
        strQuery = strQuery + " dbo.tblProject ON dbo.tblTimesheetDetail.ProjectId = dbo.tblProject.ProjectId LEFT OUTER JOIN "
        strQuery = strQuery + " dbo.tblTask ON dbo.tblTimesheetDetail.TaskId = dbo.tblTask.TaskId LEFT OUTER JOIN "
        strQuery = strQuery + " dbo.tblClient ON dbo.tblTimesheetDetail.ClientId = dbo.tblClient.ClientId LEFT OUTER JOIN "
        strQuery = strQuery + " dbo.tblLocation ON dbo.tblEmployee.LocationId = dbo.tblLocation.LocationId LEFT OUTER JOIN "
        strQuery = strQuery + " dbo.tblCostCenter ON dbo.tblTimesheetDetail.CostCenterId = dbo.tblCostCenter.CostCenterId LEFT OUTER JOIN "
        strQuery = strQuery + " dbo.tblStatus ON dbo.tblTimesheetDetail.StatusId = dbo.tblStatus.StatusId LEFT OUTER JOIN "
        strQuery = strQuery + " dbo.tblWorkingType on tblTimesheetDetail.WorkTypeId = tblWorkingType.WorkingTypeId "
        Dim strTableName As String = objBaseRecordObject.GetTableName
        ' The WHERE clause uses GetTableName for header columns while the FROM clause names
        ' dbo.tblTimesheet directly. The two must refer to the same table for these filters to
        ' apply.
        If gudEmployeeId <> "00000000-0000-0000-0000-000000000000" Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".EmployeeId = '" & EscapeSql(gudEmployeeId) & "'"
        End If
        ' Project filtering is done on the detail row, so one timesheet can show up with only the
        ' entries for the chosen project.
        If gudProjectId <> "00000000-0000-0000-0000-000000000000" Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " tblTimesheetDetail.ProjectId = '" & EscapeSql(gudProjectId) & "'"
        End If
        If dtStartDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".StartDate >= '" & Utilities.SqlDate(dtStartDate) & "'"
        End If
        If dtEndDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".EndDate <= '" & Utilities.SqlDate(dtEndDate) & "'"
        End If
        ' Status is tested on the detail row, not the header. "Both" allows either of two fixed
        ' status ids, "Approved" and "NotApproved" each allow one of them, and any other word adds
        ' no status filter at all.
        If StatusId = "Both" Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " (tblTimesheetDetail.StatusId = '0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36' OR tblTimesheetDetail.StatusId = '12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5')"
        ElseIf StatusId = "Approved" Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " tblTimesheetDetail.StatusId = '0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36'"
        ElseIf StatusId = "NotApproved" Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " tblTimesheetDetail.StatusId = '12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5'"
        End If
        ' The account filter is skipped when gudAccountId is empty. That is its default here,
        ' unlike the GUID-defaulted employee and project filters.
        If gudAccountId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".AccountId = '" & EscapeSql(gudAccountId) & "'"
        End If

        ' Billable compares the task's flag with the text 'True' or 'False'. The default "Both",
        ' or any other value, leaves billing unfiltered.
        If BillingType = "Billable" Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " tblTask.Billable = 'True'"
        End If

        If BillingType = "NonBillable" Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " tblTask.Billable = 'False'"
        End If

        ' A status filter is added for the default StatusId, so a WHERE clause exists unless the
        ' caller passes an unrecognised status word.
        strQuery = strQuery & IIf(strWhere = "", "", " where") & strWhere

        strQuery = strQuery & " ORDER BY " & strTableName & ".CreationDate "
        objTimesheetTable = GetDataSet(strQuery).Tables(0)

        Return objTimesheetTable
    End Function
    ''' <summary>
    ''' Takes the same filters and joins as the CSV export, minus department, location, cost center
    ''' and work type. Columns are renamed to the short upper-case headings used for IIF output.
    ''' </summary>
    Public Function GetTimesheetDataTableForIIFExport(Optional ByVal gudEmployeeId As String = "00000000-0000-0000-0000-000000000000", Optional ByVal gudProjectId As String = "00000000-0000-0000-0000-000000000000", Optional ByVal dtStartDate As Date = #1/1/1900#, Optional ByVal dtEndDate As Date = #1/1/1900#, Optional ByVal BillingType As String = "Both", Optional ByVal StatusId As String = "Both", Optional ByVal gudAccountId As String = "") As DataTable
        Dim objTimesheetTable As DataTable
        Dim strQuery As String
        Dim strWhere As String = ""

        ' ISNULL keeps a missing middle initial from turning the whole EMP value into NULL, though
        ' FirstName and LastName are not wrapped the same way. BILLINGSTATUS is 1 only when the
        ' task's Billable equals 1; false, NULL or a missing task all give 0.
        strQuery = "SELECT dbo.tblTimesheet.TimeEntryDate AS DATE, dbo.tblEmployee.FirstName + ISNULL(dbo.tblEmployee.MiddleInitial, '') + dbo.tblEmployee.LastName AS EMP,dbo.tblClient.ClientName AS JOB, dbo.tblTimesheetDetailTime.Description AS NOTE,dbo.tblTimesheetDetailTime.TimeHours AS DURATION,(CASE WHEN dbo.tblTask.Billable = 1 THEN 1 ELSE 0 END) AS BILLINGSTATUS,dbo.tblTask.Taskcode AS ITEM,dbo.tblProject.ProjectName AS PROJ "
        strQuery = strQuery + " FROM dbo.tblTimesheet INNER JOIN "
        strQuery = strQuery + " dbo.tblTimesheetDetail ON dbo.tblTimesheet.TimesheetId = dbo.tblTimesheetDetail.TimesheetId INNER JOIN "
        strQuery = strQuery + " dbo.tblTimesheetDetailTime ON dbo.tblTimesheetDetail.TimesheetDetailId = dbo.tblTimesheetDetailTime.TimesheetDetailId LEFT OUTER JOIN "
        strQuery = strQuery + " dbo.tblEmployee ON dbo.tblTimesheet.EmployeeId = dbo.tblEmployee.EmployeeId LEFT OUTER JOIN "
        strQuery = strQuery + " dbo.tblProject ON dbo.tblTimesheetDetail.ProjectId = dbo.tblProject.ProjectId LEFT OUTER JOIN "
        strQuery = strQuery + " dbo.tblTask ON dbo.tblTimesheetDetail.TaskId = dbo.tblTask.TaskId LEFT OUTER JOIN "
        strQuery = strQuery + " dbo.tblClient ON dbo.tblTimesheetDetail.ClientId = dbo.tblClient.ClientId LEFT OUTER JOIN "
        ' The status join is the last in the chain, so no trailing JOIN keyword is left open
        ' before the WHERE clause.
        strQuery = strQuery + " dbo.tblStatus ON dbo.tblTimesheetDetail.StatusId = dbo.tblStatus.StatusId"
        Dim strTableName As String = objBaseRecordObject.GetTableName
        If gudEmployeeId <> "00000000-0000-0000-0000-000000000000" Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".EmployeeId = '" & EscapeSql(gudEmployeeId) & "'"
        End If
        If gudProjectId <> "00000000-0000-0000-0000-000000000000" Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " tblTimesheetDetail.ProjectId = '" & EscapeSql(gudProjectId) & "'"
        End If
        If dtStartDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".StartDate >= '" & Utilities.SqlDate(dtStartDate) & "'"
        End If
        If dtEndDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".EndDate <= '" & Utilities.SqlDate(dtEndDate) & "'"
        End If
        ' Status words behave as in the CSV export: "Both", "Approved" and "NotApproved" map to
        ' fixed detail-status ids, and anything else means no status condition.
        If StatusId = "Both" Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " (tblTimesheetDetail.StatusId = '0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36' OR tblTimesheetDetail.StatusId = '12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5')"
        ElseIf StatusId = "Approved" Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " tblTimesheetDetail.StatusId = '0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36'"
        ElseIf StatusId = "NotApproved" Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " tblTimesheetDetail.StatusId = '12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5'"
        End If
        If gudAccountId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".AccountId = '" & EscapeSql(gudAccountId) & "'"
        End If

        ' When no task is joined, tblTask.Billable is NULL, so such rows drop out under both
        ' "Billable" and "NonBillable". They stay only when billing is unfiltered.
        If BillingType = "Billable" Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " tblTask.Billable = 'True'"
        End If

        If BillingType = "NonBillable" Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " tblTask.Billable = 'False'"
        End If

        strQuery = strQuery & IIf(strWhere = "", "", " where") & strWhere

        strQuery = strQuery & " ORDER BY " & strTableName & ".CreationDate "
        objTimesheetTable = GetDataSet(strQuery).Tables(0)

        Return objTimesheetTable
    End Function
    ''' <summary>
    ''' Same filter set as GetTimesheetDataTable, without custom fields or joins, and returns
    ''' records through Search. Start and end dates are compared for exact equality here, so they
    ''' find a specific period rather than periods inside a range.
    ''' </summary>
    Public Function GetTimesheets(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudTimesheetId As String = "", Optional ByVal gudEmployeeId As String = "", Optional ByVal dtStartDate As Date = #1/1/1900#, Optional ByVal dtEndDate As Date = #1/1/1900#, Optional ByVal dtTimeEntryDate As Date = #1/1/1900#, Optional ByVal dcTotalHours As Decimal = 0, Optional ByVal strDescription As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strEmployee As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal gudTimesheetPeriodTypeId As String = "") As ArrayList
        Dim strQuery As String
        Dim strWhere As String = ""
        strQuery = " SELECT * FROM " & objBaseRecordObject.GetTableName
        Dim strTableName As String = objBaseRecordObject.GetTableName
        If gudTimesheetId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".TimesheetId = '" & EscapeSql(gudTimesheetId) & "'"
        End If
        If gudEmployeeId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".EmployeeId = '" & EscapeSql(gudEmployeeId) & "'"
        End If
        ' Equality on StartDate means a timesheet is found only if its period begins on exactly
        ' this day.
        If dtStartDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".StartDate = '" & Utilities.SqlDate(dtStartDate) & "'"
        End If
        If dtEndDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".EndDate = '" & Utilities.SqlDate(dtEndDate) & "'"
        End If
        If dtTimeEntryDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".TimeEntryDate = '" & Utilities.SqlDate(dtTimeEntryDate) & "'"
        End If
        If dcTotalHours > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".TotalHours = " & Utilities.SqlNumber(dcTotalHours) & ""
        End If
        If strDescription.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".Description like '%" & EscapeSql(strDescription) & "%'"
        End If
        If gudStatusId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusId = '" & EscapeSql(gudStatusId) & "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".CreatedById = '" & EscapeSql(gudCreatedById) & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ModifyById = '" & EscapeSql(gudModifyById) & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".AccountId = '" & EscapeSql(gudAccountId) & "'"
        End If
        If gudTimesheetPeriodTypeId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".TimesheetPeriodTypeId = '" & EscapeSql(gudTimesheetPeriodTypeId) & "'"
        End If
        If strEmployee.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".EmployeeId in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" & EscapeSql(strEmployee) & "%')"
        End If
        If strStatus.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & EscapeSql(strStatus) & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & EscapeSql(strAccount) & "%')"
        End If
        ' As in GetTimesheetDataTable, rows with the one fixed excluded StatusId are left out
        ' unless bWithOutDelete is False.
        If bWithOutDelete = True Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        strQuery = strQuery & IIf(strWhere = "", "", " where") & strWhere

        strQuery = strQuery & " ORDER BY " & strTableName & ".CreationDate "
        ' Search returns the ordered matches as an ArrayList, which is empty when nothing matches.
        Return Search(strQuery)
    End Function
    ''' <summary>
    ''' For an existing timesheet, loads the stored copy, writes a TimesheetAudit row for each
    ''' compared field that differs, and then hands the record to the base save. Audit rows are
    ''' saved before the timesheet itself, with False as the second argument to
    ''' TimesheetAudits.Save.
    ''' </summary>
    Public Overrides Function Save(ByRef objSave As BaseRecord, Optional ByVal bIsReturnObjectRequired As Boolean = True, Optional ByVal bIsGuidPK As Boolean = True) As Object
        Dim objOldTimesheet As New Timesheet
        Dim objCurrentTimesheet As Timesheet = objSave
        Dim objTimesheetAudits As New TimesheetAudits
        ' A timesheet whose id is the all-zero GUID is treated as new: no stored copy is loaded
        ' and no audits are written.
        If objCurrentTimesheet.TimesheetId.ToString() <> "00000000-0000-0000-0000-000000000000" Then
            ' The stored copy is the baseline for every comparison below. Each field check builds
            ' its own audit object with the same id, account, updater and timestamp.
            objOldTimesheet = GetById(objCurrentTimesheet.TimesheetId.ToString())
            ' The audit stores the employees' full names rather than their ids, read through the
            ' Employee property of both the current and stored objects.
            If objCurrentTimesheet.EmployeeId <> objOldTimesheet.EmployeeId Then
                Dim objTimesheetAudit As New TimesheetAudit
                objTimesheetAudit.TimesheetId = objCurrentTimesheet.TimesheetId
                objTimesheetAudit.AccountId = objCurrentTimesheet.AccountId
                objTimesheetAudit.FieldName = "Employee"
                objTimesheetAudit.NewValue = objCurrentTimesheet.Employee.FullName
                objTimesheetAudit.OldValue = objOldTimesheet.Employee.FullName
                objTimesheetAudit.UpdateById = objCurrentTimesheet.ModifyById
                objTimesheetAudit.UpdateDate = Now
                objTimesheetAudits.Save(objTimesheetAudit, False)
                objTimesheetAudit = Nothing
            End If
            If objCurrentTimesheet.StartDate <> objOldTimesheet.StartDate Then
                Dim objTimesheetAudit As New TimesheetAudit
                objTimesheetAudit.TimesheetId = objCurrentTimesheet.TimesheetId
                objTimesheetAudit.AccountId = objCurrentTimesheet.AccountId
                objTimesheetAudit.FieldName = "Start Date"
                objTimesheetAudit.NewValue = objCurrentTimesheet.StartDate.ToShortDateString
                objTimesheetAudit.OldValue = objOldTimesheet.StartDate.ToShortDateString
                objTimesheetAudit.UpdateById = objCurrentTimesheet.ModifyById
                objTimesheetAudit.UpdateDate = Now
                objTimesheetAudits.Save(objTimesheetAudit, False)
                objTimesheetAudit = Nothing
            End If
            If objCurrentTimesheet.EndDate <> objOldTimesheet.EndDate Then
                Dim objTimesheetAudit As New TimesheetAudit
                objTimesheetAudit.TimesheetId = objCurrentTimesheet.TimesheetId
                objTimesheetAudit.AccountId = objCurrentTimesheet.AccountId
                objTimesheetAudit.FieldName = "End Date"
                objTimesheetAudit.NewValue = objCurrentTimesheet.EndDate.ToShortDateString
                objTimesheetAudit.OldValue = objOldTimesheet.EndDate.ToShortDateString
                objTimesheetAudit.UpdateById = objCurrentTimesheet.ModifyById
                objTimesheetAudit.UpdateDate = Now
                objTimesheetAudits.Save(objTimesheetAudit, False)
                objTimesheetAudit = Nothing
            End If
            If objCurrentTimesheet.TimeEntryDate <> objOldTimesheet.TimeEntryDate Then
                Dim objTimesheetAudit As New TimesheetAudit
                objTimesheetAudit.TimesheetId = objCurrentTimesheet.TimesheetId
                objTimesheetAudit.AccountId = objCurrentTimesheet.AccountId
                objTimesheetAudit.FieldName = "Time Entry Date"
                objTimesheetAudit.NewValue = objCurrentTimesheet.TimeEntryDate.ToShortDateString
                objTimesheetAudit.OldValue = objOldTimesheet.TimeEntryDate.ToShortDateString
                objTimesheetAudit.UpdateById = objCurrentTimesheet.ModifyById
                objTimesheetAudit.UpdateDate = Now
                objTimesheetAudits.Save(objTimesheetAudit, False)
                objTimesheetAudit = Nothing
            End If

            ' Dates are recorded in short date text. A change only in time of day therefore still
            ' creates an audit, but with equal old and new text.
            If objCurrentTimesheet.SubmittedOn <> objOldTimesheet.SubmittedOn Then
                Dim objTimesheetAudit As New TimesheetAudit
                objTimesheetAudit.TimesheetId = objCurrentTimesheet.TimesheetId
                objTimesheetAudit.AccountId = objCurrentTimesheet.AccountId
                objTimesheetAudit.FieldName = "Submitted On"
                objTimesheetAudit.NewValue = objCurrentTimesheet.SubmittedOn.ToShortDateString
                objTimesheetAudit.OldValue = objOldTimesheet.SubmittedOn.ToShortDateString
                objTimesheetAudit.UpdateById = objCurrentTimesheet.ModifyById
                objTimesheetAudit.UpdateDate = Now
                objTimesheetAudits.Save(objTimesheetAudit, False)
                objTimesheetAudit = Nothing
            End If

            ' Numeric values are recorded through ToString. For example, a change from 37.5 to 40
            ' writes OldValue "37.5" and NewValue "40".
            If objCurrentTimesheet.TotalHours <> objOldTimesheet.TotalHours Then
                Dim objTimesheetAudit As New TimesheetAudit
                objTimesheetAudit.TimesheetId = objCurrentTimesheet.TimesheetId
                objTimesheetAudit.AccountId = objCurrentTimesheet.AccountId
                objTimesheetAudit.FieldName = "Total Hours"
                objTimesheetAudit.NewValue = objCurrentTimesheet.TotalHours.ToString
                objTimesheetAudit.OldValue = objOldTimesheet.TotalHours.ToString
                objTimesheetAudit.UpdateById = objCurrentTimesheet.ModifyById
                objTimesheetAudit.UpdateDate = Now
                objTimesheetAudits.Save(objTimesheetAudit, False)
                objTimesheetAudit = Nothing
            End If
            If objCurrentTimesheet.TotalDuration <> objOldTimesheet.TotalDuration Then
                Dim objTimesheetAudit As New TimesheetAudit
                objTimesheetAudit.TimesheetId = objCurrentTimesheet.TimesheetId
                objTimesheetAudit.AccountId = objCurrentTimesheet.AccountId
                objTimesheetAudit.FieldName = "Total Duration"
                objTimesheetAudit.NewValue = objCurrentTimesheet.TotalDuration.ToString
                objTimesheetAudit.OldValue = objOldTimesheet.TotalDuration.ToString
                objTimesheetAudit.UpdateById = objCurrentTimesheet.ModifyById
                objTimesheetAudit.UpdateDate = Now
                objTimesheetAudits.Save(objTimesheetAudit, False)
                objTimesheetAudit = Nothing
            End If
            If objCurrentTimesheet.Description <> objOldTimesheet.Description Then
                Dim objTimesheetAudit As New TimesheetAudit
                objTimesheetAudit.TimesheetId = objCurrentTimesheet.TimesheetId
                objTimesheetAudit.AccountId = objCurrentTimesheet.AccountId
                objTimesheetAudit.FieldName = "Description"
                objTimesheetAudit.NewValue = objCurrentTimesheet.Description
                objTimesheetAudit.OldValue = objOldTimesheet.Description
                objTimesheetAudit.UpdateById = objCurrentTimesheet.ModifyById
                objTimesheetAudit.UpdateDate = Now
                objTimesheetAudits.Save(objTimesheetAudit, False)
                objTimesheetAudit = Nothing
            End If
            ' A status change writes two audit rows: one for the status name and one for the
            ' status change date.
            If objCurrentTimesheet.StatusId <> objOldTimesheet.StatusId Then
                ' No status audit is written when the stored status is the all-zero GUID, so
                ' setting a first status on an existing timesheet is not recorded.
                If objOldTimesheet.StatusId.ToString <> "00000000-0000-0000-0000-000000000000" Then
                    Dim objTimesheetAudit As New TimesheetAudit
                    objTimesheetAudit.TimesheetId = objCurrentTimesheet.TimesheetId
                    objTimesheetAudit.AccountId = objCurrentTimesheet.AccountId
                    objTimesheetAudit.FieldName = "Status"
                    objTimesheetAudit.NewValue = objCurrentTimesheet.Status.Name
                    objTimesheetAudit.OldValue = objOldTimesheet.Status.Name
                    objTimesheetAudit.UpdateById = objCurrentTimesheet.ModifyById
                    objTimesheetAudit.UpdateDate = Now
                    objTimesheetAudits.Save(objTimesheetAudit, False)
                    objTimesheetAudit = Nothing
                    ' The status change date is audited only alongside a status change. On its
                    ' own, a change to it creates no audit.
                    Dim objTimesheetAuditForStatusChangeDate As New TimesheetAudit
                    objTimesheetAuditForStatusChangeDate.TimesheetId = objCurrentTimesheet.TimesheetId
                    objTimesheetAuditForStatusChangeDate.AccountId = objCurrentTimesheet.AccountId
                    objTimesheetAuditForStatusChangeDate.FieldName = "Status Change Date"
                    ' The dates are assigned directly, without ToShortDateString as used in the
                    ' other date audits.
                    objTimesheetAuditForStatusChangeDate.NewValue = objCurrentTimesheet.StatusChangeDate
                    objTimesheetAuditForStatusChangeDate.OldValue = objOldTimesheet.StatusChangeDate
                    objTimesheetAuditForStatusChangeDate.UpdateById = objCurrentTimesheet.ModifyById
                    objTimesheetAuditForStatusChangeDate.UpdateDate = Now
                    objTimesheetAudits.Save(objTimesheetAuditForStatusChangeDate, False)
                    objTimesheetAuditForStatusChangeDate = Nothing
                End If
            End If
        End If
        ' The base save runs on every path, new or existing. Its returned object is cast back to
        ' Timesheet and returned.
        objCurrentTimesheet = MyBase.Save(objCurrentTimesheet, bIsReturnObjectRequired, bIsGuidPK)
        Return objCurrentTimesheet
    End Function
    ''' <summary>
    ''' Lists one employee's timesheet periods in an account whose status is one of three fixed ids,
    ''' with a display-ready period label, duration, hours and status name.
    ''' </summary>
    Public Function GetOpenTimesheetPeriods(ByVal gudEmployeeId As String, ByVal gudAccountId As String) As DataTable
        Dim strQuery As String = ""
        ' CONVERT style 107 formats a date as "Mon dd, yyyy", and LEFT(..., 12) keeps that text,
        ' so Period reads "Mon dd, yyyy - Mon dd, yyyy". No ORDER BY is given, so row order is
        ' left to the database.
        strQuery = " Select LEFT(CONVERT(VARCHAR,tblTimesheet.StartDate, 107), 12) + ' - ' + LEFT(CONVERT(VARCHAR,tblTimesheet.EndDate, 107), 12) as  Period, tblTimesheet.TotalDuration  as Duration, tblTimesheet.TotalHours  as [Hours], tblStatus.Name  as Status   from tblTimesheet left outer Join tblStatus on tblTimesheet.StatusId = tblStatus.StatusId where tblTimesheet.EmployeeId = '" & EscapeSql(gudEmployeeId) & "' and tblTimesheet.AccountId = '" & EscapeSql(gudAccountId) & "' and (tblTimesheet.StatusId  ='35dcbd01-8b93-4cfa-9039-8d38370c869a' Or tblTimesheet.StatusId  ='12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5' Or tblTimesheet.StatusId  ='8acad98c-b189-40fc-9448-625495d14b75') "
        Dim objTimesheetTable As DataTable
        objTimesheetTable = GetDataSet(strQuery).Tables(0)
        Return objTimesheetTable
    End Function

    ''' <summary>
    ''' Makes a value fit inside a single-quoted SQL literal by doubling each apostrophe. For
    ''' example, O'Neil becomes O''Neil, which the database reads back as O'Neil.
    ''' </summary>
    Private Function EscapeSql(ByVal strValue As String) As String
        ' Only the single quote is changed. LIKE wildcards and other characters pass through
        ' unchanged.
        Return Replace(strValue, "'", "''")
    End Function
End Class
