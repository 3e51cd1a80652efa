''' <summary>
''' Builds and runs filtered SELECT queries over the project attachment table for the BaseTable
''' layer. Both search methods share one filter scheme. Each non-empty string, positive number or
''' non-sentinel date adds an equality or LIKE condition, joined with " and ". A fixed StatusId
''' exclusion and a CreationDate descending order are then added. One method returns a DataTable
''' from GetDataSet and the other an ArrayList from Search. Two IDCheck overloads query the ID
''' column within an account and project. String filter values pass through SqlText before being
''' embedded, numbers are appended directly, and dates go through Utilities.SqlDate.
''' </summary>
Public Class ProjectAttachments
    Inherits BaseTable

    ''' <summary>
    ''' Hands BaseTable a fresh ProjectAttachment instance. The queries below read their table name
    ''' from objBaseRecordObject.GetTableName.
    ''' </summary>
    Public Sub New()
        MyBase.New(New ProjectAttachment)
    End Sub

#Region "Search Methods"

    ''' <summary>
    ''' Each filter is skipped at its default: an empty string, 0 for the numbers, or #1/1/1900# for
    ''' the dates. strfield replaces "*" with a column list. strJoin entries are inserted verbatim
    ''' between FROM and WHERE, so each one must be a complete join clause.
    ''' </summary>
    Public Function GetProjectAttachmentDataTable(Optional ByVal bWithOutDelete As [Boolean] = True, Optional ByVal gudProjectAttachmentId As [String] = "", Optional ByVal gudProjectId As [String] = "", Optional ByVal strFileName As [String] = "", Optional ByVal strContentType As [String] = "", Optional ByVal n64Size As Int64 = 0, Optional ByVal intID As Int32 = 0, Optional ByVal strComments As [String] = "", Optional ByVal gudStatusId As [String] = "", Optional ByVal dtStatusChangeDate As [DateTime] = #1/1/1900#, Optional ByVal dtCreationDate As [DateTime] = #1/1/1900#, Optional ByVal gudCreatedById As [String] = "", Optional ByVal dtModificationDate As [DateTime] = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strProject As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable

        Dim strSQL As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""
        If strfield Is Nothing Then
            strSQL = strSQL + " * FROM " + objBaseRecordObject.GetTableName
        Else
            Dim zz As Integer = 0
            Dim strZ As String
            ' The last entry is followed by " FROM table" and every other entry by ", ". With
            ' strfield = {"A", "B"} and table T, the text becomes " SELECT A, B FROM T".
            For Each strZ In strfield
                If zz = strfield.Count - 1 Then
                    strSQL = strSQL + strZ + " FROM " + objBaseRecordObject.GetTableName
                Else
                    strSQL = strSQL + strZ + ", "
                End If
                zz = zz + 1
            Next

        End If
        Dim strJ As String
        If Not strJoin Is Nothing Then
            ' Each join gets a leading space. Filter columns below are prefixed with the table
            ' name so they stay unambiguous once other tables are joined.
            For Each strJ In strJoin
                strSQL = strSQL + " " + strJ
            Next
        End If

        ' IIf adds " and " only when a condition is already present. The first condition therefore
        ' starts with just a space, which matters because the " where" added later has no trailing
        ' space.
        If gudProjectAttachmentId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".ProjectAttachmentId = '" & SqlText(gudProjectAttachmentId) & "'"
        End If
        If gudProjectId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".ProjectId = '" & SqlText(gudProjectId) & "'"
        End If
        If strFileName.Length > 0 Then
            ' Wrapping the value in % on both sides makes this a substring match, so "rep" matches
            ' "report.pdf".
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".FileName like '%" & SqlText(strFileName) & "%'"
        End If
        If strContentType.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".ContentType like '%" & SqlText(strContentType) & "%'"
        End If
        ' Size and ID filter only when positive, so a record with Size or ID equal to 0 cannot be
        ' selected through these parameters.
        If n64Size > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".Size = " & n64Size & ""
        End If
        If intID > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".ID = " & intID & ""
        End If
        If strComments.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".Comments like '%" & SqlText(strComments) & "%'"
        End If
        If gudStatusId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".StatusId = '" & SqlText(gudStatusId) & "'"
        End If
        ' Dates are compared for exact equality with the value Utilities.SqlDate produces, not as
        ' a range.
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".CreatedById = '" & SqlText(gudCreatedById) & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".ModifyById = '" & SqlText(gudModifyById) & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".AccountId = '" & SqlText(gudAccountId) & "'"
        End If
        If strProject.Length > 0 Then
            ' Matches by project name through a subquery on tblProject. This lets callers filter
            ' without knowing the ProjectId and can be combined with gudProjectId.
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".ProjectId in (Select ProjectId from tblProject where ProjectName like '%" & SqlText(strProject) & "%')"
        End If
        If strStatus.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".StatusId in (Select StatusId from tblStatus where Name like '%" & SqlText(strStatus) & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".AccountId in (Select AccountId from tblAccount where Name like '%" & SqlText(strAccount) & "%')"
        End If

        ' When bWithOutDelete is True, rows whose StatusId equals this fixed status GUID are
        ' excluded. This happens even if no other filter was given.
        If bWithOutDelete Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        ' With gudProjectId "abc", the default bWithOutDelete and table T, the text appended here
        ' is " where T.ProjectId = 'abc' and T.StatusId <> '...'". With no conditions at all, no
        ' WHERE is emitted.
        strSQL += IIf(strWhere = "", "", " where") + strWhere

        strSQL += " ORDER BY " + strTableName + ".CreationDate  DESC"
        ' Only the first table of the returned DataSet is used.
        Return GetDataSet(strSQL).Tables(0)
    End Function

    ''' <summary>
    ''' Applies the same filters as GetProjectAttachmentDataTable but always selects all columns
    ''' with no joins. The query goes through Search, so the result is an ArrayList rather than a
    ''' DataTable.
    ''' </summary>
    Public Function GetProjectAttachments(Optional ByVal bWithOutDelete As [Boolean] = True, Optional ByVal gudProjectAttachmentId As [String] = "", Optional ByVal gudProjectId As [String] = "", Optional ByVal strFileName As [String] = "", Optional ByVal strContentType As [String] = "", Optional ByVal n64Size As Int64 = 0, Optional ByVal intID As Int32 = 0, Optional ByVal strComments As [String] = "", Optional ByVal gudStatusId As [String] = "", Optional ByVal dtStatusChangeDate As [DateTime] = #1/1/1900#, Optional ByVal dtCreationDate As [DateTime] = #1/1/1900#, Optional ByVal gudCreatedById As [String] = "", Optional ByVal dtModificationDate As [DateTime] = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strProject As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "") As ArrayList
        Dim strSQL As String = " SELECT * FROM " + objBaseRecordObject.GetTableName
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""

        If gudProjectAttachmentId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".ProjectAttachmentId = '" & SqlText(gudProjectAttachmentId) & "'"
        End If
        If gudProjectId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".ProjectId = '" & SqlText(gudProjectId) & "'"
        End If
        If strFileName.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".FileName like '%" & SqlText(strFileName) & "%'"
        End If
        If strContentType.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".ContentType like '%" & SqlText(strContentType) & "%'"
        End If
        If n64Size > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".Size = " & n64Size & ""
        End If
        If intID > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".ID = " & intID & ""
        End If
        If strComments.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".Comments like '%" & SqlText(strComments) & "%'"
        End If
        If gudStatusId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".StatusId = '" & SqlText(gudStatusId) & "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".CreatedById = '" & SqlText(gudCreatedById) & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".ModifyById = '" & SqlText(gudModifyById) & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".AccountId = '" & SqlText(gudAccountId) & "'"
        End If
        If strProject.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".ProjectId in (Select ProjectId from tblProject where ProjectName like '%" & SqlText(strProject) & "%')"
        End If
        If strStatus.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".StatusId in (Select StatusId from tblStatus where Name like '%" & SqlText(strStatus) & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".AccountId in (Select AccountId from tblAccount where Name like '%" & SqlText(strAccount) & "%')"
        End If


        If bWithOutDelete Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        strSQL += IIf(strWhere = "", "", " where") + strWhere


        strSQL += " ORDER BY " + strTableName + ".CreationDate  DESC"

        Return Search(strSQL)
    End Function

    ''' <summary>
    ''' Returns True when at least one row has this ID in the given account and project and does not
    ''' carry the excluded status. Zero rows gives False.
    ''' </summary>
    Public Function IDCheck(ByVal nID As Integer, ByVal strAccountId As String, ByVal strProjectId As String) As Boolean
        Dim objAL As New ArrayList
        Dim strSQL As String = " Select * from " & objBaseRecordObject.GetTableName & " where ID = " & nID.ToString & " and statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'  and AccountId = '" & SqlText(strAccountId.ToString) & "'   and ProjectId = '" & SqlText(strProjectId.ToString) & "'"
        objAL = Search(strSQL)
        If objAL.Count > 0 Then
            Return True
        End If
        Return False
    End Function


    Public Function IDCheck(ByVal strAccountId As String, ByVal strProjectId As String) As Integer
        ' ISNULL turns the NULL that MAX yields over an empty set into 0. If matching rows hold
        ' IDs 3 and 7 the result is 7; if there are none it is 0.
        Dim strSQL As String = " Select isnull(MAX(ID),0) AS ID  from " & objBaseRecordObject.GetTableName & " where projectId = '" & SqlText(strProjectId) & "' and statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'  and AccountId = '" & SqlText(strAccountId.ToString) & "'"
        ' The ID value is read as an Object and converted to Integer on return.
        Return GetDataSet(strSQL).Tables(0).Rows(0)("ID")

    End Function
#End Region

    ''' <summary>
    ''' Doubles each single quote so a value can sit inside a '...' SQL literal, turning O'Neil into
    ''' O''Neil. A Nothing input is returned unchanged.
    ''' </summary>
    Private Shared Function SqlText(ByVal strValue As String) As String
        If strValue Is Nothing Then Return strValue
        Return strValue.Replace("'", "''")
    End Function

End Class
