''' <summary>
''' Reads and deletes rows of tblShowCostCenterInTimesheetBy, named by the
''' ShowCostCenterInTimesheetBy record given to the base constructor. Lookups take an optional key
''' for an exact match and an optional text for a Name substring match, combine them with and, and
''' sort by Name. The DataTable form also takes columns and join clauses and returns the first table
''' from GetDataSet. The list form returns Search results, and deletion removes by primary key
''' through ExecuteSQL.
''' </summary>
Public Class ShowCostCenterInTimesheetBys
    Inherits BaseTable

    Public Sub New()
        MyBase.New(New ShowCostCenterInTimesheetBy)
    End Sub

    ''' <summary>
    ''' Columns and join text go into the SQL unquoted, while id and name are quoted with single
    ''' quotes doubled.
    ''' </summary>
    Public Function GetShowCostCenterInTimesheetByDataTable(Optional ByVal gudShowCostCenterInTimesheetById As String = "", Optional ByVal strName As String = "", _
    Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim strSQL As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName()
        Dim strSearchCondition As String = ""
        If strfield Is Nothing Then
            strSQL += " * FROM " & objBaseRecordObject.GetTableName()
        Else
            Dim interCount As Integer = 0
            For Each sVal As String In strfield
                ' Only the final column is followed by FROM; for {"Name"} the text is SELECT Name
                ' FROM the table.
                If (interCount = strfield.Count - 1) Then
                    strSQL += sVal & " FROM " & objBaseRecordObject.GetTableName()
                Else
                    strSQL += sVal & ", "
                End If
                interCount += 1
            Next
        End If

        ' Joins are appended after FROM in order, each after a single space.
        If strJoin IsNot Nothing Then
            For Each strVal As String In strJoin
                strSQL += " " & strVal
            Next
        End If

        If gudShowCostCenterInTimesheetById.Length > 0 Then
            ' With both filters given, the clause reads where table.ShowCostCenterInTimesheetById
            ' = 'id' and table.Name like '%text%'.
            strSearchCondition += IIf(strSearchCondition = "", "", " and ") + " " + strTableName & ".ShowCostCenterInTimesheetById = '" & Replace(gudShowCostCenterInTimesheetById, "'", "''") & "'"
        End If
        If strName.Length > 0 Then
            strSearchCondition += IIf(strSearchCondition = "", "", " and ") + " " + strTableName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If
        ' The where keyword is emitted only when at least one filter was added.
        strSQL += IIf(strSearchCondition = "", "", " where") + strSearchCondition

        strSQL += " ORDER BY " & strTableName & ".Name "

        Return GetDataSet(strSQL).Tables(0)
    End Function

    ''' <summary>
    ''' The list counterpart applies the same filters and ordering, with every column selected.
    ''' </summary>
    Public Function GetShowCostCenterInTimesheetBys(Optional ByVal gudShowCostCenterInTimesheetById As String = "", Optional ByVal strName As String = "") As ArrayList
        Dim strSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName()
        Dim strTableName As String = objBaseRecordObject.GetTableName()
        Dim strSearchCondition As String = ""

        If gudShowCostCenterInTimesheetById.Length > 0 Then
            strSearchCondition += IIf(strSearchCondition = "", "", " and ") + " " + strTableName & ".ShowCostCenterInTimesheetById = '" & Replace(gudShowCostCenterInTimesheetById, "'", "''") & "'"
        End If
        If strName.Length > 0 Then
            strSearchCondition += IIf(strSearchCondition = "", "", " and ") + " " + strTableName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If
        strSQL += IIf(strSearchCondition = "", "", " where") + strSearchCondition

        strSQL += " ORDER BY " & strTableName & ".Name "

        Return Me.Search(strSQL)
    End Function


    ''' <summary>
    ''' The id is matched as quoted text against the key column named by GetPrimaryFieldName.
    ''' </summary>
    Public Function DeleteShowCostCenterInTimesheetBy(ByVal strId As String) As Boolean
        Dim strSQL As String = " Delete from " & objBaseRecordObject.GetTableName() & " where " & objBaseRecordObject.GetPrimaryFieldName() & " = '" & Replace(strId, "'", "''") & "'"
        Return ExecuteSQL(strSQL)
    End Function
End Class
