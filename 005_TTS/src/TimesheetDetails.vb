''' <summary>
''' Builds SQL queries over timesheet detail rows and saves those rows, writing a field-level audit
''' entry for each change it detects. Both query methods turn each supplied filter argument into a
''' condition joined with "and", then add an ORDER BY. A filter counts as supplied unless it is an
''' empty string, a number not above zero, or the date 1/1/1900. GetTimesheetDetailDataTable runs
''' its SQL through GetDataSet and returns a DataTable, while GetTimesheetDetails hands its SQL to
''' Search and returns an ArrayList. Save loads the stored copy with GetById, compares it with the
''' incoming record, saves one TimesheetDetailAudit per differing field through
''' TimesheetDetailAudits, and only then calls the base Save.
''' </summary>
Public Class TimesheetDetails
    Inherits BaseTable

    ''' <summary>
    ''' Hands the base class a TimesheetDetail instance. The queries below take every table name
    ''' from objBaseRecordObject.GetTableName().
    ''' </summary>
    Sub New()
        MyBase.New(New TimesheetDetail())
    End Sub

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal, e.g. O'Brien
    ''' becomes O''Brien. No other character is changed, so % and _ still act as wildcards when the
    ''' result is used inside a LIKE pattern.
    ''' </summary>
    Private Function EscapeSql(ByVal strValue As String) As String
        EscapeSql = strValue.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Returns matching rows as a DataTable. Every optional argument left at its default adds
    ''' nothing to the WHERE clause. strfield picks the columns, strJoin adds join text, and
    ''' strOrderBy replaces the default CreationDate ordering. Because each string filter calls
    ''' .Length, passing Nothing instead of leaving the default throws a NullReferenceException.
    ''' </summary>
    Public Function GetTimesheetDetailDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudTimesheetDetailId As String = "", Optional ByVal gudTimesheetId As String = "", Optional ByVal gudClientId As String = "", Optional ByVal gudProjectId As String = "", Optional ByVal gudTaskId As String = "", Optional ByVal gudCostCenterId As String = "", Optional ByVal gudWorkTypeId As String = "", Optional ByVal dcBillableHours As Decimal = 0, Optional ByVal dcNonBillableHours As Decimal = 0, Optional ByVal dcBillingRate As Decimal = 0, Optional ByVal dcEmployeeRate As Decimal = 0, Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strTimesheet As String = "", Optional ByVal strClient As String = "", Optional ByVal strProject As String = "", Optional ByVal strTask As String = "", Optional ByVal strCostCenter As String = "", Optional ByVal strWorkType As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal gudProjectIdNotEqualTo As String = "", Optional strfield As String() = Nothing, Optional strJoin As String() = Nothing, Optional strOrderBy As String = "", Optional strProjectIdNotEqual As String = "") As System.Data.DataTable
        ' The SQL is built in this order: the column list, FROM, any joins, the WHERE conditions,
        ' then ORDER BY.
        Dim strSQL As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName()
        Dim strCondition As String = ""
        ' With no field list, every column is selected: " SELECT * FROM T", where T stands for the
        ' table name.
        If strfield Is Nothing Then
            strSQL &= " * FROM " & objBaseRecordObject.GetTableName()
        Else
            ' Only the last name is followed by " FROM " and the table name, and every other name
            ' is followed by ", ". For {"A", "B"} this gives " SELECT A, B FROM T". For an empty
            ' array the loop never runs, so neither a column list nor FROM is appended.
            Dim intCount As Integer = 0
            For Each strName As String In strfield
                If intCount = strfield.Count - 1 Then
                    strSQL &= strName & " FROM " & objBaseRecordObject.GetTableName()
                Else
                    strSQL &= strName & ", "
                End If
                intCount = intCount + 1
            Next
        End If
        ' Each join string is appended as given, preceded by one space, after FROM and before
        ' WHERE. It must therefore be complete join text that names its own table and ON clause.
        If Not strJoin Is Nothing Then
            For Each strName As String In strJoin
                strSQL &= " " & strName
            Next
        End If

        ' Every condition follows this pattern. It is prefixed with " and " only when strCondition
        ' already holds something, and the column is qualified with the table name. With
        ' gudTimesheetId "a" and gudProjectId "p", the conditions read " T.TimesheetId = 'a' and
        ' T.ProjectId = 'p'".
        If gudTimesheetDetailId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".TimesheetDetailId = '" & EscapeSql(gudTimesheetDetailId) & "'"
        End If

        If gudTimesheetId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".TimesheetId = '" & EscapeSql(gudTimesheetId) & "'"
        End If

        If gudClientId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".ClientId = '" & EscapeSql(gudClientId) & "'"
        End If

        If gudProjectId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".ProjectId = '" & EscapeSql(gudProjectId) & "'"
        End If
        ' strProjectIdNotEqual and gudProjectIdNotEqualTo each add the same kind of ProjectId <>
        ' test. Giving both adds two such tests joined with "and".
        If strProjectIdNotEqual.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".ProjectId <> '" & EscapeSql(strProjectIdNotEqual) & "'"
        End If
        If gudProjectIdNotEqualTo.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".ProjectId <> '" & EscapeSql(gudProjectIdNotEqualTo) & "'"
        End If
        If gudTaskId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".TaskId = '" & EscapeSql(gudTaskId) & "'"
        End If

        If gudCostCenterId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".CostCenterId = '" & EscapeSql(gudCostCenterId) & "'"
        End If

        If gudWorkTypeId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".WorkTypeId = '" & EscapeSql(gudWorkTypeId) & "'"
        End If

        ' The numeric filters apply only above zero, so a row cannot be selected by a value of
        ' zero or below. The match is exact equality against the text Utilities.SqlNumber
        ' produces.
        If dcBillableHours > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".BillableHours = " & Utilities.SqlNumber(dcBillableHours) & ""
        End If

        If dcBillingRate > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".BillingRate = " & Utilities.SqlNumber(dcBillingRate) & ""
        End If

        If dcEmployeeRate > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".EmployeeRate = " & Utilities.SqlNumber(dcEmployeeRate) & ""
        End If


        If dcNonBillableHours > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".NonBillableHours = " & Utilities.SqlNumber(dcNonBillableHours) & ""
        End If
        If gudStatusId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".StatusId = '" & EscapeSql(gudStatusId) & "'"
        End If

        ' The date 1/1/1900 marks "not given". Any other date is matched by equality against the
        ' quoted output of Utilities.SqlDate, so whether a time part is included decides which
        ' rows match.
        If dtStatusChangeDate <> #1/1/1900# Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        If dtCreationDate <> #1/1/1900# Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        If gudCreatedById.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".CreatedById = '" & EscapeSql(gudCreatedById) & "'"
        End If

        If dtModificationDate <> #1/1/1900# Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        If gudModifyById.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".ModifyById = '" & EscapeSql(gudModifyById) & "'"
        End If

        If gudAccountId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".AccountId = '" & EscapeSql(gudAccountId) & "'"
        End If
        ' Name filters match by substring through a subquery on the lookup table. strTimesheet
        ' "Week" keeps rows whose TimesheetId belongs to any tblTimesheet row whose Name contains
        ' "Week", so several ids can match at once.
        If strTimesheet.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".TimesheetId in (Select TimesheetId from tblTimesheet where Name like '%" & EscapeSql(strTimesheet) & "%')"
        End If
        If strClient.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".ClientId in (Select ClientId from tblClient where Name like '%" & EscapeSql(strClient) & "%')"
        End If
        ' Unlike the other lookups, the project subquery searches the ProjectName column rather
        ' than Name.
        If strProject.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".ProjectId in (Select ProjectId from tblProject where ProjectName like '%" & EscapeSql(strProject) & "%')"
        End If
        If strTask.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".TaskId in (Select TaskId from tblTask where Name like '%" & EscapeSql(strTask) & "%')"
        End If
        If strCostCenter.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".CostCenterId in (Select CostCenterId from tblCostCenter where Name like '%" & EscapeSql(strCostCenter) & "%')"
        End If
        If strWorkType.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".WorkTypeId in (Select WorkTypeId from tblWorkType where Name like '%" & EscapeSql(strWorkType) & "%')"
        End If
        If strStatus.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & EscapeSql(strStatus) & "%')"
        End If
        If strAccount.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & EscapeSql(strAccount) & "%')"
        End If
        ' bWithOutDelete is True by default. In that case this condition, added last, drops rows
        ' whose StatusId equals the fixed identifier, and callers must pass False to include them.
        ' When no other filter is given, this is the only condition in the WHERE clause.
        If bWithOutDelete Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition += " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        ' " where" carries no trailing space because every condition starts with its own space. An
        ' empty strCondition leaves out WHERE entirely and selects all rows.
        strSQL += IIf(strCondition = "", "", " where") & strCondition
        ' strOrderBy is appended after the table name and a dot, so it must name a column of this
        ' table and may carry a direction. For example, "ModificationDate DESC" gives " ORDER BY
        ' T.ModificationDate DESC".
        If strOrderBy.Length > 0 Then
            strSQL += " ORDER BY " & strTableName & "." & strOrderBy
        Else
            strSQL += " ORDER BY " & strTableName & ".CreationDate "
        End If


        ' Only the first table of the returned DataSet is used.
        Dim dt As System.Data.DataTable = GetDataSet(strSQL).Tables(0)
        GetTimesheetDetailDataTable = dt
    End Function
    ''' <summary>
    ''' Returns matching records as an ArrayList from the base Search. It uses the same filter rules
    ''' as GetTimesheetDetailDataTable, but always selects every column with no joins, always orders
    ''' by CreationDate, and takes gudNotProjectId for exclusion and gudStatusId2 for an alternative
    ''' status.
    ''' </summary>
    Public Function GetTimesheetDetails(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudTimesheetDetailId As String = "", Optional ByVal gudTimesheetId As String = "", Optional ByVal gudClientId As String = "", Optional ByVal gudProjectId As String = "", Optional ByVal gudTaskId As String = "", Optional ByVal gudCostCenterId As String = "", Optional ByVal gudWorkTypeId As String = "", Optional ByVal dcBillableHours As Decimal = 0, Optional ByVal dcNonBillableHours As Decimal = 0, Optional ByVal dcBillingRate As Decimal = 0, Optional ByVal dcEmployeeRate As Decimal = 0, Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strTimesheet As String = "", Optional ByVal strClient As String = "", Optional ByVal strProject As String = "", Optional ByVal strTask As String = "", Optional ByVal strCostCenter As String = "", Optional ByVal strWorkType As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal gudNotProjectId As String = "", Optional ByVal gudStatusId2 As String = "") As Collections.ArrayList
        Dim strSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName()
        Dim strTableName As String = objBaseRecordObject.GetTableName()
        Dim strCondition As String = ""
        ' Conditions are built exactly as in GetTimesheetDetailDataTable: " and " is added between
        ' them, and each column is qualified with the table name.
        If gudTimesheetDetailId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".TimesheetDetailId = '" & EscapeSql(gudTimesheetDetailId) & "'"
        End If

        If gudTimesheetId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".TimesheetId = '" & EscapeSql(gudTimesheetId) & "'"
        End If

        If gudClientId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".ClientId = '" & EscapeSql(gudClientId) & "'"
        End If

        If gudProjectId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".ProjectId = '" & EscapeSql(gudProjectId) & "'"
        End If
        ' gudNotProjectId excludes a single project. It can be combined with gudProjectId, and the
        ' two conditions are joined by "and".
        If gudNotProjectId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".ProjectId <> '" & EscapeSql(gudNotProjectId) & "'"
        End If
        If gudTaskId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".TaskId = '" & EscapeSql(gudTaskId) & "'"
        End If

        If gudCostCenterId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".CostCenterId = '" & EscapeSql(gudCostCenterId) & "'"
        End If

        If gudWorkTypeId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".WorkTypeId = '" & EscapeSql(gudWorkTypeId) & "'"
        End If

        ' As in the data-table query, hour and rate filters apply only when greater than zero.
        If dcBillableHours > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".BillableHours = " & Utilities.SqlNumber(dcBillableHours) & ""
        End If
        If dcNonBillableHours > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".NonBillableHours = " & Utilities.SqlNumber(dcNonBillableHours) & ""
        End If
        If dcBillingRate > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".BillingRate = " & Utilities.SqlNumber(dcBillingRate) & ""
        End If

        If dcEmployeeRate > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".EmployeeRate = " & Utilities.SqlNumber(dcEmployeeRate) & ""
        End If

        ' gudStatusId2 has an effect only when gudStatusId is also given. Both statuses are then
        ' wrapped in parentheses, as " (T.StatusId = 'a' Or T.StatusId = 'b')". The parentheses
        ' matter because AND binds tighter than OR: without them, the later "and" conditions would
        ' apply only to the second status.
        If gudStatusId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & IIf(gudStatusId2.Length > 0, " (", " ") & strTableName & ".StatusId = '" & EscapeSql(gudStatusId) & "'" & IIf(gudStatusId2.Length > 0, " Or " & strTableName & ".StatusId = '" & EscapeSql(gudStatusId2) & "')", "")
        End If

        ' 1/1/1900 again means the date was not given.
        If dtStatusChangeDate <> #1/1/1900# Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        If dtCreationDate <> #1/1/1900# Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        If gudCreatedById.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".CreatedById = '" & EscapeSql(gudCreatedById) & "'"
        End If

        If dtModificationDate <> #1/1/1900# Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        If gudModifyById.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".ModifyById = '" & EscapeSql(gudModifyById) & "'"
        End If

        If gudAccountId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".AccountId = '" & EscapeSql(gudAccountId) & "'"
        End If
        ' The same substring subqueries on the lookup tables as in the data-table query, again
        ' with ProjectName used for projects.
        If strTimesheet.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".TimesheetId in (Select TimesheetId from tblTimesheet where Name like '%" & EscapeSql(strTimesheet) & "%')"
        End If
        If strClient.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".ClientId in (Select ClientId from tblClient where Name like '%" & EscapeSql(strClient) & "%')"
        End If
        If strProject.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".ProjectId in (Select ProjectId from tblProject where ProjectName like '%" & EscapeSql(strProject) & "%')"
        End If
        If strTask.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".TaskId in (Select TaskId from tblTask where Name like '%" & EscapeSql(strTask) & "%')"
        End If
        If strCostCenter.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".CostCenterId in (Select CostCenterId from tblCostCenter where Name like '%" & EscapeSql(strCostCenter) & "%')"
        End If
        If strWorkType.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".WorkTypeId in (Select WorkTypeId from tblWorkType where Name like '%" & EscapeSql(strWorkType) & "%')"
        End If
        If strStatus.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & EscapeSql(strStatus) & "%')"
        End If
        If strAccount.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & EscapeSql(strAccount) & "%')"
        End If

        ' When bWithOutDelete is True, rows carrying the fixed StatusId are left out. This test is
        ' ANDed after any status OR group, so it also applies when gudStatusId2 is used.
        If bWithOutDelete Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition += " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        strSQL += IIf(strCondition = "", "", " where") & strCondition
        ' The ordering is fixed here. Callers needing another order must use
        ' GetTimesheetDetailDataTable.
        strSQL += " ORDER BY " & strTableName & ".CreationDate "

        ' The finished SQL goes to the base Search, which supplies the ArrayList that is returned.
        GetTimesheetDetails = Search(strSQL)
    End Function

    ''' <summary>
    ''' Saves a timesheet detail, first recording its differences from the stored row as audit
    ''' entries. Each changed field produces its own TimesheetDetailAudit, and Status produces two.
    ''' The record itself is written by the base Save only after all audits are saved, so the audits
    ''' already exist even if that later call throws. objSave is never reassigned, so the saved
    ''' object reaches the caller only through the return value.
    ''' </summary>
    Public Overrides Function Save(ByRef objSave As BaseRecord, Optional bIsReturnObjectRequired As Boolean = True, Optional bIsGuidPK As Boolean = True) As Object
        Dim objSaveTimesheetDetail As New TimesheetDetail, objTimesheetDetail As New TimesheetDetail, objTimesheetDetailAudits As New TimesheetDetailAudits
        ' objSave must be a TimesheetDetail at run time. Otherwise this narrowing assignment
        ' throws an InvalidCastException before anything is saved.
        objSaveTimesheetDetail = objSave
        ' The comparison runs only when TimesheetDetailId differs from the all-zero Guid text. For
        ' any other id, the record goes straight to the base Save with no audit entries.
        If objSaveTimesheetDetail.TimesheetDetailId.ToString <> "00000000-0000-0000-0000-000000000000" Then
            ' The stored version of the row is loaded so that each field below can be compared old
            ' against new.
            objTimesheetDetail = GetById(objSaveTimesheetDetail.TimesheetDetailId.ToString)
            ' A client change is recorded by display name, read through the Client property of
            ' both the incoming and the stored record, rather than by id.
            If objSaveTimesheetDetail.ClientId <> objTimesheetDetail.ClientId Then
                Dim objTimesheetDetailAudit As New TimesheetDetailAudit

                objTimesheetDetailAudit.TimesheetDetailId = objSaveTimesheetDetail.TimesheetDetailId
                objTimesheetDetailAudit.AccountId = objSaveTimesheetDetail.AccountId
                objTimesheetDetailAudit.FieldName = "Client"
                objTimesheetDetailAudit.NewValue = objSaveTimesheetDetail.Client.ClientName
                objTimesheetDetailAudit.OldValue = objTimesheetDetail.Client.ClientName
                ' Every audit takes its author from the incoming record's ModifyById and its
                ' timestamp from Now, read separately for each audit row.
                objTimesheetDetailAudit.UpdateById = objSaveTimesheetDetail.ModifyById
                objTimesheetDetailAudit.UpdateDate = Now
                objTimesheetDetailAudit.ProjectId = objSaveTimesheetDetail.ProjectId
                objTimesheetDetailAudit.TaskId = objSaveTimesheetDetail.TaskId
                ' TotalTime depends on the incoming task's Billable flag. For a billable task with
                ' 3 billable and 1 non-billable hours, it is 3. For a non-billable task, it is 1.
                ' Every audit below repeats this rule.
                If objSaveTimesheetDetail.Task().Billable Then
                    objTimesheetDetailAudit.TotalTime = objSaveTimesheetDetail.BillableHours
                Else
                    objTimesheetDetailAudit.TotalTime = objSaveTimesheetDetail.NonBillableHours
                End If
                objTimesheetDetailAudit.TimesheetId = objSaveTimesheetDetail.TimesheetId
                ' Each audit row is saved right away, one database save per changed field.
                objTimesheetDetailAudits.Save(objTimesheetDetailAudit, False, True)
                objTimesheetDetailAudit = Nothing
            End If

            ' A project change is recorded by ProjectName.
            If objSaveTimesheetDetail.ProjectId <> objTimesheetDetail.ProjectId Then
                Dim objTimesheetDetailAudit As New TimesheetDetailAudit

                objTimesheetDetailAudit.TimesheetDetailId = objSaveTimesheetDetail.TimesheetDetailId
                objTimesheetDetailAudit.AccountId = objSaveTimesheetDetail.AccountId
                objTimesheetDetailAudit.FieldName = "Project"
                objTimesheetDetailAudit.NewValue = objSaveTimesheetDetail.Project.ProjectName
                objTimesheetDetailAudit.OldValue = objTimesheetDetail.Project.ProjectName
                objTimesheetDetailAudit.UpdateById = objSaveTimesheetDetail.ModifyById
                objTimesheetDetailAudit.UpdateDate = Now
                objTimesheetDetailAudit.ProjectId = objSaveTimesheetDetail.ProjectId
                objTimesheetDetailAudit.TaskId = objSaveTimesheetDetail.TaskId
                If objSaveTimesheetDetail.Task().Billable Then
                    objTimesheetDetailAudit.TotalTime = objSaveTimesheetDetail.BillableHours
                Else
                    objTimesheetDetailAudit.TotalTime = objSaveTimesheetDetail.NonBillableHours
                End If
                objTimesheetDetailAudit.TimesheetId = objSaveTimesheetDetail.TimesheetId
                objTimesheetDetailAudits.Save(objTimesheetDetailAudit, False, True)
                objTimesheetDetailAudit = Nothing
            End If

            ' A task change is recorded by TaskName. TotalTime still follows the Billable flag of
            ' the new task.
            If objSaveTimesheetDetail.TaskId <> objTimesheetDetail.TaskId Then
                Dim objTimesheetDetailAudit As New TimesheetDetailAudit

                objTimesheetDetailAudit.TimesheetDetailId = objSaveTimesheetDetail.TimesheetDetailId
                objTimesheetDetailAudit.AccountId = objSaveTimesheetDetail.AccountId
                objTimesheetDetailAudit.FieldName = "Task"
                objTimesheetDetailAudit.NewValue = objSaveTimesheetDetail.Task.TaskName
                objTimesheetDetailAudit.OldValue = objTimesheetDetail.Task.TaskName
                objTimesheetDetailAudit.UpdateById = objSaveTimesheetDetail.ModifyById
                objTimesheetDetailAudit.UpdateDate = Now
                objTimesheetDetailAudit.ProjectId = objSaveTimesheetDetail.ProjectId
                objTimesheetDetailAudit.TaskId = objSaveTimesheetDetail.TaskId
                If objSaveTimesheetDetail.Task().Billable Then
                    objTimesheetDetailAudit.TotalTime = objSaveTimesheetDetail.BillableHours
                Else
                    objTimesheetDetailAudit.TotalTime = objSaveTimesheetDetail.NonBillableHours
                End If
                objTimesheetDetailAudit.TimesheetId = objSaveTimesheetDetail.TimesheetId
                objTimesheetDetailAudits.Save(objTimesheetDetailAudit, False, True)
                objTimesheetDetailAudit = Nothing
            End If

            ' Cost center changes are recorded by the Name of each side's CostCenter.
            If objSaveTimesheetDetail.CostCenterId <> objTimesheetDetail.CostCenterId Then
                Dim objTimesheetDetailAudit As New TimesheetDetailAudit

                objTimesheetDetailAudit.TimesheetDetailId = objSaveTimesheetDetail.TimesheetDetailId
                objTimesheetDetailAudit.AccountId = objSaveTimesheetDetail.AccountId
                objTimesheetDetailAudit.FieldName = "Cost Center"
                objTimesheetDetailAudit.NewValue = objSaveTimesheetDetail.CostCenter.Name
                objTimesheetDetailAudit.OldValue = objTimesheetDetail.CostCenter.Name
                objTimesheetDetailAudit.UpdateById = objSaveTimesheetDetail.ModifyById
                objTimesheetDetailAudit.UpdateDate = Now
                objTimesheetDetailAudit.ProjectId = objSaveTimesheetDetail.ProjectId
                objTimesheetDetailAudit.TaskId = objSaveTimesheetDetail.TaskId
                If objSaveTimesheetDetail.Task().Billable Then
                    objTimesheetDetailAudit.TotalTime = objSaveTimesheetDetail.BillableHours
                Else
                    objTimesheetDetailAudit.TotalTime = objSaveTimesheetDetail.NonBillableHours
                End If
                objTimesheetDetailAudit.TimesheetId = objSaveTimesheetDetail.TimesheetId
                objTimesheetDetailAudits.Save(objTimesheetDetailAudit, False, True)
                objTimesheetDetailAudit = Nothing
            End If

            ' Work type changes are recorded by the Name of each side's WorkType.
            If objSaveTimesheetDetail.WorkTypeId <> objTimesheetDetail.WorkTypeId Then
                Dim objTimesheetDetailAudit As New TimesheetDetailAudit

                objTimesheetDetailAudit.TimesheetDetailId = objSaveTimesheetDetail.TimesheetDetailId
                objTimesheetDetailAudit.AccountId = objSaveTimesheetDetail.AccountId
                objTimesheetDetailAudit.FieldName = "Work Type"
                objTimesheetDetailAudit.NewValue = objSaveTimesheetDetail.WorkType.Name
                objTimesheetDetailAudit.OldValue = objTimesheetDetail.WorkType.Name
                objTimesheetDetailAudit.UpdateById = objSaveTimesheetDetail.ModifyById
                objTimesheetDetailAudit.UpdateDate = Now
                objTimesheetDetailAudit.ProjectId = objSaveTimesheetDetail.ProjectId
                objTimesheetDetailAudit.TaskId = objSaveTimesheetDetail.TaskId
                If objSaveTimesheetDetail.Task().Billable Then
                    objTimesheetDetailAudit.TotalTime = objSaveTimesheetDetail.BillableHours
                Else
                    objTimesheetDetailAudit.TotalTime = objSaveTimesheetDetail.NonBillableHours
                End If
                objTimesheetDetailAudit.TimesheetId = objSaveTimesheetDetail.TimesheetId
                objTimesheetDetailAudits.Save(objTimesheetDetailAudit, False, True)
                objTimesheetDetailAudit = Nothing
            End If

            ' Hour audits store the hour values themselves rather than a looked-up name. For
            ' example, a change from 2.5 to 3 billable hours records OldValue 2.5 and NewValue 3.
            If objSaveTimesheetDetail.BillableHours <> objTimesheetDetail.BillableHours Then
                Dim objTimesheetDetailAudit As New TimesheetDetailAudit

                objTimesheetDetailAudit.TimesheetDetailId = objSaveTimesheetDetail.TimesheetDetailId
                objTimesheetDetailAudit.AccountId = objSaveTimesheetDetail.AccountId
                objTimesheetDetailAudit.FieldName = "Billable Hours"
                objTimesheetDetailAudit.NewValue = objSaveTimesheetDetail.BillableHours
                objTimesheetDetailAudit.OldValue = objTimesheetDetail.BillableHours
                objTimesheetDetailAudit.UpdateById = objSaveTimesheetDetail.ModifyById
                objTimesheetDetailAudit.UpdateDate = Now
                objTimesheetDetailAudit.ProjectId = objSaveTimesheetDetail.ProjectId
                objTimesheetDetailAudit.TaskId = objSaveTimesheetDetail.TaskId
                If objSaveTimesheetDetail.Task().Billable Then
                    objTimesheetDetailAudit.TotalTime = objSaveTimesheetDetail.BillableHours
                Else
                    objTimesheetDetailAudit.TotalTime = objSaveTimesheetDetail.NonBillableHours
                End If
                objTimesheetDetailAudit.TimesheetId = objSaveTimesheetDetail.TimesheetId
                objTimesheetDetailAudits.Save(objTimesheetDetailAudit, False, True)
                objTimesheetDetailAudit = Nothing
            End If

            ' The same comparison is applied separately to non-billable hours. Editing both hour
            ' fields in one save therefore yields two audit rows.
            If objSaveTimesheetDetail.NonBillableHours <> objTimesheetDetail.NonBillableHours Then
                Dim objTimesheetDetailAudit As New TimesheetDetailAudit

                objTimesheetDetailAudit.TimesheetDetailId = objSaveTimesheetDetail.TimesheetDetailId
                objTimesheetDetailAudit.AccountId = objSaveTimesheetDetail.AccountId
                objTimesheetDetailAudit.FieldName = "Non Billable Hours"
                objTimesheetDetailAudit.NewValue = objSaveTimesheetDetail.NonBillableHours
                objTimesheetDetailAudit.OldValue = objTimesheetDetail.NonBillableHours
                objTimesheetDetailAudit.UpdateById = objSaveTimesheetDetail.ModifyById
                objTimesheetDetailAudit.UpdateDate = Now
                objTimesheetDetailAudit.ProjectId = objSaveTimesheetDetail.ProjectId
                objTimesheetDetailAudit.TaskId = objSaveTimesheetDetail.TaskId
                If objSaveTimesheetDetail.Task().Billable Then
                    objTimesheetDetailAudit.TotalTime = objSaveTimesheetDetail.BillableHours
                Else
                    objTimesheetDetailAudit.TotalTime = objSaveTimesheetDetail.NonBillableHours
                End If
                objTimesheetDetailAudit.TimesheetId = objSaveTimesheetDetail.TimesheetId
                objTimesheetDetailAudits.Save(objTimesheetDetailAudit, False, True)
                objTimesheetDetailAudit = Nothing
            End If

            ' TotalDuration is compared on its own, so changing it produces another audit row
            ' beside any hour audits from the same save.
            If objSaveTimesheetDetail.TotalDuration <> objTimesheetDetail.TotalDuration Then
                Dim objTimesheetDetailAudit As New TimesheetDetailAudit

                objTimesheetDetailAudit.TimesheetDetailId = objSaveTimesheetDetail.TimesheetDetailId
                objTimesheetDetailAudit.AccountId = objSaveTimesheetDetail.AccountId
                objTimesheetDetailAudit.FieldName = "Total Duration"
                objTimesheetDetailAudit.NewValue = objSaveTimesheetDetail.TotalDuration
                objTimesheetDetailAudit.OldValue = objTimesheetDetail.TotalDuration
                objTimesheetDetailAudit.UpdateById = objSaveTimesheetDetail.ModifyById
                objTimesheetDetailAudit.UpdateDate = Now
                objTimesheetDetailAudit.ProjectId = objSaveTimesheetDetail.ProjectId
                objTimesheetDetailAudit.TaskId = objSaveTimesheetDetail.TaskId
                objTimesheetDetailAudit.TotalTime = objSaveTimesheetDetail.TotalDuration
                ' The TotalTime kept for this row is again the billable or non-billable hours
                ' chosen by the task's Billable flag.
                If objSaveTimesheetDetail.Task().Billable Then
                    objTimesheetDetailAudit.TotalTime = objSaveTimesheetDetail.BillableHours
                Else
                    objTimesheetDetailAudit.TotalTime = objSaveTimesheetDetail.NonBillableHours
                End If
                objTimesheetDetailAudit.TimesheetId = objSaveTimesheetDetail.TimesheetId
                objTimesheetDetailAudits.Save(objTimesheetDetailAudit, False, True)
                objTimesheetDetailAudit = Nothing
            End If

            ' Absence type changes are recorded by the Name of each side's AbsenceType.
            If objSaveTimesheetDetail.AbsenceTypeId <> objTimesheetDetail.AbsenceTypeId Then
                Dim objTimesheetDetailAudit As New TimesheetDetailAudit

                objTimesheetDetailAudit.TimesheetDetailId = objSaveTimesheetDetail.TimesheetDetailId
                objTimesheetDetailAudit.AccountId = objSaveTimesheetDetail.AccountId
                objTimesheetDetailAudit.FieldName = "Absence Type"
                objTimesheetDetailAudit.NewValue = objSaveTimesheetDetail.AbsenceType.Name
                objTimesheetDetailAudit.OldValue = objTimesheetDetail.AbsenceType.Name
                objTimesheetDetailAudit.UpdateById = objSaveTimesheetDetail.ModifyById
                objTimesheetDetailAudit.UpdateDate = Now
                objTimesheetDetailAudit.ProjectId = objSaveTimesheetDetail.ProjectId
                objTimesheetDetailAudit.TaskId = objSaveTimesheetDetail.TaskId
                If objSaveTimesheetDetail.Task().Billable Then
                    objTimesheetDetailAudit.TotalTime = objSaveTimesheetDetail.BillableHours
                Else
                    objTimesheetDetailAudit.TotalTime = objSaveTimesheetDetail.NonBillableHours
                End If
                objTimesheetDetailAudit.TimesheetId = objSaveTimesheetDetail.TimesheetId
                objTimesheetDetailAudits.Save(objTimesheetDetailAudit, False, True)
                objTimesheetDetailAudit = Nothing
            End If

            ' A status change is audited only when the stored StatusId is not the all-zero Guid.
            ' When the stored status is that value, the change is saved without any audit row.
            If objSaveTimesheetDetail.StatusId <> objTimesheetDetail.StatusId Then
                If objTimesheetDetail.StatusId.ToString <> "00000000-0000-0000-0000-000000000000" Then
                    Dim objTimesheetDetailAudit As New TimesheetDetailAudit

                    objTimesheetDetailAudit.TimesheetDetailId = objSaveTimesheetDetail.TimesheetDetailId
                    objTimesheetDetailAudit.AccountId = objSaveTimesheetDetail.AccountId
                    objTimesheetDetailAudit.FieldName = "Status"
                    objTimesheetDetailAudit.NewValue = objSaveTimesheetDetail.Status.Name
                    objTimesheetDetailAudit.OldValue = objTimesheetDetail.Status.Name
                    objTimesheetDetailAudit.UpdateById = objSaveTimesheetDetail.ModifyById
                    objTimesheetDetailAudit.UpdateDate = Now
                    objTimesheetDetailAudit.ProjectId = objSaveTimesheetDetail.ProjectId
                    objTimesheetDetailAudit.TaskId = objSaveTimesheetDetail.TaskId
                    If objSaveTimesheetDetail.Task().Billable Then
                        objTimesheetDetailAudit.TotalTime = objSaveTimesheetDetail.BillableHours
                    Else
                        objTimesheetDetailAudit.TotalTime = objSaveTimesheetDetail.NonBillableHours
                    End If
                    objTimesheetDetailAudit.TimesheetId = objSaveTimesheetDetail.TimesheetId
                    objTimesheetDetailAudits.Save(objTimesheetDetailAudit, False, True)
                    objTimesheetDetailAudit = Nothing
                    ' A status change writes a second row holding the old and new
                    ' StatusChangeDate, even when those two dates are equal.
                    Dim objTimesheetDetailAudit1 As New TimesheetDetailAudit

                    objTimesheetDetailAudit1.TimesheetDetailId = objSaveTimesheetDetail.TimesheetDetailId
                    objTimesheetDetailAudit1.AccountId = objSaveTimesheetDetail.AccountId
                    objTimesheetDetailAudit1.FieldName = "Status Change Date"
                    objTimesheetDetailAudit1.NewValue = objSaveTimesheetDetail.StatusChangeDate
                    objTimesheetDetailAudit1.OldValue = objTimesheetDetail.StatusChangeDate
                    objTimesheetDetailAudit1.UpdateById = objSaveTimesheetDetail.ModifyById
                    objTimesheetDetailAudit1.UpdateDate = Now
                    objTimesheetDetailAudit1.ProjectId = objSaveTimesheetDetail.ProjectId
                    objTimesheetDetailAudit1.TaskId = objSaveTimesheetDetail.TaskId
                    If objSaveTimesheetDetail.Task().Billable Then
                        objTimesheetDetailAudit1.TotalTime = objSaveTimesheetDetail.BillableHours
                    Else
                        objTimesheetDetailAudit1.TotalTime = objSaveTimesheetDetail.NonBillableHours
                    End If
                    objTimesheetDetailAudit1.TimesheetId = objSaveTimesheetDetail.TimesheetId
                    objTimesheetDetailAudits.Save(objTimesheetDetailAudit1, False, True)
                    objTimesheetDetailAudit1 = Nothing
                End If
            End If
        End If
        ' The base Save receives the caller's flags unchanged, and its result becomes this
        ' method's return value.
        objSaveTimesheetDetail = MyBase.Save(objSaveTimesheetDetail, bIsReturnObjectRequired, bIsGuidPK)
        Save = objSaveTimesheetDetail
    End Function
End Class
