Imports System
Imports System.Data

''' <summary>
''' Queries the timesheet detail approval table by building raw SQL strings and running them through
''' the inherited BaseTable helpers. One method checks whether a timesheet has an approval row at a
''' lower sequence order, with both the timesheet and the approval row carrying fixed status id
''' literals. The other two build the same optional-filter WHERE clause. One returns a DataTable and
''' accepts an optional column list and raw join text; the other returns the ArrayList produced by
''' the inherited Search. A filter is added only when its argument differs from its default, filters
''' are joined with ' and ', string values are embedded as quoted literals with single quotes
''' doubled, and rows come back ordered by CreationDate.
''' </summary>
Public Class TimesheetDetailApprovals
    Inherits BaseTable
#Region "Constructor"
    ''' <summary>
    ''' Hands a new TimesheetDetailApproval record to the base constructor; both query builders
    ''' below read their table name from the base's objBaseRecordObject through GetTableName.
    ''' </summary>
    Public Sub New()
        MyBase.New(New TimesheetDetailApproval())
    End Sub
#End Region

#Region "Functions"

    ''' <summary>
    ''' Returns True when the query yields at least one group, so the result only says whether a
    ''' matching earlier step exists, not how many or which. A row must belong to strTimesheetId and
    ''' strAccountId, have a SequenceOrder strictly below intSequence, carry the fixed approval
    ''' StatusId literal, and join to a timesheet whose StatusId equals the other literal. Example:
    ''' intSequence = 3 with matching rows at orders 1 and 2 gives two groups and True; with
    ''' intSequence = 1 only rows at order 0 or lower could match.
    ''' </summary>
    Public Function IsTimesheetSequnceRight(ByVal strAccountId As String, ByVal strTimesheetId As String, ByVal intSequence As Integer) As Boolean
        Dim sSQL As String
        Dim dt As DataTable
        ' Grouping by SequenceOrder yields one row per distinct earlier order, each holding the
        ' max ids within that order. The WHERE test on tblTimesheet.StatusId drops rows with no
        ' joined timesheet, so that LEFT OUTER JOIN acts like an inner join. The joins to
        ' tblTimesheetDetail and tblEmployee add no condition. Quotes in the two id strings are
        ' doubled so they stay inside their literals, and intSequence, an Integer, is written
        ' unquoted.
        sSQL = "SELECT max(tblTimesheetDetailApproval.TimesheetDetailApprovalId) as TimesheetDetailApprovalId, " _
        & "max(tblTimesheetDetailApproval.SequenceOrder) as SequenceOrder, " _
        & "max(tblTimesheetDetailApproval.TimesheetId)" _
        & "FROM tblTimesheetDetailApproval " _
        & " LEFT OUTER JOIN tblTimesheet on tblTimesheetDetailApproval.TimesheetId = tblTimesheet.TimesheetId " _
        & " LEFT OUTER JOIN tblTimesheetDetail on tblTimesheetDetailApproval.TimesheetDetailId = tblTimesheetDetail.TimesheetDetailId " _
        & " LEFT OUTER JOIN tblEmployee on tblTimesheet.EmployeeId = tblEmployee.EmployeeId" _
        & " where  " _
        & " tblTimesheet.StatusId = '12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5' and " _
        & " tblTimesheetDetailApproval.AccountId = '" & Replace(strAccountId, "'", "''") & "' and " _
        & " tblTimesheetDetailApproval.SequenceOrder < " & intSequence & " and " _
        & " tblTimesheetDetailApproval.StatusId  = 'ac0122d5-3eb2-4d37-adc4-ec6210805968' " _
        & " and tblTimesheetDetailApproval.TimesheetId = '" & Replace(strTimesheetId, "'", "''") & "' " _
        & "Group By tblTimesheetDetailApproval.sequenceOrder"
        ' Only the first table of the returned DataSet is read, and none of its column values are
        ' used; only the row count matters.
        dt = BaseTable.GetDataSet(sSQL).Tables(0)
        If dt.Rows.Count > 0 Then
            Return True
        End If
        ' Reached when no group is returned, including when intSequence is at or below every
        ' stored order.
        Return False
    End Function

    ''' <summary>
    ''' Each filter argument is skipped while it holds its default: an empty string, the #1/1/1900#
    ''' sentinel date, or 0 for bySequenceOrder. String arguments must not be Nothing, because
    ''' .Length is read on each of them. When strfield is given, its entries replace '*'. Entries in
    ''' strJoin are appended verbatim after the table name and before WHERE, so every column named
    ''' in strfield must come from the base table or from those joins.
    ''' </summary>
    Public Function GetTimesheetDetailApprovalDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudTimesheetDetailApprovalId As String = "", Optional ByVal gudTimesheetDetailId As String = "", Optional ByVal gudApprovedById As String = "", Optional ByVal dtApprovedOn As DateTime = #1/1/1900#, Optional ByVal gudStatusId As String = "", Optional ByVal strComments As String = "", Optional ByVal gudProjectId As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal gudTimesheetId As String = "", Optional ByVal bySequenceOrder As Byte = Nothing, Optional ByVal gudApprovalDetailId As String = "", Optional ByVal dtRejectionOn As DateTime = #1/1/1900#, Optional ByVal gudRejectedById As String = "", Optional ByVal gudTimesheetStatusId As String = "", Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900#, Optional ByVal dtCreationDate As DateTime = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As DateTime = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal strTimesheetDetail As String = "", Optional ByVal strApprovedBy As String = "", Optional ByVal strStatus As String = "", Optional ByVal strProject As String = "", Optional ByVal strAccount As String = "", Optional ByVal strTimesheet As String = "", Optional ByVal strApprovalDetail As String = "", Optional ByVal strRejectedBy As String = "", Optional ByVal strTimesheetStatus As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim strSQL As String = " SELECT "
        ' Every filter column is qualified with this table name, which keeps the conditions
        ' unambiguous when strJoin brings in tables with the same column names.
        Dim strTableName As String = objBaseRecordObject.GetTableName
        ' Collects conditions without the WHERE keyword. It stays empty only when no filter
        ' applies and bWithOutDelete is False, and then no WHERE is emitted.
        Dim lwhere As String = ""

        ' A non-Nothing strfield needs at least one entry, because FROM is appended only together
        ' with its last entry.
        If strfield Is Nothing Then
            strSQL += " * FROM " + objBaseRecordObject.GetTableName
        Else
            ' i tracks the position so the last name can be told apart from the others. Example:
            ' {"A", "B"} produces 'A, B FROM ' followed by the table name.
            Dim i As Integer = 0  ' Counter
            For Each strfieldName As String In strfield
                If i = strfield.Count - 1 Then
                    strSQL += strfieldName + " FROM " + objBaseRecordObject.GetTableName
                Else
                    strSQL += strfieldName + ", "
                End If
                i = i + 1
            Next


        End If
        ' Each join gets only a leading space, so every entry must be a complete clause with its
        ' own ON condition.
        If strJoin IsNot Nothing Then
            For Each strJoinNew As String In strJoin
                strSQL += " " + strJoinNew
            Next
        End If
        ' Each block below follows the same pattern: prepend ' and ' unless lwhere is still empty,
        ' then append one condition. Example: a gudTimesheetId of T1 with the other filters at
        ' their defaults and bWithOutDelete True gives the TimesheetId = 'T1' test, then ' and ',
        ' then the StatusId <> test.
        If gudTimesheetDetailApprovalId.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".TimesheetDetailApprovalId = '" + Replace(gudTimesheetDetailApprovalId, "'", "''") + "'"
        End If
        If gudTimesheetDetailId.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".TimesheetDetailId = '" + Replace(gudTimesheetDetailId, "'", "''") + "'"
        End If
        If gudApprovedById.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".ApprovedById = '" + Replace(gudApprovedById, "'", "''") + "'"
        End If
        ' Dates are compared with '=' against the text from Utilities.SqlDate, so only stored
        ' values equal to that formatted value match. The date 1 January 1900 itself can never be
        ' used as a filter because it is the 'not set' sentinel.
        If dtApprovedOn <> #1/1/1900# Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".ApprovedOn = '" & Utilities.SqlDate(dtApprovedOn) & "'"
        End If
        If gudStatusId.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".StatusId = '" + Replace(gudStatusId, "'", "''") + "'"
        End If
        ' Comments is matched with LIKE wrapped in '%', so any row whose comment contains the text
        ' anywhere is returned. A '%' or '_' in the input also acts as a LIKE wildcard, since only
        ' quotes are escaped.
        If strComments.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".Comments like '%" + Replace(strComments, "'", "''") + "%'"
        End If
        If gudProjectId.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".ProjectId = '" + Replace(gudProjectId, "'", "''") + "'"
        End If
        If gudAccountId.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".AccountId = '" + Replace(gudAccountId, "'", "''") + "'"
        End If
        If gudTimesheetId.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".TimesheetId = '" + Replace(gudTimesheetId, "'", "''") + "'"
        End If
        ' bySequenceOrder is a Byte, so its Nothing default is 0 and only orders 1 to 255 can be
        ' requested; the number is written unquoted.
        If bySequenceOrder > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".SequenceOrder = " & bySequenceOrder & ""
        End If
        If gudApprovalDetailId.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".ApprovalDetailId = '" + Replace(gudApprovalDetailId, "'", "''") + "'"
        End If
        If dtRejectionOn <> #1/1/1900# Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".RejectionOn = '" & Utilities.SqlDate(dtRejectionOn) & "'"
        End If
        If gudRejectedById.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".RejectedById = '" + Replace(gudRejectedById, "'", "''") + "'"
        End If
        If gudTimesheetStatusId.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".TimesheetStatusId = '" + Replace(gudTimesheetStatusId, "'", "''") + "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".CreatedById = '" + Replace(gudCreatedById, "'", "''") + "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".ModifyById = '" + Replace(gudModifyById, "'", "''") + "'"
        End If

        ' The name filters below match lookup table names by substring and keep rows whose foreign
        ' id appears in the subquery result. When several lookup rows match, the IN list simply
        ' widens.
        If strTimesheetDetail.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".TimesheetDetailId in (Select TimesheetDetailId from tblTimesheetDetail where Name like '%" + Replace(strTimesheetDetail, "'", "''") + "%')"
        End If
        If strApprovedBy.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            ' The employee name is tested as FirstName, a space, then LastName, so the search text
            ' can span the two parts of the full name.
            lwhere += " " + strTableName + ".ApprovedById in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" + Replace(strApprovedBy, "'", "''") + "%')"
        End If
        If strStatus.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".StatusId in (Select StatusId from tblStatus where Name like '%" + Replace(strStatus, "'", "''") + "%')"
        End If
        If strProject.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            ' Projects are matched on ProjectName, while the other lookups here match a Name
            ' column.
            lwhere += " " + strTableName + ".ProjectId in (Select ProjectId from tblProject where ProjectName like '%" + Replace(strProject, "'", "''") + "%')"
        End If
        If strAccount.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".AccountId in (Select AccountId from tblAccount where Name like '%" + Replace(strAccount, "'", "''") + "%')"
        End If
        If strTimesheet.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".TimesheetId in (Select TimesheetId from tblTimesheet where Name like '%" + Replace(strTimesheet, "'", "''") + "%')"
        End If
        If strApprovalDetail.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".ApprovalDetailId in (Select ApprovalDetailId from tblApprovalDetail where Name like '%" + Replace(strApprovalDetail, "'", "''") + "%')"
        End If
        If strRejectedBy.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".RejectedById in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" + Replace(strRejectedBy, "'", "''") + "%')"
        End If
        If strTimesheetStatus.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".TimesheetStatusId in (Select TimesheetStatusId from tblTimesheetStatus where Name like '%" + Replace(strTimesheetStatus, "'", "''") + "%')"
        End If
        ' bWithOutDelete defaults to True, so by default rows whose StatusId equals this fixed
        ' literal are left out; pass False to include them. This condition is always added after
        ' all the caller's filters.
        If bWithOutDelete = True Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        ' Each condition starts with a space, which separates ' where' from the first condition.
        strSQL += IIf(lwhere = "", "", " where") + lwhere
        ' CreationDate is sorted ascending, so the oldest rows come first; rows with equal
        ' CreationDate have no defined order.
        strSQL += " ORDER BY " + strTableName + ".CreationDate "
        Dim dt As DataTable
        ' Only the first table of the DataSet is returned. When strfield is Nothing, SELECT *
        ' returns every column of the base table and of any joined tables.
        dt = BaseTable.GetDataSet(strSQL).Tables(0)

        Return dt
    End Function

    ''' <summary>
    ''' Builds the same WHERE clause as GetTimesheetDetailApprovalDataTable, with the same defaults,
    ''' sentinels and the same ban on Nothing strings. It always selects every column of the base
    ''' table, adds no joins, and passes the statement to the inherited Search, which produces the
    ''' ArrayList. A change to any filter block here must be copied into the DataTable version to
    ''' keep both queries in step.
    ''' </summary>
    Public Function GetTimesheetDetailApprovals(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudTimesheetDetailApprovalId As String = "", Optional ByVal gudTimesheetDetailId As String = "", Optional ByVal gudApprovedById As String = "", Optional ByVal dtApprovedOn As DateTime = #1/1/1900#, Optional ByVal gudStatusId As String = "", Optional ByVal strComments As String = "", Optional ByVal gudProjectId As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal gudTimesheetId As String = "", Optional ByVal bySequenceOrder As Byte = Nothing, Optional ByVal gudApprovalDetailId As String = "", Optional ByVal dtRejectionOn As DateTime = #1/1/1900#, Optional ByVal gudRejectedById As String = "", Optional ByVal gudTimesheetStatusId As String = "", Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900#, Optional ByVal dtCreationDate As DateTime = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As DateTime = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal strTimesheetDetail As String = "", Optional ByVal strApprovedBy As String = "", Optional ByVal strStatus As String = "", Optional ByVal strProject As String = "", Optional ByVal strAccount As String = "", Optional ByVal strTimesheet As String = "", Optional ByVal strApprovalDetail As String = "", Optional ByVal strRejectedBy As String = "", Optional ByVal strTimesheetStatus As String = "") As ArrayList
        Dim strSQL As String = " SELECT * FROM " + objBaseRecordObject.GetTableName
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim lwhere As String = ""

        ' Conditions are added in the same order as in the DataTable version, so both methods
        ' produce the same WHERE text for the same arguments.
        If gudTimesheetDetailApprovalId.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".TimesheetDetailApprovalId = '" + Replace(gudTimesheetDetailApprovalId, "'", "''") + "'"
        End If
        If gudTimesheetDetailId.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".TimesheetDetailId = '" + Replace(gudTimesheetDetailId, "'", "''") + "'"
        End If
        If gudApprovedById.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".ApprovedById = '" + Replace(gudApprovedById, "'", "''") + "'"
        End If
        ' The same sentinel rule applies: #1/1/1900# means no date filter, and any other value
        ' must equal the stored date exactly.
        If dtApprovedOn <> #1/1/1900# Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".ApprovedOn = '" & Utilities.SqlDate(dtApprovedOn) & "'"
        End If
        If gudStatusId.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".StatusId = '" + Replace(gudStatusId, "'", "''") + "'"
        End If
        If strComments.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".Comments like '%" + Replace(strComments, "'", "''") + "%'"
        End If
        If gudProjectId.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".ProjectId = '" + Replace(gudProjectId, "'", "''") + "'"
        End If
        If gudAccountId.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".AccountId = '" + Replace(gudAccountId, "'", "''") + "'"
        End If
        If gudTimesheetId.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".TimesheetId = '" + Replace(gudTimesheetId, "'", "''") + "'"
        End If
        ' As in the DataTable version, a SequenceOrder of 0 means no filter.
        If bySequenceOrder > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".SequenceOrder = " & bySequenceOrder & ""
        End If
        If gudApprovalDetailId.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".ApprovalDetailId = '" + Replace(gudApprovalDetailId, "'", "''") + "'"
        End If
        If dtRejectionOn <> #1/1/1900# Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".RejectionOn = '" & Utilities.SqlDate(dtRejectionOn) & "'"
        End If
        If gudRejectedById.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".RejectedById = '" + Replace(gudRejectedById, "'", "''") + "'"
        End If
        If gudTimesheetStatusId.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".TimesheetStatusId = '" + Replace(gudTimesheetStatusId, "'", "''") + "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".CreatedById = '" + Replace(gudCreatedById, "'", "''") + "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".ModifyById = '" + Replace(gudModifyById, "'", "''") + "'"
        End If

        ' These subquery filters use substring LIKE matching, exactly as in the DataTable version.
        If strTimesheetDetail.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".TimesheetDetailId in (Select TimesheetDetailId from tblTimesheetDetail where Name like '%" + Replace(strTimesheetDetail, "'", "''") + "%')"
        End If
        If strApprovedBy.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".ApprovedById in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" + Replace(strApprovedBy, "'", "''") + "%')"
        End If
        If strStatus.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".StatusId in (Select StatusId from tblStatus where Name like '%" + Replace(strStatus, "'", "''") + "%')"
        End If
        If strProject.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".ProjectId in (Select ProjectId from tblProject where ProjectName like '%" + Replace(strProject, "'", "''") + "%')"
        End If
        If strAccount.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".AccountId in (Select AccountId from tblAccount where Name like '%" + Replace(strAccount, "'", "''") + "%')"
        End If
        If strTimesheet.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".TimesheetId in (Select TimesheetId from tblTimesheet where Name like '%" + Replace(strTimesheet, "'", "''") + "%')"
        End If
        If strApprovalDetail.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".ApprovalDetailId in (Select ApprovalDetailId from tblApprovalDetail where Name like '%" + Replace(strApprovalDetail, "'", "''") + "%')"
        End If
        If strRejectedBy.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".RejectedById in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" + Replace(strRejectedBy, "'", "''") + "%')"
        End If
        If strTimesheetStatus.Length > 0 Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".TimesheetStatusId in (Select TimesheetStatusId from tblTimesheetStatus where Name like '%" + Replace(strTimesheetStatus, "'", "''") + "%')"
        End If
        ' The same fixed status literal is excluded by default here.
        If bWithOutDelete = True Then
            lwhere += IIf(lwhere = "", "", " and ")
            lwhere += " " + strTableName + ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        strSQL += IIf(lwhere = "", "", " where") + lwhere
        strSQL += " ORDER BY " + strTableName + ".CreationDate "

        ' Search receives the complete statement, including the ORDER BY; the element type of the
        ' returned list is decided by Search.
        Return Search(strSQL)
    End Function
#End Region

End Class
