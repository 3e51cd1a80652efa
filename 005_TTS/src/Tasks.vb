''' <summary>
''' Builds SQL text for task rows and their related tables, then runs it through the inherited
''' ExecuteSQL, GetDataSet and Search helpers. Two parallel search methods turn a long list of
''' optional arguments into a WHERE clause. An argument left at its default (empty string, zero,
''' False or 1/1/1900) adds no condition. GetTaskDataTable returns a DataTable and lets the caller
''' choose columns, joins and ordering, while GetTasks returns Search's ArrayList. The delete method
''' tags rows with one fixed StatusId value, called the delete status value below, instead of
''' removing them, and most reads here exclude that same value. The rest are fixed per-employee or
''' per-account lists, grouped counts and totals, and ID lookups.
''' </summary>
Public Class Tasks
    Inherits BaseTable

#Region "Constructors"
    Public Sub New()
        ' BaseTable receives a new Task; every query below takes its table name from
        ' objBaseRecordObject.GetTableName().
        MyBase.New(New Task)
    End Sub
#End Region

#Region "Functions"

    ''' <summary>
    ''' Sets the task and its rows in five related tables to the delete status value rather than
    ''' deleting them. Each UPDATE matches on both AccountId and TaskId, so the same task ID under
    ''' another account is left untouched. The six statements are joined with spaces into one batch.
    ''' </summary>
    Public Function DeleteTaskAndChildRecord(ByVal strTaskId As String, ByVal strAccountId As String) As Boolean
        Dim strSQL As String

        ' The value written here is the one that IDCheck, the per-employee queries, and the two
        ' search methods (when bWithOutDelete is True) filter out, so updated rows drop out of
        ' those reads.
        strSQL = "UPDATE tblAccountExpenseDetail SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & strAccountId & "' and TaskId = '" & strTaskId & "'   "
        strSQL = strSQL & "UPDATE tblTask SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & strAccountId & "' and TaskId = '" & strTaskId & "'   "
        strSQL = strSQL & "UPDATE tblTaskAttachment SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & strAccountId & "' and TaskId = '" & strTaskId & "'   "
        strSQL = strSQL & "UPDATE tblTaskBillingRateHistory SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & strAccountId & "' and TaskId = '" & strTaskId & "'   "
        strSQL = strSQL & "UPDATE tblTaskTeam SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & strAccountId & "' and TaskId = '" & strTaskId & "'   "
        strSQL = strSQL & "UPDATE tblTimesheetDetail SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & strAccountId & "' and TaskId = '" & strTaskId & "'   "

        ' The whole batch goes in one ExecuteSQL call and its Boolean is returned as is, with no
        ' separate result per table.
        Return ExecuteSQL(strSQL)
    End Function

    ' <param name="intID">ID</param>
    ' <param name="byCompletedPersentage">CompletedPersentage</param>
    ' <param name="bEmployeeTask">EmployeeTask</param>
    ' <param name="bProjectTask">ProjectTask</param>
    Public Function GetTaskDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudTaskId As String = "", Optional ByVal intID As Integer = 0, Optional ByVal gudProjectId As String = "", Optional ByVal gudParentTaskId As String = "", Optional ByVal gudMilestoneId As String = "", Optional ByVal strTaskCode As String = "", Optional ByVal strTaskName As String = "", Optional ByVal strTaskDesciption As String = "", Optional ByVal gudTaskTypeId As String = "", Optional ByVal intDuration As Integer = 0, Optional ByVal byCompletedPersentage As Byte = 0, Optional ByVal dtStartDate As Date = #1/1/1900#, Optional ByVal dtDueDate As Date = #1/1/1900#, Optional ByVal gudTaskStatusId As String = "", Optional ByVal gudPriorityId As String = "", Optional ByVal bAllEmployeeTask As Boolean = False, Optional ByVal bAllProjectTask As Boolean = False, Optional ByVal bCompleted As Boolean = False, Optional ByVal bParentTask As Boolean = False, Optional ByVal bBillable As Boolean = False, Optional ByVal intEstimatedCostCurrencyId As Integer = 0, Optional ByVal dcEstimatedCost As Decimal = 0, Optional ByVal intEstimatedTime As Integer = 0, Optional ByVal gudWorkTypeId As String = "", Optional ByVal gudEmployeeRateCurrencyId As String = "", Optional ByVal dcEmployeeRate As Decimal = 0, Optional ByVal gudBillingRateCurrencyId As String = "", Optional ByVal dcBillingRate As Decimal = 0, Optional ByVal dtBillingRateStartDate As Date = #1/1/1900#, Optional ByVal dtBillingRateEndDate As Date = #1/1/1900#, Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strProject As String = "", Optional ByVal strParentTask As String = "", Optional ByVal strMilestone As String = "", Optional ByVal strTaskType As String = "", Optional ByVal strTaskStatus As String = "", Optional ByVal strPriority As String = "", Optional ByVal strWorkType As String = "", Optional ByVal strEmployeeRateCurrency As String = "", Optional ByVal strBillingRateCurrency As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing, Optional ByVal strOrderBy As String = "", Optional ByVal strTaskEmployeeID As String = "") As DataTable

        ' Assembles the query in a fixed order: column list or *, join clauses, AND-ed WHERE
        ' conditions, then ORDER BY. Example with table T: gudProjectId = "P1" and strTaskName =
        ' "ab", others default, gives SELECT * FROM T where T.ProjectId = 'P1' and T.TaskName like
        ' '%ab%' and T.StatusId <> the delete status value, ORDER BY T.CreationDate DESC.
        Dim strQuery As String = " SELECT "
        ' Every column in WHERE and ORDER BY carries this table-name prefix, which keeps
        ' conditions unambiguous when strJoin brings in other tables with the same column names.
        Dim strTableName As String = objBaseRecordObject.GetTableName()
        Dim strWhereCondition As String = ""
        Dim intFieldIndex As Integer
        Dim field As String
        Dim join As String

        ' Nothing selects every column. Otherwise the entries are joined with ", " and FROM
        ' follows the last one, so {"TaskId", "TaskName"} gives SELECT TaskId, TaskName FROM T. A
        ' zero-length array never enters the loop, so no column list or FROM clause is written.
        If strfield Is Nothing Then
            strQuery = strQuery & " * FROM " & objBaseRecordObject.GetTableName()
        Else
            intFieldIndex = 0
            For Each field In strfield
                ' Comparing the running index with Count - 1 finds the last entry. Entries are
                ' inserted verbatim, including any table prefix or alias the caller supplies.
                If (intFieldIndex = strfield.Count - 1) Then
                    strQuery = strQuery & field & " FROM " & objBaseRecordObject.GetTableName()
                Else
                    strQuery = strQuery & field & ", "
                End If
                intFieldIndex = intFieldIndex + 1
            Next
        End If

        ' Each join string is appended verbatim after FROM and before WHERE, in array order. Each
        ' must therefore be a complete clause, such as a LEFT OUTER JOIN with its ON condition.
        If Not strJoin Is Nothing Then

            For Each join In strJoin
                strQuery = strQuery & " " & join
            Next
        End If


        ' Every block below follows one pattern: IIf puts " and " before each condition except the
        ' first. The collected text therefore never starts with a connector, and " where" is added
        ' once at the end only if something was collected. String IDs are quoted.
        If gudTaskId.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".TaskId = '" & gudTaskId & "'"
        End If

        ' Integer columns are inserted without quotes. Because the test is > 0, the default 0 and
        ' any negative ID never filter.
        If intID > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".ID = " & CType(intID, String) & ""
        End If

        If gudProjectId.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".ProjectId = '" & gudProjectId & "'"
        End If

        If gudParentTaskId.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".ParentTaskId = '" & gudParentTaskId & "'"
        End If

        If gudMilestoneId.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".MilestoneId = '" & gudMilestoneId & "'"
        End If

        ' The three text fields use LIKE with % on both sides, so "ab" matches "lab" and "abc".
        ' Any % or _ in the argument also acts as a wildcard.
        If strTaskCode.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".TaskCode like '%" & strTaskCode & "%'"
        End If

        If strTaskName.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".TaskName like '%" & strTaskName & "%'"
        End If

        If strTaskDesciption.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".TaskDesciption like '%" & strTaskDesciption & "%'"
        End If

        If gudTaskTypeId.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".TaskTypeId = '" & gudTaskTypeId & "'"
        End If

        If intDuration > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".Duration = " & CType(intDuration, String) & ""
        End If

        ' CompletedPersentage is a Byte tested with > 0, so tasks at 0 percent cannot be selected
        ' through this filter.
        If byCompletedPersentage > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".CompletedPersentage = " & CType(byCompletedPersentage, String) & ""
        End If

        ' A date equal to #1/1/1900# counts as unset. Any other date is formatted by
        ' Utilities.SqlDate and compared for exact equality inside quotes.
        If dtStartDate <> #1/1/1900# Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".StartDate = '" & Utilities.SqlDate(dtStartDate) & "'"
        End If

        If dtDueDate <> #1/1/1900# Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".DueDate = '" & Utilities.SqlDate(dtDueDate) & "'"
        End If

        If gudTaskStatusId.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".TaskStatusId = '" & gudTaskStatusId & "'"
        End If

        If gudPriorityId.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".PriorityId = '" & gudPriorityId & "'"
        End If

        ' Boolean filters apply only when True. CType(True, String) gives "True", so the condition
        ' reads T.AllEmployeeTask = True. Passing False adds nothing, so it never selects rows
        ' where the flag is False.
        If bAllEmployeeTask = True Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".AllEmployeeTask = " & CType(bAllEmployeeTask, String) & ""
        End If

        If bAllProjectTask = True Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".AllProjectTask = " & CType(bAllProjectTask, String) & ""
        End If

        If bCompleted = True Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".Completed = " & CType(bCompleted, String) & ""
        End If

        If bParentTask = True Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".ParentTask = " & CType(bParentTask, String) & ""
        End If

        If bBillable = True Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".Billable = " & CType(bBillable, String) & ""
        End If

        If intEstimatedCostCurrencyId > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".EstimatedCostCurrencyId = " & CType(intEstimatedCostCurrencyId, String) & ""
        End If

        ' CType(Decimal, String) formats with the current culture, so 12.5 is written as 12.5
        ' where the decimal separator is a dot.
        If dcEstimatedCost > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".EstimatedCost = " & CType(dcEstimatedCost, String) & ""
        End If

        If intEstimatedTime > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".EstimatedTime = " & CType(intEstimatedTime, String) & ""
        End If

        If gudWorkTypeId.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".WorkTypeId = '" & gudWorkTypeId & "'"
        End If

        If gudEmployeeRateCurrencyId.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".EmployeeRateCurrencyId = '" & gudEmployeeRateCurrencyId & "'"
        End If

        If dcEmployeeRate > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".EmployeeRate = " & CType(dcEmployeeRate, String) & ""
        End If

        If gudBillingRateCurrencyId.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".BillingRateCurrencyId = '" & gudBillingRateCurrencyId & "'"
        End If

        If dcBillingRate > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".BillingRate = " & CType(dcBillingRate, String) & ""
        End If

        If dtBillingRateStartDate <> #1/1/1900# Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".BillingRateStartDate = '" & Utilities.SqlDate(dtBillingRateStartDate) & "'"
        End If

        If dtBillingRateEndDate <> #1/1/1900# Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".BillingRateEndDate = '" & Utilities.SqlDate(dtBillingRateEndDate) & "'"
        End If

        ' This is an exact match on the status ID. Combined with the default bWithOutDelete =
        ' True, asking for the delete status value returns no rows.
        If gudStatusId.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".StatusId = '" & gudStatusId & "'"
        End If

        If dtStatusChangeDate <> #1/1/1900# Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        If dtCreationDate <> #1/1/1900# Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        If gudCreatedById.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".CreatedById = '" & gudCreatedById & "'"
        End If

        If dtModificationDate <> #1/1/1900# Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        If gudModifyById.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".ModifyById = '" & gudModifyById & "'"
        End If

        ' AccountId is optional here, so a call without it searches every account.
        If gudAccountId.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".AccountId = '" & gudAccountId & "'"
        End If

        ' Keeps tasks that have a tblTaskTeam row for this employee whose StatusID differs from
        ' the delete status value. GetTasks has no equivalent filter.
        If strTaskEmployeeID.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".TaskId in (" & "Select TaskId from tblTaskTeam where EmployeeID = '" & strTaskEmployeeID & "' and StatusID <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439')"
        End If

        ' The name-based filters from here on turn a text fragment into IDs through a subquery on
        ' the lookup table. "web" keeps tasks whose project name contains "web", and every
        ' matching lookup row qualifies.
        If strProject.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".ProjectId in (" & "Select ProjectId from tblProject where ProjectName like '%" & strProject & "%')"
        End If

        If strParentTask.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".ParentTaskId in (" & "Select ParentTaskId from tblParentTask where Name like '%" & strParentTask & "%')"
        End If

        If strMilestone.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".MilestoneId in (" & "Select MilestoneId from tblMilestone where Name like '%" & strMilestone & "%')"
        End If

        If strTaskType.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".TaskTypeId in (" & "Select TaskTypeId from tblTaskType where Name like '%" & strTaskType & "%')"
        End If

        If strTaskStatus.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".TaskStatusId in (" & "Select TaskStatusId from tblTaskStatus where Name like '%" & strTaskStatus & "%')"
        End If

        If strPriority.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".PriorityId in (" & "Select PriorityId from tblPriority where Name like '%" & strPriority & "%')"
        End If

        If strWorkType.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".WorkTypeId in (" & "Select WorkTypeId from tblWorkType where Name like '%" & strWorkType & "%')"
        End If

        If strEmployeeRateCurrency.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".EmployeeRateCurrencyId in (" & "Select EmployeeRateCurrencyId from tblEmployeeRateCurrency where Name like '%" & strEmployeeRateCurrency & "%')"
        End If

        If strBillingRateCurrency.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".BillingRateCurrencyId in (" & "Select BillingRateCurrencyId from tblBillingRateCurrency where Name like '%" & strBillingRateCurrency & "%')"
        End If

        ' strStatus matches on the tblStatus name, while gudStatusId matches the ID itself. If
        ' both are given they are AND-ed.
        If strStatus.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".StatusId in (" & "Select StatusId from tblStatus where Name like '%" & strStatus & "%')"
        End If

        If strAccount.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".AccountId in (" & "Select AccountId from tblAccount where Name like '%" & strAccount & "%')"
        End If

        ' With the default bWithOutDelete = True, rows carrying the delete status value are
        ' dropped. Passing False returns them alongside the rest.
        If bWithOutDelete = True Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        ' " where" is added only when at least one condition exists, and each condition already
        ' begins with a space.
        strQuery += IIf(strWhereCondition = "", "", " where") & strWhereCondition

        ' strOrderBy is prefixed with this table's name, so "TaskName DESC" becomes ORDER BY
        ' T.TaskName DESC, and a column of a joined table cannot be named here.
        If strOrderBy.Length > 0 Then
            strQuery = strQuery & " ORDER BY " & strTableName & "." & strOrderBy
        Else
            strQuery += " ORDER BY " & strTableName & ".CreationDate  DESC"
        End If

        ' Only the first table of the returned DataSet is used.
        GetTaskDataTable = GetDataSet(strQuery).Tables(0)

    End Function

    ''' <summary>
    ''' Takes the same filter arguments and defaults as GetTaskDataTable but always selects every
    ''' column and allows no joins or ordering choice. The finished query goes to Search, whose
    ''' ArrayList is returned. It lacks strTaskEmployeeID and adds three filters of its own: project
    ''' team membership and two date bounds given as strings.
    ''' </summary>
    Public Function GetTasks(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudTaskId As String = "", Optional ByVal intID As Integer = 0, Optional ByVal gudProjectId As String = "", Optional ByVal gudParentTaskId As String = "", Optional ByVal gudMilestoneId As String = "", Optional ByVal strTaskCode As String = "", Optional ByVal strTaskName As String = "", Optional ByVal strTaskDesciption As String = "", Optional ByVal gudTaskTypeId As String = "", Optional ByVal intDuration As Integer = 0, Optional ByVal byCompletedPersentage As Byte = 0, Optional ByVal dtStartDate As Date = #1/1/1900#, Optional ByVal dtDueDate As Date = #1/1/1900#, Optional ByVal gudTaskStatusId As String = "", Optional ByVal gudPriorityId As String = "", Optional ByVal bAllEmployeeTask As Boolean = False, Optional ByVal bAllProjectTask As Boolean = False, Optional ByVal bCompleted As Boolean = False, Optional ByVal bParentTask As Boolean = False, Optional ByVal bBillable As Boolean = False, Optional ByVal intEstimatedCostCurrencyId As Integer = 0, Optional ByVal dcEstimatedCost As Decimal = 0, Optional ByVal intEstimatedTime As Integer = 0, Optional ByVal gudWorkTypeId As String = "", Optional ByVal gudEmployeeRateCurrencyId As String = "", Optional ByVal dcEmployeeRate As Decimal = 0, Optional ByVal gudBillingRateCurrencyId As String = "", Optional ByVal dcBillingRate As Decimal = 0, Optional ByVal dtBillingRateStartDate As Date = #1/1/1900#, Optional ByVal dtBillingRateEndDate As Date = #1/1/1900#, Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strProject As String = "", Optional ByVal strParentTask As String = "", Optional ByVal strMilestone As String = "", Optional ByVal strTaskType As String = "", Optional ByVal strTaskStatus As String = "", Optional ByVal strPriority As String = "", Optional ByVal strWorkType As String = "", Optional ByVal strEmployeeRateCurrency As String = "", Optional ByVal strBillingRateCurrency As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strProjectByEmployeeId As String = "", Optional ByVal strBetweenStartDate As String = "", Optional ByVal strBetweenEndDate As String = "") As ArrayList
        Dim strQuery As String = " SELECT * FROM " & objBaseRecordObject.GetTableName()
        Dim strTableName As String = objBaseRecordObject.GetTableName()
        Dim strWhereCondition As String = ""

        ' The conditions from here through the account-name filter mirror GetTaskDataTable one for
        ' one. The two methods build the same WHERE for the same arguments only while both lists
        ' stay matched.
        If gudTaskId.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".TaskId = '" & gudTaskId & "'"
        End If

        If intID > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".ID = " & CType(intID, String) & ""
        End If

        If gudProjectId.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".ProjectId = '" & gudProjectId & "'"
        End If

        If gudParentTaskId.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".ParentTaskId = '" & gudParentTaskId & "'"
        End If

        If gudMilestoneId.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".MilestoneId = '" & gudMilestoneId & "'"
        End If

        If strTaskCode.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".TaskCode like '%" & strTaskCode & "%'"
        End If

        If strTaskName.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".TaskName like '%" & strTaskName & "%'"
        End If

        If strTaskDesciption.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".TaskDesciption like '%" & strTaskDesciption & "%'"
        End If

        If gudTaskTypeId.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".TaskTypeId = '" & gudTaskTypeId & "'"
        End If

        If intDuration > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".Duration = " & CType(intDuration, String) & ""
        End If

        If byCompletedPersentage > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".CompletedPersentage = " & CType(byCompletedPersentage, String) & ""
        End If

        If dtStartDate <> #1/1/1900# Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".StartDate = '" & Utilities.SqlDate(dtStartDate) & "'"
        End If

        If dtDueDate <> #1/1/1900# Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".DueDate = '" & Utilities.SqlDate(dtDueDate) & "'"
        End If

        If gudTaskStatusId.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".TaskStatusId = '" & gudTaskStatusId & "'"
        End If

        If gudPriorityId.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".PriorityId = '" & gudPriorityId & "'"
        End If

        If bAllEmployeeTask = True Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".AllEmployeeTask = " & CType(bAllEmployeeTask, String) & ""
        End If

        If bAllProjectTask = True Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".AllProjectTask = " & CType(bAllProjectTask, String) & ""
        End If

        If bCompleted = True Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".Completed = " & CType(bCompleted, String) & ""
        End If

        If bParentTask = True Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".ParentTask = " & CType(bParentTask, String) & ""
        End If

        If bBillable = True Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".Billable = " & CType(bBillable, String) & ""
        End If

        If intEstimatedCostCurrencyId > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".EstimatedCostCurrencyId = " & CType(intEstimatedCostCurrencyId, String) & ""
        End If

        If dcEstimatedCost > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".EstimatedCost = " & CType(dcEstimatedCost, String) & ""
        End If

        If intEstimatedTime > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".EstimatedTime = " & CType(intEstimatedTime, String) & ""
        End If

        If gudWorkTypeId.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".WorkTypeId = '" & gudWorkTypeId & "'"
        End If

        If gudEmployeeRateCurrencyId.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".EmployeeRateCurrencyId = '" & gudEmployeeRateCurrencyId & "'"
        End If

        If dcEmployeeRate > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".EmployeeRate = " & CType(dcEmployeeRate, String) & ""
        End If

        If gudBillingRateCurrencyId.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".BillingRateCurrencyId = '" & gudBillingRateCurrencyId & "'"
        End If

        If dcBillingRate > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".BillingRate = " & CType(dcBillingRate, String) & ""
        End If

        If dtBillingRateStartDate <> #1/1/1900# Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".BillingRateStartDate = '" & Utilities.SqlDate(dtBillingRateStartDate) & "'"
        End If

        If dtBillingRateEndDate <> #1/1/1900# Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".BillingRateEndDate = '" & Utilities.SqlDate(dtBillingRateEndDate) & "'"
        End If

        If gudStatusId.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".StatusId = '" & gudStatusId & "'"
        End If

        If dtStatusChangeDate <> #1/1/1900# Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        If dtCreationDate <> #1/1/1900# Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        If gudCreatedById.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".CreatedById = '" & gudCreatedById & "'"
        End If

        If dtModificationDate <> #1/1/1900# Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        If gudModifyById.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".ModifyById = '" & gudModifyById & "'"
        End If

        If gudAccountId.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".AccountId = '" & gudAccountId & "'"
        End If

        If strProject.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".ProjectId in (" & "Select ProjectId from tblProject where ProjectName like '%" & strProject & "%')"
        End If

        If strParentTask.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".ParentTaskId in (" & "Select ParentTaskId from tblParentTask where Name like '%" & strParentTask & "%')"
        End If

        If strMilestone.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".MilestoneId in (" & "Select MilestoneId from tblMilestone where Name like '%" & strMilestone & "%')"
        End If

        If strTaskType.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".TaskTypeId in (" & "Select TaskTypeId from tblTaskType where Name like '%" & strTaskType & "%')"
        End If

        If strTaskStatus.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".TaskStatusId in (" & "Select TaskStatusId from tblTaskStatus where Name like '%" & strTaskStatus & "%')"
        End If

        If strPriority.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".PriorityId in (" & "Select PriorityId from tblPriority where Name like '%" & strPriority & "%')"
        End If

        If strWorkType.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".WorkTypeId in (" & "Select WorkTypeId from tblWorkType where Name like '%" & strWorkType & "%')"
        End If

        If strEmployeeRateCurrency.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".EmployeeRateCurrencyId in (" & "Select EmployeeRateCurrencyId from tblEmployeeRateCurrency where Name like '%" & strEmployeeRateCurrency & "%')"
        End If

        If strBillingRateCurrency.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".BillingRateCurrencyId in (" & "Select BillingRateCurrencyId from tblBillingRateCurrency where Name like '%" & strBillingRateCurrency & "%')"
        End If

        If strStatus.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".StatusId in (" & "Select StatusId from tblStatus where Name like '%" & strStatus & "%')"
        End If

        If strAccount.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".AccountId in (" & "Select AccountId from tblAccount where Name like '%" & strAccount & "%')"
        End If

        If bWithOutDelete = True Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If


        ' Keeps tasks whose project has a tblProjectTeam row for this employee, ignoring team rows
        ' that carry the delete status value.
        If strProjectByEmployeeId.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".ProjectId in ( " & "Select ProjectId From tblProjectTeam  where EmployeeId = '" & strProjectByEmployeeId & "'  and StatusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439' )"
        End If

        ' Both bounds are strings inserted verbatim inside quotes, without Utilities.SqlDate, so
        ' their format must be one the database accepts. The start bound keeps StartDate on or
        ' after it, and the end bound keeps DueDate on or after it.
        If strBetweenStartDate.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".StartDate >= '" & strBetweenStartDate & "'"
        End If
        If strBetweenEndDate.Length > 0 Then
            strWhereCondition += IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".DueDate >= '" & strBetweenEndDate & "'"
        End If

        strQuery += IIf(strWhereCondition = "", "", " where") & strWhereCondition
        ' Ordering is fixed to the newest CreationDate first.
        strQuery += " ORDER BY " & strTableName & ".CreationDate  DESC"
        Return Search(strQuery)
    End Function

    ''' <summary>
    ''' Returns True when a row with this ID exists in the given account and project and does not
    ''' carry the delete status value.
    ''' </summary>
    Public Function IDCheck(ByVal nID As Integer, ByVal strAccountId As String, ByVal strProjectId As String) As Boolean
        Dim arrList As New ArrayList
        Dim strSQL As String
        strSQL = " Select * from " & objBaseRecordObject.GetTableName() & " where ID = " & nID.ToString() _
             & " and statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439' " _
             & " and AccountId = '" & strAccountId.ToString() & "' and ProjectId = '" & strProjectId & "'"
        ' Search returns the matching rows as an ArrayList, and only its Count is inspected.
        arrList = Search(strSQL)
        If arrList.Count > 0 Then Return True

        Return False
    End Function

    ''' <summary>
    ''' Counts the employee's tasks per task status. A task counts if it has an active tblTaskTeam
    ''' row for the employee in this account, belongs to the account itself, and lacks the delete
    ''' status value. max(Name) just supplies the one name within each StatusId group. Tasks with no
    ''' matching tblStatus row fall into one group with a null name.
    ''' </summary>
    Public Function GetTaskByStatusCount(ByVal gudEmployeeId As String, ByVal gudAccountId As String) As DataTable
        Dim strQuery As String = ""

        strQuery = " Select max(tblStatus.Name) as StatusName, count(tblTask.TaskId ) as TaskCount " _
        & " from tblTask " _
        & " left outer join tblStatus on  tblTask.TaskStatusId = tblStatus.StatusId" _
        & " where  tblTask.TaskId in (select TaskId from tblTaskTeam where  EmployeeId = '" & gudEmployeeId & "' and AccountId =  '" & gudAccountId & "' and StatusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439') and tblTask.AccountId =  '" & gudAccountId & "' and tblTask.StatusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439' " _
        & " Group by  tblStatus.StatusId"
        GetTaskByStatusCount = GetDataSet(strQuery).Tables(0)
    End Function

    ''' <summary>
    ''' Returns one ungrouped row per qualifying task with its Duration and TaskName, using the same
    ''' employee and account rules as GetTaskByStatusCount.
    ''' </summary>
    Public Function GetTaskByDurationCount(ByVal gudEmployeeId As String, ByVal gudAccountId As String) As DataTable
        Dim strQuery As String = ""
        strQuery = " Select (tblTask.Duration) as TaskDuration, (TaskName)  as TaskName " _
        & " from tblTask " _
        & " left outer join tblProject  on tblTask.ProjectId = tblProject.ProjectId " _
        & " where   tblTask.TaskId in (select TaskId from tblTaskTeam where EmployeeId = '" & gudEmployeeId & "' and AccountId =  '" & gudAccountId & "' and StatusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439') and tblTask.AccountId =  '" & gudAccountId & "' and tblTask.StatusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"

        GetTaskByDurationCount = GetDataSet(strQuery).Tables(0)
    End Function

    ''' <summary>
    ''' Returns one row per distinct CompletedPersentage among the employee's tasks, paired with the
    ''' greatest TaskName in that group. For example, three tasks at 50 percent give a single row
    ''' with 50 and one of their names.
    ''' </summary>
    Public Function GetTaskByCompletedCount(ByVal gudEmployeeId As String, ByVal gudAccountId As String) As DataTable
        Dim strQuery As String = ""
        strQuery = " Select Max(tblTask.CompletedPersentage) as TaskCompletedPersentage, max(TaskName) as TaskName " _
        & " from tblTask " _
        & " left outer join tblProject  on tblTask.ProjectId = tblProject.ProjectId " _
        & " where   tblTask.TaskId in (select TaskId from tblTaskTeam where EmployeeId = '" & gudEmployeeId & "' and AccountId =  '" & gudAccountId & "' and StatusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439') and tblTask.AccountId =  '" & gudAccountId & "' and tblTask.StatusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439' " _
        & " Group by  tblTask.CompletedPersentage"

        GetTaskByCompletedCount = GetDataSet(strQuery).Tables(0)
    End Function

    ''' <summary>
    ''' Counts the employee's tasks per status, like GetTaskByStatusCount, plus a Project column.
    ''' Grouping is by status only, so Project is the greatest project name in that group. Tasks at
    ''' one status in projects "A" and "B" give one row with Project "B" and Count 2.
    ''' </summary>
    Public Function GetTaskSummary(ByVal gudEmployeeId As String, ByVal gudAccountId As String) As DataTable
        Dim strQuery As String = ""

        strQuery = " Select max(tblProject.ProjectName) as Project, max(tblStatus.Name)  as StatusName, count(tblTask.TaskId ) as Count " _
        & " from tblTask " _
        & " left outer join tblStatus on  tblTask.TaskStatusId = tblStatus.StatusId" _
        & " left outer join tblProject on  tblProject.ProjectId = tblTask.ProjectId" _
        & " where  tblTask.TaskId in (select TaskId from tblTaskTeam where  EmployeeId = '" & gudEmployeeId & "' and AccountId =  '" & gudAccountId & "' and StatusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439') and tblTask.AccountId =  '" & gudAccountId & "' and tblTask.StatusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439' " _
        & " Group by  tblStatus.StatusId"
        GetTaskSummary = GetDataSet(strQuery).Tables(0)
    End Function


    ''' <summary>
    ''' Lists tasks in projects where the employee is team lead or project manager, with names from
    ''' the project, task type, priority and status lookups. Because the WHERE tests tblProject
    ''' columns, tasks with no matching project are dropped despite the outer join. Tasks with the
    ''' delete status value, or with TaskStatusId equal to a second fixed value, are left out.
    ''' </summary>
    Public Function GetReportedTask(ByVal gudEmployeeId As String, ByVal gudAccountId As String) As DataTable
        Dim strQuery As String = ""
        strQuery = vbTab & "  Select tblTask.ID as Id, tblTask.TaskName as TaskName, tblProject.ProjectName as Project, tblTaskType.Name as Type, tblPriority.Name as Priority , tblStatus.Name as StatusName, tblTask.TaskId " _
        & " from tblTask  left outer Join tblProject on tblTask.ProjectId = tblProject.ProjectId" _
        & " left outer Join tblTaskType on tblTask.TaskTypeId = tblTaskType.TaskTypeId " _
        & " left outer Join tblPriority on tbltask.PriorityId = tblPriority.PriorityId" _
        & " left outer Join tblStatus on tbltask.TaskStatusId = tblStatus.StatusId  " _
        & " Where   (tblProject.TeamLeadId = '" & gudEmployeeId & "' or tblProject.ProjectManagerId ='" & gudEmployeeId & "') " _
        & " and tblTask.AccountId =  '" & gudAccountId & " ' and tblTask.StatusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439' and tbltask.TaskStatusId <> 'd70c0e6a-4b8e-49ea-8ecf-f33a5056a559'"

        GetReportedTask = GetDataSet(strQuery).Tables(0)
    End Function

    ''' <summary>
    ''' Same columns and exclusions as GetReportedTask, but tasks are picked by an active
    ''' tblTaskTeam row for the employee instead of by project role. The outer joins keep tasks
    ''' whose lookups have no match, with null names.
    ''' </summary>
    Public Function GetTaskList(ByVal gudEmployeeId As String, ByVal gudAccountId As String) As DataTable
        Dim strQuery As String = ""
        strQuery = vbTab & "  Select tblTask.ID as Id, tblTask.TaskName as TaskName, tblProject.ProjectName as Project, tblTaskType.Name as Type, tblPriority.Name as Priority , tblStatus.Name as StatusName, tblTask.TaskId " _
        & " from tblTask  left outer Join tblProject on tblTask.ProjectId = tblProject.ProjectId" _
        & " left outer Join tblTaskType on tblTask.TaskTypeId = tblTaskType.TaskTypeId " _
        & " left outer Join tblPriority on tbltask.PriorityId = tblPriority.PriorityId" _
        & " left outer Join tblStatus on tbltask.TaskStatusId = tblStatus.StatusId  " _
        & " Where   tblTask.TaskId in (select TaskId from tblTaskTeam where EmployeeId = '" & gudEmployeeId & "' and AccountId =  '" & gudAccountId & "' and StatusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439')" _
        & " and tblTask.AccountId =  '" & gudAccountId & "' and tblTask.StatusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439' and tbltask.TaskStatusId <> 'd70c0e6a-4b8e-49ea-8ecf-f33a5056a559'"

        GetTaskList = GetDataSet(strQuery).Tables(0)
    End Function
    ''' <summary>
    ''' Returns the highest ID among the account's rows without the delete status value, or 0 when
    ''' there are none because isnull turns a null MAX into 0. An aggregate without GROUP BY always
    ''' yields one row, so Rows(0) exists. The value is converted implicitly to Integer on return.
    ''' </summary>
    Public Function IDCheck(ByVal strAccountId As String) As Integer
        Dim strQuery As String = " Select isnull(MAX(ID),0) AS ID " _
            & " from " & objBaseRecordObject.GetTableName() & " where statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439' " _
            & " and AccountId = '" & strAccountId.ToString & "'"
        Return GetDataSet(strQuery).Tables(0).Rows(0)("ID")
    End Function
    ''' <summary>
    ''' Works like the one-argument overload but counts only rows of one project in the account.
    ''' Rows with IDs 3 and 7 in that project return 7.
    ''' </summary>
    Public Function IDCheck(ByVal strAccountId As String, ByVal strProjectId As String) As Integer
        Dim strQuery As String = " Select isnull(MAX(ID),0) AS ID " _
         & " from " & objBaseRecordObject.GetTableName() & " where projectId = '" & strProjectId & "' and statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439' " _
            & " and AccountId = '" & strAccountId.ToString & "'"
        Return GetDataSet(strQuery).Tables(0).Rows(0)("ID")
    End Function
    ''' <summary>
    ''' Totals EstimatedAmount and ActualAmount per project from tblTaskSummaryReport for one
    ''' account, leaving out rows whose taskstatusid equals the delete status value.
    ''' MAX(projectname) just carries each project's name into its grouped row.
    ''' </summary>
    Public Function GetTaskReportForAmount(ByVal gudAccountId As String) As DataTable
        Dim strQuery As String = ""
        strQuery = " select MAX(projectname) as ProjectName,SUM(EstimatedAmount) as EstimatedAmount,SUM(ActualAmount) as ActualAmount from tblTaskSummaryReport where AccountId =  '" & gudAccountId & "' AND taskstatusid <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439' group by projectid "

        GetTaskReportForAmount = GetDataSet(strQuery).Tables(0)
    End Function
    ''' <summary>
    ''' Uses the same grouping and exclusion as GetTaskReportForAmount, but sums EstimatedHours and
    ''' ActualHours per project instead.
    ''' </summary>
    Public Function GetTaskReportForTime(ByVal gudAccountId As String) As DataTable
        Dim strQuery As String = ""
        strQuery = " select MAX(projectname) as ProjectName,SUM(EstimatedHours) as EstimatedHours,SUM(ActualHours) as ActualHours from tblTaskSummaryReport where AccountId =  '" & gudAccountId & "' AND taskstatusid <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'  group by projectid "

        GetTaskReportForTime = GetDataSet(strQuery).Tables(0)
    End Function
#End Region
End Class
