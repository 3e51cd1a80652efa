''' <summary>
''' Builds SQL text for the project table and related tables, runs it through BaseTable's
''' GetDataSet, Search and ExecuteSQL, and returns DataTables, ArrayLists, flags or counts. The two
''' search methods follow one pattern. Each optional argument left at its sentinel value (empty
''' string, zero, False or #1/1/1900#) adds nothing. Each supplied argument appends an and-joined
''' condition on the base record's table, and a where clause and a CreationDate-descending order are
''' attached at the end. String values go through SqlQuote before being placed inside quoted
''' literals. Every read excludes rows carrying one fixed statusId value, unless bWithOutDelete is
''' passed as False. DeleteProjectAndChildRecord writes that same value across the project and its
''' child tables instead of removing rows, so the readers and the writer must keep using the
''' identical constant.
''' </summary>
Public Class Projects
    Inherits BaseTable
    ''' <summary>
    ''' Hands a new Project instance to the BaseTable constructor; every query below takes its table
    ''' name from objBaseRecordObject.GetTableName() rather than from a literal, except the joined
    ''' reports and GetAllProjectCode, which name tblProject directly.
    ''' </summary>
    Public Sub New()
        MyBase.New(New Project)
    End Sub


    ''' <summary>
    ''' Marks a project and its dependent rows with the fixed status value that the read methods
    ''' filter out, so rows stay in the database but disappear from those reads. Both the account
    ''' and the project id must match, so a project id used under another account is left untouched.
    ''' Both arguments must not be Nothing, because SqlQuote returns Nothing for Nothing and the
    ''' concatenation would then produce an empty literal.
    ''' </summary>
    Public Function DeleteProjectAndChildRecord(ByVal strProjectId As String, ByVal strAccountId As String) As Boolean
        Dim strSQLString As String
        ' Seventeen UPDATE statements are concatenated into one batch, separated only by trailing
        ' spaces, and sent in a single call. With account A and project P, each statement reads
        ' like UPDATE tblTask SET statusId = '…' where AccountId ='A' and ProjectId = 'P'. A table
        ' with no matching rows simply updates zero rows and does not stop the batch.
        strSQLString = "UPDATE tblAccountExpenseDetail SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & SqlQuote(strAccountId) & "' and ProjectId = '" & SqlQuote(strProjectId) & "'   "
        strSQLString = strSQLString & "UPDATE tblAccountExpenseDetailApproval SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & SqlQuote(strAccountId) & "' and ProjectId = '" & SqlQuote(strProjectId) & "'   "
        strSQLString = strSQLString & "UPDATE tblEmployeeTimeOff SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & SqlQuote(strAccountId) & "' and ProjectId = '" & SqlQuote(strProjectId) & "'   "
        ' The project row itself is updated in the middle of the list; the order of these
        ' statements carries no dependency, since none of them reads what another writes.
        strSQLString = strSQLString & "UPDATE tblProject SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & SqlQuote(strAccountId) & "' and ProjectId = '" & SqlQuote(strProjectId) & "'   "
        strSQLString = strSQLString & "UPDATE tblProjectAttachment SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & SqlQuote(strAccountId) & "' and ProjectId = '" & SqlQuote(strProjectId) & "'   "
        strSQLString = strSQLString & "UPDATE tblProjectEmployeeBillingRateHistory SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & SqlQuote(strAccountId) & "' and ProjectId = '" & SqlQuote(strProjectId) & "'   "
        strSQLString = strSQLString & "UPDATE tblProjectEmployeeRate SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & SqlQuote(strAccountId) & "' and ProjectId = '" & SqlQuote(strProjectId) & "'   "
        strSQLString = strSQLString & "UPDATE tblProjectEmployeeRateDetail SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & SqlQuote(strAccountId) & "' and ProjectId = '" & SqlQuote(strProjectId) & "'   "
        strSQLString = strSQLString & "UPDATE tblProjectMilestone SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & SqlQuote(strAccountId) & "' and ProjectId = '" & SqlQuote(strProjectId) & "'   "
        strSQLString = strSQLString & "UPDATE tblProjectRoleBillingRateHistory SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & SqlQuote(strAccountId) & "' and ProjectId = '" & SqlQuote(strProjectId) & "'   "
        strSQLString = strSQLString & "UPDATE tblProjectRoleEmployee SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & SqlQuote(strAccountId) & "' and ProjectId = '" & SqlQuote(strProjectId) & "'   "
        strSQLString = strSQLString & "UPDATE tblProjectRoleRate SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & SqlQuote(strAccountId) & "' and ProjectId = '" & SqlQuote(strProjectId) & "'   "
        strSQLString = strSQLString & "UPDATE tblProjectTeam SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & SqlQuote(strAccountId) & "' and ProjectId = '" & SqlQuote(strProjectId) & "'   "
        strSQLString = strSQLString & "UPDATE tblTask SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & SqlQuote(strAccountId) & "' and ProjectId = '" & SqlQuote(strProjectId) & "'   "
        strSQLString = strSQLString & "UPDATE tblTaskAttachment SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & SqlQuote(strAccountId) & "' and ProjectId = '" & SqlQuote(strProjectId) & "'   "
        strSQLString = strSQLString & "UPDATE tblTimesheetDetail SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & SqlQuote(strAccountId) & "' and ProjectId = '" & SqlQuote(strProjectId) & "'   "
        strSQLString = strSQLString & "UPDATE tblTimesheetDetailApproval SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & SqlQuote(strAccountId) & "' and ProjectId = '" & SqlQuote(strProjectId) & "'   "

        ' The Boolean result is whatever ExecuteSQL reports for the whole batch; no per-table
        ' outcome is available to the caller.
        Return ExecuteSQL(strSQLString)

    End Function

    ''' <summary>
    ''' Returns the first table of a DataSet for a project search, with optional column list and
    ''' join clauses. Every string argument must be non-Nothing, because each filter tests .Length.
    ''' Integer, Decimal and Boolean arguments defaulted with Nothing become 0 or False, and those
    ''' values mean "no filter". Besides the shared filters, bShowDisable and bShowCompleted add two
    ''' more exclusions after the where clause.
    ''' </summary>
    Public Function GetProjectDataTable( _
           Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudProjectId As String = "", Optional ByVal intID As Integer = Nothing, Optional ByVal gudProjectTypeId As String = "", Optional ByVal gudClientId As String = "", _
           Optional ByVal gudClientContactId As String = "", Optional ByVal gudClientDepartmentId As String = "", Optional ByVal strProjectCode As String = "", Optional ByVal strProjectName As String = "", Optional ByVal strProjectDescription As String = "", _
           Optional ByVal dtStartDate As Date = #1/1/1900#, Optional ByVal dtDueDate As Date = #1/1/1900#, Optional ByVal gudProjectStatusId As String = "", Optional ByVal gudTeamLeadId As String = "", Optional ByVal gudProjectManagerId As String = "", _
           Optional ByVal gudTimesheetTypeId As String = "", Optional ByVal gudTimesheetApprovalTypeId As String = "", Optional ByVal gudExpenseApprovalTypeId As String = "", Optional ByVal intDuration As Integer = Nothing, Optional ByVal bCompleted As Boolean = Nothing, _
           Optional ByVal dcDefaultBillingRate As Decimal = Nothing, Optional ByVal gudProjectBillingTypeId As String = "", Optional ByVal gudBillingRateTypeId As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, _
           Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", _
           Optional ByVal strProjectType As String = "", Optional ByVal strClient As String = "", Optional ByVal strClientContact As String = "", Optional ByVal strClientDepartment As String = "", Optional ByVal strProjectStatus As String = "", Optional ByVal strTeamLead As String = "", _
           Optional ByVal strProjectManager As String = "", Optional ByVal strTimesheetType As String = "", Optional ByVal strTimesheetApprovalType As String = "", Optional ByVal strExpenseApprovalType As String = "", Optional ByVal strProjectBillingType As String = "", _
           Optional ByVal strBillingRateType As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield As String() = Nothing, Optional ByVal strJoin As String() = Nothing, Optional ByVal gudByEmployeeId As String = "", Optional ByVal bShowCompleted As Boolean = Nothing, Optional ByVal bShowDisable As Boolean = Nothing) As DataTable

        Dim tb As DataTable
        ' The leading space and the keyword are kept separate so the field list or * can be
        ' appended directly after it.
        Dim strSQLString As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName()

        Dim strCriteria As String = ""

        'Constuct Select string
        If strfield Is Nothing Then
            ' With no field list, every column of the base table is returned, plus any columns the
            ' join clauses bring in.
            strSQLString = strSQLString & " * FROM " & objBaseRecordObject.GetTableName()
        Else
            ' The counter finds the last field so that FROM follows it instead of a comma; for
            ' {"Code", "Name"} the text becomes " SELECT Code, Name FROM " followed by the table
            ' name. A non-Nothing but empty array never enters the loop, so no FROM is written at
            ' all.
            Dim i As Integer = 0
            For Each strName In strfield
                If i = strfield.Count - 1 Then
                    strSQLString = strSQLString & strName & " FROM " & objBaseRecordObject.GetTableName()
                Else
                    strSQLString = strSQLString & strName & ", "
                End If
                i = i + 1
            Next
        End If

        ' Construct Join String
        If Not strJoin Is Nothing Then
            ' Each join entry is appended verbatim after the FROM clause with one separating
            ' space, so callers must pass complete join text such as a left outer join with its on
            ' condition. Field names in strfield must be qualified when joined tables share column
            ' names.
            For Each strjoinName In strJoin
                strSQLString = strSQLString & " " & strjoinName
            Next
        End If


        ' Every condition is qualified with the base table name so it stays unambiguous when
        ' strJoin brings in tables with the same column names.
        If gudProjectId.Length > 0 Then

            ' Adds " and " only when a condition is already present. With a project id followed by
            ' an ID of 5, the criteria become " tbl.ProjectId = 'p' and  tbl.ID = 5", where tbl is
            ' the base table's name.
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ProjectId = '" & SqlQuote(gudProjectId) & "'"
        End If

        ' Zero or a negative value, including the Nothing default, skips the ID filter, so ID 0
        ' cannot be searched for.
        If intID > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ID = " & intID & ""
        End If

        If gudProjectTypeId.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ProjectTypeId = '" & SqlQuote(gudProjectTypeId) & "'"
        End If

        If gudClientId.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ClientId = '" & SqlQuote(gudClientId) & "'"
        End If

        If gudClientContactId.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ClientContactId = '" & SqlQuote(gudClientContactId) & "'"
        End If

        If gudClientDepartmentId.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ClientDepartmentId = '" & SqlQuote(gudClientDepartmentId) & "'"
        End If

        ' Text filters match anywhere in the column through % on both sides. SqlQuote only doubles
        ' quotes, so % or _ typed by the user still act as LIKE wildcards.
        If strProjectCode.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ProjectCode like '%" & SqlQuote(strProjectCode) & "%'"
        End If

        If strProjectName.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ProjectName like '%" & SqlQuote(strProjectName) & "%'"
        End If

        If strProjectDescription.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ProjectDescription like '%" & SqlQuote(strProjectDescription) & "%'"
        End If

        ' #1/1/1900# is the "not supplied" marker for every date argument, so that exact date can
        ' never be used as a filter. Supplied dates are compared for equality using the text
        ' produced by Utilities.SqlDate.
        If dtStartDate <> #1/1/1900# Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".StartDate = '" & Utilities.SqlDate(dtStartDate) & "'"
        End If

        If dtDueDate <> #1/1/1900# Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".DueDate = '" & Utilities.SqlDate(dtDueDate) & "'"
        End If

        If gudProjectStatusId.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ProjectStatusId = '" & SqlQuote(gudProjectStatusId) & "'"
        End If

        If gudTeamLeadId.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".TeamLeadId = '" & SqlQuote(gudTeamLeadId) & "'"
        End If

        If gudProjectManagerId.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ProjectManagerId = '" & SqlQuote(gudProjectManagerId) & "'"
        End If

        If gudTimesheetTypeId.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".TimesheetTypeId = '" & SqlQuote(gudTimesheetTypeId) & "'"
        End If

        If gudTimesheetApprovalTypeId.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".TimesheetApprovalTypeId = '" & SqlQuote(gudTimesheetApprovalTypeId) & "'"
        End If

        If gudExpenseApprovalTypeId.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ExpenseApprovalTypeId = '" & SqlQuote(gudExpenseApprovalTypeId) & "'"
        End If

        ' The duration filter, like the ID filter, only applies for values above zero.
        If intDuration > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".Duration = " & intDuration & ""
        End If

        ' Only True adds a condition, so this method can select Completed = 1 rows but never
        ' produces Completed = 0; the If inside therefore always yields "1".
        If bCompleted = True Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".Completed = " & If(bCompleted, "1", "0") & ""
        End If

        ' A rate of zero or below is treated as absent; supplied rates are written unquoted
        ' through Utilities.SqlNumber.
        If dcDefaultBillingRate > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".DefaultBillingRate = " & Utilities.SqlNumber(dcDefaultBillingRate) & ""
        End If

        If gudProjectBillingTypeId.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ProjectBillingTypeId = '" & SqlQuote(gudProjectBillingTypeId) & "'"
        End If

        If gudBillingRateTypeId.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".BillingRateTypeId = '" & SqlQuote(gudBillingRateTypeId) & "'"
        End If

        ' An explicit status id is combined with the exclusion added when bWithOutDelete is True,
        ' so both conditions must hold.
        If gudStatusId.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".StatusId = '" & SqlQuote(gudStatusId) & "'"
        End If

        If dtStatusChangeDate <> #1/1/1900# Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        If dtCreationDate <> #1/1/1900# Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        If gudCreatedById.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".CreatedById = '" & SqlQuote(gudCreatedById) & "'"
        End If

        If dtModificationDate <> #1/1/1900# Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        If gudModifyById.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ModifyById = '" & SqlQuote(gudModifyById) & "'"
        End If

        If gudAccountId.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".AccountId = '" & SqlQuote(gudAccountId) & "'"
        End If

        ' Keeps projects the employee belongs to through tblProjectTeam, ignoring team rows that
        ' carry the excluded status value.
        If gudByEmployeeId.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ProjectId  in ( select ProjectId from tblProjectTeam where EmployeeId = '" & SqlQuote(gudByEmployeeId) & "' and StatusId <>  '30c0ecbb-ef4c-405f-96c1-e18f5be92439')"
        End If
        If strProjectType.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            ' Name filters translate a partial name into ids with a subquery. Several matching
            ' names widen the set, and no match yields an empty IN list, which returns no rows.
            strCriteria = strCriteria & " " & strTableName & ".ProjectTypeId in (Select ProjectTypeId from tblProjectType where Name like '%" & SqlQuote(strProjectType) & "%')"
        End If

        If strClient.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ClientId in (Select ClientId from tblClient where Name like '%" & SqlQuote(strClient) & "%')"
        End If

        If strClientContact.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ClientContactId in (Select ClientContactId from tblClientContact where Name like '%" & SqlQuote(strClientContact) & "%')"
        End If

        If strClientDepartment.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ClientDepartmentId in (Select ClientDepartmentId from tblClientDepartment where Name like '%" & SqlQuote(strClientDepartment) & "%')"
        End If

        If strProjectStatus.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ProjectStatusId in (Select ProjectStatusId from tblProjectStatus where Name like '%" & SqlQuote(strProjectStatus) & "%')"
        End If

        If strTeamLead.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            ' Team lead and project manager names are looked up in their own tables by the same
            ' pattern, matching ids from those tables against the project's columns.
            strCriteria = strCriteria & " " & strTableName & ".TeamLeadId in (Select TeamLeadId from tblTeamLead where Name like '%" & SqlQuote(strTeamLead) & "%')"
        End If

        If strProjectManager.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ProjectManagerId in (Select ProjectManagerId from tblProjectManager where Name like '%" & SqlQuote(strProjectManager) & "%')"
        End If

        If strTimesheetType.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".TimesheetTypeId in (Select TimesheetTypeId from tblTimesheetType where Name like '%" & SqlQuote(strTimesheetType) & "%')"
        End If

        If strTimesheetApprovalType.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".TimesheetApprovalTypeId in (Select TimesheetApprovalTypeId from tblTimesheetApprovalType where Name like '%" & SqlQuote(strTimesheetApprovalType) & "%')"
        End If

        If strExpenseApprovalType.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ExpenseApprovalTypeId in (Select ExpenseApprovalTypeId from tblExpenseApprovalType where Name like '%" & SqlQuote(strExpenseApprovalType) & "%')"
        End If


        If strProjectBillingType.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ProjectBillingTypeId in (Select ProjectBillingTypeId from tblProjectBillingType where Name like '%" & SqlQuote(strProjectBillingType) & "%')"
        End If

        If strBillingRateType.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".BillingRateTypeId in (Select BillingRateTypeId from tblBillingRateType where Name like '%" & SqlQuote(strBillingRateType) & "%')"
        End If

        If strStatus.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & SqlQuote(strStatus) & "%')"
        End If

        If strAccount.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            ' The account name lookup can return several accounts, so it does not limit results to
            ' one account the way gudAccountId does.
            strCriteria = strCriteria & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & SqlQuote(strAccount) & "%')"
        End If


        ' This need to be effect all search statement 
        If bWithOutDelete = True Then
            ' On by default, so callers must pass False explicitly to see rows carrying the fixed
            ' status value.
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        ' The where keyword is added only if at least one condition exists; the criteria already
        ' start with a space, giving " where tbl.ProjectId = '…'".
        strSQLString = strSQLString + IIf(strCriteria = "", "", " where") + strCriteria

        'this need to be add at the end
        If bShowDisable = False Then
            ' bShowDisable defaults to False through Nothing, so this exclusion applies unless the
            ' caller passes True. It begins with " and ", so it relies on a where clause already
            ' being present, which the default bWithOutDelete = True guarantees.
            strSQLString = strSQLString & " and " & strTableName & ".StatusId  <> 'c641060a-18cc-4b9d-8ff5-c4a602d22477'"
        End If
        If bShowCompleted = False Then
            ' Likewise, projects whose ProjectStatusId equals this fixed value are left out unless
            ' bShowCompleted is True. This is a second status column, separate from StatusId.
            strSQLString = strSQLString & " and " & strTableName & ".ProjectStatusId  <> 'ccbf1238-d5e8-4ba5-a709-e554c8ff19af'"
        End If

        ' Newest projects come first; the order is applied after all filters, including the two
        ' appended exclusions.
        strSQLString = strSQLString & " ORDER BY " & strTableName & ".CreationDate  DESC"
        ' Only the first table of the returned DataSet is used, so the batch must contain a single
        ' SELECT.
        tb = GetDataSet(strSQLString).Tables(0)
        Return tb

    End Function


    ''' <summary>
    ''' Runs the same set of filters as GetProjectDataTable but always selects * from the base table
    ''' without joins and returns the ArrayList produced by Search. The bShowDisable and
    ''' bShowCompleted exclusions are absent here. Instead it offers two employee-membership filters
    ''' and two open-ended date bounds given as strings. As above, every string argument must be
    ''' non-Nothing because each filter reads .Length.
    ''' </summary>
    Public Function GetProjects(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudProjectId As String = "", Optional ByVal intID As Integer = Nothing, Optional ByVal gudProjectTypeId As String = "", Optional ByVal gudClientId As String = "", _
        Optional ByVal gudClientContactId As String = "", Optional ByVal gudClientDepartmentId As String = "", Optional ByVal strProjectCode As String = "", Optional ByVal strProjectName As String = "", Optional ByVal strProjectDescription As String = "", _
        Optional ByVal dtStartDate As Date = #1/1/1900#, Optional ByVal dtDueDate As Date = #1/1/1900#, Optional ByVal gudProjectStatusId As String = "", Optional ByVal gudTeamLeadId As String = "", Optional ByVal gudProjectManagerId As String = "", _
        Optional ByVal gudTimesheetTypeId As String = "", Optional ByVal gudTimesheetApprovalTypeId As String = "", Optional ByVal gudExpenseApprovalTypeId As String = "", Optional ByVal intDuration As Integer = Nothing, Optional ByVal bCompleted As Boolean = Nothing, _
        Optional ByVal dcDefaultBillingRate As Decimal = Nothing, Optional ByVal gudProjectBillingTypeId As String = "", Optional ByVal gudBillingRateTypeId As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, _
        Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", _
        Optional ByVal strProjectType As String = "", Optional ByVal strClient As String = "", Optional ByVal strClientContact As String = "", Optional ByVal strClientDepartment As String = "", Optional ByVal strProjectStatus As String = "", Optional ByVal strTeamLead As String = "", _
        Optional ByVal strProjectManager As String = "", Optional ByVal strTimesheetType As String = "", Optional ByVal strTimesheetApprovalType As String = "", Optional ByVal strExpenseApprovalType As String = "", Optional ByVal strProjectBillingType As String = "", _
        Optional ByVal strBillingRateType As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal gudEmployeeId As String = "", Optional ByVal strProjectByEmployeeId As String = "", Optional ByVal strBetweenStartDate As String = "", Optional ByVal strBetweenEndDate As String = "") As ArrayList


        ' No field list or join is accepted here, so the result shape is fixed by what Search
        ' builds from full base-table rows.
        Dim strSQLString As String = " SELECT * FROM " & objBaseRecordObject.GetTableName()
        Dim strTableName As String = objBaseRecordObject.GetTableName()

        Dim strCriteria As String = ""

        If gudProjectId.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ProjectId = '" & SqlQuote(gudProjectId) & "'"
        End If

        If intID > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ID = " & intID & ""
        End If

        If gudProjectTypeId.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ProjectTypeId = '" & SqlQuote(gudProjectTypeId) & "'"
        End If

        If gudClientId.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ClientId = '" & SqlQuote(gudClientId) & "'"
        End If

        If gudClientContactId.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ClientContactId = '" & SqlQuote(gudClientContactId) & "'"
        End If

        If gudClientDepartmentId.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ClientDepartmentId = '" & SqlQuote(gudClientDepartmentId) & "'"
        End If

        If strProjectCode.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ProjectCode like '%" & SqlQuote(strProjectCode) & "%'"
        End If

        If strProjectName.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ProjectName like '%" & SqlQuote(strProjectName) & "%'"
        End If

        If strProjectDescription.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ProjectDescription like '%" & SqlQuote(strProjectDescription) & "%'"
        End If

        If dtStartDate <> #1/1/1900# Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".StartDate = '" & Utilities.SqlDate(dtStartDate) & "'"
        End If

        If dtDueDate <> #1/1/1900# Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".DueDate = '" & Utilities.SqlDate(dtDueDate) & "'"
        End If

        If gudProjectStatusId.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ProjectStatusId = '" & SqlQuote(gudProjectStatusId) & "'"
        End If

        If gudTeamLeadId.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".TeamLeadId = '" & SqlQuote(gudTeamLeadId) & "'"
        End If

        If gudProjectManagerId.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ProjectManagerId = '" & SqlQuote(gudProjectManagerId) & "'"
        End If

        If gudTimesheetTypeId.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".TimesheetTypeId = '" & SqlQuote(gudTimesheetTypeId) & "'"
        End If

        If gudTimesheetApprovalTypeId.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".TimesheetApprovalTypeId = '" & SqlQuote(gudTimesheetApprovalTypeId) & "'"
        End If

        If gudExpenseApprovalTypeId.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ExpenseApprovalTypeId = '" & SqlQuote(gudExpenseApprovalTypeId) & "'"
        End If

        If intDuration > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".Duration = " & intDuration & ""
        End If

        If bCompleted = True Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".Completed = " & If(bCompleted, "1", "0") & ""
        End If

        If dcDefaultBillingRate > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".DefaultBillingRate = " & Utilities.SqlNumber(dcDefaultBillingRate) & ""
        End If

        If gudProjectBillingTypeId.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ProjectBillingTypeId = '" & SqlQuote(gudProjectBillingTypeId) & "'"
        End If

        If gudBillingRateTypeId.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".BillingRateTypeId = '" & SqlQuote(gudBillingRateTypeId) & "'"
        End If

        If gudStatusId.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".StatusId = '" & SqlQuote(gudStatusId) & "'"
        End If

        If dtStatusChangeDate <> #1/1/1900# Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        If dtCreationDate <> #1/1/1900# Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        If gudCreatedById.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".CreatedById = '" & SqlQuote(gudCreatedById) & "'"
        End If

        If dtModificationDate <> #1/1/1900# Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        If gudModifyById.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ModifyById = '" & SqlQuote(gudModifyById) & "'"
        End If

        If gudAccountId.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".AccountId = '" & SqlQuote(gudAccountId) & "'"
        End If

        If strProjectType.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ProjectTypeId in (Select ProjectTypeId from tblProjectType where Name like '%" & SqlQuote(strProjectType) & "%')"
        End If

        If strClient.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ClientId in (Select ClientId from tblClient where Name like '%" & SqlQuote(strClient) & "%')"
        End If

        If strClientContact.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ClientContactId in (Select ClientContactId from tblClientContact where Name like '%" & SqlQuote(strClientContact) & "%')"
        End If

        If strClientDepartment.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ClientDepartmentId in (Select ClientDepartmentId from tblClientDepartment where Name like '%" & SqlQuote(strClientDepartment) & "%')"
        End If

        If strProjectStatus.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ProjectStatusId in (Select ProjectStatusId from tblProjectStatus where Name like '%" & SqlQuote(strProjectStatus) & "%')"
        End If

        If strTeamLead.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".TeamLeadId in (Select TeamLeadId from tblTeamLead where Name like '%" & SqlQuote(strTeamLead) & "%')"
        End If

        If strProjectManager.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ProjectManagerId in (Select ProjectManagerId from tblProjectManager where Name like '%" & SqlQuote(strProjectManager) & "%')"
        End If

        If strTimesheetType.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".TimesheetTypeId in (Select TimesheetTypeId from tblTimesheetType where Name like '%" & SqlQuote(strTimesheetType) & "%')"
        End If

        If strTimesheetApprovalType.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".TimesheetApprovalTypeId in (Select TimesheetApprovalTypeId from tblTimesheetApprovalType where Name like '%" & SqlQuote(strTimesheetApprovalType) & "%')"
        End If

        If strExpenseApprovalType.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ExpenseApprovalTypeId in (Select ExpenseApprovalTypeId from tblExpenseApprovalType where Name like '%" & SqlQuote(strExpenseApprovalType) & "%')"
        End If


        If strProjectBillingType.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ProjectBillingTypeId in (Select ProjectBillingTypeId from tblProjectBillingType where Name like '%" & SqlQuote(strProjectBillingType) & "%')"
        End If

        If strBillingRateType.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".BillingRateTypeId in (Select BillingRateTypeId from tblBillingRateType where Name like '%" & SqlQuote(strBillingRateType) & "%')"
        End If

        If strStatus.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & SqlQuote(strStatus) & "%')"
        End If

        If strAccount.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & SqlQuote(strAccount) & "%')"
        End If

        ' Restricts results to projects where the employee has a team row not carrying the
        ' excluded status value.
        If gudEmployeeId.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ProjectId in ( Select ProjectId from tblProjectTeam where EmployeeId = '" & SqlQuote(gudEmployeeId) & "' and StatusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439' )"
        End If

        ' This need to be effect all search statement 
        If bWithOutDelete = True Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        ' Builds the same membership subquery as gudEmployeeId. Passing both with different
        ' employees keeps only projects that both employees belong to, since all conditions are
        ' joined with and.
        If strProjectByEmployeeId.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".ProjectId in ( Select ProjectId From tblProjectTeam  where EmployeeId = '" & SqlQuote(strProjectByEmployeeId) & "'  and StatusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439' )"
        End If

        ' The bound is a caller-formatted string quoted through SqlQuote rather than
        ' Utilities.SqlDate, so its format must be one the database can convert to a date. The
        ' comparison includes the start date itself.
        If strBetweenStartDate.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".StartDate >= '" & SqlQuote(strBetweenStartDate) & "'"
        End If

        ' This bound is compared against DueDate with >=, keeping projects due on or after the
        ' given text.
        If strBetweenEndDate.Length > 0 Then

            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria & " " & strTableName & ".DueDate >= '" & SqlQuote(strBetweenEndDate) & "'"
        End If

        ' Unlike GetProjectDataTable, nothing is appended after the where clause, so with
        ' bWithOutDelete False and no filters the query has no where at all.
        strSQLString = strSQLString + IIf(strCriteria = "", "", " where") + strCriteria

        strSQLString = strSQLString & " ORDER BY " & strTableName & ".CreationDate  DESC"
        ' Search runs the text and returns its result list; the CreationDate DESC order is part of
        ' the SQL, so the list keeps the newest-first order.
        Return Search(strSQLString)

    End Function

    ''' <summary>
    ''' Reports whether a project with the given numeric ID exists in the account and does not carry
    ''' the excluded status value. Rows carrying that value are ignored, so their IDs count as free.
    ''' </summary>
    Public Function IDCheck(ByVal nID As Integer, ByVal strAccountId As String) As Boolean

        Dim arrResult As New ArrayList()
        Dim strSQL As String

        ' nID is written unquoted as a number. strAccountId.ToString() throws if the account id is
        ' Nothing, so callers must pass a value.
        strSQL = " Select * from " & objBaseRecordObject.GetTableName() & " where ID = " & nID.ToString() & " and statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'  and AccountId = '" & SqlQuote(strAccountId.ToString()) & "'"
        arrResult = Search(strSQL)
        ' Any count above zero, even from duplicate IDs, returns True.
        If arrResult.Count > 0 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Counts one employee's projects in an account per status, returning a StatusName and
    ''' ProjectCount column for each group.
    ''' </summary>
    Public Function GetProjectByStatusCount(ByVal gudEmployeeId As String, ByVal gudAccountId As String) As DataTable

        Dim tb As DataTable
        Dim strSQLString As String = ""
        ' Grouping is by status id, so max(Name) just picks that status's single name. Projects
        ' whose ProjectStatusId has no match in tblStatus fall into one group with a null
        ' StatusName because of the outer join. Both the team rows and the projects are filtered
        ' by account and by the excluded status value.
        strSQLString = " Select max(tblStatus.Name) as StatusName, count(tblProject.projectId ) as ProjectCount  from tblproject " & _
                                " left outer join tblStatus on  tblproject.ProjectStatusId = tblStatus.StatusId where  tblProject.projectId in " & _
                                "(select projectId from tblProjectTeam where EmployeeId = '" & SqlQuote(gudEmployeeId) & "' and AccountId =  '" & SqlQuote(gudAccountId) & "'" & _
                                " and StatusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439') and tblProject.AccountId =  '" & SqlQuote(gudAccountId) & "'" & _
                                " and tblProject.StatusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439' " & _
                                " Group by  tblStatus.StatusId"
        ' Returns the first table; an employee with no qualifying projects gets an empty table
        ' rather than a zero row.
        tb = GetDataSet(strSQLString).Tables(0)
        Return tb

    End Function

    ''' <summary>
    ''' Lists one employee's active projects in an account with client name, formatted dates and
    ''' status name.
    ''' </summary>
    Public Function GetProject(ByVal gudEmployeeId As String, ByVal gudAccountId As String) As DataTable

        Dim tb As DataTable
        Dim strSQLString As String = ""
        ' CONVERT style 107 produces month-abbreviation, day, comma and year text, and LEFT(...,
        ' 12) keeps its twelve characters. The raw DueDate is returned alongside the formatted
        ' Deadline so callers still have a real date value. No ORDER BY is given, so row order is
        ' up to the database.
        strSQLString = "  Select tblproject.ProjectCode as Code,tblproject.ProjectName  as ProjectName," & _
                                "tblClient.ClientName as  ClientName,LEFT(CONVERT(VARCHAR,tblProject.StartDate, 107), 12) as StartDate, " & _
                                "LEFT(CONVERT(VARCHAR,tblProject.DueDate, 107), 12) as Deadline, tblStatus.Name   as StatusName , " & _
                                "tblProject.DueDate as DueDate  from  tblProject left outer join tblClient on tblProject.ClientId = tblClient.ClientId " & _
                                " left outer join tblStatus on tblStatus.StatusId = tblProject.ProjectStatusId where  tblProject.ProjectId in " & _
                                "( Select ProjectId From tblProjectTeam  where EmployeeId = '" & SqlQuote(gudEmployeeId) & "' and AccountId =  '" & SqlQuote(gudAccountId) & "'" & _
                                " and StatusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439') and tblproject.AccountId =  '" & SqlQuote(gudAccountId) & "'" & _
                                " and tblproject.StatusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'  "
        ' The first table of the DataSet holds the result; no rows means the employee has no
        ' qualifying team memberships.
        tb = GetDataSet(strSQLString).Tables(0)
        Return tb

    End Function

    ''' <summary>
    ''' Returns the highest project ID in the account, ignoring rows with the excluded status value,
    ''' or 0 when there are none. If the account's rows have IDs 3 and 7, the result is 7. With no
    ''' rows, MAX gives null and isnull turns it into 0.
    ''' </summary>
    Public Function IDCheck(ByVal strAccountId As String) As Integer
        Dim strSQL As String
        ' The aggregate always yields exactly one row, so reading Rows(0) below cannot find an
        ' empty table.
        strSQL = " Select isnull(MAX(ID),0) AS ID  from " & objBaseRecordObject.GetTableName() & " where statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'  and AccountId = '" & SqlQuote(strAccountId.ToString()) & "'"
        Dim tb As DataTable
        tb = GetDataSet(strSQL).Tables(0)
        ' The column value is converted implicitly to the Integer return type; isnull guarantees
        ' it is never DBNull.
        Return tb.Rows(0).Item("ID")
    End Function

    ''' <summary>
    ''' Lists every project in the account that has a non-empty code and is not marked with the
    ''' excluded status value, using tblProject by name rather than the base record's table.
    ''' </summary>
    Public Function GetAllProjectCode(ByVal gudAccountId As String) As ArrayList
        ' Both tests are needed, because ProjectCode <> '' is not true for null codes and IS NOT
        ' NULL alone would keep empty ones.
        Dim strSQLString As String = " SELECT *  FROM tblProject Where AccountId = '" & SqlQuote(gudAccountId) & "' and StatusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439' and ProjectCode <> '' and ProjectCode is not null "
        Return Search(strSQLString)
    End Function

    ' Doubles single quotes so a value cannot leave its SQL string literal
    Private Shared Function SqlQuote(ByVal strValue As String) As String
        ' Nothing is passed back unchanged, and concatenating it into SQL yields an empty string
        ' inside the quotes.
        If strValue Is Nothing Then
            Return strValue
        End If
        ' For the input it's, the result is it''s, which the database reads back as the single
        ' original quote inside the literal.
        Return strValue.Replace("'", "''")
    End Function
End Class
