Option Strict Off

Imports System.Data
Imports System.Data.SqlClient
Imports TTS.BaseRecord


''' <summary>
''' Builds SQL text for the approval table and runs it through the inherited data helpers. Two
''' search methods share one filter scheme, and one fixed status value is excluded by default. In
''' that scheme each non-empty argument adds an equality, LIKE or name-subquery condition, joined
''' with "and" and prefixed by " where" only if any exist. One method returns a DataTable and lets
''' the caller pick columns, add joins and group by expense; the other returns the ArrayList from
''' Search. A separate check looks for approvals of one expense below a given sequence order, and a
''' delete method removes one row by primary key. String values are embedded as SQL literals with
''' single quotes doubled.
''' </summary>
Public Class AccountExpenseDetailApprovals
    Inherits TTS.BaseTable


    ''' <summary>
    ''' Hands the base class a new approval record; the table name and primary key field used by the
    ''' queries below are read from objBaseRecordObject.
    ''' </summary>
    Public Sub New()
        MyBase.New(New TTS.AccountExpenseDetailApproval)
    End Sub

    ''' <summary>
    ''' Returns True when the given account and account expense have at least one approval with the
    ''' required StatusId and a SequenceOrder strictly below intSequence. Example: with intSequence
    ''' 3 and matching rows at orders 1 and 2, the query gives two groups and the result is True. If
    ''' the only matching rows are at order 3 or above, the result is False.
    ''' </summary>
    Public Function IsAccountExpenseSequnceRight(ByVal strAccountId As String, ByVal strAccountExpenseId As String, ByVal intSequence As Integer) As Boolean

        Dim dtAccountExpenseDetailApprovals As DataTable
        Dim strSQL As String

        ' Grouping by SequenceOrder yields one row per distinct order, so the max() columns only
        ' pick values within each group, and the caller uses nothing but the row count. The inner
        ' join to tblEmployee means an approval counts only when its expense's EmployeeId matches
        ' an employee row, even though the joins before it are outer. Both ids are embedded with
        ' single quotes doubled, so O'Neil becomes O''Neil, and intSequence is concatenated as a
        ' number.
        strSQL = "SELECT max(tblAccountExpenseDetailApproval.AccountExpenseDetailApprovalId) as AccountExpenseDetailApprovalId, " & _
                            "max(tblAccountExpenseDetailApproval.SequenceOrder) as SequenceOrder, " & _
                            "max(tblAccountExpenseDetailApproval.AccountExpenseId)" & _
                            "FROM tblAccountExpenseDetailApproval " & _
                            " LEFT OUTER JOIN tblAccountExpense on " & _
                            "tblAccountExpenseDetailApproval.AccountExpenseId = tblAccountExpense.AccountExpenseId " & _
                            " LEFT OUTER JOIN tblAccountExpenseDetail on " & _
                            "tblAccountExpenseDetailApproval.AccountExpenseDetailId = tblAccountExpenseDetail.AccountExpenseDetailId " & _
                            " Inner JOIN tblEmployee on " & _
                            "tblAccountExpense.EmployeeId = tblEmployee.EmployeeId" & _
                            " LEFT OUTER JOIN tblCurrency on " & _
                            "tblAccountExpenseDetail.CurrencyId = tblCurrency.CurrencyId" & _
                            " where " & _
                           "  tblAccountExpenseDetailApproval.StatusId = '12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5' and " & _
                           " tblAccountExpenseDetailApproval.AccountId = '" & Replace(strAccountId, "'", "''") & "' and " & _
                           " tblAccountExpenseDetailApproval.SequenceOrder < " & intSequence & " and " & _
                           " tblAccountExpenseDetailApproval.StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439' " & _
                          " and tblAccountExpenseDetailApproval.AccountExpenseId = '" & Replace(strAccountExpenseId, "'", "''") & "' " & _
                         "Group By tblAccountExpenseDetailApproval.sequenceOrder"


        ' Only the first table of the returned data set is read.
        dtAccountExpenseDetailApprovals = GetDataSet(strSQL).Tables(0)
        If dtAccountExpenseDetailApprovals.Rows.Count > 0 Then
            Return True
        End If
        Return False


    End Function

    ''' <summary>
    ''' Every filter is optional: an empty string, the 1/1/1900 date or a zero sequence order skips
    ''' that filter. strfield chooses the select list and strJoin adds join clauses.
    ''' bWithOutSubmitted and bWithOutDelete each exclude one fixed status value, and bGroupBy
    ''' groups the result by AccountExpenseId.
    ''' </summary>
    Public Function GetAccountExpenseDetailApprovalDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudAccountExpenseDetailApprovalId As String = "", Optional ByVal gudAccountExpenseDetailId As String = "", Optional ByVal gudApprovedById As String = "", Optional ByVal dtApprovedOn As Date = #1/1/1900#, Optional ByVal gudStatusId As String = "", Optional ByVal strComments As String = "", Optional ByVal gudProjectId As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal gudAccountExpenseId As String = "", Optional ByVal bySequenceOrder As Byte = Nothing, Optional ByVal gudApprovalDetailId As String = "", Optional ByVal strAccountExpenseDetail As String = "", Optional ByVal strApprovedBy As String = "", Optional ByVal strStatus As String = "", Optional ByVal strProject As String = "", Optional ByVal strAccount As String = "", Optional ByVal strAccountExpense As String = "", Optional ByVal strApprovalDetail As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing, Optional ByVal bWithOutSubmitted As Boolean = False, Optional ByVal bGroupBy As Boolean = False) As DataTable

        Dim dtAccountExpenseDetailApprovals As DataTable
        Dim strSQL As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strWhereCondition As String = ""

        Dim str2 As String

        ' Without strfield every column is selected. Otherwise the names are joined with ", " and
        ' FROM follows the last one, so {"A","B"} gives " SELECT A, B FROM" plus the table name.
        ' An empty array runs no iterations and adds no FROM clause.
        If strfield Is Nothing Then
            strSQL &= " * FROM " & objBaseRecordObject.GetTableName()
        Else
            Dim index As Integer
            Dim field As String
            index = 0
            For Each field In strfield
                If index = strfield.Count - 1 Then
                    strSQL &= field & " FROM " & objBaseRecordObject.GetTableName()
                Else
                    strSQL &= field & ", "
                End If
                index = index + 1
            Next
        End If

        ' Join texts are appended verbatim, separated by single spaces, after FROM and before
        ' WHERE. Each one must therefore be a complete clause such as "LEFT OUTER JOIN x ON ...".
        If Not strJoin Is Nothing Then

            For Each str2 In strJoin
                strSQL &= " " & str2
            Next

        End If

        ' Each filter adds " and " only once the condition is non-empty; with Option Strict Off
        ' the Object returned by IIf concatenates as a string. Setting gudStatusId "S" and
        ' gudAccountId "A" yields " table.StatusId = 'S' and  table.AccountId = 'A'", in the order
        ' the checks appear below.
        If gudAccountExpenseDetailApprovalId.Length > 0 Then
            strWhereCondition &= IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".AccountExpenseDetailApprovalId = '" & Replace(gudAccountExpenseDetailApprovalId, "'", "''") & "'"
        End If

        If gudAccountExpenseDetailId.Length > 0 Then
            strWhereCondition &= IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".AccountExpenseDetailId = '" & Replace(gudAccountExpenseDetailId, "'", "''") & "'"
        End If

        If gudApprovedById.Length > 0 Then
            strWhereCondition &= IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".ApprovedById = '" & Replace(gudApprovedById, "'", "''") & "'"
        End If

        ' 1/1/1900 is the default that turns this filter off. Any other date must equal ApprovedOn
        ' exactly, in the text form Utilities.SqlDate produces.
        If dtApprovedOn <> #1/1/1900# Then
            strWhereCondition &= IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".ApprovedOn = '" & Utilities.SqlDate(dtApprovedOn) & "'"
        End If

        If gudStatusId.Length > 0 Then
            strWhereCondition &= IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".StatusId = '" & Replace(gudStatusId, "'", "''") & "'"
        End If

        ' Comments match as a substring, so "late" finds "was late today". Any % or _ in the text
        ' is still read by LIKE as a wildcard.
        If strComments.Length > 0 Then
            strWhereCondition &= IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".Comments like '%" & Replace(strComments, "'", "''") & "%'"
        End If

        If gudProjectId.Length > 0 Then
            strWhereCondition &= IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".ProjectId = '" & Replace(gudProjectId, "'", "''") & "'"
        End If

        If gudAccountId.Length > 0 Then
            strWhereCondition &= IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".AccountId = '" & Replace(gudAccountId, "'", "''") & "'"
        End If

        If gudAccountExpenseId.Length > 0 Then
            strWhereCondition &= IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".AccountExpenseId = '" & Replace(gudAccountExpenseId, "'", "''") & "'"
        End If

        ' Nothing for a Byte is 0, so this filter applies only to orders 1 to 255. An order of 0
        ' can never be searched for.
        If bySequenceOrder > Nothing Then
            strWhereCondition &= IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".SequenceOrder = " & bySequenceOrder & ""
        End If

        If gudApprovalDetailId.Length > 0 Then
            strWhereCondition &= IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".ApprovalDetailId = '" & Replace(gudApprovalDetailId, "'", "''") & "'"
        End If

        ' The name-based filters from here on do not take an id. Each one matches a substring of a
        ' name in the related table through an IN subquery.
        If strAccountExpenseDetail.Length > 0 Then
            strWhereCondition &= IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".AccountExpenseDetailId in (Select AccountExpenseDetailId from tblAccountExpenseDetail where Name like '%" + Replace(strAccountExpenseDetail, "'", "''") + "%')"
        End If

        ' Names are compared as FirstName, a space, then LastName, so "n S" matches "John Smith"
        ' across the boundary.
        If strApprovedBy.Length > 0 Then
            strWhereCondition &= IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".ApprovedById in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" + Replace(strApprovedBy, "'", "''") + "%')"
        End If

        If strStatus.Length > 0 Then
            strWhereCondition &= IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" + Replace(strStatus, "'", "''") + "%')"
        End If

        If strProject.Length > 0 Then
            strWhereCondition &= IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".ProjectId in (Select ProjectId from tblProject where ProjectName like '%" + Replace(strProject, "'", "''") + "%')"
        End If

        If strAccount.Length > 0 Then
            strWhereCondition &= IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" + Replace(strAccount, "'", "''") + "%')"
        End If

        If strAccountExpense.Length > 0 Then
            strWhereCondition &= IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".AccountExpenseId in (Select AccountExpenseId from tblAccountExpense where Name like '%" + Replace(strAccountExpense, "'", "''") + "%')"
        End If

        If strApprovalDetail.Length > 0 Then
            strWhereCondition &= IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".ApprovalDetailId in (Select ApprovalDetailId from tblApprovalDetail where Name like '%" + Replace(strApprovalDetail, "'", "''") + "%')"
        End If

        ' Both exclusions are appended after all other filters. bWithOutSubmitted drops the status
        ' value that IsAccountExpenseSequnceRight requires. bWithOutDelete, on by default, drops
        ' the status value that method excludes.
        If bWithOutSubmitted Then
            strWhereCondition &= IIf(strWhereCondition = "", "", " and ")
            strWhereCondition &= " " & strTableName & ".StatusId  <> '12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5'"
        End If

        If bWithOutDelete Then

            strWhereCondition &= IIf(strWhereCondition = "", "", " and ")
            strWhereCondition &= " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        ' " where" needs no trailing space because every condition starts with one.
        strSQL &= IIf(strWhereCondition = "", "", " where") & strWhereCondition


        ' Grouping is added after WHERE. With the default "*" select list SQL Server rejects a
        ' grouped query, so strfield must then list only AccountExpenseId or aggregate
        ' expressions.
        If bGroupBy Then
            strSQL &= " Group By " & strTableName & ".AccountExpenseId"
        End If

        ' The first table of the data set is returned as is; no matching rows gives an empty
        ' table.
        dtAccountExpenseDetailApprovals = GetDataSet(strSQL).Tables(0)
        Return dtAccountExpenseDetailApprovals

    End Function


    ''' <summary>
    ''' Applies the same filters as GetAccountExpenseDetailApprovalDataTable but without column
    ''' choice, joins, the bWithOutSubmitted exclusion or grouping. The SQL text goes to the
    ''' inherited Search, whose ArrayList is returned unchanged.
    ''' </summary>
    Public Function GetAccountExpenseDetailApprovals(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudAccountExpenseDetailApprovalId As String = "", Optional ByVal gudAccountExpenseDetailId As String = "", Optional ByVal gudApprovedById As String = "", Optional ByVal dtApprovedOn As Date = #1/1/1900#, Optional ByVal gudStatusId As String = "", Optional ByVal strComments As String = "", Optional ByVal gudProjectId As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal gudAccountExpenseId As String = "", Optional ByVal bySequenceOrder As Byte = Nothing, Optional ByVal gudApprovalDetailId As String = "", Optional ByVal strAccountExpenseDetail As String = "", Optional ByVal strApprovedBy As String = "", Optional ByVal strStatus As String = "", Optional ByVal strProject As String = "", Optional ByVal strAccount As String = "", Optional ByVal strAccountExpense As String = "", Optional ByVal strApprovalDetail As String = "") As ArrayList

        ' Selects all columns, so whatever Search builds from each row gets the full record.
        Dim strSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName()
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strWhereCondition As String = ""

        If gudAccountExpenseDetailApprovalId.Length > 0 Then
            strWhereCondition &= IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".AccountExpenseDetailApprovalId = '" & Replace(gudAccountExpenseDetailApprovalId, "'", "''") & "'"
        End If

        If gudAccountExpenseDetailId.Length > 0 Then
            strWhereCondition &= IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".AccountExpenseDetailId = '" & Replace(gudAccountExpenseDetailId, "'", "''") & "'"
        End If

        If gudApprovedById.Length > 0 Then
            strWhereCondition &= IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".ApprovedById = '" & Replace(gudApprovedById, "'", "''") & "'"
        End If

        If dtApprovedOn <> #1/1/1900# Then
            strWhereCondition &= IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".ApprovedOn = '" & Utilities.SqlDate(dtApprovedOn) & "'"
        End If

        If gudStatusId.Length > 0 Then
            strWhereCondition &= IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".StatusId = '" & Replace(gudStatusId, "'", "''") & "'"
        End If

        If strComments.Length > 0 Then
            strWhereCondition &= IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".Comments like '%" & Replace(strComments, "'", "''") & "%'"
        End If

        If gudProjectId.Length > 0 Then
            strWhereCondition &= IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".ProjectId = '" & Replace(gudProjectId, "'", "''") & "'"
        End If

        If gudAccountId.Length > 0 Then
            strWhereCondition &= IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".AccountId = '" & Replace(gudAccountId, "'", "''") & "'"
        End If

        If gudAccountExpenseId.Length > 0 Then
            strWhereCondition &= IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".AccountExpenseId = '" & Replace(gudAccountExpenseId, "'", "''") & "'"
        End If

        If bySequenceOrder > Nothing Then
            strWhereCondition &= IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".SequenceOrder = " & bySequenceOrder & ""
        End If

        If gudApprovalDetailId.Length > 0 Then
            strWhereCondition &= IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".ApprovalDetailId = '" & Replace(gudApprovalDetailId, "'", "''") & "'"
        End If

        If strAccountExpenseDetail.Length > 0 Then
            strWhereCondition &= IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".AccountExpenseDetailId in (Select AccountExpenseDetailId from tblAccountExpenseDetail where Name like '%" + Replace(strAccountExpenseDetail, "'", "''") + "%')"
        End If

        If strApprovedBy.Length > 0 Then
            strWhereCondition &= IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".ApprovedById in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" + Replace(strApprovedBy, "'", "''") + "%')"
        End If

        If strStatus.Length > 0 Then
            strWhereCondition &= IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" + Replace(strStatus, "'", "''") + "%')"
        End If

        If strProject.Length > 0 Then
            strWhereCondition &= IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".ProjectId in (Select ProjectId from tblProject where ProjectName like '%" + Replace(strProject, "'", "''") + "%')"
        End If

        If strAccount.Length > 0 Then
            strWhereCondition &= IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" + Replace(strAccount, "'", "''") + "%')"
        End If

        If strAccountExpense.Length > 0 Then
            strWhereCondition &= IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".AccountExpenseId in (Select AccountExpenseId from tblAccountExpense where Name like '%" + Replace(strAccountExpense, "'", "''") + "%')"
        End If

        If strApprovalDetail.Length > 0 Then
            strWhereCondition &= IIf(strWhereCondition = "", "", " and ") & " " & strTableName & ".ApprovalDetailId in (Select ApprovalDetailId from tblApprovalDetail where Name like '%" + Replace(strApprovalDetail, "'", "''") + "%')"
        End If

        ' bWithOutDelete defaults to True here as well, so rows with that status are returned only
        ' when the caller passes False.
        If bWithOutDelete Then

            strWhereCondition &= IIf(strWhereCondition = "", "", " and ")
            strWhereCondition &= " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        strSQL &= IIf(strWhereCondition = "", "", " where") & strWhereCondition
        Return Search(strSQL)

    End Function

    ''' <summary>
    ''' Removes the row outright by primary key instead of filtering on a status, and returns the
    ''' Boolean from ExecuteSQL. An id that matches no row deletes nothing.
    ''' </summary>
    Public Function DeleteAccountExpenseDetailApproval(ByVal strAccountExpenseDetailApprovalId As String) As Boolean
        Dim strSQL As String
        strSQL = " Delete from " & objBaseRecordObject.GetTableName() & " where " & objBaseRecordObject.GetPrimaryFieldName() & " = '" & Replace(strAccountExpenseDetailApprovalId, "'", "''") & "'"
        Return ExecuteSQL(strSQL)
    End Function

End Class
