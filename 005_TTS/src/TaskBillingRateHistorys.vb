''' <summary>
''' Builds SELECT statements over the table whose name comes from objBaseRecordObject.GetTableName
''' and runs them, returning the rows either as a DataTable or as the ArrayList from the inherited
''' Search. Both query methods build their SQL the same way. They start from a SELECT and add one
''' equality or subquery clause for each optional argument that was supplied, joining clauses with "
''' and ". They add " where" only if a clause exists, and they always end with ORDER BY
''' CreationDate. An argument counts as supplied when a string is non-empty, a decimal is above
''' zero, or a date differs from the 1/1/1900 default. The DataTable method also lets callers choose
''' columns and add join clauses, while the ArrayList method adds a date-range test.
''' </summary>
Public Class TaskBillingRateHistorys
    Inherits BaseTable

    ''' <summary>
    ''' A new TaskBillingRateHistory is handed to the base class, and the queries below take their
    ''' table name from objBaseRecordObject.GetTableName.
    ''' </summary>
    Public Sub New()
        MyBase.New(New TaskBillingRateHistory)
    End Sub
    ''' <summary>
    ''' An optional argument left at its default adds nothing to the WHERE clause, so a call with no
    ''' arguments returns all rows in CreationDate order, minus those with the excluded StatusId
    ''' while bWithOutDelete stays True. The decimal defaults of Nothing are zero, so a rate of zero
    ''' or below can never be filtered on, and a date of exactly 1/1/1900 cannot be searched for.
    ''' </summary>
    Public Overloads Function GetTaskBillingRateHistoryDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudTaskBillingRateHistoryId As String = "", Optional ByVal dcBillingRate As Decimal = Nothing, Optional ByVal dcEmployeeRate As Decimal = Nothing, Optional ByVal dtStartDate As Date = #1/1/1900#, Optional ByVal dtEnadDate As Date = #1/1/1900#, Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing, Optional ByVal gudTaskId As String = "") As DataTable

        Dim dt As DataTable
        Dim strSQL As String = " SELECT "
        Dim strTable As String = objBaseRecordObject.GetTableName  'Table Name
        Dim strFilter As String = ""
        Dim i As Integer
        Dim strfieldvalue As String
        Dim strJoinValue As String
        Dim j As Integer
        ' When strfield is given, its names are joined with ", " and FROM goes after the last one,
        ' so {"BillingRate", "StartDate"} yields " SELECT BillingRate, StartDate FROM " plus the
        ' table name; an empty array adds neither columns nor FROM.
        If strfield Is Nothing Then
            strSQL &= " * FROM " & objBaseRecordObject.GetTableName  'Table Name
        Else
            i = 0
            For Each strfieldvalue In strfield
                ' The running index, not the value, marks the last element, so repeated column
                ' names still get the right separators.
                If i = strfield.Count - 1 Then
                    strSQL &= strfieldvalue & " FROM " & objBaseRecordObject.GetTableName  'Table Name
                Else
                    strSQL &= strfieldvalue & ", "
                End If
                i = i + 1
            Next
        End If
        ' Join entries are appended exactly as given after the FROM part, with only a leading
        ' space, so each must be a complete clause with its keyword and ON condition, and all of
        ' them come before any WHERE.
        If Not strJoin Is Nothing Then
            For Each strJoinValue In strJoin
                strSQL &= " " & strJoinValue & ""
            Next
        End If


        ' A clause starts with " and " only when strFilter already holds something, so a task id
        ' abc with bWithOutDelete True gives " tbl.TaskId = 'abc' and tbl.StatusId <> ...". Single
        ' quotes are doubled so the value stays one SQL literal, and columns are qualified with
        ' the table name so they stay unambiguous when strJoin brings in other tables.
        If gudTaskBillingRateHistoryId.Length > 0 Then
            strFilter += IIf(strFilter = "", "", " and ") & " " & strTable & ".TaskBillingRateHistoryId = '" & Replace(gudTaskBillingRateHistoryId, "'", "''") & "'"
        End If
        If gudTaskId.Length > 0 Then
            strFilter += IIf(strFilter = "", "", " and ") & " " & strTable & ".TaskId = '" & Replace(gudTaskId, "'", "''") & "'"
        End If
        ' Rates go in unquoted through Utilities.SqlNumber, whereas ids and dates are wrapped in
        ' quotes.
        If dcBillingRate > 0 Then
            strFilter += IIf(strFilter = "", "", " and ") & " " & strTable & ".BillingRate = " & Utilities.SqlNumber(dcBillingRate) & ""
        End If
        If dcEmployeeRate > 0 Then
            strFilter += IIf(strFilter = "", "", " and ") & " " & strTable & ".EmployeeRate = " & Utilities.SqlNumber(dcEmployeeRate) & ""
        End If
        ' Date tests are exact equality against the text from Utilities.SqlDate, with 1/1/1900
        ' serving as the marker for "not given".
        If dtStartDate <> #1/1/1900# Then
            strFilter += IIf(strFilter = "", "", " and ") & " " & strTable & ".StartDate = '" & Utilities.SqlDate(dtStartDate) & "'"
        End If
        If dtEnadDate <> #1/1/1900# Then
            strFilter += IIf(strFilter = "", "", " and ") & " " & strTable & ".EnadDate = '" & Utilities.SqlDate(dtEnadDate) & "'"
        End If
        If gudStatusId.Length > 0 Then
            strFilter += IIf(strFilter = "", "", " and ") & " " & strTable & ".StatusId = '" & Replace(gudStatusId, "'", "''") & "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            strFilter += IIf(strFilter = "", "", " and ") & " " & strTable & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strFilter += IIf(strFilter = "", "", " and ") & " " & strTable & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strFilter += IIf(strFilter = "", "", " and ") & " " & strTable & ".CreatedById = '" & Replace(gudCreatedById, "'", "''") & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strFilter += IIf(strFilter = "", "", " and ") & " " & strTable & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strFilter += IIf(strFilter = "", "", " and ") & " " & strTable & ".ModifyById = '" & Replace(gudModifyById, "'", "''") & "'"
        End If
        If gudAccountId.Length > 0 Then
            strFilter += IIf(strFilter = "", "", " and ") & " " & strTable & ".AccountId = '" & Replace(gudAccountId, "'", "''") & "'"
        End If
        ' Status and account can also be matched by name: the text is wrapped in % for a LIKE
        ' inside a subquery, so "ab" matches any tblStatus name containing "ab", and the row's
        ' StatusId must be one of those ids. A % or _ in the input still acts as a wildcard, since
        ' only quotes are escaped.
        If strStatus.Length > 0 Then
            strFilter += IIf(strFilter = "", "", " and ") & " " & strTable & ".StatusId in (Select StatusId from tblStatus where Name like '%" & Replace(strStatus, "'", "''") & "%')"
        End If
        If strAccount.Length > 0 Then
            strFilter += IIf(strFilter = "", "", " and ") & " " & strTable & ".AccountId in (Select AccountId from tblAccount where Name like '%" & Replace(strAccount, "'", "''") & "%')"
        End If
        ' This clause is added last and regardless of the other arguments, so passing False is the
        ' only way to include rows whose StatusId equals this fixed id.
        If bWithOutDelete Then
            strFilter += IIf(strFilter = "", "", " and ")
            strFilter += " " & strTable & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        ' " where" has no trailing space because every clause already begins with one, and with no
        ' clauses the ORDER BY follows the FROM or the joins directly; the sort is ascending by
        ' CreationDate.
        strSQL += IIf(strFilter = "", "", " where") & strFilter & " ORDER BY " & strTable & ".CreationDate "
        ' Only the first table of the returned DataSet is used.
        dt = BaseTable.GetDataSet(strSQL).Tables(0)
        Return dt
    End Function
    ''' <summary>
    ''' Takes the same filters as GetTaskBillingRateHistoryDataTable but always selects every column
    ''' without joins, and adds dtBetweenDate.
    ''' </summary>
    Public Overloads Function GetTaskBillingRateHistorys(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudTaskBillingRateHistoryId As String = "", Optional ByVal dcBillingRate As Decimal = Nothing, Optional ByVal dcEmployeeRate As Decimal = Nothing, Optional ByVal dtStartDate As Date = #1/1/1900#, Optional ByVal dtEnadDate As Date = #1/1/1900#, Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal gudTaskId As String = "", Optional ByVal dtBetweenDate As Date = #1/1/1900#) As ArrayList
        Dim strSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName
        Dim strTable As String = objBaseRecordObject.GetTableName
        Dim strFilter As String = ""

        If gudTaskBillingRateHistoryId.Length > 0 Then
            strFilter += IIf(strFilter = "", "", " and ") & " " & strTable & ".TaskBillingRateHistoryId = '" & Replace(gudTaskBillingRateHistoryId, "'", "''") & "'"
        End If
        If dcBillingRate > 0 Then
            strFilter += IIf(strFilter = "", "", " and ") & " " & strTable & ".BillingRate = " & Utilities.SqlNumber(dcBillingRate) & ""
        End If
        ' Clause order here differs from the DataTable method, which changes the SQL text but not
        ' which rows match, since all clauses are ANDed.
        If gudTaskId.Length > 0 Then
            strFilter += IIf(strFilter = "", "", " and ") & " " & strTable & ".TaskId = '" & Replace(gudTaskId, "'", "''") & "'"
        End If
        If dcEmployeeRate > 0 Then
            strFilter += IIf(strFilter = "", "", " and ") & " " & strTable & ".EmployeeRate = " & Utilities.SqlNumber(dcEmployeeRate) & ""
        End If
        If dtStartDate <> #1/1/1900# Then
            strFilter += IIf(strFilter = "", "", " and ") & " " & strTable & ".StartDate = '" & Utilities.SqlDate(dtStartDate) & "'"
        End If
        If dtEnadDate <> #1/1/1900# Then
            strFilter += IIf(strFilter = "", "", " and ") & " " & strTable & ".EnadDate = '" & Utilities.SqlDate(dtEnadDate) & "'"
        End If
        ' Matches rows whose range covers the date, inclusive at both ends: a row starting on the
        ' 1st and ending on the 31st matches the 15th, the 1st and the 31st, while a row ending on
        ' the 14th does not. This can be combined with the exact StartDate and EnadDate tests
        ' above.
        If dtBetweenDate <> #1/1/1900# Then
            strFilter += IIf(strFilter = "", "", " and ") & " " & strTable & ".StartDate <= '" & Utilities.SqlDate(dtBetweenDate) & "' and " & strTable & ".EnadDate >= '" & Utilities.SqlDate(dtBetweenDate) & "'"
        End If
        If gudStatusId.Length > 0 Then
            strFilter += IIf(strFilter = "", "", " and ") & " " & strTable & ".StatusId = '" & Replace(gudStatusId, "'", "''") & "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            strFilter += IIf(strFilter = "", "", " and ") & " " & strTable & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strFilter += IIf(strFilter = "", "", " and ") & " " & strTable & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strFilter += IIf(strFilter = "", "", " and ") & " " & strTable & ".CreatedById = '" & Replace(gudCreatedById, "'", "''") & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strFilter += IIf(strFilter = "", "", " and ") & " " & strTable & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strFilter += IIf(strFilter = "", "", " and ") & " " & strTable & ".ModifyById = '" & Replace(gudModifyById, "'", "''") & "'"
        End If
        If gudAccountId.Length > 0 Then
            strFilter += IIf(strFilter = "", "", " and ") & " " & strTable & ".AccountId = '" & Replace(gudAccountId, "'", "''") & "'"
        End If
        If strStatus.Length > 0 Then
            strFilter += IIf(strFilter = "", "", " and ") & " " & strTable & ".StatusId in (Select StatusId from tblStatus where Name like '%" & Replace(strStatus, "'", "''") & "%')"
        End If
        If strAccount.Length > 0 Then
            strFilter += IIf(strFilter = "", "", " and ") & " " & strTable & ".AccountId in (Select AccountId from tblAccount where Name like '%" & Replace(strAccount, "'", "''") & "%')"
        End If
        ' This is the same fixed-id exclusion as in the DataTable method, and the two copies must
        ' match for both methods to return the same rows.
        If bWithOutDelete Then
            strFilter += IIf(strFilter = "", "", " and ")
            strFilter += " " & strTable & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        strSQL += IIf(strFilter = "", "", " where") & strFilter & " ORDER BY " & strTable & ".CreationDate "
        ' The finished SQL goes to the inherited Search, and its result is returned unchanged.
        Return Search(strSQL)
    End Function
End Class
