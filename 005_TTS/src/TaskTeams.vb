''' <summary>
''' Queries the task team table with optional filters and returns the rows either as a DataTable or
''' as records from Search. A TaskTeam instance passed to BaseTable supplies the table name through
''' objBaseRecordObject.GetTableName. Both query methods build one WHERE text by appending a
''' condition for each filter that is set. An empty string or the date 1/1/1900 means that filter is
''' off. By default each method also excludes one fixed StatusId and sorts the rows newest
''' CreationDate first.
''' </summary>
Public Class TaskTeams
    Inherits BaseTable

    Sub New()
        ' The prototype record gives the base class the table name, and it is also what
        ' objBaseRecordObject refers to in the query builders.
        MyBase.New(New TTS.TaskTeam)

    End Sub

    ''' <summary>
    ''' Doubles each single quote so the value stays inside its quoted SQL literal; for example
    ''' O'Neil becomes O''Neil. Every string filter passes through this before it is concatenated.
    ''' </summary>
    Private Shared Function EscapeSqlValue(ByVal strValue As String) As String
        Return strValue.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Builds and runs a SELECT for the DataTable result. strfield lists the columns to return
    ''' (default all), and strJoin holds extra clauses placed after FROM. The other parameters are
    ''' ANDed filters.
    ''' </summary>
    Function GetTaskTeamDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudTaskTeamId As String = "", Optional ByVal gudTaskId As String = "", Optional ByVal gudEmployeeId As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900#, Optional ByVal dtCreationDate As DateTime = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As DateTime = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strTask As String = "", Optional ByVal strEmployee As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable

        Dim dtReturn As DataTable
        Dim strSQL As String
        strSQL = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""


        If strfield Is Nothing Then
            ' With no column list the query returns every column of the base table.
            strSQL = strSQL & " * FROM " & Me.objBaseRecordObject.GetTableName
        Else
            Dim i As Integer = 0
            For Each fieldName As String In strfield
                ' The FROM clause is attached after the last name, so the columns A and B produce
                ' "SELECT A, B FROM" followed by the table name.
                If i = strfield.Count - 1 Then
                    strSQL = strSQL & fieldName & " FROM " & Me.objBaseRecordObject.GetTableName
                Else
                    strSQL = strSQL & fieldName & ", "
                End If
                i = i + 1
            Next
        End If
        ' Join texts are added verbatim, each after a space, between FROM and WHERE, so each must
        ' be a complete join clause. They are not escaped.
        If strJoin IsNot Nothing Then
            For Each st As String In strJoin
                strSQL = strSQL & " " & st
            Next
        End If

        ' Each filter adds " and " only when strWhere already holds a condition. For example,
        ' setting TaskId X and EmployeeId Y gives " T.TaskId = 'X' and  T.EmployeeId = 'Y'", where
        ' T is the table name.
        If gudTaskTeamId.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere + " " + strTableName + ".TaskTeamId = '" + EscapeSqlValue(gudTaskTeamId) + "'"
        End If

        If gudTaskId.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere + " " + strTableName + ".TaskId = '" + EscapeSqlValue(gudTaskId) + "'"
        End If

        If gudEmployeeId.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere + " " + strTableName + ".EmployeeId = '" + EscapeSqlValue(gudEmployeeId) + "'"
        End If

        If gudStatusId.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere + " " + strTableName + ".StatusId = '" + EscapeSqlValue(gudStatusId) + "'"
        End If

        ' Dates are compared for exact equality against the text Utilities.SqlDate produces, so
        ' only rows stored with exactly that value match.
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere + " " + strTableName + ".StatusChangeDate = '" + Utilities.SqlDate(dtStatusChangeDate) + "'"
        End If

        If dtCreationDate <> #1/1/1900# Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere + " " + strTableName + ".CreationDate = '" + Utilities.SqlDate(dtCreationDate) + "'"
        End If

        If gudCreatedById.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere + " " + strTableName + ".CreatedById = '" + EscapeSqlValue(gudCreatedById) + "'"
        End If

        If dtModificationDate <> #1/1/1900# Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere + " " + strTableName + ".ModificationDate = '" + Utilities.SqlDate(dtModificationDate) + "'"
        End If

        If gudModifyById.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere + " " + strTableName + ".ModifyById = '" + EscapeSqlValue(gudModifyById) + "'"
        End If

        If gudAccountId.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere + " " + strTableName + ".AccountId = '" + EscapeSqlValue(gudAccountId) + "'"
        End If
        ' The name filters below match a substring through LIKE '%text%' in a subquery on the
        ' related table. For example, "dev" matches any task whose Name contains "dev".
        If strTask.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere + " " + strTableName + ".TaskId in (Select TaskId from tblTask where Name like '%" + EscapeSqlValue(strTask) + "%')"
        End If
        If strEmployee.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            ' The employee filter matches against FirstName, a space and LastName joined together,
            ' so a search across both names such as "Ann Lee" can match.
            strWhere = strWhere + " " + strTableName + ".EmployeeId in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" + EscapeSqlValue(strEmployee) + "%')"
        End If
        If strStatus.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere + " " + strTableName + ".StatusId in (Select StatusId from tblStatus where Name like '%" + EscapeSqlValue(strStatus) + "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere + " " + strTableName + ".AccountId in (Select AccountId from tblAccount where Name like '%" + EscapeSqlValue(strAccount) + "%')"
        End If

        ' This is on by default and drops rows with one fixed StatusId. Pass False to include
        ' them.
        If bWithOutDelete = True Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere + " " + strTableName + ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        ' " where" is added only if at least one condition was built. Each condition already
        ' starts with a space, which separates it from the keyword.
        strSQL = strSQL + IIf(strWhere = "", "", " where") + strWhere

        strSQL = strSQL + " ORDER BY " + strTableName + ".CreationDate  DESC"

        ' Only the first table of the returned DataSet is used.
        dtReturn = TTS.BaseTable.GetDataSet(strSQL).Tables(0)
        Return dtReturn

    End Function

    ''' <summary>
    ''' Applies the same filters as GetTaskTeamDataTable and always selects every column. It adds a
    ''' project filter, and Search turns the query into its result list.
    ''' </summary>
    Function GetTaskTeams(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudTaskTeamId As String = "", Optional ByVal gudTaskId As String = "", Optional ByVal gudEmployeeId As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900#, Optional ByVal dtCreationDate As DateTime = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As DateTime = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strTask As String = "", Optional ByVal strEmployee As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal gudProjectId As String = "") As ArrayList
        ' There is no column list or join here, so the filters below can only refer to this
        ' table's columns or to subqueries.
        Dim strSQL As String = " SELECT * FROM " & Me.objBaseRecordObject.GetTableName
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""

        If gudTaskTeamId.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere + " " + strTableName + ".TaskTeamId = '" + EscapeSqlValue(gudTaskTeamId) + "'"
        End If

        If gudTaskId.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere + " " + strTableName + ".TaskId = '" + EscapeSqlValue(gudTaskId) + "'"
        End If

        If gudEmployeeId.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere + " " + strTableName + ".EmployeeId = '" + EscapeSqlValue(gudEmployeeId) + "'"
        End If

        If gudStatusId.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere + " " + strTableName + ".StatusId = '" + EscapeSqlValue(gudStatusId) + "'"
        End If

        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere + " " + strTableName + ".StatusChangeDate = '" + Utilities.SqlDate(dtStatusChangeDate) + "'"
        End If

        If dtCreationDate <> #1/1/1900# Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere + " " + strTableName + ".CreationDate = '" + Utilities.SqlDate(dtCreationDate) + "'"
        End If

        If gudCreatedById.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere + " " + strTableName + ".CreatedById = '" + EscapeSqlValue(gudCreatedById) + "'"
        End If

        If dtModificationDate <> #1/1/1900# Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere + " " + strTableName + ".ModificationDate = '" + Utilities.SqlDate(dtModificationDate) + "'"
        End If

        If gudModifyById.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere + " " + strTableName + ".ModifyById = '" + EscapeSqlValue(gudModifyById) + "'"
        End If

        If gudAccountId.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere + " " + strTableName + ".AccountId = '" + EscapeSqlValue(gudAccountId) + "'"
        End If
        If strTask.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere + " " + strTableName + ".TaskId in (Select TaskId from tblTask where Name like '%" + EscapeSqlValue(strTask) + "%')"
        End If
        If strEmployee.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere + " " + strTableName + ".EmployeeId in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" + EscapeSqlValue(strEmployee) + "%')"
        End If
        If strStatus.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere + " " + strTableName + ".StatusId in (Select StatusId from tblStatus where Name like '%" + EscapeSqlValue(strStatus) + "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere + " " + strTableName + ".AccountId in (Select AccountId from tblAccount where Name like '%" + EscapeSqlValue(strAccount) + "%')"
        End If
        ' Keeps only team rows whose task belongs to the given project and has one fixed task
        ' StatusId. A project with no such tasks therefore yields no rows.
        If gudProjectId.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere + " " + strTableName + ". TaskId in ( Select TaskId from tbltask where projectId= '" + EscapeSqlValue(gudProjectId) + "' and StatusId ='ac0122d5-3eb2-4d37-adc4-ec6210805968')"
        End If

        ' This is the same default exclusion of one fixed StatusId as in GetTaskTeamDataTable.
        If bWithOutDelete = True Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere + " " + strTableName + ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        strSQL = strSQL + IIf(strWhere = "", "", " where") + strWhere

        ' Newest CreationDate first, the same order as the DataTable query.
        strSQL = strSQL + " ORDER BY " + strTableName + ".CreationDate  DESC"

        ' The complete SQL text is handed to Search, which the base class provides, and the list
        ' it returns is passed back unchanged.
        Return (Search(strSQL))
    End Function

End Class
