' Builds filtered SELECT queries over the project-employee-rate table and returns the rows either
' as a DataTable or as a list of records. Both query methods build the same WHERE clause from
' optional arguments. Each non-empty string and each date other than #1/1/1900# adds one
' condition, joined by AND, and unset arguments add nothing. Only the DataTable method also takes
' a custom column list and raw join text; the list method always selects every column. The table
' name comes from objBaseRecordObject, and the queries are run by the inherited GetDataSet and
' Search.
Imports TTSL
Public Class ProjectEmployeeRates
	Inherits BaseTable
	''' <summary>
	''' Passes BaseTable a new, empty ProjectEmployeeRate; both query methods read the table name
	''' through objBaseRecordObject.GetTableName instead of a literal.
	''' </summary>
	Public Sub New()
		MyBase.New(New ProjectEmployeeRate)
	End Sub
	''' <summary>
	''' Get the project employee rate table
	''' </summary>
	Public Function GetProjectEmployeeRateDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudProjectEmployeeRateId As String = "" _
	  , Optional ByVal gudWorkTypeId As String = "" _
	  , Optional ByVal gudProjectId As String = "" _
	  , Optional ByVal gudStatusId As String = "" _
	  , Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900# _
	  , Optional ByVal dtCreationDate As DateTime = #1/1/1900# _
	  , Optional ByVal gudCreatedById As String = "" _
	  , Optional ByVal dtModificationDate As DateTime = #1/1/1900# _
	  , Optional ByVal gudModifyById As String = "" _
	  , Optional ByVal gudAccountId As String = "" _
	  , Optional ByVal strWorkType As String = "" _
	  , Optional ByVal strProject As String = "" _
	  , Optional ByVal strStatus As String = "" _
	  , Optional ByVal strAccount As String = "" _
	  , Optional ByVal strfield() As String = Nothing _
	  , Optional ByVal strJoin() As String = Nothing) As DataTable
		' String filters apply only when non-empty, and date filters only when they differ from
		' #1/1/1900#, so rows stored with exactly that date cannot be selected by date. The four
		' name filters match on the related table's name through an IN subquery instead of on an
		' id.
		Dim cnnHR As DataTable
		Dim strSQL As String = " SELECT "
		Dim strTable As String = objBaseRecordObject.GetTableName
		Dim strWhere As String = ""
		Dim intI As Integer

		' With no strfield every column is selected; otherwise the names are joined by commas and
		' FROM follows the last one, e.g. {"A","B"} gives " SELECT A, B FROM " plus the table
		' name.
		If strfield Is Nothing Then
			strSQL = strSQL & " * FROM " & objBaseRecordObject.GetTableName
		Else
			intI = 0
			For Each StrF As String In strfield

				' Count - 1 marks the final element, the only one followed by FROM instead of a
				' comma.
				If intI = strfield.Count - 1 Then
					strSQL = strSQL & StrF & " FROM " & objBaseRecordObject.GetTableName
				Else
					strSQL = strSQL & StrF & ", "
				End If
				intI = intI + 1

			Next
		End If

		' Join fragments are appended verbatim, each after a space, between the FROM table and the
		' WHERE clause, so each must be complete JOIN text; strfield columns may then name joined
		' tables.
		If strJoin Is Nothing = False Then
			For Each StrF As String In strJoin

				strSQL = strSQL & " " & StrF
			Next
		End If

		' Each condition is qualified with the table name so it stays unambiguous once joins are
		' added. IIf inserts " and " only when a condition already exists, and single quotes in
		' the value are doubled so the value stays inside the SQL literal.
		If gudProjectEmployeeRateId.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ProjectEmployeeRateId = '" & gudProjectEmployeeRateId.Replace("'", "''") & "'"
		End If
		If gudWorkTypeId.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".WorkTypeId = '" & gudWorkTypeId.Replace("'", "''") & "'"
		End If
		If gudProjectId.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ProjectId = '" & gudProjectId.Replace("'", "''") & "'"
		End If
		If gudStatusId.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".StatusId = '" & gudStatusId.Replace("'", "''") & "'"
		End If
		' Dates go through Utilities.SqlDate and are quoted; the test is exact equality, not a
		' range.
		If dtStatusChangeDate <> #1/1/1900# Then
			strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
		End If
		If dtCreationDate <> #1/1/1900# Then
			strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
		End If
		If gudCreatedById.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".CreatedById = '" & gudCreatedById.Replace("'", "''") & "'"
		End If
		If dtModificationDate <> #1/1/1900# Then
			strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
		End If
		If gudModifyById.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ModifyById = '" & gudModifyById.Replace("'", "''") & "'"
		End If
		If gudAccountId.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".AccountId = '" & gudAccountId.Replace("'", "''") & "'"
		End If
		If strWorkType.Length > 0 Then
			' Substring match: strWorkType "Dev" yields WorkTypeId in (Select WorkTypeId from
			' tblWorkType where Name like '%Dev%'), so every work type whose name contains Dev
			' qualifies.
			strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".WorkTypeId in (Select WorkTypeId from tblWorkType where Name like '%" & strWorkType.Replace("'", "''") & "%')"
		End If
		If strProject.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ProjectId in (Select ProjectId from tblProject where ProjectName like '%" & strProject.Replace("'", "''") & "%')"
		End If
		If strStatus.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".StatusId in (Select StatusId from tblStatus where Name like '%" & strStatus.Replace("'", "''") & "%')"
		End If
		If strAccount.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".AccountId in (Select AccountId from tblAccount where Name like '%" & strAccount.Replace("'", "''") & "%')"
		End If
		' When bWithOutDelete is True, which is the default, rows that carry the fixed StatusId
		' below are left out; pass False to include them. For example, gudProjectId "abc" alone
		' gives " T.ProjectId = 'abc' and  T.StatusId  <> " followed by that id, where T is the
		' table name.
		If bWithOutDelete = True Then
			strWhere += IIf(strWhere = "", "", " and ")
			strWhere = strWhere & " " & strTable & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
		End If
		' WHERE is added only when some condition exists, and strWhere already starts with a
		' space, so " where" needs none after it. Rows always come back ordered by CreationDate
		' ascending.
		strSQL += IIf(strWhere = "", "", " where") & strWhere
		strSQL = strSQL & " ORDER BY " & strTable & ".CreationDate "



		' Only the first table of the DataSet returned by GetDataSet is kept.
		cnnHR = GetDataSet(strSQL).Tables(0)

		GetProjectEmployeeRateDataTable = cnnHR

	End Function
	Public Function GetProjectEmployeeRates(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudProjectEmployeeRateId As String = "" _
	  , Optional ByVal gudWorkTypeId As String = "" _
	  , Optional ByVal gudProjectId As String = "" _
	  , Optional ByVal gudStatusId As String = "" _
	  , Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900# _
	  , Optional ByVal dtCreationDate As DateTime = #1/1/1900# _
	  , Optional ByVal gudCreatedById As String = "" _
	  , Optional ByVal dtModificationDate As DateTime = #1/1/1900# _
	  , Optional ByVal gudModifyById As String = "" _
	  , Optional ByVal gudAccountId As String = "" _
	  , Optional ByVal strWorkType As String = "" _
	  , Optional ByVal strProject As String = "" _
	  , Optional ByVal strStatus As String = "" _
	  , Optional ByVal strAccount As String = "") As ArrayList

		' Uses the same filter logic as GetProjectEmployeeRateDataTable but has no column list or
		' joins. Every column is selected, and the inherited Search returns the result as an
		' ArrayList instead of a DataTable. A change to one filter must be copied into the other
		' method to keep their results consistent.
		Dim strSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName
		Dim strTable As String = objBaseRecordObject.GetTableName
		Dim strWhere As String = ""
		If gudProjectEmployeeRateId.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ProjectEmployeeRateId = '" & gudProjectEmployeeRateId.Replace("'", "''") & "'"
		End If
		If gudWorkTypeId.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".WorkTypeId = '" & gudWorkTypeId.Replace("'", "''") & "'"
		End If
		If gudProjectId.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ProjectId = '" & gudProjectId.Replace("'", "''") & "'"
		End If
		If gudStatusId.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".StatusId = '" & gudStatusId.Replace("'", "''") & "'"
		End If
		If dtStatusChangeDate <> #1/1/1900# Then
			strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
		End If
		If dtCreationDate <> #1/1/1900# Then
			strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
		End If
		If gudCreatedById.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".CreatedById = '" & gudCreatedById.Replace("'", "''") & "'"
		End If
		If dtModificationDate <> #1/1/1900# Then
			strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
		End If
		If gudModifyById.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ModifyById = '" & gudModifyById.Replace("'", "''") & "'"
		End If
		If gudAccountId.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".AccountId = '" & gudAccountId.Replace("'", "''") & "'"
		End If
		If strWorkType.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".WorkTypeId in (Select WorkTypeId from tblWorkType where Name like '%" & strWorkType.Replace("'", "''") & "%')"
		End If
		If strProject.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ProjectId in (Select ProjectId from tblProject where ProjectName like '%" & strProject.Replace("'", "''") & "%')"
		End If
		If strStatus.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".StatusId in (Select StatusId from tblStatus where Name like '%" & strStatus.Replace("'", "''") & "%')"
		End If
		If strAccount.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".AccountId in (Select AccountId from tblAccount where Name like '%" & strAccount.Replace("'", "''") & "%')"
		End If
		If bWithOutDelete = True Then
			strWhere += IIf(strWhere = "", "", " and ")
			strWhere = strWhere & " " & strTable & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
		End If
		strSQL += IIf(strWhere = "", "", " where") & strWhere
		strSQL = strSQL & " ORDER BY " & strTable & ".CreationDate "


		' Search receives the complete SQL text, already ordered by CreationDate.
		GetProjectEmployeeRates = Search(strSQL)
	End Function

End Class
