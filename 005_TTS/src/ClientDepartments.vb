''' <summary>
''' Builds and runs SQL queries over the client department table, whose name comes from the base
''' record object. Both search methods turn optional filter arguments into a WHERE clause the same
''' way: an empty string, a zero ID or the date 1/1/1900 leaves that filter out, and the remaining
''' conditions are joined with "and". GetClientDepartmentDataTable returns a DataTable and can pick
''' columns and add join text, while GetClientDepartments returns the ArrayList from Search. The
''' IDCheck pair tests whether an ID exists for an account and client, or returns the highest ID
''' used for an account.
''' </summary>
Public Class ClientDepartments
    Inherits BaseTable

    Public Sub New()
        ' Hands BaseTable a new ClientDepartment; every query here takes its table name from
        ' objBaseRecordObject.GetTableName().
        MyBase.New(New ClientDepartment)
    End Sub

    ''' <summary>
    ''' Doubles each single quote so that a value placed between quotes in the SQL text stays one
    ''' string literal, e.g. O'Neil becomes O''Neil.
    ''' </summary>
    Private Shared Function EscapeSql(ByVal strValue As String) As String
        Return Replace(strValue, "'", "''")
    End Function

    ''' <summary>
    ''' Every string filter is read through .Length, so passing Nothing explicitly for one throws
    ''' instead of being skipped; only the default empty string means no filter.
    ''' </summary>
    Public Overloads Function GetClientDepartmentDataTable(Optional ByVal bWithOutDelete As Boolean = True, _
                                Optional ByVal gudClientDepartmentId As String = "", Optional ByVal intID As Integer = 0, _
                                        Optional ByVal strDepartmentCode As String = "", _
                                        Optional ByVal strDepartmentName As String = "", _
                                        Optional ByVal strLocation As String = "", _
                                        Optional ByVal gudClientId As String = "", _
                                        Optional ByVal gudStatusId As String = "", _
                                        Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900#, _
                                        Optional ByVal dtCreationDate As DateTime = #1/1/1900#, _
                                        Optional ByVal gudCreatedById As String = "", _
                                       Optional ByVal dtModificationDate As DateTime = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", _
                                                                               Optional ByVal strClient As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield As String() = Nothing, Optional strJoin As String() = Nothing) As DataTable
        Dim strSQL As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName()
        Dim strWhere As String = ""
        Dim intCount As Integer
        ' With no field list the query selects every column; otherwise the given expressions are
        ' used as written.
        If strfield Is Nothing Then
            strSQL &= " * FROM " & objBaseRecordObject.GetTableName()
        Else


            intCount = 0
            For Each s As String In strfield
                ' The FROM clause is attached after the last field instead of a trailing comma,
                ' e.g. {"A", "B"} gives " SELECT A, B FROM" plus the table name.
                If (intCount = strfield.Count - 1) Then
                    strSQL &= s & " FROM " & objBaseRecordObject.GetTableName()
                Else
                    strSQL &= s & ", "
                End If
                intCount += 1
            Next
        End If

        ' Join fragments are appended verbatim after FROM and before WHERE, each preceded by a
        ' space, so they must be complete SQL join clauses.
        If strJoin IsNot Nothing Then
            For Each s As String In strJoin
                strSQL &= " " & s
            Next
        End If
        ' Each condition is prefixed with " and " only when strWhere already holds one, so the
        ' first condition starts without a connector.
        If (gudClientDepartmentId.Length > 0) Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".ClientDepartmentId = '" & EscapeSql(gudClientDepartmentId) & "'"
        End If

        ' Zero or a negative ID adds no ID condition.
        If (intID > 0) Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".ID = " & intID & ""
        End If
        ' Text fields match anywhere in the column: "HR" becomes like '%HR%'.
        If (strDepartmentCode.Length > 0) Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".DepartmentCode like '%" & EscapeSql(strDepartmentCode) & "%'"
        End If

        If (strDepartmentName.Length > 0) Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".DepartmentName like '%" & EscapeSql(strDepartmentName) & "%'"
        End If
        If (strLocation.Length > 0) Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".Location like '%" & EscapeSql(strLocation) & "%'"
        End If
        If (gudClientId.Length > 0) Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".ClientId = '" & EscapeSql(gudClientId) & "'"
        End If
        If (gudStatusId.Length > 0) Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".StatusId = '" & EscapeSql(gudStatusId) & "'"
        End If
        ' The date 1/1/1900 works as the "not given" value; any other date is formatted by
        ' Utilities.SqlDate and compared with =, so it filters on an exact value rather than a day
        ' range.
        If (dtStatusChangeDate <> #1/1/1900#) Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If (dtCreationDate <> #1/1/1900#) Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If (gudCreatedById.Length > 0) Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".CreatedById = '" & EscapeSql(gudCreatedById) & "'"
        End If
        If (dtModificationDate <> #1/1/1900#) Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If (gudModifyById.Length > 0) Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".ModifyById = '" & EscapeSql(gudModifyById) & "'"
        End If
        If (gudAccountId.Length > 0) Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".AccountId = '" & EscapeSql(gudAccountId) & "'"
        End If

        ' The three name filters match through subqueries on the client, status and account
        ' tables, keeping rows whose foreign ID belongs to any row whose Name contains the text.
        If (strClient.Length > 0) Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".ClientId in (Select ClientId from tblClient where Name like '%" & EscapeSql(strClient) & "%')"
        End If
        If (strStatus.Length > 0) Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".StatusId in (Select StatusId from tblStatus where Name like '%" & EscapeSql(strStatus) & "%')"
        End If
        If (strAccount.Length > 0) Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".AccountId in (Select AccountId from tblAccount where Name like '%" & EscapeSql(strAccount) & "%')"
        End If
        ' When bWithOutDelete is True, rows with this fixed StatusId are excluded; this condition
        ' is added last, after all other filters.
        If (bWithOutDelete) Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If


        ' Every condition already starts with a space, so " where" needs no trailing one; e.g.
        ' strDepartmentName "HR" and gudClientId "abc" with the default flag give " where
        ' T.DepartmentName like '%HR%' and  T.ClientId = 'abc' and  T.StatusId  <> '...'".
        strSQL += IIf(strWhere = "", "", " where") + strWhere
        ' Results are always ordered newest first by CreationDate.
        strSQL = strSQL & " ORDER BY " & strTableName & ".CreationDate  DESC"
        ' Only the first table of the returned DataSet is used.
        GetClientDepartmentDataTable = GetDataSet(strSQL).Tables(0)
    End Function

    ''' <summary>
    ''' Applies the same filters in the same order as GetClientDepartmentDataTable, but always
    ''' selects all columns with no joins and returns what Search yields for the SQL.
    ''' </summary>
    Public Overloads Function GetClientDepartments(Optional ByVal bWithOutDelete As Boolean = True, _
                                Optional ByVal gudClientDepartmentId As String = "", Optional ByVal intID As Integer = 0, _
                                        Optional ByVal strDepartmentCode As String = "", _
                                        Optional ByVal strDepartmentName As String = "", _
                                        Optional ByVal strLocation As String = "", _
                                        Optional ByVal gudClientId As String = "", _
                                        Optional ByVal gudStatusId As String = "", _
                                        Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900#, _
                                        Optional ByVal dtCreationDate As DateTime = #1/1/1900#, _
                                        Optional ByVal gudCreatedById As String = "", _
                                       Optional ByVal dtModificationDate As DateTime = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", _
                                       Optional ByVal strClient As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "") As ArrayList
        Dim strSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName()
        Dim strTableName As String = objBaseRecordObject.GetTableName()
        Dim strWhere As String = ""
        If (gudClientDepartmentId.Length > 0) Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".ClientDepartmentId = '" & EscapeSql(gudClientDepartmentId) & "'"
        End If

        If (intID > 0) Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".ID = " & intID & ""
        End If
        If (strDepartmentCode.Length > 0) Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".DepartmentCode like '%" & EscapeSql(strDepartmentCode) & "%'"
        End If

        If (strDepartmentName.Length > 0) Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".DepartmentName like '%" & EscapeSql(strDepartmentName) & "%'"
        End If
        If (strLocation.Length > 0) Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".Location like '%" & EscapeSql(strLocation) & "%'"
        End If
        If (gudClientId.Length > 0) Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".ClientId = '" & EscapeSql(gudClientId) & "'"
        End If
        If (gudStatusId.Length > 0) Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".StatusId = '" & EscapeSql(gudStatusId) & "'"
        End If
        If (dtStatusChangeDate <> #1/1/1900#) Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If (dtCreationDate <> #1/1/1900#) Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If (gudCreatedById.Length > 0) Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".CreatedById = '" & EscapeSql(gudCreatedById) & "'"
        End If
        If (dtModificationDate <> #1/1/1900#) Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If (gudModifyById.Length > 0) Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".ModifyById = '" & EscapeSql(gudModifyById) & "'"
        End If
        If (gudAccountId.Length > 0) Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".AccountId = '" & EscapeSql(gudAccountId) & "'"
        End If

        If (strClient.Length > 0) Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".ClientId in (Select ClientId from tblClient where Name like '%" & EscapeSql(strClient) & "%')"
        End If
        If (strStatus.Length > 0) Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".StatusId in (Select StatusId from tblStatus where Name like '%" & EscapeSql(strStatus) & "%')"
        End If
        If (strAccount.Length > 0) Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".AccountId in (Select AccountId from tblAccount where Name like '%" & EscapeSql(strAccount) & "%')"
        End If


        ' Without this condition, rows carrying the fixed StatusId would be returned along with
        ' all others.
        If (bWithOutDelete) Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If


        strSQL += IIf(strWhere = "", "", " where") + strWhere
        strSQL = strSQL & " ORDER BY " & strTableName & ".CreationDate  DESC"
        ' The ArrayList from Search is returned as is, without further processing.
        GetClientDepartments = Search(strSQL)
    End Function
    ''' <summary>
    ''' Returns True when at least one row has this exact ID under the given account and client and
    ''' does not carry the excluded StatusId.
    ''' </summary>
    Public Function IDCheck(ByVal nID As Integer, ByVal strAccountId As String, ByVal strClientId As String) As Boolean
        Dim strSQL As String
        Dim llResult As System.Collections.ArrayList = New System.Collections.ArrayList()

        ' Account and client are matched exactly, so an ID held by another account or client does
        ' not count; a Nothing argument throws at ToString.
        strSQL = " Select * from " & objBaseRecordObject.GetTableName() & " where ID = " & nID.ToString() & " and statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439' " & " and AccountId = '" & EscapeSql(strAccountId.ToString()) & "' and ClientId = '" & EscapeSql(strClientId.ToString()) & "'"

        llResult = Search(strSQL)
        ' Any count above zero counts as found; duplicate rows make no difference.
        If (llResult.Count > 0) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns the highest ID among this account's rows that do not carry the excluded StatusId, or
    ''' 0 when the account has no such rows.
    ''' </summary>
    Public Function IDCheck(ByVal strAccountId As String) As Integer
        Dim strSQL As String


        ' isnull turns the NULL that MAX gives on no matching rows into 0, so callers get an
        ' integer and never a DBNull.
        strSQL = " Select isnull(MAX(ID),0) AS ID  from " & objBaseRecordObject.GetTableName() & " where statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439' " & " and AccountId = '" & EscapeSql(strAccountId.ToString()) & "'"

        ' An aggregate query with no GROUP BY always yields exactly one row, which makes Rows(0)
        ' present even when nothing matched.
        Return CInt(BaseTable.GetDataSet(strSQL).Tables(0).Rows(0)("ID"))

    End Function
End Class
