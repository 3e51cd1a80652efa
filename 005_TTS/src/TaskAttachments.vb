Imports TTSL.DTO
''' <summary>
''' Query helper for task attachment rows. Each public method builds a SQL string by concatenation,
''' passes text values through SqlText, and hands the string to the inherited GetDataSet or Search.
''' </summary>
Public Class TaskAttachments
    Inherits BaseTable

    Sub New()
        ' A new TaskAttachment instance is given to BaseTable, and every query here reads its
        ' table name from objBaseRecordObject.GetTableName.
        MyBase.New(New TaskAttachment)
    End Sub

    ''' <summary>
    ''' An optional argument left at its default adds no condition: an empty string, a zero or
    ''' negative number, or the date #1/1/1900# means no filter. Filters that are set are joined
    ''' with and, so passing both gudTaskId and strFileName returns only rows matching both. String
    ''' arguments must not be Nothing, because their Length is read. strfield lists the columns to
    ''' select, and strJoin supplies raw join clauses placed after FROM.
    ''' </summary>
    Public Function GetTaskAttachmentDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudTaskAttachmentId As String = "", Optional ByVal intID As Integer = 0, Optional ByVal gudTaskId As String = "", Optional ByVal strFileName As String = "", Optional ByVal strContentType As String = "", Optional ByVal n64Size As Int64 = 0, Optional ByVal strComments As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900#, Optional ByVal dtCreationDate As DateTime = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As DateTime = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strTask As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim oDataTable As DataTable
        Dim strSQL As String
        strSQL = " SELECT "
        Dim strTable As String = objBaseRecordObject.GetTableName
        Dim strWhereCondition As String = ""
        Dim index As Integer
        Dim strval As String
        Dim Joinval As String
        ' With no column list the query selects every column. Otherwise the names are joined with
        ' ", " and FROM follows the last one, so {"ID","FileName"} gives " SELECT ID, FileName
        ' FROM table".
        If strfield Is Nothing Then
            strSQL = strSQL & " * FROM " & objBaseRecordObject.GetTableName
        Else
            ' index counts the columns written so far, so the loop can tell when it reaches the
            ' last entry and close the list with FROM instead of a comma.
            index = 0
            For Each strval In strfield
                If index = strfield.Count - 1 Then
                    strSQL = strSQL & strval & " FROM " & objBaseRecordObject.GetTableName
                Else
                    strSQL = strSQL & strval & ", "
                End If
                index += 1
            Next
        End If
        ' Each join entry is inserted as given, separated by a space, after FROM and before WHERE,
        ' so it must be a complete clause including its ON part.
        If strJoin IsNot Nothing Then
            For Each Joinval In strJoin
                strSQL = strSQL & " " & Joinval
            Next
        End If
        ' Each condition is preceded by " and " only when strWhereCondition already holds
        ' something, so the first condition starts the clause bare. Columns carry the table name
        ' as a prefix so they stay unambiguous when joined tables share column names.
        If gudTaskAttachmentId.Length > 0 Then
            strWhereCondition = strWhereCondition + CStr(IIf(strWhereCondition = "", "", " and ")) + " " + strTable + ".TaskAttachmentId = '" & SqlText(gudTaskAttachmentId) & "'"
        End If
        If intID > 0 Then
            strWhereCondition = strWhereCondition + CStr(IIf(strWhereCondition = "", "", " and ")) + " " + strTable + ".ID = " & intID & ""
        End If
        If gudTaskId.Length > 0 Then
            strWhereCondition = strWhereCondition + CStr(IIf(strWhereCondition = "", "", " and ")) + " " + strTable + ".TaskId = '" & SqlText(gudTaskId) & "'"
        End If
        ' FileName, ContentType and Comments are wrapped in % wildcards, so "rep" matches
        ' "report.pdf". Identifier filters, by contrast, use exact equality.
        If strFileName.Length > 0 Then
            strWhereCondition = strWhereCondition + CStr(IIf(strWhereCondition = "", "", " and ")) + " " + strTable + ".FileName like '%" & SqlText(strFileName) & "%'"
        End If
        If strContentType.Length > 0 Then
            strWhereCondition = strWhereCondition + CStr(IIf(strWhereCondition = "", "", " and ")) + " " + strTable + ".ContentType like '%" & SqlText(strContentType) & "%'"
        End If
        ' Size is matched exactly and only when positive, so a size of zero cannot be searched
        ' for.
        If n64Size > 0 Then
            strWhereCondition = strWhereCondition + CStr(IIf(strWhereCondition = "", "", " and ")) + " " + strTable + ".Size = " & n64Size & ""
        End If
        If strComments.Length > 0 Then
            strWhereCondition = strWhereCondition + CStr(IIf(strWhereCondition = "", "", " and ")) + " " + strTable + ".Comments like '%" & SqlText(strComments) & "%'"
        End If
        If gudStatusId.Length > 0 Then
            strWhereCondition = strWhereCondition + CStr(IIf(strWhereCondition = "", "", " and ")) + " " + strTable + ".StatusId = '" & SqlText(gudStatusId) & "'"
        End If
        ' Dates are compared for exact equality after Utilities.SqlDate formats them, so the
        ' stored value must match to the precision SqlDate writes.
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhereCondition = strWhereCondition + CStr(IIf(strWhereCondition = "", "", " and ")) + " " + strTable + ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhereCondition = strWhereCondition + CStr(IIf(strWhereCondition = "", "", " and ")) + " " + strTable + ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhereCondition = strWhereCondition + CStr(IIf(strWhereCondition = "", "", " and ")) + " " + strTable + ".CreatedById = '" & SqlText(gudCreatedById) & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhereCondition = strWhereCondition + CStr(IIf(strWhereCondition = "", "", " and ")) + " " + strTable + ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhereCondition = strWhereCondition + CStr(IIf(strWhereCondition = "", "", " and ")) + " " + strTable + ".ModifyById = '" & SqlText(gudModifyById) & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhereCondition = strWhereCondition + CStr(IIf(strWhereCondition = "", "", " and ")) + " " + strTable + ".AccountId = '" & SqlText(gudAccountId) & "'"
        End If
        ' Task, status and account names are matched through subqueries. The name is searched with
        ' LIKE in tblTask, tblStatus or tblAccount, and the row's key must be among the ids found
        ' there.
        If strTask.Length > 0 Then
            strWhereCondition = strWhereCondition + CStr(IIf(strWhereCondition = "", "", " and ")) + " " + strTable + ".TaskId in (Select TaskId from tblTask where Name like '%" & SqlText(strTask) & "%')"
        End If
        If strStatus.Length > 0 Then
            strWhereCondition = strWhereCondition + CStr(IIf(strWhereCondition = "", "", " and ")) + " " + strTable + ".StatusId in (Select StatusId from tblStatus where Name like '%" & SqlText(strStatus) & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhereCondition = strWhereCondition + CStr(IIf(strWhereCondition = "", "", " and ")) + " " + strTable + ".AccountId in (Select AccountId from tblAccount where Name like '%" & SqlText(strAccount) & "%')"
        End If
        ' By default, rows whose StatusId equals the fixed status literal are left out. Passing
        ' bWithOutDelete as False includes them.
        If bWithOutDelete = True Then
            strWhereCondition = strWhereCondition + CStr(IIf(strWhereCondition = "", "", " and ")) + " " + strTable + ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        ' WHERE is added only when at least one condition exists. For example, gudTaskId "T1" with
        ' the default bWithOutDelete gives " where table.TaskId = 'T1' and table.StatusId <>
        ' '<literal>'". With bWithOutDelete False and no other filter, no WHERE is written at all.
        strSQL += CStr(IIf(strWhereCondition = "", "", " where")) + strWhereCondition
        ' Rows are returned newest first by CreationDate.
        strSQL = strSQL & " ORDER BY " + strTable + ".CreationDate  DESC"

        ' Only the first table of the returned DataSet is used.
        oDataTable = GetDataSet(strSQL).Tables(0)
        Return oDataTable
    End Function

    ''' <summary>
    ''' Uses the same filters and sentinel defaults as GetTaskAttachmentDataTable, but always
    ''' selects all columns with no joins. It returns the ArrayList produced by the inherited Search
    ''' instead of a DataTable. A filter added to one method must also be added to the other for the
    ''' two to return the same rows.
    ''' </summary>
    Public Function GetTaskAttachments(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudTaskAttachmentId As String = "", Optional ByVal intID As Integer = 0, Optional ByVal gudTaskId As String = "", Optional ByVal strFileName As String = "", Optional ByVal strContentType As String = "", Optional ByVal n64Size As Int64 = 0, Optional ByVal strComments As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900#, Optional ByVal dtCreationDate As DateTime = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As DateTime = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strTask As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "") As ArrayList
        Dim strSQL As String
        strSQL = " SELECT * FROM " & objBaseRecordObject.GetTableName
        Dim strTable As String = objBaseRecordObject.GetTableName
        Dim strWhereCondition As String = ""
        ' The filters below mirror those in GetTaskAttachmentDataTable condition for condition,
        ' including the wildcard matching on text columns and the exact matching on ids, sizes and
        ' dates.
        If gudTaskAttachmentId.Length > 0 Then
            strWhereCondition = strWhereCondition + CStr(IIf(strWhereCondition = "", "", " and ")) + " " & strTable & ".TaskAttachmentId = '" & SqlText(gudTaskAttachmentId) & "'"
        End If
        If intID > 0 Then
            strWhereCondition = strWhereCondition + CStr(IIf(strWhereCondition = "", "", " and ")) + " " & strTable & ".ID = " & intID & ""
        End If
        If gudTaskId.Length > 0 Then
            strWhereCondition = strWhereCondition + CStr(IIf(strWhereCondition = "", "", " and ")) + " " & strTable & ".TaskId = '" & SqlText(gudTaskId) & "'"
        End If
        If strFileName.Length > 0 Then
            strWhereCondition = strWhereCondition + CStr(IIf(strWhereCondition = "", "", " and ")) + " " & strTable & ".FileName like '%" & SqlText(strFileName) & "%'"
        End If
        If strContentType.Length > 0 Then
            strWhereCondition = strWhereCondition + CStr(IIf(strWhereCondition = "", "", " and ")) + " " & strTable & ".ContentType like '%" & SqlText(strContentType) & "%'"
        End If
        If n64Size > 0 Then
            strWhereCondition = strWhereCondition + CStr(IIf(strWhereCondition = "", "", " and ")) + " " & strTable & ".Size = " & n64Size & ""
        End If
        If strComments.Length > 0 Then
            strWhereCondition = strWhereCondition + CStr(IIf(strWhereCondition = "", "", " and ")) + " " & strTable & ".Comments like '%" & SqlText(strComments) & "%'"
        End If
        If gudStatusId.Length > 0 Then
            strWhereCondition = strWhereCondition + CStr(IIf(strWhereCondition = "", "", " and ")) + " " & strTable & ".StatusId = '" & SqlText(gudStatusId) & "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhereCondition = strWhereCondition + CStr(IIf(strWhereCondition = "", "", " and ")) + " " & strTable & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhereCondition = strWhereCondition + CStr(IIf(strWhereCondition = "", "", " and ")) + " " & strTable & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhereCondition = strWhereCondition + CStr(IIf(strWhereCondition = "", "", " and ")) + " " & strTable & ".CreatedById = '" & SqlText(gudCreatedById) & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhereCondition = strWhereCondition + CStr(IIf(strWhereCondition = "", "", " and ")) + " " & strTable & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhereCondition = strWhereCondition + CStr(IIf(strWhereCondition = "", "", " and ")) + " " & strTable & ".ModifyById = '" & SqlText(gudModifyById) & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhereCondition = strWhereCondition + CStr(IIf(strWhereCondition = "", "", " and ")) + " " & strTable & ".AccountId = '" & SqlText(gudAccountId) & "'"
        End If
        If strTask.Length > 0 Then
            strWhereCondition = strWhereCondition + CStr(IIf(strWhereCondition = "", "", " and ")) + " " & strTable & ".TaskId in (Select TaskId from tblTask where Name like '%" & SqlText(strTask) & "%')"
        End If
        If strStatus.Length > 0 Then
            strWhereCondition = strWhereCondition + CStr(IIf(strWhereCondition = "", "", " and ")) + " " & strTable & ".StatusId in (Select StatusId from tblStatus where Name like '%" & SqlText(strStatus) & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhereCondition = strWhereCondition + CStr(IIf(strWhereCondition = "", "", " and ")) + " " & strTable & ".AccountId in (Select AccountId from tblAccount where Name like '%" & SqlText(strAccount) & "%')"
        End If
        ' The fixed status literal is excluded unless bWithOutDelete is False, as in the DataTable
        ' variant.
        If bWithOutDelete = True Then
            strWhereCondition = strWhereCondition + CStr(IIf(strWhereCondition = "", "", " and ")) & " " & strTable & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        strSQL += CStr(IIf(strWhereCondition = "", "", " where")) + strWhereCondition
        strSQL = strSQL & " ORDER BY " + strTable + ".CreationDate  DESC"
        ' ORDER BY comes after WHERE, so the ArrayList from Search is also ordered newest first.
        Return Search(strSQL)
    End Function

    ''' <summary>
    ''' Returns True when a row with this ID exists for the given account and task and its status is
    ''' not the fixed status literal. The same ID can therefore pass for one task and fail for
    ''' another.
    ''' </summary>
    Public Function IDCheck(ByVal nID As Integer, ByVal strAccountId As String, ByVal gudTaskId As String) As Boolean
        Dim strSQL As String
        Dim oArrayList As New ArrayList
        ' The ID is written as a bare number, while the account and task values are quoted after
        ' SqlText doubles any single quotes in them.
        strSQL = " Select * from " & objBaseRecordObject.GetTableName & " where ID = " & nID.ToString & " and statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'  and AccountId = '" & SqlText(strAccountId.ToString) & "'  and TaskId = '" & SqlText(gudTaskId.ToString) & "'"
        oArrayList = Search(strSQL)
        ' Any count above zero counts as a match, so duplicate rows with the same ID still give
        ' True.
        If oArrayList.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the highest ID among the task's rows for this account, ignoring rows with the fixed
    ''' status, or 0 when there are none.
    ''' </summary>
    Public Function IDCheck(ByVal strAccountId As String, ByVal strTaskId As String) As Integer
        Dim strSQL As String
        ' MAX over no rows yields NULL, which isnull turns into 0. An aggregate without GROUP BY
        ' always yields exactly one row, so Rows(0) is present even for an empty task.
        strSQL = " Select isnull(MAX(ID),0) AS ID  from " & objBaseRecordObject.GetTableName & " where TaskId = '" & SqlText(strTaskId) & "' and statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'  and AccountId = '" & SqlText(strAccountId.ToString) & "'"
        Dim oDataTable As DataTable
        oDataTable = GetDataSet(strSQL).Tables(0)
        ' CInt converts the single ID value to Integer, so a task whose first row is about to be
        ' added gets 0 here.
        Return CInt(oDataTable.Rows(0)("ID"))
    End Function

    ''' <summary>
    ''' Doubles every single quote so the value stays inside the quoted SQL literal it is
    ''' concatenated into; for example, O'Neil becomes O''Neil. Nothing is returned unchanged.
    ''' </summary>
    Private Shared Function SqlText(ByVal strValue As String) As String
        If strValue Is Nothing Then
            Return strValue
        End If
        Return strValue.Replace("'", "''")
    End Function
End Class
