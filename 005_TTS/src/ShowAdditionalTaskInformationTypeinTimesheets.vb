''' <summary>
''' Queries and deletes rows of tblShowAdditionalTaskInformationTypeinTimesheet, the table named by
''' the ShowAdditionalTaskInformationTypeinTimesheet record handed to the base constructor. Both
''' readers apply an optional exact-key filter and an optional Name substring filter, joined by and,
''' then sort by Name. One returns the first table from GetDataSet and also accepts a column list
''' and raw join clauses; the other returns the ArrayList from Search. Deletion matches the primary
''' key column through ExecuteSQL.
''' </summary>
Public Class ShowAdditionalTaskInformationTypeinTimesheets
    Inherits BaseTable

    Public Sub New()
        MyBase.New(New ShowAdditionalTaskInformationTypeinTimesheet)
    End Sub

    ''' <summary>
    ''' An empty id or name skips that filter, so calling with no arguments returns every row
    ''' ordered by Name.
    ''' </summary>
    Public Function GetShowAdditionalTaskInformationTypeinTimesheetDataTable(Optional ByVal gudShowAdditionalTaskInformationTypeinTimesheetId As String = "", Optional ByVal strName As String = "", _
    Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim strSQL As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName()
        Dim strSearchCondition As String = ""
        If strfield Is Nothing Then
            strSQL += " * FROM " & objBaseRecordObject.GetTableName()
        Else
            Dim interCount As Integer = 0
            For Each sVal As String In strfield
                ' The position counter finds the last column, which is followed by FROM; with
                ' {"A","B"} the text becomes SELECT A, B FROM the table.
                If (interCount = strfield.Count - 1) Then
                    strSQL += sVal & " FROM " & objBaseRecordObject.GetTableName()
                Else
                    strSQL += sVal & ", "
                End If
                interCount += 1
            Next
        End If

        ' Each join string is prefixed by one space and placed before any where clause, so it can
        ' refer to the main table by name.
        If strJoin IsNot Nothing Then
            For Each strVal As String In strJoin
                strSQL += " " & strVal
            Next
        End If

        If gudShowAdditionalTaskInformationTypeinTimesheetId.Length > 0 Then
            ' The id parameter is a string compared as quoted text; single quotes are doubled
            ' before quoting.
            strSearchCondition += IIf(strSearchCondition = "", "", " and ") + " " + strTableName & ".ShowAdditionalTaskInformationTypeinTimesheetId = '" & Replace(gudShowAdditionalTaskInformationTypeinTimesheetId, "'", "''") & "'"
        End If
        If strName.Length > 0 Then
            strSearchCondition += IIf(strSearchCondition = "", "", " and ") + " " + strTableName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If
        ' Conditions start with a space, so " where" plus " table.Name like ..." gives correctly
        ' spaced SQL.
        strSQL += IIf(strSearchCondition = "", "", " where") + strSearchCondition

        strSQL += " ORDER BY " & strTableName & ".Name "

        Return GetDataSet(strSQL).Tables(0)
    End Function

    ''' <summary>
    ''' The same filters as the DataTable reader, without column selection or joins.
    ''' </summary>
    Public Function GetShowAdditionalTaskInformationTypeinTimesheets(Optional ByVal gudShowAdditionalTaskInformationTypeinTimesheetId As String = "", Optional ByVal strName As String = "") As ArrayList
        Dim strSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName()
        Dim strTableName As String = objBaseRecordObject.GetTableName()
        Dim strSearchCondition As String = ""

        If gudShowAdditionalTaskInformationTypeinTimesheetId.Length > 0 Then
            strSearchCondition += IIf(strSearchCondition = "", "", " and ") + " " + strTableName & ".ShowAdditionalTaskInformationTypeinTimesheetId = '" & Replace(gudShowAdditionalTaskInformationTypeinTimesheetId, "'", "''") & "'"
        End If
        If strName.Length > 0 Then
            strSearchCondition += IIf(strSearchCondition = "", "", " and ") + " " + strTableName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If
        strSQL += IIf(strSearchCondition = "", "", " where") + strSearchCondition

        strSQL += " ORDER BY " & strTableName & ".Name "

        Return Me.Search(strSQL)
    End Function


    ''' <summary>
    ''' Returns whatever ExecuteSQL reports for the delete statement.
    ''' </summary>
    Public Function DeleteShowAdditionalTaskInformationTypeinTimesheet(ByVal strId As String) As Boolean
        Dim strSQL As String = " Delete from " & objBaseRecordObject.GetTableName() & " where " & objBaseRecordObject.GetPrimaryFieldName() & " = '" & Replace(strId, "'", "''") & "'"
        Return ExecuteSQL(strSQL)
    End Function
End Class
