''' <summary>
''' Builds attendance queries as SQL text and runs them through the inherited BaseTable helpers.
''' Both query methods take the same optional filters. Each filter that is used adds one condition
''' to a WHERE clause, joined with "and". An empty string or the date 1/1/1900 means a filter is
''' unused. GetEmployeeAttendanceDataTable can also choose columns and add join clauses, and it
''' returns the first table of the result set; GetEmployeeAttendances always selects every column
''' and passes the SQL to Search, returning an ArrayList.
''' </summary>
Public Class EmployeeAttendances
    Inherits BaseTable


    ''' <summary>
    ''' Passes a new EmployeeAttendance record to the BaseTable constructor; the query methods read
    ''' their table name from objBaseRecordObject.GetTableName().
    ''' </summary>
    Public Sub New()
        MyBase.New(New EmployeeAttendance())
    End Sub

    ''' <summary>
    ''' Doubles every single quote so a value stays inside its quoted SQL literal; for example
    ''' O'Neil becomes O''Neil. Percent signs and underscores are left as they are, so they still
    ''' act as wildcards in the LIKE filters.
    ''' </summary>
    Private Shared Function EscapeSql(ByVal strValue As String) As String
        Return Replace(strValue, "'", "''")
    End Function

    ''' <summary>
    ''' A parameter left at its default adds nothing to the WHERE clause. String filters must be
    ''' empty rather than Nothing, because their Length is read directly. A date filter cannot
    ''' search for exactly 1/1/1900, since that value means unused.
    ''' </summary>
    Public Function GetEmployeeAttendanceDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudEmployeeAttendanceId As String = "", Optional ByVal gudEmployeeId As String = "", Optional ByVal dtAttendanceDate As DateTime = #1/1/1900#, Optional ByVal dtAttendanceIn As DateTime = #1/1/1900#, Optional ByVal dtAttendanceOut As DateTime = #1/1/1900#, Optional ByVal gudAbsenceTypeId As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900#, Optional ByVal dtCreationDate As DateTime = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As DateTime = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strEmployee As String = "", Optional ByVal strAbsenceType As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim SQLgetStatus As String = " SELECT "
        Dim strTable As String = objBaseRecordObject.GetTableName()
        Dim strWhere As String = ""
        ' With no column list the query selects every column. Otherwise the names are written
        ' comma-separated and FROM follows the last one, so {"EmployeeId", "AttendanceDate"}
        ' yields " SELECT EmployeeId, AttendanceDate FROM" followed by the table name.
        If strfield Is Nothing Then
            SQLgetStatus = SQLgetStatus & " * FROM " & objBaseRecordObject.GetTableName()
        Else
            Dim i As Integer = 0
            For Each strf As String In strfield
                If (i = strfield.Count - 1) Then
                    SQLgetStatus = SQLgetStatus & strf & " FROM " & objBaseRecordObject.GetTableName()
                Else
                    SQLgetStatus = SQLgetStatus & strf & ", "
                End If
                i = i + 1
            Next
        End If
        ' Join clauses are appended verbatim after FROM, each preceded by a space, so each must be
        ' a complete clause with its ON condition. The filters below still qualify columns with
        ' this table's name, which keeps them unambiguous once other tables are joined.
        If strJoin IsNot Nothing Then
            For Each strj As String In strJoin
                SQLgetStatus = SQLgetStatus & " " & strj
            Next
        End If
        ' Each filter adds " and " only when strWhere already holds a condition, so the first
        ' condition starts the clause with no connector. Identifier values are compared for exact
        ' equality inside quotes.
        If gudEmployeeAttendanceId.Length > 0 Then

            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".EmployeeAttendanceId = '" & EscapeSql(gudEmployeeAttendanceId) & "'"
        End If
        If gudEmployeeId.Length > 0 Then

            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".EmployeeId = '" & EscapeSql(gudEmployeeId) & "'"
        End If
        ' Date filters are formatted by Utilities.SqlDate, wrapped in quotes and compared for
        ' equality.
        If dtAttendanceDate <> #1/1/1900# Then

            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".AttendanceDate = '" & Utilities.SqlDate(dtAttendanceDate) & "'"
        End If
        If dtAttendanceIn <> #1/1/1900# Then

            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".AttendanceIn = '" & Utilities.SqlDate(dtAttendanceIn) & "'"
        End If
        If dtAttendanceOut <> #1/1/1900# Then

            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".AttendanceOut = '" & Utilities.SqlDate(dtAttendanceOut) & "'"
        End If
        If gudAbsenceTypeId.Length > 0 Then

            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".AbsenceTypeId = '" & EscapeSql(gudAbsenceTypeId) & "'"
        End If
        If gudStatusId.Length > 0 Then

            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".StatusId = '" & EscapeSql(gudStatusId) & "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then

            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then

            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then

            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".CreatedById = '" & EscapeSql(gudCreatedById) & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then

            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then

            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ModifyById = '" & EscapeSql(gudModifyById) & "'"
        End If
        If gudAccountId.Length > 0 Then

            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".AccountId = '" & EscapeSql(gudAccountId) & "'"
        End If
        If strEmployee.Length > 0 Then

            ' Name filters match substrings through a subquery on the related table. The employee
            ' text is searched in FirstName and LastName joined by a space, so "n Le" matches an
            ' employee named Ann Lee.
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".EmployeeId in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" & EscapeSql(strEmployee) & "%')"
        End If
        If strAbsenceType.Length > 0 Then

            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".AbsenceTypeId in (Select AbsenceTypeId from tblAbsenceType where Name like '%" & EscapeSql(strAbsenceType) & "%')"
        End If
        If strStatus.Length > 0 Then

            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".StatusId in (Select StatusId from tblStatus where Name like '%" & EscapeSql(strStatus) & "%')"
        End If
        If strAccount.Length > 0 Then

            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".AccountId in (Select AccountId from tblAccount where Name like '%" & EscapeSql(strAccount) & "%')"
        End If
        ' This condition is on by default and is added after every other filter. It drops rows
        ' whose StatusId equals the fixed GUID, so a gudStatusId filter for that same value
        ' returns no rows.
        If bWithOutDelete = True Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        ' " where" has no trailing space because each condition begins with one. With
        ' gudEmployeeId "42" and the default bWithOutDelete, the query ends " where
        ' <table>.EmployeeId = '42' and  <table>.StatusId  <> '...'".
        SQLgetStatus = SQLgetStatus & IIf(strWhere = "", "", " where") & strWhere
        ' Rows come back in ascending CreationDate order of this table, after any joins have been
        ' applied.
        SQLgetStatus = SQLgetStatus & " ORDER BY " & strTable & ".CreationDate "
        ' Only the first table of the data set returned by GetDataSet is given back to the caller.
        GetEmployeeAttendanceDataTable = GetDataSet(SQLgetStatus).Tables(0)
    End Function

    ''' <summary>
    ''' Takes the same filters with the same empty-string and 1/1/1900 rules as
    ''' GetEmployeeAttendanceDataTable, but has no column list or join parameters.
    ''' </summary>
    Public Function GetEmployeeAttendances(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudEmployeeAttendanceId As String = "", Optional ByVal gudEmployeeId As String = "", Optional ByVal dtAttendanceDate As DateTime = #1/1/1900#, Optional ByVal dtAttendanceIn As DateTime = #1/1/1900#, Optional ByVal dtAttendanceOut As DateTime = #1/1/1900#, Optional ByVal gudAbsenceTypeId As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900#, Optional ByVal dtCreationDate As DateTime = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As DateTime = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strEmployee As String = "", Optional ByVal strAbsenceType As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "") As ArrayList
        ' Always selects every column of the one table. The filter blocks below build their WHERE
        ' clause the same way as the DataTable method, so a change to one method's filters belongs
        ' in the other as well.
        Dim SQLgetStatus As String = " SELECT * FROM " & objBaseRecordObject.GetTableName()
        Dim strTable As String = objBaseRecordObject.GetTableName()
        Dim strWhere As String = ""


        If gudEmployeeAttendanceId.Length > 0 Then

            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".EmployeeAttendanceId = '" & EscapeSql(gudEmployeeAttendanceId) & "'"
        End If
        If gudEmployeeId.Length > 0 Then

            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".EmployeeId = '" & EscapeSql(gudEmployeeId) & "'"
        End If
        If dtAttendanceDate <> #1/1/1900# Then

            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".AttendanceDate = '" & Utilities.SqlDate(dtAttendanceDate) & "'"
        End If
        If dtAttendanceIn <> #1/1/1900# Then

            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".AttendanceIn = '" & Utilities.SqlDate(dtAttendanceIn) & "'"
        End If
        If dtAttendanceOut <> #1/1/1900# Then

            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".AttendanceOut = '" & Utilities.SqlDate(dtAttendanceOut) & "'"
        End If
        If gudAbsenceTypeId.Length > 0 Then

            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".AbsenceTypeId = '" & EscapeSql(gudAbsenceTypeId) & "'"
        End If
        If gudStatusId.Length > 0 Then

            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".StatusId = '" & EscapeSql(gudStatusId) & "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then

            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then

            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then

            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".CreatedById = '" & EscapeSql(gudCreatedById) & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then

            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then

            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ModifyById = '" & EscapeSql(gudModifyById) & "'"
        End If
        If gudAccountId.Length > 0 Then

            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".AccountId = '" & EscapeSql(gudAccountId) & "'"
        End If
        ' As above, the four text filters use LIKE with % on both sides. If a subquery matches
        ' nothing, its IN condition removes every row.
        If strEmployee.Length > 0 Then

            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".EmployeeId in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" & EscapeSql(strEmployee) & "%')"
        End If
        If strAbsenceType.Length > 0 Then

            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".AbsenceTypeId in (Select AbsenceTypeId from tblAbsenceType where Name like '%" & EscapeSql(strAbsenceType) & "%')"
        End If
        If strStatus.Length > 0 Then

            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".StatusId in (Select StatusId from tblStatus where Name like '%" & EscapeSql(strStatus) & "%')"
        End If
        If strAccount.Length > 0 Then

            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".AccountId in (Select AccountId from tblAccount where Name like '%" & EscapeSql(strAccount) & "%')"
        End If
        ' This default exclusion is again added after every other filter.
        If bWithOutDelete = True Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        SQLgetStatus = SQLgetStatus & IIf(strWhere = "", "", " where") & strWhere
        SQLgetStatus = SQLgetStatus & " ORDER BY " & strTable & ".CreationDate "
        ' The finished SQL is passed to the inherited Search, and its ArrayList is returned
        ' unchanged.
        GetEmployeeAttendances = Search(SQLgetStatus)
    End Function

End Class
