''' <summary>
''' Looks up and deletes rows of one lookup table. The table and key names come from
''' objBaseRecordObject, which is set up by handing a new
''' ShowAdditionalProjectInformationTypeinTimesheet to the base constructor. Both lookups build the
''' same optional filter: an exact key match and a substring match on Name, joined by and, always
''' sorted by Name. The DataTable lookup can also narrow the column list and append join text, then
''' returns the first table from GetDataSet. The ArrayList lookup hands its query to Search, and
''' deletion goes by the primary field name through ExecuteSQL.
''' </summary>
Public Class ShowAdditionalProjectInformationTypeinTimesheets
    Inherits BaseTable

    Public Sub New()
        MyBase.New(New ShowAdditionalProjectInformationTypeinTimesheet)
    End Sub

    ''' <summary>
    ''' Example: strfield {"Name", "Code"} with strName "x" yields SELECT Name, Code FROM the table,
    ''' then where with .Name like '%x%', then ORDER BY .Name.
    ''' </summary>
    Public Function GetShowAdditionalProjectInformationTypeinTimesheetDataTable(Optional ByVal gudShowAdditionalProjectInformationTypeinTimesheetId As String = "", Optional ByVal strName As String = "", _
    Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim strSQL As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName()
        Dim strSearchCondition As String = ""
        If strfield Is Nothing Then
            strSQL += " * FROM " & objBaseRecordObject.GetTableName()
        Else
            Dim interCount As Integer = 0
            For Each sVal As String In strfield
                ' Only the element in the last position carries the FROM clause and each earlier
                ' one gets a trailing comma, so an empty array adds neither.
                If (interCount = strfield.Count - 1) Then
                    strSQL += sVal & " FROM " & objBaseRecordObject.GetTableName()
                Else
                    strSQL += sVal & ", "
                End If
                interCount += 1
            Next
        End If

        ' Join fragments are copied verbatim, in array order, between FROM and the where clause.
        If strJoin IsNot Nothing Then
            For Each strVal As String In strJoin
                strSQL += " " & strVal
            Next
        End If

        If gudShowAdditionalProjectInformationTypeinTimesheetId.Length > 0 Then
            ' The key is compared as quoted text, and doubling single quotes keeps a quote inside
            ' the value from closing the literal.
            strSearchCondition += IIf(strSearchCondition = "", "", " and ") + " " + strTableName & ".ShowAdditionalProjectInformationTypeinTimesheetId = '" & Replace(gudShowAdditionalProjectInformationTypeinTimesheetId, "'", "''") & "'"
        End If
        If strName.Length > 0 Then
            ' A name of a'b becomes like '%a''b%', matching any Name that contains it.
            strSearchCondition += IIf(strSearchCondition = "", "", " and ") + " " + strTableName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If
        ' The where keyword is added only when some condition exists; each condition already
        ' begins with a space.
        strSQL += IIf(strSearchCondition = "", "", " where") + strSearchCondition

        strSQL += " ORDER BY " & strTableName & ".Name "

        Return GetDataSet(strSQL).Tables(0)
    End Function

    Public Function GetShowAdditionalProjectInformationTypeinTimesheets(Optional ByVal gudShowAdditionalProjectInformationTypeinTimesheetId As String = "", Optional ByVal strName As String = "") As ArrayList
        Dim strSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName()
        Dim strTableName As String = objBaseRecordObject.GetTableName()
        Dim strSearchCondition As String = ""

        If gudShowAdditionalProjectInformationTypeinTimesheetId.Length > 0 Then
            strSearchCondition += IIf(strSearchCondition = "", "", " and ") + " " + strTableName & ".ShowAdditionalProjectInformationTypeinTimesheetId = '" & Replace(gudShowAdditionalProjectInformationTypeinTimesheetId, "'", "''") & "'"
        End If
        If strName.Length > 0 Then
            strSearchCondition += IIf(strSearchCondition = "", "", " and ") + " " + strTableName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If
        strSQL += IIf(strSearchCondition = "", "", " where") + strSearchCondition

        strSQL += " ORDER BY " & strTableName & ".Name "

        Return Me.Search(strSQL)
    End Function


    ''' <summary>
    ''' The key column comes from GetPrimaryFieldName, and the id is quoted with its single quotes
    ''' doubled.
    ''' </summary>
    Public Function DeleteShowAdditionalProjectInformationTypeinTimesheet(ByVal strId As String) As Boolean
        Dim strSQL As String = " Delete from " & objBaseRecordObject.GetTableName() & " where " & objBaseRecordObject.GetPrimaryFieldName() & " = '" & Replace(strId, "'", "''") & "'"
        Return ExecuteSQL(strSQL)
    End Function
End Class
