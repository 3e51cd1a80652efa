''' <summary>
''' Builds a filtered SELECT over the approval-detail table and returns either a DataTable or the
''' ArrayList that Search produces. Each method shares one filter scheme: an empty string, a date of
''' 1/1/1900 or a sequence number of 0 or less adds no condition, and every other argument adds one
''' condition, with all conditions joined by "and". Exact-id arguments compare a column directly,
''' while name-text arguments match by substring through a subquery on the related table. Unless
''' bWithOutDelete is False, rows with one fixed StatusId are left out, and results are ordered by
''' SequenceOrder.
''' </summary>
Public Class ApprovalDetials
    Inherits BaseTable
    Sub New()
        ' The base class gets a new ApprovalDetial instance here, and both query methods read the
        ' table name from objBaseRecordObject.GetTableName.
        MyBase.New(New ApprovalDetial)
    End Sub
    ''' <summary>
    ''' Doubles each single quote so a value cannot close the quoted SQL literal it is placed in.
    ''' For example, O'Brien becomes O''Brien. Every quoted string argument below passes through
    ''' this.
    ''' </summary>
    Private Shared Function EscapeSql(ByVal strValue As String) As String
        Return Replace(strValue, "'", "''")
    End Function
    ''' <summary>
    ''' Unlike GetApprovalDetials, this method lets the caller pick the columns (strfield), append
    ''' join clauses (strJoin) and ask for the all-zeros ApprovalId. It returns the first table of
    ''' the DataSet that GetDataSet returns.
    ''' </summary>
    Function GetApprovalDetialDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudApprovalDetialId As String = "", Optional ByVal gudApprovalId As String = "", Optional ByVal gudApprovalTypeId As String = "", Optional ByVal gudApprovalBySpecficEmployee As String = "", Optional ByVal gudApprovalbyClientEmployee As String = "", Optional ByVal intSequenceOrder As Integer = 0, Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strApproval As String = "", Optional ByVal strApprovalType As String = "", Optional ByVal strApprovalBySpecficEmploy As String = "", Optional ByVal strApprovalbyClientEmploy As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield As String() = Nothing, Optional ByVal strJoin As String() = Nothing, Optional ByVal bBlankApprovalId As Boolean = False) As DataTable
        Dim mySqlCmd As String = " SELECT "
        Dim TableName As String = objBaseRecordObject.GetTableName
        Dim strWhereClause As String = ""
        Dim i As Integer
        ' With no column list the query uses "*". Otherwise the names are joined with ", ", and "
        ' FROM table" follows the last one, so { "A", "B" } gives "A, B FROM table".
        If strfield Is Nothing Then
            mySqlCmd &= " * FROM " & objBaseRecordObject.GetTableName
        Else
            i = 0
            For Each cf In strfield
                ' The index counter is compared with strfield.Count - 1 so that only the final
                ' column gets the FROM clause instead of a trailing comma.
                If i = strfield.Count - 1 Then
                    mySqlCmd &= cf & " FROM " & objBaseRecordObject.GetTableName
                Else
                    mySqlCmd &= cf & ", "
                End If
                i += 1
            Next
        End If
        ' Join text is added after FROM and before WHERE, each piece preceded by a space. Every
        ' filter column below is qualified with TableName, so a joined table with the same column
        ' names does not make the conditions ambiguous.
        If strJoin IsNot Nothing Then
            For Each cf In strJoin
                mySqlCmd &= " " & cf
            Next
        End If

        ' The first condition gets no prefix because strWhereClause is still empty, and each later
        ' condition is prefixed with " and ". With gudApprovalId "A" and intSequenceOrder 2, the
        ' clause becomes " tbl.ApprovalId = 'A' and  tbl.SequenceOrder = 2".
        If gudApprovalDetialId.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & TableName & ".ApprovalDetialId = '" & EscapeSql(gudApprovalDetialId) & "'"
        End If
        If gudApprovalId.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & TableName & ".ApprovalId = '" & EscapeSql(gudApprovalId) & "'"
        End If
        ' Adds a literal match on the all-zeros ApprovalId. This is separate from the
        ' gudApprovalId test above, and both are ANDed when both are given.
        If bBlankApprovalId Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & TableName & ".ApprovalId = '00000000-0000-0000-0000-000000000000'"
        End If
        If gudApprovalTypeId.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & TableName & ".ApprovalTypeId = '" & EscapeSql(gudApprovalTypeId) & "'"
        End If
        If gudApprovalBySpecficEmployee.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & TableName & ".ApprovalBySpecficEmployee = '" & EscapeSql(gudApprovalBySpecficEmployee) & "'"
        End If
        If gudApprovalbyClientEmployee.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & TableName & ".ApprovalbyClientEmployee = '" & EscapeSql(gudApprovalbyClientEmployee) & "'"
        End If
        ' The sequence number is written unquoted as a number, and only values above zero filter.
        If intSequenceOrder > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & TableName & ".SequenceOrder = " & intSequenceOrder & ""
        End If
        If gudStatusId.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & TableName & ".StatusId = '" & EscapeSql(gudStatusId) & "'"
        End If
        ' The date 1/1/1900 is the default, and a date equal to it adds no condition. Any other
        ' date is formatted by Utilities.SqlDate and compared for equality.
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & TableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & TableName & ".CreatedById = '" & EscapeSql(gudCreatedById) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & TableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & TableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & TableName & ".ModifyById = '" & EscapeSql(gudModifyById) & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & TableName & ".AccountId = '" & EscapeSql(gudAccountId) & "'"
        End If
        ' Name-text filters match a substring of the related table's Name through an IN subquery.
        ' The text is wrapped in % on both sides, so "App" matches any name that contains it.
        If strApproval.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & TableName & ".ApprovalId in (Select ApprovalId from tblApproval where Name like '%" & EscapeSql(strApproval) & "%')"
        End If
        If strApprovalType.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & TableName & ".ApprovalTypeId in (Select ApprovalTypeId from tblApprovalType where Name like '%" & EscapeSql(strApprovalType) & "%')"
        End If
        If strApprovalBySpecficEmploy.Length > 0 Then
            ' Employee names are matched against FirstName + ' ' + LastName, so the search text
            ' may span both parts. For example, "n L" matches a first name of Ann and a last name
            ' of Lee.
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & TableName & ".ApprovalBySpecficEmployee in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" & EscapeSql(strApprovalBySpecficEmploy) & "%')"
        End If
        If strApprovalbyClientEmploy.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & TableName & ".ApprovalbyClientEmployee in (Select ClientEmployeeId from tblClientEmployee where FirstName + ' ' + LastName like '%" & EscapeSql(strApprovalbyClientEmploy) & "%')"
        End If
        If strStatus.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & TableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & EscapeSql(strStatus) & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & TableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & EscapeSql(strAccount) & "%')"
        End If

        ' bWithOutDelete defaults to True, so callers exclude rows with this StatusId unless they
        ' pass False. This condition is added last, after all caller filters.
        If bWithOutDelete Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause &= " " & TableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If


        ' " where" has no trailing space because every condition already starts with one. When no
        ' filter applies, no WHERE keyword is written at all.
        mySqlCmd &= IIf(strWhereClause = "", "", " where") & strWhereClause

        ' The ORDER BY is appended in every case, so rows come back by SequenceOrder.
        mySqlCmd &= " ORDER BY " & TableName & ".SequenceOrder"

        GetApprovalDetialDataTable = GetDataSet(mySqlCmd).Tables(0)

    End Function
    ''' <summary>
    ''' Accepts the same filters as GetApprovalDetialDataTable, but without the column, join or
    ''' all-zeros options. It always selects every column and hands the query to Search.
    ''' </summary>
    Function GetApprovalDetials(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudApprovalDetialId As String = "", Optional ByVal gudApprovalId As String = "", Optional ByVal gudApprovalTypeId As String = "", Optional ByVal gudApprovalBySpecficEmployee As String = "", Optional ByVal gudApprovalbyClientEmployee As String = "", Optional ByVal intSequenceOrder As Integer = 0, Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strApproval As String = "", Optional ByVal strApprovalType As String = "", Optional ByVal strApprovalBySpecficEmploy As String = "", Optional ByVal strApprovalbyClientEmploy As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "") As ArrayList
        Dim mySqlCmd As String = " SELECT * FROM " & objBaseRecordObject.GetTableName
        Dim TableName As String = objBaseRecordObject.GetTableName
        Dim strWhereClause As String = ""
        If gudApprovalDetialId.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & TableName & ".ApprovalDetialId = '" & EscapeSql(gudApprovalDetialId) & "'"
        End If
        If gudApprovalId.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & TableName & ".ApprovalId = '" & EscapeSql(gudApprovalId) & "'"
        End If
        If gudApprovalTypeId.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & TableName & ".ApprovalTypeId = '" & EscapeSql(gudApprovalTypeId) & "'"
        End If
        If gudApprovalBySpecficEmployee.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & TableName & ".ApprovalBySpecficEmployee = '" & EscapeSql(gudApprovalBySpecficEmployee) & "'"
        End If
        If gudApprovalbyClientEmployee.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & TableName & ".ApprovalbyClientEmployee = '" & EscapeSql(gudApprovalbyClientEmployee) & "'"
        End If
        If intSequenceOrder > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & TableName & ".SequenceOrder = " & intSequenceOrder & ""
        End If
        If gudStatusId.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & TableName & ".StatusId = '" & EscapeSql(gudStatusId) & "'"
        End If
        ' Unlike the DataTable method, the date filters here also skip the Date type's default
        ' value, so both Nothing and 1/1/1900 mean no filter.
        If dtStatusChangeDate <> #1/1/1900# AndAlso dtStatusChangeDate <> Nothing Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & TableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & TableName & ".CreatedById = '" & EscapeSql(gudCreatedById) & "'"
        End If
        If dtCreationDate <> #1/1/1900# AndAlso dtCreationDate <> Nothing Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & TableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If dtModificationDate <> #1/1/1900# AndAlso dtModificationDate <> Nothing Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & TableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & TableName & ".ModifyById = '" & EscapeSql(gudModifyById) & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & TableName & ".AccountId = '" & EscapeSql(gudAccountId) & "'"
        End If
        If strApproval.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & TableName & ".ApprovalId in (Select ApprovalId from tblApproval where Name like '%" & EscapeSql(strApproval) & "%')"
        End If
        If strApprovalType.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & TableName & ".ApprovalTypeId in (Select ApprovalTypeId from tblApprovalType where Name like '%" & EscapeSql(strApprovalType) & "%')"
        End If
        If strApprovalBySpecficEmploy.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & TableName & ".ApprovalBySpecficEmployee in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" & EscapeSql(strApprovalBySpecficEmploy) & "%')"
        End If
        If strApprovalbyClientEmploy.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & TableName & ".ApprovalbyClientEmployee in (Select ClientEmployeeId from tblClientEmployee where FirstName + ' ' + LastName like '%" & EscapeSql(strApprovalbyClientEmploy) & "%')"
        End If
        If strStatus.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & TableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & EscapeSql(strStatus) & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & TableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & EscapeSql(strAccount) & "%')"
        End If

        ' This uses the same default exclusion of one fixed StatusId as the DataTable method,
        ' again ANDed after the caller's filters.
        If bWithOutDelete Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause &= " " & TableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        mySqlCmd &= IIf(strWhereClause = "", "", " where") & strWhereClause
        mySqlCmd &= " ORDER BY " & TableName & ".SequenceOrder"
        ' The assembled SQL goes to Search, and its ArrayList is returned as is.
        GetApprovalDetials = Search(mySqlCmd)

    End Function

End Class
