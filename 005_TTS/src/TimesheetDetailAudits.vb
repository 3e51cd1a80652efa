''' <summary>
''' Queries the audit table and returns matches as a DataTable or as a list of records, and deletes
''' a row by its key. Every query is built as SQL text: string arguments have each single quote
''' doubled and are placed inside quotes, and the statement is then run by the base class's
''' GetDataSet, Search or ExecuteSQL. One method builds a fixed report that joins in project, task
''' and employee names. The two filter methods share the same rules: each filter that is not at its
''' default adds one AND condition, and "where" is added only if at least one filter was set. The
''' table name and key field come from the TimesheetDetailAudit template passed to the base
''' constructor.
''' </summary>
Public Class TimesheetDetailAudits
  Inherits BaseTable

  ''' <summary>
  ''' The empty record supplies table name, key name and the item type for the base table.
  ''' </summary>
  Public Sub New()
    MyBase.New(New TimesheetDetailAudit)
  End Sub

  ''' <summary>
  ''' Report rows for one timesheet and account. Because the WHERE tests
  ''' tblTimesheetDetail.TimesheetId, an audit row whose detail row no longer exists is dropped
  ''' despite the left join. Missing project, task or employee rows still return, with NULL names.
  ''' </summary>
  Public Function GetTimesheetDetailAuditDataTable(strTimesheetId As String, strAccountId As String) As DataTable
    Dim dt As DataTable
    ' Style 107 renders the date as Mon dd, yyyy text cut to 12 characters, so UpdateDate arrives
    ' as a string. Under default SQL Server settings, a NULL first or last name makes NameUpdateBy
    ' NULL; a NULL middle initial is read as empty.
    Dim strStatement As String = _
    " Select  LEFT(CONVERT(VARCHAR,tblTimesheetDetailAudit.UpdateDate, 107), 12) as UpdateDate" _
    & " , tblProject.ProjectName ,tblTask.TaskName, tblTimesheetDetailAudit.TotalTime" _
    & ",  tblTimesheetDetailAudit.FieldName, tblTimesheetDetailAudit.OldValue, tblTimesheetDetailAudit.NewValue,  (tblEmployee.FirstName + ' ' +  ISNULL(tblEmployee.MiddleInitial, '')  + ' ' + tblEmployee.LastName) as NameUpdateBy" _
    & "  from tblTimesheetDetailAudit " _
    & " left outer join tblTimesheetDetail  on  tblTimesheetDetailAudit.TimesheetDetailId = tblTimesheetDetail.TimesheetDetailId " _
    & " left outer join tblProject on  tblTimesheetDetailAudit.ProjectId = tblProject.ProjectId  " _
    & " left outer join tblTask on  tblTimesheetDetailAudit.TaskId = tblTask.TaskId  " _
    & " left outer join tblEmployee on tblTimesheetDetailAudit.UpdateById  = tblEmployee.EmployeeId  " _
 & " where tblTimesheetDetail.TimesheetId = '" + Replace(strTimesheetId, "'", "''") + "' " _
 & " and tblTimesheetDetailAudit.AccountId = '" + Replace(strAccountId, "'", "''") + "' order by tblTimesheetDetailAudit.UpdateDate"
    
    ' The qualified ORDER BY refers to the stored datetime column, not the formatted text alias,
    ' so rows come back in true time order rather than alphabetical month order.
    dt = GetDataSet(strStatement).Tables(0)
    Return dt
  End Function

  ''' <summary>
  ''' Every filter is optional and the filters are combined with AND. An empty string, a zero
  ''' TotalTime or 1/1/1900 means that filter is skipped. Text fields match anywhere in the value
  ''' via LIKE '%...%'. The name filters match ids through subqueries on the related table's name
  ''' columns.
  ''' </summary>
  Public Function GetTimesheetDetailAuditDataTable(Optional ByVal gudTimesheetDetailAuditId As String = "", Optional ByVal gudTimesheetDetailId As String = "", Optional ByVal dtUpdateDate As DateTime = #1/1/1900#, Optional ByVal gudProjectId As String = "", Optional ByVal gudTaskId As String = "", Optional ByVal dcTotalTime As Decimal = 0, Optional ByVal strFieldName As String = "", Optional ByVal strOldValue As String = "", Optional ByVal strNewValue As String = "", Optional ByVal gudUpdateById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strTimesheetDetail As String = "", Optional ByVal strProject As String = "", Optional ByVal strTask As String = "", Optional ByVal strUpdateBy As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable

    Dim dt As DataTable
    Dim strStatement As String = " SELECT "

    Dim strTableName As String = objBaseRecordObject.GetTableName
    Dim myWhereStatement As String = ""
    Dim i As Integer
    Dim str As String
    Dim strJ As String

    ' With no field list, all columns are selected. Given {"UpdateDate", "FieldName"}, the loop
    ' yields " SELECT UpdateDate, FieldName FROM " plus the table name, because FROM is added only
    ' after the last element.
    If strfield Is Nothing Then
      strStatement &= " * FROM " & objBaseRecordObject.GetTableName
    Else
      i = 0
      For Each str In strfield
        If i = strfield.Count - 1 Then
          strStatement &= str & " FROM " & objBaseRecordObject.GetTableName
        Else
          strStatement &= str & ", "
        End If
        i += 1
      Next
    End If

    ' Join clauses go in as given, after FROM and before WHERE, so filter conditions can refer to
    ' joined tables only if the caller names them.
    If strJoin IsNot Nothing Then
      For Each strJ In strJoin
        strStatement &= " " & strJ
      Next
    End If


    ' Each clause starts with " and " only once a clause exists, so the first one has no leading
    ' connector.
    If Not gudTimesheetDetailAuditId.Length = 0 Then
      myWhereStatement += IIf(myWhereStatement = "", "", " and ") & " " & strTableName & ".TimesheetDetailAuditId = " & "'" & Replace(gudTimesheetDetailAuditId, "'", "''") & "'"
    End If

    If Not gudTimesheetDetailId.Length = 0 Then
      myWhereStatement += IIf(myWhereStatement = "", "", " and ") & " " & strTableName & ".TimesheetDetailId = " & "'" & Replace(gudTimesheetDetailId, "'", "''") & "'"
    End If

    ' The date is written as ISO 8601 text in the invariant culture, and only an exact match on the stored value is
    ' returned.
    If Not dtUpdateDate = #1/1/1900# Then
      myWhereStatement += IIf(myWhereStatement = "", "", " and ") & " " & strTableName & ".UpdateDate = " & "'" & Utilities.SqlDate(dtUpdateDate) & "'"
    End If

    If Not gudProjectId.Length = 0 Then
      myWhereStatement += IIf(myWhereStatement = "", "", " and ") & " " & strTableName & ".ProjectId = " & "'" & Replace(gudProjectId, "'", "''") & "'"
    End If

    If Not gudTaskId.Length = 0 Then
      myWhereStatement += IIf(myWhereStatement = "", "", " and ") & " " & strTableName & ".TaskId = " & "'" & Replace(gudTaskId, "'", "''") & "'"
    End If

    ' Only a positive total filters; zero and negative values are both ignored.
    If dcTotalTime > 0 Then
      myWhereStatement += IIf(myWhereStatement = "", "", " and ") & " " & strTableName & ".TotalTime = " & CStr(dcTotalTime) & ""
    End If

    ' Substring match: "Time" matches FieldName values such as "TotalTime".
    If Not strFieldName.Length = 0 Then
      myWhereStatement += IIf(myWhereStatement = "", "", " and ") & " " & strTableName & ".FieldName like " & "'%" & Replace(strFieldName, "'", "''") & "%'"
    End If

    If Not strOldValue.Length = 0 Then
      myWhereStatement += IIf(myWhereStatement = "", "", " and ") & " " & strTableName & ".OldValue like " & "'%" & Replace(strOldValue, "'", "''") & "%'"
    End If

    If Not strNewValue.Length = 0 Then
      myWhereStatement += IIf(myWhereStatement = "", "", " and ") & " " & strTableName & ".NewValue like " & "'%" & Replace(strNewValue, "'", "''") & "%'"
    End If

    If Not gudUpdateById.Length = 0 Then
      myWhereStatement += IIf(myWhereStatement = "", "", " and ") & " " & strTableName & ".UpdateById = " & "'" & Replace(gudUpdateById, "'", "''") & "'"
    End If

    If Not gudAccountId.Length = 0 Then
      myWhereStatement += IIf(myWhereStatement = "", "", " and ") & " " & strTableName & ".AccountId = " & "'" & Replace(gudAccountId, "'", "''") & "'"
    End If

    ' Name filters do not need joins; each tests the audit's id against ids found by LIKE in the
    ' related table, and many matches widen the IN list.
    If strTimesheetDetail.Length > 0 Then
      myWhereStatement += IIf(myWhereStatement = "", "", " and ") & " " & strTableName & ".TimesheetDetailId in (Select TimesheetDetailId from tblTimesheetDetail where Name like " & "'%" & Replace(strTimesheetDetail, "'", "''") & "%')"
    End If

    If strProject.Length > 0 Then
      myWhereStatement += IIf(myWhereStatement = "", "", " and ") & " " & strTableName & ".ProjectId in (Select ProjectId from tblProject where ProjectName like " & "'%" & Replace(strProject, "'", "''") & "%')"
    End If

    If strTask.Length > 0 Then
      myWhereStatement += IIf(myWhereStatement = "", "", " and ") & " " & strTableName & ".TaskId in (Select TaskId from tblTask where Name like " & "'%" & Replace(strTask, "'", "''") & "%')"
    End If

    ' Matches against first name, a space and last name only, so "Ann Lee" finds Ann Q Lee, but
    ' the middle initial itself is never searched.
    If strUpdateBy.Length > 0 Then
      myWhereStatement += IIf(myWhereStatement = "", "", " and ") & " " & strTableName & ".UpdateById in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like " & "'%" & Replace(strUpdateBy, "'", "''") & "%')"
    End If

    If strAccount.Length > 0 Then
      myWhereStatement += IIf(myWhereStatement = "", "", " and ") & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like " & "'%" & Replace(strAccount, "'", "''") & "%')"
    End If


    ' Clauses already begin with a space, so " where" plus " tbl.X = ..." joins correctly; with no
    ' filters the statement has no WHERE and returns every row.
    strStatement &= IIf(myWhereStatement = "", "", " where") & myWhereStatement

    dt = GetDataSet(strStatement).Tables(0)
    Return dt

  End Function

  ''' <summary>
  ''' Same filters and defaults as the DataTable version, but always selects all columns with no
  ''' joins, and returns the list that Search produces.
  ''' </summary>
  Public Function GetTimesheetDetailAudits(Optional ByVal gudTimesheetDetailAuditId As String = "", Optional ByVal gudTimesheetDetailId As String = "", Optional ByVal dtUpdateDate As DateTime = #1/1/1900#, Optional ByVal gudProjectId As String = "", Optional ByVal gudTaskId As String = "", Optional ByVal dcTotalTime As Decimal = 0, Optional ByVal strFieldName As String = "", Optional ByVal strOldValue As String = "", Optional ByVal strNewValue As String = "", Optional ByVal gudUpdateById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strTimesheetDetail As String = "", Optional ByVal strProject As String = "", Optional ByVal strTask As String = "", Optional ByVal strUpdateBy As String = "", Optional ByVal strAccount As String = "") As ArrayList

    Dim strStatement As String = " SELECT * FROM " & objBaseRecordObject.GetTableName
    Dim strTableName As String = objBaseRecordObject.GetTableName
    Dim myWhereStatement As String = ""

    If Not gudTimesheetDetailAuditId.Length = 0 Then
      myWhereStatement += IIf(myWhereStatement = "", "", " and ") & " " & strTableName & ".TimesheetDetailAuditId = " & "'" & Replace(gudTimesheetDetailAuditId, "'", "''") & "'"
    End If

    If Not gudTimesheetDetailId.Length = 0 Then
      myWhereStatement += IIf(myWhereStatement = "", "", " and ") & " " & strTableName & ".TimesheetDetailId = " & "'" & Replace(gudTimesheetDetailId, "'", "''") & "'"
    End If

    ' Exact match on the stored value, written with Utilities.SqlDate.
    If Not dtUpdateDate = #1/1/1900# Then
      myWhereStatement += IIf(myWhereStatement = "", "", " and ") & " " & strTableName & ".UpdateDate = " & "'" & Utilities.SqlDate(dtUpdateDate) & "'"
    End If

    If Not gudProjectId.Length = 0 Then
      myWhereStatement += IIf(myWhereStatement = "", "", " and ") & " " & strTableName & ".ProjectId = " & "'" & Replace(gudProjectId, "'", "''") & "'"
    End If

    If Not gudTaskId.Length = 0 Then
      myWhereStatement += IIf(myWhereStatement = "", "", " and ") & " " & strTableName & ".TaskId = " & "'" & Replace(gudTaskId, "'", "''") & "'"
    End If

    If dcTotalTime > 0 Then
      myWhereStatement += IIf(myWhereStatement = "", "", " and ") & " " & strTableName & ".TotalTime = " & CStr(dcTotalTime) & ""
    End If

    If Not strFieldName.Length = 0 Then
      myWhereStatement += IIf(myWhereStatement = "", "", " and ") & " " & strTableName & ".FieldName like " & "'%" & Replace(strFieldName, "'", "''") & "%'"
    End If

    If Not strOldValue.Length = 0 Then
      myWhereStatement += IIf(myWhereStatement = "", "", " and ") & " " & strTableName & ".OldValue like " & "'%" & Replace(strOldValue, "'", "''") & "%'"
    End If

    If Not strNewValue.Length = 0 Then
      myWhereStatement += IIf(myWhereStatement = "", "", " and ") & " " & strTableName & ".NewValue like " & "'%" & Replace(strNewValue, "'", "''") & "%'"
    End If

    If Not gudUpdateById.Length = 0 Then
      myWhereStatement += IIf(myWhereStatement = "", "", " and ") & " " & strTableName & ".UpdateById = " & "'" & Replace(gudUpdateById, "'", "''") & "'"
    End If

    If Not gudAccountId.Length = 0 Then
      myWhereStatement += IIf(myWhereStatement = "", "", " and ") & " " & strTableName & ".AccountId = " & "'" & Replace(gudAccountId, "'", "''") & "'"
    End If

    If strTimesheetDetail.Length > 0 Then
      myWhereStatement += IIf(myWhereStatement = "", "", " and ") & " " & strTableName & ".TimesheetDetailId in (Select TimesheetDetailId from tblTimesheetDetail where Name like " & "'%" & Replace(strTimesheetDetail, "'", "''") & "%')"
    End If

    If strProject.Length > 0 Then
      myWhereStatement += IIf(myWhereStatement = "", "", " and ") & " " & strTableName & ".ProjectId in (Select ProjectId from tblProject where ProjectName like " & "'%" & Replace(strProject, "'", "''") & "%')"
    End If

    If strTask.Length > 0 Then
      myWhereStatement += IIf(myWhereStatement = "", "", " and ") & " " & strTableName & ".TaskId in (Select TaskId from tblTask where Name like " & "'%" & Replace(strTask, "'", "''") & "%')"
    End If

    ' Same first-plus-last name match as in the DataTable version.
    If strUpdateBy.Length > 0 Then
      myWhereStatement += IIf(myWhereStatement = "", "", " and ") & " " & strTableName & ".UpdateById in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like " & "'%" & Replace(strUpdateBy, "'", "''") & "%')"
    End If

    If strAccount.Length > 0 Then
      myWhereStatement += IIf(myWhereStatement = "", "", " and ") & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like " & "'%" & Replace(strAccount, "'", "''") & "%')"
    End If


    strStatement &= IIf(myWhereStatement = "", "", " where") & myWhereStatement

    ' The return value is whatever the base Search builds from this statement.
    GetTimesheetDetailAudits = Search(strStatement)

  End Function

  ''' <summary>
  ''' Despite the parameter name, the key is taken as a string and placed in quotes, as for the Guid
  ''' keys above.
  ''' </summary>
  Public Function DeleteTimesheetDetailAudit(intTimesheetDetailAuditId As String) As Boolean
    Dim strStatement As String
    ' Uses the template's primary field name, so this deletes by TimesheetDetailAuditId; the
    ' result is ExecuteSQL's Boolean.
    strStatement = " Delete from " & objBaseRecordObject.GetTableName & " where " & objBaseRecordObject.GetPrimaryFieldName & " = " & "'" & Replace(intTimesheetDetailAuditId, "'", "''") & "'"
    DeleteTimesheetDetailAudit = ExecuteSQL(strStatement)
  End Function


End Class
