''' <summary>
''' Builds and runs filtered SELECT statements over one table, whose name is read from the base
''' class's objBaseRecordObject. Both query methods share the same filter logic. Each non-empty
''' string argument, and each date argument not equal to 1/1/1900, adds one condition to a WHERE
''' clause joined by "and". By default a condition excluding one fixed StatusId is added last.
''' GetProjectRoleDataTable also lets the caller choose columns and append join clauses, and returns
''' the first table from GetDataSet. GetProjectRoles always selects every column, passes its SQL to
''' Search and returns the resulting ArrayList.
''' </summary>
Public Class ProjectRoles
    Inherits BaseTable

    ''' <summary>
    ''' Passes a new ProjectRole to the BaseTable constructor; the query methods then rely on the
    ''' base's objBaseRecordObject for the table name.
    ''' </summary>
    Public Sub New()
        MyBase.New(New ProjectRole)
    End Sub

    ''' <summary>
    ''' Returns the matching rows as a DataTable. Every filter defaults to "off": empty strings and
    ''' the 1/1/1900 date add no condition. Because 1/1/1900 is the off value, a caller cannot
    ''' filter for that exact date.
    ''' </summary>
    Public Function GetProjectRoleDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudProjectRoleId As String = "", Optional ByVal strName As String = "", Optional ByVal strLDAPRole As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900#, Optional ByVal dtCreationDate As DateTime = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As DateTime = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable

        Dim Sql As String
        Dim TableName As String
        Dim SubSQL As String
        Dim x As Integer
        Dim strFields As String
        Dim strJoins As String

        Sql = " SELECT "
        ' Every condition is prefixed with this table name, so filters stay unambiguous when
        ' strJoin brings in other tables with the same column names.
        TableName = objBaseRecordObject.GetTableName
        SubSQL = ""
        ' With no column list the query selects every column; otherwise the given names are joined
        ' with ", ". For example, {"Name", "LDAPRole"} gives " SELECT Name, LDAPRole FROM
        ' <table>".
        If strfield Is Nothing Then
            Sql = Sql & " * FROM " & objBaseRecordObject.GetTableName
        Else
            x = 0
            For Each strFields In strfield
                ' FROM is appended only after the last element, which is detected by comparing the
                ' running index with Count - 1.
                If x = strfield.Count - 1 Then
                    Sql = Sql & strFields & " FROM " & objBaseRecordObject.GetTableName
                Else
                    Sql = Sql & strFields & ", "
                End If
                x = x + 1
            Next
        End If
        ' Join clauses are appended verbatim after FROM and before WHERE, each preceded by a
        ' space, so each must be a complete clause including its ON condition.
        If Not strJoin Is Nothing Then
            For Each strJoins In strJoin
                Sql = Sql & " " & strJoins
            Next
        End If
        If gudProjectRoleId.Length > 0 Then
            ' Adds " and " only when a condition already exists, so the first condition has no
            ' leading connector. The same pattern repeats for every filter below.
            SubSQL = SubSQL + IIf(SubSQL = "", "", " and ")
            SubSQL = SubSQL & " " & TableName & ".ProjectRoleId = '" & Replace(gudProjectRoleId, "'", "''") & "'"
        End If
        If strName.Length > 0 Then
            SubSQL = SubSQL + IIf(SubSQL = "", "", " and ")
            ' Name and LDAPRole are substring matches, wrapped in % wildcards. Single quotes are
            ' doubled so the value stays inside the quoted literal; the id filters instead use
            ' exact equality.
            SubSQL = SubSQL & " " & TableName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If
        If strLDAPRole.Length > 0 Then
            SubSQL = SubSQL + IIf(SubSQL = "", "", " and ")
            SubSQL = SubSQL & " " & TableName & ".LDAPRole like '%" & Replace(strLDAPRole, "'", "''") & "%'"
        End If
        If gudStatusId.Length > 0 Then
            SubSQL = SubSQL + IIf(SubSQL = "", "", " and ")
            SubSQL = SubSQL & " " & TableName & ".StatusId = '" & Replace(gudStatusId, "'", "''") & "'"
        End If
        ' Date filters are exact equality against the text from Utilities.SqlDate, so a match
        ' depends on that format and on the stored time part.
        If Not dtStatusChangeDate = #1/1/1900# Then
            SubSQL = SubSQL + IIf(SubSQL = "", "", " and ")
            SubSQL = SubSQL & " " & TableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If Not dtCreationDate = #1/1/1900# Then
            SubSQL = SubSQL + IIf(SubSQL = "", "", " and ")
            SubSQL = SubSQL & " " & TableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            SubSQL = SubSQL + IIf(SubSQL = "", "", " and ")
            SubSQL = SubSQL & " " & TableName & ".CreatedById = '" & Replace(gudCreatedById, "'", "''") & "'"
        End If
        If Not dtModificationDate = #1/1/1900# Then
            SubSQL = SubSQL + IIf(SubSQL = "", "", " and ")
            SubSQL = SubSQL & " " & TableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            SubSQL = SubSQL + IIf(SubSQL = "", "", " and ")
            SubSQL = SubSQL & " " & TableName & ".ModifyById = '" & Replace(gudModifyById, "'", "''") & "'"
        End If
        If gudAccountId.Length > 0 Then
            SubSQL = SubSQL + IIf(SubSQL = "", "", " and ")
            SubSQL = SubSQL & " " & TableName & ".AccountId = '" & Replace(gudAccountId, "'", "''") & "'"
        End If
        If strStatus.Length > 0 Then
            SubSQL = SubSQL + IIf(SubSQL = "", "", " and ")
            ' Filters by status name rather than id: any tblStatus row whose Name contains the
            ' text contributes its StatusId to the IN list. The account filter below works the
            ' same way against tblAccount.
            SubSQL = SubSQL & " " & TableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & Replace(strStatus, "'", "''") & "%')"
        End If
        If strAccount.Length > 0 Then
            SubSQL = SubSQL + IIf(SubSQL = "", "", " and ")
            SubSQL = SubSQL & " " & TableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & Replace(strAccount, "'", "''") & "%')"
        End If
        ' On by default, this appends a condition excluding rows with one fixed StatusId. Passing
        ' False is the only way to include those rows.
        If bWithOutDelete Then
            SubSQL = SubSQL + IIf(SubSQL = "", "", " and ")
            SubSQL = SubSQL & " " & TableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        ' " where" is added only if at least one condition exists. Each condition starts with a
        ' space, so with strName = "ab" and the default exclusion the clause reads " where
        ' <table>.Name like '%ab%' and <table>.StatusId <> '...'".
        Sql = Sql + IIf(SubSQL = "", "", " where") + SubSQL

        ' Results always come back in CreationDate order, ascending by SQL default, regardless of
        ' which filters were applied.
        Sql = Sql & " ORDER BY " & TableName & ".CreationDate "

        Dim dtSearchResult As DataTable
        ' Only the first table of the returned DataSet is used.
        dtSearchResult = GetDataSet(Sql).Tables(0)

        Return dtSearchResult
    End Function

    ''' <summary>
    ''' Applies the same filters as GetProjectRoleDataTable but has no column or join options, and
    ''' returns whatever Search produces for the SQL instead of a DataTable.
    ''' </summary>
    Public Function GetProjectRoles(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudProjectRoleId As String = "", Optional ByVal strName As String = "", Optional ByVal strLDAPRole As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900#, Optional ByVal dtCreationDate As DateTime = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As DateTime = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "") As ArrayList

        Dim Sql As String
        Dim TableName As String
        Dim SubSQL As String

        ' Always selects every column from the single table; the filter conditions below still
        ' qualify columns with the table name.
        Sql = " SELECT * FROM " & objBaseRecordObject.GetTableName
        TableName = objBaseRecordObject.GetTableName
        SubSQL = ""
        If gudProjectRoleId.Length > 0 Then
            SubSQL = SubSQL + IIf(SubSQL = "", "", " and ")
            SubSQL = SubSQL & " " & TableName & ".ProjectRoleId = '" & Replace(gudProjectRoleId, "'", "''") & "'"
        End If
        If strName.Length > 0 Then
            SubSQL = SubSQL + IIf(SubSQL = "", "", " and ")
            SubSQL = SubSQL & " " & TableName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If
        If strLDAPRole.Length > 0 Then
            SubSQL = SubSQL + IIf(SubSQL = "", "", " and ")
            SubSQL = SubSQL & " " & TableName & ".LDAPRole like '%" & Replace(strLDAPRole, "'", "''") & "%'"
        End If
        If gudStatusId.Length > 0 Then
            SubSQL = SubSQL + IIf(SubSQL = "", "", " and ")
            SubSQL = SubSQL & " " & TableName & ".StatusId = '" & Replace(gudStatusId, "'", "''") & "'"
        End If
        If Not dtStatusChangeDate = #1/1/1900# Then
            SubSQL = SubSQL + IIf(SubSQL = "", "", " and ")
            SubSQL = SubSQL & " " & TableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If Not dtCreationDate = #1/1/1900# Then
            SubSQL = SubSQL + IIf(SubSQL = "", "", " and ")
            SubSQL = SubSQL & " " & TableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            SubSQL = SubSQL + IIf(SubSQL = "", "", " and ")
            SubSQL = SubSQL & " " & TableName & ".CreatedById = '" & Replace(gudCreatedById, "'", "''") & "'"
        End If
        If Not dtModificationDate = #1/1/1900# Then
            SubSQL = SubSQL + IIf(SubSQL = "", "", " and ")
            SubSQL = SubSQL & " " & TableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            SubSQL = SubSQL + IIf(SubSQL = "", "", " and ")
            SubSQL = SubSQL & " " & TableName & ".ModifyById = '" & Replace(gudModifyById, "'", "''") & "'"
        End If
        If gudAccountId.Length > 0 Then
            SubSQL = SubSQL + IIf(SubSQL = "", "", " and ")
            SubSQL = SubSQL & " " & TableName & ".AccountId = '" & Replace(gudAccountId, "'", "''") & "'"
        End If
        If strStatus.Length > 0 Then
            SubSQL = SubSQL + IIf(SubSQL = "", "", " and ")
            SubSQL = SubSQL & " " & TableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & Replace(strStatus, "'", "''") & "%')"
        End If
        If strAccount.Length > 0 Then
            SubSQL = SubSQL + IIf(SubSQL = "", "", " and ")
            SubSQL = SubSQL & " " & TableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & Replace(strAccount, "'", "''") & "%')"
        End If
        ' The same fixed-StatusId exclusion as in GetProjectRoleDataTable; keep both copies in
        ' step if the filters change.
        If bWithOutDelete Then
            SubSQL = SubSQL + IIf(SubSQL = "", "", " and ")
            SubSQL = SubSQL & " " & TableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        ' With no filters and bWithOutDelete False, no WHERE clause is added and every row is
        ' returned.
        Sql = Sql + IIf(SubSQL = "", "", " where") + SubSQL

        Sql = Sql & " ORDER BY " & TableName & ".CreationDate "

        Return Search(Sql)
    End Function

End Class
