' Builds SQL SELECT statements against the employee billing rate history table from optional
' filter arguments, and runs them through inherited helpers. A filter left at its default (an
' empty string, a zero decimal or the 1/1/1900 date) adds nothing. Any other filter adds an
' equality or subquery condition, and the conditions are joined with "and".
' GetEmployeeBillingRateHistoryDataTable can also choose columns and add join clauses, and it
' returns a DataTable. GetEmployeeBillingRateHistorys selects all columns, adds a date-in-range
' filter and returns the ArrayList from Search. Both order by CreationDate and, by default, leave
' out rows with one fixed StatusId.
Imports TTS
Imports System.Data.SQLClient

#If ASSERTDEBUG Then
Imports System.Diagnostics.Debug
#End If

Namespace Global.TTS
Public Class EmployeeBillingRateHistorys
	Inherits BaseTable

	''' <summary>
	''' Sets up the table over EmployeeBillingRateHistory records by giving BaseTable a fresh
	''' instance of that record type.
	''' </summary>
	Public Sub New()
		MyBase.New(New EmployeeBillingRateHistory)

    End Sub

	''' <summary>
	''' Doubles each single quote so a value can sit inside a '...' SQL literal, so O'Neil becomes
	''' O''Neil, and Nothing is passed back unchanged. Percent signs and underscores are left as
	''' they are, so in the LIKE filters they still act as wildcards.
	''' </summary>
	Private Shared Function EscapeSql(ByVal strValue As String) As String
		If strValue Is Nothing Then Return strValue
		Return strValue.Replace("'", "''")
	End Function

#Region "DataIdent"
	''' <summary>
	''' Every string filter is read with .Length, so callers must pass an empty string rather than
	''' Nothing to skip it. No filter can select the 1/1/1900 date or a zero or negative rate,
	''' because those values mean that no filter is applied.
	''' </summary>
	Public Function GetEmployeeBillingRateHistoryDataTable( _
				Optional bWithOutDelete as Boolean = True, _
				Optional gudEmployeeBillingRateHistoryId As String = "", _
				Optional dcBillingRate As Decimal = 0.0, _
				Optional dcEmployeeRate As Decimal = 0.0, _
				Optional dtStartDate As DateTime = #1/1/1900#, _
				Optional dtEnadDate As DateTime = #1/1/1900#, _
				Optional gudStatusId As String = "", _
				Optional dtStatusChangeDate As DateTime = #1/1/1900#, _
				Optional dtCreationDate As DateTime = #1/1/1900#, _
				Optional gudCreatedById As String = "", _
				Optional dtModificationDate As DateTime = #1/1/1900#, _
				Optional gudModifyById As String = "", _
				Optional gudAccountId As String = "", _
				Optional strStatus As String = "", _
				Optional strAccount As String = "", _
				Optional ByVal strfield As String() = Nothing, _
				Optional ByVal strJoin As String() = Nothing, _
				Optional gudEmployeeId As String = "") As DataTable
		Dim	strSql as String = " SELECT "
		' sName qualifies each column, so the conditions stay unambiguous when strJoin brings in
		' other tables.
		Dim sName as string = objBaseRecordObject.GetTableName()
		Dim	strSearch as String = ""

		Dim fi As Integer 'first interator
		Dim vi As String 'value interator
		Dim ji As String 'join iterator
		' With strfield, the names are joined by ", " and FROM follows the last one, so {"A","B"}
		' gives " SELECT A, B FROM" plus the table name. fi counts positions to find that last
		' entry.
		If strfield Is Nothing Then
			strSql = strSql & " * FROM " & objBaseRecordObject.GetTableName()
		Else
			fi = 0
			For Each vi in strfield
				If fi = strfield.Count() - 1 Then
					strSql = strSql & vi  & " FROM " & objBaseRecordObject.GetTableName()
				Else
					strSql = strSql & vi  & ", "
				End If
				fi = fi + 1
			Next
		End If

		' Join clauses are appended verbatim after FROM and before WHERE, each after a space, so
		' each entry must be a complete join clause with its own ON condition.
		If Not strJoin Is Nothing Then
			For Each ji in strJoin
				strSql = strSql & " " & ji
			Next
		End If

		' Each condition starts with a space and, after the first one, with " and ", so the final
		' " where" prefix needs no trailing space. With employee id E1 and the default status
		' filter, the tail reads " where  tbl.EmployeeId = 'E1' and  tbl.StatusId  <> '...'".
		If gudEmployeeId.Length > 0 then
			strSearch = strSearch & IIf( strSearch = "", "", " and ") & " " & sname & ".EmployeeId = '" & EscapeSql(gudEmployeeId) & "'"
		End If

		If gudEmployeeBillingRateHistoryId.Length > 0 then
			strSearch = strSearch & IIf( strSearch = "", "", " and ") & " " & sname & ".EmployeeBillingRateHistoryId = '" & EscapeSql(gudEmployeeBillingRateHistoryId) & "'"
		End If

		' Rates go in unquoted through Utilities.SqlNumber, and the > 0 test makes both zero and
		' negative values skip the filter.
		If dcBillingRate > 0 then
			strSearch = strSearch & IIf( strSearch = "", "", " and ") & " " & sname & ".BillingRate = " & Utilities.SqlNumber(dcBillingRate) & ""
		End If

		If dcEmployeeRate > 0 then
			strSearch = strSearch & IIf( strSearch = "", "", " and ") & " " & sname & ".EmployeeRate = " & Utilities.SqlNumber(dcEmployeeRate) & ""
		End If

		' Dates are written as quoted ISO 8601 text in the invariant culture.
		If dtStartDate <> #1/1/1900# then
			strSearch = strSearch & IIf( strSearch = "", "", " and ") & " " & sname & ".StartDate = '" & Utilities.SqlDate(dtStartDate) & "'"
		End If

		If dtEnadDate <> #1/1/1900# then
			strSearch = strSearch & IIf( strSearch = "", "", " and ") & " " & sname & ".EnadDate = '" & Utilities.SqlDate(dtEnadDate) & "'"
		End If

		If gudStatusId.Length > 0 then
			strSearch = strSearch & IIf( strSearch = "", "", " and ") & " " & sname & ".StatusId = '" & EscapeSql(gudStatusId) & "'"
		End If

		If dtStatusChangeDate <> #1/1/1900# then
			strSearch = strSearch & IIf( strSearch = "", "", " and ") & " " & sname & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
		End If

		If dtCreationDate <> #1/1/1900# then
			strSearch = strSearch & IIf( strSearch = "", "", " and ") & " " & sname & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
		End If

		If gudCreatedById.Length > 0 then
			strSearch = strSearch & IIf( strSearch = "", "", " and ") & " " & sname & ".CreatedById = '" & EscapeSql(gudCreatedById) & "'"
		End If

		If dtModificationDate <> #1/1/1900# then
			strSearch = strSearch & IIf( strSearch = "", "", " and ") & " " & sname & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
		End If

		If gudModifyById.Length > 0 then
			strSearch = strSearch & IIf( strSearch = "", "", " and ") & " " & sname & ".ModifyById = '" & EscapeSql(gudModifyById) & "'"
		End If

		If gudAccountId.Length > 0 then
			strSearch = strSearch & IIf( strSearch = "", "", " and ") & " " & sname & ".AccountId = '" & EscapeSql(gudAccountId) & "'"
		End If

		' Matches by name rather than by id: any status whose Name contains strStatus, through a
		' subquery on tblStatus. strAccount below does the same on tblAccount.
		If strStatus.Length > 0 then
			strSearch = strSearch & IIf( strSearch = "", "", " and ") & " " & sname & ".StatusId in (Select StatusId from tblStatus where Name like '%" & EscapeSql(strStatus) & "%')"
		End If

		If strAccount.Length > 0 then
			strSearch = strSearch & IIf( strSearch = "", "", " and ") & " " & sname & ".AccountId in (Select AccountId from tblAccount where Name like '%" & EscapeSql(strAccount) & "%')"
		End If

		' This filter is on by default, so callers must pass False to see rows that carry this
		' StatusId.
		If bWithOutDelete = True then
			strSearch = strSearch & IIf( strSearch = "", "", " and ") & " "
			strSearch = strSearch & sname & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
		End If

		' When there are no conditions at all, no WHERE is written and every row of the table
		' comes back.
		strSql = strSql & IIf( strSearch = "", "", " where") & strSearch

		strSql = strSql & " ORDER BY " & sname & "." & "CreationDate "
	    Dim dt As DataTable
        ' Only the first table of the returned DataSet is used.
        dt = GetDataSet(strSql).Tables(0)
    Return (dt)
    End Function

	''' <summary>
	''' Takes the same filters as the DataTable variant, without column choice or joins, and adds
	''' dtBetweenDate.
	''' </summary>
	Public Function GetEmployeeBillingRateHistorys( _
				Optional bWithOutDelete as Boolean = True, _
				Optional gudEmployeeBillingRateHistoryId As String = "", _
				Optional dcBillingRate As Decimal = 0.0, _
				Optional dcEmployeeRate As Decimal = 0.0, _
				Optional dtStartDate As DateTime = #1/1/1900#, _
				Optional dtEnadDate As DateTime = #1/1/1900#, _
				Optional gudStatusId As String = "", _
				Optional dtStatusChangeDate As DateTime = #1/1/1900#, _
				Optional dtCreationDate As DateTime = #1/1/1900#, _
				Optional gudCreatedById As String = "", _
				Optional dtModificationDate As DateTime = #1/1/1900#, _
				Optional gudModifyById As String = "", _
				Optional gudAccountId As String = "", _
				Optional strStatus As String = "", _
				Optional strAccount As String = "", _
				Optional gudEmployeeId As String = "", _
				Optional dtBetweenDate As DateTime = #1/1/1900#) As ArrayList

		' The column list is fixed here: every column of this one table, with no joins.
		Dim	strSql as String = " SELECT * FROM " & objBaseRecordObject.GetTableName()
		Dim sName as string = objBaseRecordObject.GetTableName()
		Dim	strSearch as String = ""


		If gudEmployeeId.Length > 0 then
			strSearch = strSearch & IIf( strSearch = "", "", " and ") & " " & sname & ".EmployeeId = '" & EscapeSql(gudEmployeeId) & "'"
		End If

		If gudEmployeeBillingRateHistoryId.Length > 0 then
			strSearch = strSearch & IIf( strSearch = "", "", " and ") & " " & sname & ".EmployeeBillingRateHistoryId = '" & EscapeSql(gudEmployeeBillingRateHistoryId) & "'"
		End If

		If dcBillingRate > 0 then
			strSearch = strSearch & IIf( strSearch = "", "", " and ") & " " & sname & ".BillingRate = " & Utilities.SqlNumber(dcBillingRate) & ""
		End If

		If dcEmployeeRate > 0 then
			strSearch = strSearch & IIf( strSearch = "", "", " and ") & " " & sname & ".EmployeeRate = " & Utilities.SqlNumber(dcEmployeeRate) & ""
		End If

		If dtStartDate <> #1/1/1900# then
			strSearch = strSearch & IIf( strSearch = "", "", " and ") & " " & sname & ".StartDate = '" & Utilities.SqlDate(dtStartDate) & "'"
		End If

		If dtEnadDate <> #1/1/1900# then
			strSearch = strSearch & IIf( strSearch = "", "", " and ") & " " & sname & ".EnadDate = '" & Utilities.SqlDate(dtEnadDate) & "'"
		End If

		' This is an inclusive range test: a row matches when dtBetweenDate falls on or between
		' its StartDate and EnadDate. A period from D1 to D3 matches D1, D3 and any D2 in between.
		' It is combined with dtStartDate and dtEnadDate if those are also set.
		If dtBetweenDate <> #1/1/1900# then
			strSearch = strSearch & IIf( strSearch = "", "", " and ") & " " & sname & ".StartDate <= '" & Utilities.SqlDate(dtBetweenDate) & "' and " & sname & ".EnadDate >= '" & Utilities.SqlDate(dtBetweenDate) & "'"
		End If

		If gudStatusId.Length > 0 then
			strSearch = strSearch & IIf( strSearch = "", "", " and ") & " " & sname & ".StatusId = '" & EscapeSql(gudStatusId) & "'"
		End If

		If dtStatusChangeDate <> #1/1/1900# then
			strSearch = strSearch & IIf( strSearch = "", "", " and ") & " " & sname & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
		End If

		If dtCreationDate <> #1/1/1900# then
			strSearch = strSearch & IIf( strSearch = "", "", " and ") & " " & sname & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
		End If

		If gudCreatedById.Length > 0 then
			strSearch = strSearch & IIf( strSearch = "", "", " and ") & " " & sname & ".CreatedById = '" & EscapeSql(gudCreatedById) & "'"
		End If

		If dtModificationDate <> #1/1/1900# then
			strSearch = strSearch & IIf( strSearch = "", "", " and ") & " " & sname & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
		End If

		If gudModifyById.Length > 0 then
			strSearch = strSearch & IIf( strSearch = "", "", " and ") & " " & sname & ".ModifyById = '" & EscapeSql(gudModifyById) & "'"
		End If

		If gudAccountId.Length > 0 then
			strSearch = strSearch & IIf( strSearch = "", "", " and ") & " " & sname & ".AccountId = '" & EscapeSql(gudAccountId) & "'"
		End If

		If strStatus.Length > 0 then
			strSearch = strSearch & IIf( strSearch = "", "", " and ") & " " & sname & ".StatusId in (Select StatusId from tblStatus where Name like '%" & EscapeSql(strStatus) & "%')"
		End If

		If strAccount.Length > 0 then
			strSearch = strSearch & IIf( strSearch = "", "", " and ") & " " & sname & ".AccountId in (Select AccountId from tblAccount where Name like '%" & EscapeSql(strAccount) & "%')"
		End If

		If bWithOutDelete = True then
			strSearch = strSearch & IIf( strSearch = "", "", " and ") & " "
			strSearch = strSearch & sname & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
		End If

		strSql = strSql & IIf( strSearch = "", "", " where") & strSearch

		strSql = strSql & " ORDER BY " & sname & "." & "CreationDate "

    ' Unlike the DataTable variant, the finished statement goes to the inherited Search, and its
    ' ArrayList is returned as is.
    Return (Search(strSql))
   End Function
#End Region


End Class
End Namespace
