Imports System.Data

''' <summary>
''' Search and delete helpers for timesheet audit rows. Each query is built as SQL text from the
''' optional filters, and every filter value is placed in a quoted literal after passing through
''' EscapeSqlValue.
''' </summary>
Public Class TimesheetAudits
    Inherits BaseTable

    ''' <summary>
    ''' The base table is given a TimesheetAudit record, and the queries below read the table name
    ''' and primary key column from objBaseRecordObject.
    ''' </summary>
    Public Sub New()
        MyBase.New(New TimesheetAudit)
    End Sub

    ''' <summary>
    ''' Doubles each single quote so a value can sit inside a quoted SQL literal, for example
    ''' O'Brien becomes O''Brien. Nothing is returned as Nothing.
    ''' </summary>
    Private Shared Function EscapeSqlValue(ByVal strValue As String) As String
        If strValue Is Nothing Then
            Return strValue
        End If
        Return strValue.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Builds a SELECT over the audit table with an optional column list, optional join clauses and
    ''' AND-ed filters, then returns the first table of the result. A string filter left empty or a
    ''' date left at #1/1/1900# adds no condition, so a call with no arguments returns every row.
    ''' </summary>
    Public Function GetTimesheetAuditDataTable(Optional ByVal gudTimesheetAuditId As String = "",
                                     Optional ByVal gudTimesheetId As String = "",
                                     Optional ByVal dtUpdateDate As DateTime = #1/1/1900#,
                                     Optional ByVal strFieldName As String = "",
                                     Optional ByVal strOldValue As String = "",
                                     Optional ByVal strNewValue As String = "",
                                     Optional ByVal gudUpdateById As String = "",
                                     Optional ByVal gudAccountId As String = "",
                                     Optional ByVal strTimesheet As String = "",
                                     Optional ByVal strUpdateBy As String = "",
                                     Optional ByVal strAccount As String = "",
                                     Optional ByVal strfield() As String = Nothing,
                                     Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim dt As DataTable
        Dim strQuery As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""
        ' With no column list, all columns are selected.
        If strfield Is Nothing Then
            strQuery += " * FROM " & objBaseRecordObject.GetTableName
        Else
            ' Columns are joined with commas and FROM follows the last one, so
            ' {"TimesheetAuditId", "FieldName"} gives " SELECT TimesheetAuditId, FieldName FROM "
            ' followed by the table name.
            Dim intFieldCount As Integer = 0
            For Each field In strfield
                If intFieldCount = (strfield.Count - 1) Then
                    strQuery += field + " FROM " + objBaseRecordObject.GetTableName
                Else
                    strQuery += field + ", "
                End If
                intFieldCount += 1
            Next
        End If
        ' Join clauses are appended verbatim, each after a space, so each must be complete SQL
        ' such as a JOIN with its ON condition. They land before the WHERE clause.
        If Not strJoin Is Nothing Then
            For Each join As String In strJoin
                strQuery += " " & join
            Next
        End If

        ' Each filter adds " and " only when an earlier condition exists. With a timesheet id and
        ' a field name the clause becomes roughly "where tbl.TimesheetId = '...' and tbl.FieldName
        ' like '%...%'". Columns carry the table name so they stay unambiguous when joins bring in
        ' other tables.
        If gudTimesheetAuditId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".TimesheetAuditId = '" & EscapeSqlValue(gudTimesheetAuditId) & "'"
        End If
        If gudTimesheetId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".TimesheetId = '" & EscapeSqlValue(gudTimesheetId) & "'"
        End If
        ' The default #1/1/1900# means no date filter, so that exact date cannot be searched for.
        ' Any other date must match exactly the text produced by Utilities.SqlDate.
        If dtUpdateDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".UpdateDate = '" & Utilities.SqlDate(dtUpdateDate) & "'"
        End If
        ' Text filters match anywhere inside the column, because LIKE gets % on both sides.
        If strFieldName.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".FieldName like '%" & EscapeSqlValue(strFieldName) & "%'"
        End If
        If strOldValue.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".OldValue like '%" & EscapeSqlValue(strOldValue) & "%'"
        End If
        If strNewValue.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".NewValue like '%" & EscapeSqlValue(strNewValue) & "%'"
        End If
        If gudUpdateById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".UpdateById = '" & EscapeSqlValue(gudUpdateById) & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".AccountId = '" & EscapeSqlValue(gudAccountId) & "'"
        End If
        ' Name filters go through subqueries. The audit row is kept when its TimesheetId,
        ' UpdateById or AccountId belongs to any timesheet, employee or account whose name
        ' contains the text.
        If strTimesheet.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".TimesheetId in (Select TimesheetId from tblTimesheet where Name like '%" & EscapeSqlValue(strTimesheet) & "%')"
        End If
        ' The employee name is compared as first name, a space, then last name. So "Ann Lee"
        ' matches FirstName Ann with LastName Lee, and a fragment such as "n L" matches it too.
        If strUpdateBy.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".UpdateById in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" & EscapeSqlValue(strUpdateBy) & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & EscapeSqlValue(strAccount) & "%')"
        End If
        ' The WHERE keyword is added only when at least one filter produced a condition.
        strQuery += IIf(strWhere = "", "", " where") + strWhere
        ' Only the first table of the returned DataSet is used.
        dt = GetDataSet(strQuery).Tables(0)
        Return dt
    End Function

    ''' <summary>
    ''' Applies the same filters as GetTimesheetAuditDataTable but always selects every column with
    ''' no joins. It returns what the base Search gives for the query instead of a DataTable. A
    ''' filter change made in one method has to be repeated in the other for the two to stay in
    ''' step.
    ''' </summary>
    Public Function GetTimesheetAudits(Optional ByVal gudTimesheetAuditId As String = "",
                                     Optional ByVal gudTimesheetId As String = "",
                                     Optional ByVal dtUpdateDate As DateTime = #1/1/1900#,
                                     Optional ByVal strFieldName As String = "",
                                     Optional ByVal strOldValue As String = "",
                                     Optional ByVal strNewValue As String = "",
                                     Optional ByVal gudUpdateById As String = "",
                                     Optional ByVal gudAccountId As String = "",
                                     Optional ByVal strTimesheet As String = "",
                                     Optional ByVal strUpdateBy As String = "",
                                     Optional ByVal strAccount As String = "") As ArrayList
        Dim strQuery As String = " SELECT * FROM " & objBaseRecordObject.GetTableName
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""

        If gudTimesheetAuditId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".TimesheetAuditId = '" & EscapeSqlValue(gudTimesheetAuditId) & "'"
        End If
        If gudTimesheetId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".TimesheetId = '" & EscapeSqlValue(gudTimesheetId) & "'"
        End If
        If dtUpdateDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".UpdateDate = '" & Utilities.SqlDate(dtUpdateDate) & "'"
        End If
        If strFieldName.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".FieldName like '%" & EscapeSqlValue(strFieldName) & "%'"
        End If
        If strOldValue.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".OldValue like '%" & EscapeSqlValue(strOldValue) & "%'"
        End If
        If strNewValue.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".NewValue like '%" & EscapeSqlValue(strNewValue) & "%'"
        End If
        If gudUpdateById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".UpdateById = '" & EscapeSqlValue(gudUpdateById) & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".AccountId = '" & EscapeSqlValue(gudAccountId) & "'"
        End If
        If strTimesheet.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".TimesheetId in (Select TimesheetId from tblTimesheet where Name like '%" & EscapeSqlValue(strTimesheet) & "%')"
        End If
        If strUpdateBy.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".UpdateById in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" & EscapeSqlValue(strUpdateBy) & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & EscapeSqlValue(strAccount) & "%')"
        End If
        strQuery += IIf(strWhere = "", "", " where") + strWhere
        ' The finished SQL text is handed to the base class's Search.
        Return Search(strQuery)
    End Function

    ''' <summary>
    ''' Deletes by primary key. The key column name comes from the record object, and the id, a
    ''' string despite its int prefix, is quoted as a literal. Returns whatever ExecuteSQL reports.
    ''' </summary>
    Public Function DeleteTimesheetAudit(intTimesheetAuditId As String) As Boolean
        Dim strQuery As String
        strQuery = " Delete from " & objBaseRecordObject.GetTableName & " where " & objBaseRecordObject.GetPrimaryFieldName & " = '" & EscapeSqlValue(intTimesheetAuditId) & "'"
        Return ExecuteSQL(strQuery)
    End Function
End Class
