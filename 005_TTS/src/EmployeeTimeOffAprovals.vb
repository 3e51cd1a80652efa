Imports TTSL
''' <summary>
''' Builds SQL text for approval rows from optional filter arguments and runs it through members
''' inherited from BaseTable; no query here uses parameters, so every value is spliced into the
''' string.
''' </summary>
Public Class EmployeeTimeOffAprovals
    Inherits BaseTable
    Public Sub New()
        ' The base class receives a fresh EmployeeTimeOffAproval record; the queries below take
        ' their table name from objBaseRecordObject.GetTableName().
        MyBase.New(New EmployeeTimeOffAproval())
    End Sub
    ''' <summary>
    ''' Doubles each single quote so the value stays inside its quoted SQL literal, e.g. O'Neil
    ''' becomes O''Neil. It does not touch % or _, so those still act as wildcards inside the LIKE
    ''' filters.
    ''' </summary>
    Private Shared Function EscapeSql(ByVal strValue As String) As String
        Return Replace(strValue, "'", "''")
    End Function
    ''' <summary>
    ''' Every filter argument is optional. An empty string, or the date #1/1/1900#, means "do not
    ''' filter on this column". As a result, that exact date can never be used as a filter value.
    ''' Passing Nothing for a string argument fails at its Length check, so callers must pass an
    ''' empty string. The result is the first table returned by GetDataSet.
    ''' </summary>
    Public Function GetEmployeeTimeOffAprovalDataTable(Optional ByVal bWithOutDelete As Boolean = True, _
                         Optional ByVal gudEmployeeTimeOffAprovalId As String = "", Optional ByVal gudEmployeeTimeOffId As String = "", _
                        Optional ByVal gudApprovedById As String = "", Optional ByVal dtApprovedOn As Date = #1/1/1900#, _
                        Optional ByVal gudRejectedById As String = "", Optional ByVal dtRejectedOn As Date = #1/1/1900#, _
                        Optional ByVal strComments As String = "", Optional ByVal gudStatusId As String = "", _
                        Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, _
                        Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, _
                         Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strEmployeeTimeOff As String = "", _
                         Optional ByVal strApprovedBy As String = "", Optional ByVal strRejectedBy As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", _
                         Optional ByVal strfield As String() = Nothing, Optional ByVal strJoin As String() = Nothing) As DataTable
        Dim objDT As DataTable
        Dim strSQL As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName()
        Dim filter As String = ""
        ' With no column list the query selects every column. The column list is used as given, so
        ' qualify names when strJoin adds tables that share column names.
        If strfield Is Nothing Then
            strSQL = strSQL & " " & "* FROM " & objBaseRecordObject.GetTableName()
        Else
            Dim counter As Integer = 0
            For Each strIndvidulField As String In strfield
                ' The FROM clause is attached only after the last field, so {"A", "B"} gives "
                ' SELECT A, B FROM <table>". An empty, non-Nothing array never enters the loop,
                ' which leaves the text with no FROM clause.
                If counter = strfield.Count - 1 Then
                    strSQL = strSQL & strIndvidulField & " " & "FROM " & objBaseRecordObject.GetTableName()
                Else
                    strSQL = strSQL & strIndvidulField & ", "
                End If
                counter = counter + 1
            Next
        End If

        ' Join strings are appended after FROM and before WHERE, each preceded by one space. Each
        ' string must therefore be a complete clause, such as "LEFT JOIN x ON ...".
        If Not strJoin Is Nothing Then
            For Each strJoinFields As String In strJoin
                strSQL = strSQL & " " & strJoinFields & ""
            Next
        End If
        ' Each active filter is prefixed with " and " except the first, and every one starts with
        ' a space. For example, gudEmployeeTimeOffId "abc" alone, with bWithOutDelete True, yields
        ' " WHERE <table>.EmployeeTimeOffId = 'abc' and <table>.StatusId <> '<fixed id>'" after
        ' the where keyword is added.
        If gudEmployeeTimeOffAprovalId.Length > 0 Then
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".EmployeeTimeOffAprovalId = '" & EscapeSql(gudEmployeeTimeOffAprovalId) & "'"
        End If
        If gudEmployeeTimeOffId.Length > 0 Then
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".EmployeeTimeOffId = '" & EscapeSql(gudEmployeeTimeOffId) & "'"
        End If
        If gudApprovedById.Length > 0 Then
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".ApprovedById = '" & EscapeSql(gudApprovedById) & "'"
        End If
        ' Dates are formatted by Utilities.SqlDate and compared for exact equality, so a stored
        ' time part must match too.
        If dtApprovedOn <> #1/1/1900# Then
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".ApprovedOn = '" & Utilities.SqlDate(dtApprovedOn) & "'"
        End If
        If gudRejectedById.Length > 0 Then
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".RejectedById = '" & EscapeSql(gudRejectedById) & "'"
        End If
        If dtRejectedOn <> #1/1/1900# Then
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".RejectedOn = '" & Utilities.SqlDate(dtRejectedOn) & "'"
        End If
        ' Comments is a substring match: the text is wrapped in % on both sides.
        If strComments.Length > 0 Then
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".Comments like '%" & EscapeSql(strComments) & "%'"
        End If
        If gudStatusId.Length > 0 Then
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".StatusId = '" & EscapeSql(gudStatusId) & "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".CreatedById = '" & EscapeSql(gudCreatedById) & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".ModifyById = '" & EscapeSql(gudModifyById) & "'"
        End If
        If gudAccountId.Length > 0 Then
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".AccountId = '" & EscapeSql(gudAccountId) & "'"
        End If
        If strEmployeeTimeOff.Length > 0 Then
            ' Name-based filters match by subquery instead of id. Any row whose linked record name
            ' contains the text qualifies, so one word can select many parents.
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".EmployeeTimeOffId in (Select EmployeeTimeOffId from tblEmployeeTimeOff where Name like '%" & EscapeSql(strEmployeeTimeOff) & "%')"
        End If
        If strApprovedBy.Length > 0 Then
            ' The search text is compared with first and last name joined by a single space, so
            ' "Ann Lee" can match across the two columns.
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".ApprovedById in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" & EscapeSql(strApprovedBy) & "%')"
        End If
        If strRejectedBy.Length > 0 Then
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".RejectedById in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" & EscapeSql(strRejectedBy) & "%')"
        End If
        If strStatus.Length > 0 Then
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & EscapeSql(strStatus) & "%')"
        End If
        If strAccount.Length > 0 Then
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & EscapeSql(strAccount) & "%')"
        End If
        ' When bWithOutDelete is True, which is the default, rows whose StatusId equals this one
        ' fixed id are left out. Pass False to include them.
        If bWithOutDelete Then
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        ' The where keyword is added only when at least one filter exists. Its missing trailing
        ' space is covered by the leading space on each filter.
        strSQL = strSQL & IIf(filter = "", "", " where") & filter
        ' No direction is given, so rows come back in ascending CreationDate order.
        strSQL = strSQL & " ORDER BY " & strTableName & ".CreationDate "
        objDT = GetDataSet(strSQL).Tables(0)
        GetEmployeeTimeOffAprovalDataTable = objDT
    End Function
    ''' <summary>
    ''' Returns True when at least one approval for this time-off and account exists with a
    ''' SequenceOrder below intSequence. That approval must not carry the excluded status, and its
    ''' time-off must have the fixed StatusId in the where clause.
    ''' </summary>
    Public Function IsEmployeeTimeOffSequnceRight(ByVal strAccountId As String, ByVal strEmployeeTimeOffId As String, ByVal intSequence As Integer) As Boolean
        Dim objDT As DataTable
        ' Grouping by SequenceOrder returns one row per distinct earlier sequence. For example,
        ' with intSequence 3 and live approvals at orders 1 and 2, there are two rows and the
        ' result is True. With intSequence 1, only orders 0 or below can count. The where
        ' condition on tblEmployeeTimeOff.StatusId drops approvals with no matching time-off, even
        ' though the join is outer. intSequence is an Integer, so it is concatenated without
        ' quotes.
        Dim strSQL As String = "SELECT max(tblEmployeeTimeOffAproval.EmployeeTimeOffAprovalId) as EmployeeTimeOffAprovalId, max(tblEmployeeTimeOffAproval.SequenceOrder) as SequenceOrder, max(tblEmployeeTimeOff.EmployeeTimeOffId) FROM tblEmployeeTimeOffAproval  LEFT OUTER JOIN  tblEmployeeTimeOff ON tblEmployeeTimeOffAproval.EmployeeTimeOffId = tblEmployeeTimeOff.EmployeeTimeOffId    LEFT OUTER JOIN tblEmployee ON tblEmployeeTimeOff.EmployeeId = tblEmployee.EmployeeId where   tblEmployeeTimeOff.StatusId = '12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5' and  tblEmployeeTimeOffAproval.AccountId = '" & EscapeSql(strAccountId) & "' and  tblEmployeeTimeOffAproval.SequenceOrder < " & intSequence & " and  tblEmployeeTimeOffAproval.StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'  and tblEmployeeTimeOffAproval.EmployeeTimeOffId = '" & EscapeSql(strEmployeeTimeOffId) & "' Group By tblEmployeeTimeOffAproval.SequenceOrder"
        objDT = GetDataSet(strSQL).Tables(0)
        ' Only whether any row came back matters; the MAX values selected are not read.
        If objDT.Rows.Count > 0 Then
            IsEmployeeTimeOffSequnceRight = True
        Else
            IsEmployeeTimeOffSequnceRight = False
        End If

    End Function

    ''' <summary>
    ''' This takes the same filters as GetEmployeeTimeOffAprovalDataTable, plus intSequenceOrder,
    ''' but it has no column list or joins. It returns whatever the inherited Search produces for
    ''' the SQL, as an ArrayList.
    ''' </summary>
    Public Function GetEmployeeTimeOffAprovals(Optional ByVal bWithOutDelete As Boolean = True, _
                        Optional ByVal gudEmployeeTimeOffAprovalId As String = "", Optional ByVal gudEmployeeTimeOffId As String = "", _
                       Optional ByVal gudApprovedById As String = "", Optional ByVal dtApprovedOn As Date = #1/1/1900#, _
                       Optional ByVal gudRejectedById As String = "", Optional ByVal dtRejectedOn As Date = #1/1/1900#, _
                       Optional ByVal strComments As String = "", Optional ByVal gudStatusId As String = "", _
                       Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, _
                       Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, _
                        Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strEmployeeTimeOff As String = "", _
                        Optional ByVal strApprovedBy As String = "", Optional ByVal strRejectedBy As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal intSequenceOrder As Integer = 0) As ArrayList
        ' This always selects every column of the single table, because this method accepts no
        ' joins.
        Dim strSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName()
        Dim strTableName As String = objBaseRecordObject.GetTableName()
        Dim filter As String = ""
        If gudEmployeeTimeOffAprovalId.Length > 0 Then
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".EmployeeTimeOffAprovalId = '" & EscapeSql(gudEmployeeTimeOffAprovalId) & "'"
        End If
        If gudEmployeeTimeOffId.Length > 0 Then
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".EmployeeTimeOffId = '" & EscapeSql(gudEmployeeTimeOffId) & "'"
        End If
        If gudApprovedById.Length > 0 Then
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".ApprovedById = '" & EscapeSql(gudApprovedById) & "'"
        End If
        ' Zero or a negative value means no SequenceOrder filter, so a row stored with order 0
        ' cannot be selected by sequence here. The value is numeric and is written unquoted.
        If intSequenceOrder > 0 Then
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".SequenceOrder = " & intSequenceOrder & ""
        End If
        If dtApprovedOn <> #1/1/1900# Then
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".ApprovedOn = '" & Utilities.SqlDate(dtApprovedOn) & "'"
        End If
        If gudRejectedById.Length > 0 Then
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".RejectedById = '" & EscapeSql(gudRejectedById) & "'"
        End If
        If dtRejectedOn <> #1/1/1900# Then
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".RejectedOn = '" & Utilities.SqlDate(dtRejectedOn) & "'"
        End If
        ' This is the same substring match as in the DataTable variant. Keep the two filter lists
        ' in step when adding a column, since they are maintained separately.
        If strComments.Length > 0 Then
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".Comments like '%" & EscapeSql(strComments) & "%'"
        End If
        If gudStatusId.Length > 0 Then
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".StatusId = '" & EscapeSql(gudStatusId) & "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".CreatedById = '" & EscapeSql(gudCreatedById) & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".ModifyById = '" & EscapeSql(gudModifyById) & "'"
        End If
        If gudAccountId.Length > 0 Then
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".AccountId = '" & EscapeSql(gudAccountId) & "'"
        End If
        If strEmployeeTimeOff.Length > 0 Then
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".EmployeeTimeOffId in (Select EmployeeTimeOffId from tblEmployeeTimeOff where Name like '%" & EscapeSql(strEmployeeTimeOff) & "%')"
        End If
        If strApprovedBy.Length > 0 Then
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".ApprovedById in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" & EscapeSql(strApprovedBy) & "%')"
        End If
        If strRejectedBy.Length > 0 Then
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".RejectedById in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" & EscapeSql(strRejectedBy) & "%')"
        End If
        If strStatus.Length > 0 Then
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & EscapeSql(strStatus) & "%')"
        End If
        If strAccount.Length > 0 Then
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & EscapeSql(strAccount) & "%')"
        End If
        ' The default again hides rows carrying the fixed StatusId. This matches the rule
        ' IsEmployeeTimeOffSequnceRight applies to approvals.
        If bWithOutDelete Then
            filter = filter & IIf(filter = "", "", " and ") & " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        strSQL = strSQL & IIf(filter = "", "", " where") & filter
        strSQL = strSQL & " ORDER BY " & strTableName & ".CreationDate "
        ' The SQL text goes to the inherited Search, and its result is returned unchanged.
        GetEmployeeTimeOffAprovals = Search(strSQL)
    End Function

End Class
