''' <summary>
''' Builds and runs filtered SELECT queries over the ProjectRoleEmployee table and returns either a
''' DataTable or an ArrayList. Both query methods take optional filters whose empty-string or
''' 1/1/1900 defaults mean no condition. Each filter that is set adds one condition joined with
''' "and": ids and dates are compared for equality, and names are matched by substring through IN
''' subqueries on the related tables. Text values pass through SqlText before being quoted, results
''' are sorted by CreationDate, and unless bWithOutDelete is False, rows carrying one fixed StatusId
''' are left out.
''' </summary>
Public Class ProjectRoleEmployees

    Inherits BaseTable


    ''' <summary>
    ''' Passes a blank ProjectRoleEmployee to BaseTable; that object's constructor sets the table
    ''' and key names.
    ''' </summary>
    Public Sub New()
        MyBase.New(New ProjectRoleEmployee)
	End Sub

	''' <summary>
	''' Doubles every single quote so a value can sit inside a quoted SQL literal; for example, it's
	''' becomes it''s, and the literal still ends at the intended closing quote.
	''' </summary>
	Private Shared Function SqlText(ByVal strValue As String) As String
		Return Replace(strValue, "'", "''")
	End Function

	''' <summary>
	''' Returns the first table of the query result. Unlike GetProjectRoleEmployees, it can select
	''' chosen columns and add join clauses, and it has no Selected filter. Its optional parameters
	''' also differ in order after strStatus, so positional calls must be checked against this list.
	''' </summary>
	Public Function GetProjectRoleEmployeeDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudProjectRoleEmployeeId As String = "", Optional ByVal gudProjectRoleId As String = "", Optional ByVal gudProjectId As String = "", Optional ByVal gudEmployeeId As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strProjectRole As String = "", Optional ByVal strEmployee As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable

		Dim dtbSearch As DataTable
		Dim strSQL As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""
        Dim strFieldName As String
        Dim strFieldJoin As String
        Dim nField As Integer

        ' Field names are written comma-separated, and FROM plus the table name is attached after
        ' the last one; for example, {"ProjectId","EmployeeId"} gives " SELECT ProjectId,
        ' EmployeeId FROM" followed by the table. Without strfield, all columns are selected.
        ' Names are used as given, without SqlText.
        If Not strfield Is Nothing Then
            nField = 0
            For Each strFieldName In strfield
                If nField = strfield.Count - 1 Then
                    strSQL = strSQL & strFieldName & " FROM " & objBaseRecordObject.GetTableName
                Else
                    strSQL = strSQL & strFieldName & ", "
                End If
                nField = nField + 1
            Next
        Else
            strSQL &= " * FROM " & objBaseRecordObject.GetTableName
        End If
        ' Each strJoin entry is appended as given, after one space, between FROM and WHERE, so
        ' each entry must be a complete join clause. The filters below qualify their columns with
        ' the table name, which keeps them unambiguous once other tables are joined.
        If Not strJoin Is Nothing Then
            For Each strFieldJoin In strJoin
                strSQL = strSQL & " " & strFieldJoin
            Next
        End If
        ' Each condition gets a leading " and " only when strWhere already holds one, so setting
        ' two filters produces one condition, then " and ", then the second.
        If gudProjectRoleEmployeeId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".ProjectRoleEmployeeId = '" & SqlText(gudProjectRoleEmployeeId) & "'"
        End If
        If gudProjectId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".ProjectId = '" & SqlText(gudProjectId) & "'"
        End If
        If gudProjectRoleId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".ProjectRoleId = '" & SqlText(gudProjectRoleId) & "'"
        End If
        If gudEmployeeId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".EmployeeId = '" & SqlText(gudEmployeeId) & "'"
        End If
        If gudStatusId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusId = '" & SqlText(gudStatusId) & "'"
        End If
        ' A date filter applies only when it differs from 1/1/1900, so that exact date cannot be
        ' searched for. The column must equal the value produced by Utilities.SqlDate.
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".CreatedById = '" & SqlText(gudCreatedById) & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".ModifyById = '" & SqlText(gudModifyById) & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".AccountId = '" & SqlText(gudAccountId) & "'"
        End If
		'item added bcz 3.0.28 Rev
		If strProjectRole.Length > 0 Then
			' Name filters use LIKE '%text%' to match any part of the name and keep rows whose id
			' is among the matches. Because SqlText only doubles quotes, a % or _ in the text
			' still acts as a LIKE wildcard.
			strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".ProjectRoleId" & " in " & "(Select ProjectRoleId from tblProjectRole where Name like '%" & SqlText(strProjectRole) & "%')"
		End If

		If strEmployee.Length > 0 Then
			' The text is matched against the first name, one space and the last name joined
			' together, so it can span the end of the first name and the start of the last name.
			strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".EmployeeId" & " in " & "(Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" & SqlText(strEmployee) & "%')"
		End If

		If strStatus.Length > 0 Then
			strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusId" & " in " & "(Select StatusId from tblStatus where Name like '%" & SqlText(strStatus) & "%')"
		End If

		If strAccount.Length > 0 Then
			strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".AccountId" & " in " & "(Select AccountId from tblAccount where Name like '%" & SqlText(strAccount) & "%')"
		End If
		'end of 3.0.28
        If bWithOutDelete Then
            ' Leaves out rows carrying this fixed StatusId. The condition is added last and
            ' combined with "and", so it narrows every other filter, including an explicit
            ' gudStatusId.
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusId " & " <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        ' strWhere already begins with a space, so " where" joins it cleanly. When no filter is
        ' set, the query has no WHERE clause at all.
        strSQL = strSQL & IIf(strWhere = "", "", " where") & strWhere
        'Update 1.2
        strSQL &= " ORDER BY " & strTableName & ".CreationDate "

        ' Only the first table of the returned DataSet is used.
        dtbSearch = GetDataSet(strSQL).Tables(0)
        Return dtbSearch


    End Function

	''' <summary>
	''' Applies the same filters as the DataTable version, plus bolSelected, always over all
	''' columns. The finished query goes to the base method Search, whose result is returned as the
	''' ArrayList.
	''' </summary>
	Public Function GetProjectRoleEmployees(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudProjectRoleEmployeeId As String = "", Optional ByVal gudProjectRoleId As String = "", Optional ByVal gudProjectId As String = "", Optional ByVal gudEmployeeId As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strProjectRole As String = "", Optional ByVal strEmployee As String = "", Optional ByVal strStatus As String = "", Optional ByVal bolSelected As Boolean = False, Optional ByVal strAccount As String = "") As ArrayList

        Dim strSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""

        If gudProjectRoleEmployeeId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".ProjectRoleEmployeeId = '" & SqlText(gudProjectRoleEmployeeId) & "'"
        End If
        If gudProjectRoleId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".ProjectRoleId = '" & SqlText(gudProjectRoleId) & "'"
        End If
        If gudProjectId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".ProjectId = '" & SqlText(gudProjectId) & "'"
        End If
        If gudEmployeeId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".EmployeeId = '" & SqlText(gudEmployeeId) & "'"
        End If
        If gudStatusId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusId = '" & SqlText(gudStatusId) & "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".CreatedById = '" & SqlText(gudCreatedById) & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".ModifyById = '" & SqlText(gudModifyById) & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".AccountId = '" & SqlText(gudAccountId) & "'"
        End If
        If strProjectRole.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".ProjectRoleId" & " in " & "(Select ProjectRoleId from tblProjectRole where Name like '%" & SqlText(strProjectRole) & "%')"
        End If
        If strEmployee.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".EmployeeId" & " in " & "(Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" & SqlText(strEmployee) & "%')"
        End If
        If strStatus.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusId" & " in " & "(Select StatusId from tblStatus where Name like '%" & SqlText(strStatus) & "%')"
        End If
        ' Only True adds a condition, Selected = 1; False means no filter, not a search for
        ' unselected rows.
        If bolSelected = True Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".Selected = " & 1
        End If
        If strAccount.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".AccountId" & " in " & "(Select AccountId from tblAccount where Name like '%" & SqlText(strAccount) & "%')"
        End If
        'Update 1.1
        If bWithOutDelete Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusId " & " <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        strSQL = strSQL & IIf(strWhere = "", "", " where") & strWhere
        'Update 1.2
        strSQL &= " ORDER BY " & strTableName & ".CreationDate "

        ' Ordering by CreationDate is ascending because no direction is given.
        GetProjectRoleEmployees = Search(strSQL)

    End Function

End Class
