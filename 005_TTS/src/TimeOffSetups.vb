' Builds and runs filtered SELECT queries over the time-off setup table for the TimeOffSetups
' collection, which extends BaseTable. Both query methods build a WHERE clause the same way. An
' optional argument left at its default (empty string, False or the 1/1/1900 date) adds nothing.
' Any other argument adds an equality test, or a LIKE subquery for the name arguments, joined with
' " and ". GetTimeOffSetupDataTable can also narrow the column list and add join text, and it
' returns the first DataTable from BaseTable.GetDataSet. GetTimeOffSetups always selects every
' column and returns what Search gives back for the SQL. Both sort by CreationDate, newest first.
Imports System.Data.SqlClient
Imports Encryption.Strings

''' -----------------------------------------------------------------------------
''' Project	 : TTS
''' Class	 : TimeOffSetups
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' Collection class for TimeOffSetup
''' </summary>
''' <remarks>
''' </remarks>
''' -----------------------------------------------------------------------------
Partial Public Class TimeOffSetups
    Inherits BaseTable
    
	Public Sub New()

		' Passes a new TimeOffSetup record to the BaseTable constructor; both query methods below
		' take the table name from objBaseRecordObject.GetTableName.
		MyBase.New(New TimeOffSetup)

	End Sub

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Gets a dataset based on the optional values passed in.
	''' </summary>
	''' <param name="bWithOutDelete">Should we include records that have been logically
	''' deleted?</param>
	''' <returns>DataTable</returns>
	''' <remarks>
	''' </remarks>
	''' -----------------------------------------------------------------------------
	Public Function GetTimeOffSetupDataTable(Optional ByVal bWithOutDelete As Boolean = True, _
	Optional ByVal  gudTimeOffSetupId As String = "" _
					, Optional ByVal  bShowProjectForTimeOff As Boolean = False _
					, Optional ByVal  gudShowTimeOffTypeId As String = "" _
					, Optional ByVal  gudStatusId As String = "" _
					, Optional ByVal  dtStatusChangeDate As DateTime = #1/1/1900#   _
					, Optional ByVal  dtCreationDate As DateTime = #1/1/1900#   _
					, Optional ByVal  gudCreatedById As String= "" _
					, Optional ByVal  dtModificationDate As DateTime = #1/1/1900#  	_
					, Optional ByVal  gudModifyById As String = "" _
					, Optional ByVal gudAccountId As String = "" _
					, Optional ByVal strShowTimeOffType As String = "" _
					, Optional ByVal strStatus As String = "" _
					, Optional ByVal strAccount As String = "" _
					, Optional ByVal strfield() As String = Nothing _
					, Optional ByVal strJoin() As String = Nothing) As DataTable

		' The statement starts as " SELECT " and then gains, in this order, the column list with
		' FROM, any join text, the WHERE clause and the ORDER BY.
		Dim strSQL As String _
		 = " SELECT "

		Dim strWhere As String = ""
		
		Dim objDS As DataSet
		Dim objDT As DataTable
		
		Dim str As String
		
		Dim strJoined As String
		
        'Get only the fields that we need!
		
		Dim strTableName As String = objBaseRecordObject.GetTableName
		
		Dim i As Integer
		
		' With no column list, every column of the table is selected.
		If strfield Is Nothing Then
			strSQL = strSQL & " * FROM " & objBaseRecordObject.GetTableName
		Else
            
            i = 0
			For Each str In strfield
				
				' The last column is followed by FROM and the table name instead of a comma, so
				' strfield = {"A", "B"} yields " SELECT A, B FROM " plus the table name.
				If i = strfield.Count - 1 Then
                    strSQL = strSQL & str & " FROM " & objBaseRecordObject.GetTableName
				Else
					strSQL = strSQL & str & ", "
				End If
	
				i += 1
			Next
		End If
		
		If strJoin Is Nothing Then
		Else
			' Join fragments are added word for word after FROM and before WHERE, each preceded by
			' one space, so callers must pass complete JOIN ... ON text.
			For Each strJoined In strJoin
				strSQL += " " & strJoined
			Next
		End If
		  
	
			If gudTimeOffSetupId.Length > 0 Then
				' The " and " connector is added only once a condition already exists, so the
				' first condition has no connector in front of it.
				strWhere = strWhere + IIf(strWhere = "", "", " and ")
				' Single quotes in the id are doubled so the value stays inside its SQL string
				' literal.
				strWhere = strWhere & " " & strTableName & ".TimeOffSetupId = '" & gudTimeOffSetupId.Replace("'", "''") & "'"
			End If

			' False adds no condition, so inside this branch the inner If always produces 1.
			If bShowProjectForTimeOff = True Then
				strWhere = strWhere + IIf(strWhere = "", "", " and ")
				strWhere = strWhere & " " & strTableName & ".ShowProjectForTimeOff = " & If(bShowProjectForTimeOff, "1", "0") & ""
			End If

			If gudShowTimeOffTypeId.Length > 0 Then
				strWhere = strWhere + IIf(strWhere = "", "", " and ")
				strWhere = strWhere & " " & strTableName & ".ShowTimeOffTypeId = '" & gudShowTimeOffTypeId.Replace("'", "''") & "'"
			End If

			If gudStatusId.Length > 0 Then
				strWhere = strWhere + IIf(strWhere = "", "", " and ")
				strWhere = strWhere & " " & strTableName & ".StatusId = '" & gudStatusId.Replace("'", "''") & "'"
			End If

			' The 1/1/1900 default means no date filter; any other date must match exactly,
			' written in the form returned by Utilities.SqlDate.
			If dtStatusChangeDate <> #1/1/1900# Then
				strWhere = strWhere + IIf(strWhere = "", "", " and ")
				strWhere = strWhere & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
			End If

			If dtCreationDate <> #1/1/1900# Then
				strWhere = strWhere + IIf(strWhere = "", "", " and ")
				strWhere = strWhere & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
			End If

			If gudCreatedById.Length > 0 Then
				strWhere = strWhere + IIf(strWhere = "", "", " and ")
				strWhere = strWhere & " " & strTableName & ".CreatedById = '" & gudCreatedById.Replace("'", "''") & "'"
			End If

			If dtModificationDate <> #1/1/1900# Then
				strWhere = strWhere + IIf(strWhere = "", "", " and ")
				strWhere = strWhere & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
			End If

			If gudModifyById.Length > 0 Then
				strWhere = strWhere + IIf(strWhere = "", "", " and ")
				strWhere = strWhere & " " & strTableName & ".ModifyById = '" & gudModifyById.Replace("'", "''") & "'"
			End If

			If gudAccountId.Length > 0 Then
				strWhere = strWhere + IIf(strWhere = "", "", " and ")
				strWhere = strWhere & " " & strTableName & ".AccountId = '" & gudAccountId.Replace("'", "''") & "'"
			End If

	
		If strShowTimeOffType.Length > 0 Then
			strWhere = strWhere + IIf(strWhere = "", "", " and ")
			' Name arguments match by substring: the lookup table's Name is compared with LIKE
			' '%text%', and setup rows whose ShowTimeOffTypeId appears in that result are kept.
			strWhere = strWhere & " " & strTableName & ".ShowTimeOffTypeId in (Select ShowTimeOffTypeId from tblShowTimeOffType where Name like '%" & strShowTimeOffType.Replace("'", "''") & "%')"
		End If
    
	
		If strStatus.Length > 0 Then
			strWhere = strWhere + IIf(strWhere = "", "", " and ")
			' Same substring match, applied to status names.
			strWhere = strWhere & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & strStatus.Replace("'", "''") & "%')"
		End If
    
	
		If strAccount.Length > 0 Then
			strWhere = strWhere + IIf(strWhere = "", "", " and ")
			' Same substring match, applied to account names.
			strWhere = strWhere & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & strAccount.Replace("'", "''") & "%')"
		End If
    
	
		If bWithOutDelete = True Then
			strWhere = strWhere + IIf(strWhere = "", "", " and ")
			' With bWithOutDelete left True, rows that carry this one fixed StatusId are excluded;
			' pass False to include them.
			strWhere = strWhere & " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
		End If

        ' The where keyword is added only when some condition exists. Each condition starts with a
        ' space, so for table T with one id filter the tail reads " where T.TimeOffSetupId = 'x'".
        strSQL = strSQL + IIf(strWhere = "", "", " where") + strWhere
		
		' Newest rows come first, so any caller that takes the first row gets the most recently
		' created one.
		strSQL += " ORDER BY " & strTableName & ".CreationDate  DESC"
		
		objDS = BaseTable.GetDataSet(strSQL)
		' Only the first table of the returned DataSet is used.
		objDT = objDS.Tables(0)
		
		Return objDT
	
	End Function

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Gets an arraylist of TimeOffSetup objects based on the optional values passed in.
	''' </summary>
	''' <param name="bWithOutDelete">Should we include records that have been logically
	''' deleted?</param>
	''' <returns>ArrayList</returns>
	''' <remarks>
	''' </remarks>
	''' -----------------------------------------------------------------------------
	Public Function GetTimeOffSetups(Optional ByVal bWithOutDelete As Boolean = True _
					, Optional ByVal  gudTimeOffSetupId As String = "" _
					, Optional ByVal  bShowProjectForTimeOff As Boolean = False _
					, Optional ByVal  gudShowTimeOffTypeId As String = "" _
					, Optional ByVal  gudStatusId As String = "" _
					, Optional ByVal  dtStatusChangeDate As DateTime = #1/1/1900#   _
					, Optional ByVal  dtCreationDate As DateTime = #1/1/1900#   _
					, Optional ByVal  gudCreatedById As String= "" _
					, Optional ByVal  dtModificationDate As DateTime = #1/1/1900#  	_
					, Optional ByVal  gudModifyById As String = "" _
					, Optional ByVal gudAccountId As String = "" _
					, Optional ByVal strShowTimeOffType As String = "" _
					, Optional ByVal strStatus As String = "" _
					, Optional ByVal strAccount As String = "") As ArrayList

		' Unlike GetTimeOffSetupDataTable, this method always selects all columns and accepts no
		' join text.
		Dim strSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName
		Dim strTableName As String = objBaseRecordObject.GetTableName

		Dim strWhere As String = ""

		' Filters are added in the same order and form as in GetTimeOffSetupDataTable, so a filter
		' changed in one method has to be changed in the other to keep their results equal.
		If gudTimeOffSetupId.Length > 0 Then
			strWhere = strWhere + IIf(strWhere = "", "", " and ")
			strWhere = strWhere & " " & strTableName & ".TimeOffSetupId = '" & gudTimeOffSetupId.Replace("'", "''") & "'"
		End If

		If bShowProjectForTimeOff = True Then
			strWhere = strWhere + IIf(strWhere = "", "", " and ")
			strWhere = strWhere & " " & strTableName & ".ShowProjectForTimeOff = " & If(bShowProjectForTimeOff, "1", "0") & ""
		End If

		If gudShowTimeOffTypeId.Length > 0 Then
			strWhere = strWhere + IIf(strWhere = "", "", " and ")
			strWhere = strWhere & " " & strTableName & ".ShowTimeOffTypeId = '" & gudShowTimeOffTypeId.Replace("'", "''") & "'"
		End If

		If gudStatusId.Length > 0 Then
			strWhere = strWhere + IIf(strWhere = "", "", " and ")
			strWhere = strWhere & " " & strTableName & ".StatusId = '" & gudStatusId.Replace("'", "''") & "'"
		End If

		If dtStatusChangeDate <> #1/1/1900# Then
			strWhere = strWhere + IIf(strWhere = "", "", " and ")
			strWhere = strWhere & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
		End If

		If dtCreationDate <> #1/1/1900# Then
			strWhere = strWhere + IIf(strWhere = "", "", " and ")
			strWhere = strWhere & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
		End If

		If gudCreatedById.Length > 0 Then
			strWhere = strWhere + IIf(strWhere = "", "", " and ")
			strWhere = strWhere & " " & strTableName & ".CreatedById = '" & gudCreatedById.Replace("'", "''") & "'"
		End If

		If dtModificationDate <> #1/1/1900# Then
			strWhere = strWhere + IIf(strWhere = "", "", " and ")
			strWhere = strWhere & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
		End If

		If gudModifyById.Length > 0 Then
			strWhere = strWhere + IIf(strWhere = "", "", " and ")
			strWhere = strWhere & " " & strTableName & ".ModifyById = '" & gudModifyById.Replace("'", "''") & "'"
		End If

		If gudAccountId.Length > 0 Then
			strWhere = strWhere + IIf(strWhere = "", "", " and ")
			strWhere = strWhere & " " & strTableName & ".AccountId = '" & gudAccountId.Replace("'", "''") & "'"
		End If

	
		If strShowTimeOffType.Length > 0 Then
			strWhere = strWhere + IIf(strWhere = "", "", " and ")
			strWhere = strWhere & " " & strTableName & ".ShowTimeOffTypeId in (Select ShowTimeOffTypeId from tblShowTimeOffType where Name like '%" & strShowTimeOffType.Replace("'", "''") & "%')"
		End If
    
	
		If strStatus.Length > 0 Then
			strWhere = strWhere + IIf(strWhere = "", "", " and ")
			strWhere = strWhere & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & strStatus.Replace("'", "''") & "%')"
		End If
    
	
		If strAccount.Length > 0 Then
			strWhere = strWhere + IIf(strWhere = "", "", " and ")
			strWhere = strWhere & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & strAccount.Replace("'", "''") & "%')"
		End If
    
		' Applies the same fixed-StatusId exclusion as GetTimeOffSetupDataTable when
		' bWithOutDelete is True.
		If bWithOutDelete = True Then
			strWhere = strWhere + IIf(strWhere = "", "", " and ")
			strWhere = strWhere & " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
		End If

        ' The where keyword is joined the same way as in the other method, and is left out when no
        ' filter was given.
        strSQL = strSQL + IIf(strWhere = "", "", " where") + strWhere
		
		strSQL += " ORDER BY " & strTableName & ".CreationDate  DESC"

		' The finished SQL is passed to Search, and its ArrayList is returned as is.
		Return Search(strSQL)

	End Function

End Class
