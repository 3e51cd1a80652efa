''' <summary>
''' Fetches and deletes rows of tblShowTimeOffTypesBy, named by the ShowTimeOffTypesBy record passed
''' to the base constructor. Both fetch methods filter optionally by exact key and by Name
''' substring, joined by and, and order by Name. The DataTable variant adds an optional column list
''' and raw join clauses and returns the first table from GetDataSet. The ArrayList variant returns
''' Search results, and deletion removes by primary key through ExecuteSQL.
''' </summary>
Public Class ShowTimeOffTypesBys
    Inherits BaseTable

    Public Sub New()
        MyBase.New(New ShowTimeOffTypesBy)
    End Sub

    ''' <summary>
    ''' With no arguments, the query is SELECT * FROM the table ORDER BY Name, returning every row.
    ''' </summary>
    Public Function GetShowTimeOffTypesByDataTable(Optional ByVal gudShowTimeOffTypesById As String = "", Optional ByVal strName As String = "", _
    Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim strSQL As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName()
        Dim strSearchCondition As String = ""
        If strfield Is Nothing Then
            strSQL += " * FROM " & objBaseRecordObject.GetTableName()
        Else
            Dim interCount As Integer = 0
            For Each sVal As String In strfield
                ' The column at the last index is followed by FROM and the others by a comma and
                ' space; an empty array leaves no FROM.
                If (interCount = strfield.Count - 1) Then
                    strSQL += sVal & " FROM " & objBaseRecordObject.GetTableName()
                Else
                    strSQL += sVal & ", "
                End If
                interCount += 1
            Next
        End If

        ' Join clauses appear in array order before the filters.
        If strJoin IsNot Nothing Then
            For Each strVal As String In strJoin
                strSQL += " " & strVal
            Next
        End If

        If gudShowTimeOffTypesById.Length > 0 Then
            ' The key is compared as a quoted string, with any single quote doubled.
            strSearchCondition += IIf(strSearchCondition = "", "", " and ") + " " + strTableName & ".ShowTimeOffTypesById = '" & Replace(gudShowTimeOffTypesById, "'", "''") & "'"
        End If
        If strName.Length > 0 Then
            strSearchCondition += IIf(strSearchCondition = "", "", " and ") + " " + strTableName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If
        ' Each condition begins with a space, so " where" needs no trailing one.
        strSQL += IIf(strSearchCondition = "", "", " where") + strSearchCondition

        strSQL += " ORDER BY " & strTableName & ".Name "

        Return GetDataSet(strSQL).Tables(0)
    End Function

    ''' <summary>
    ''' Same filtering and ordering as the DataTable method, selecting all columns.
    ''' </summary>
    Public Function GetShowTimeOffTypesBys(Optional ByVal gudShowTimeOffTypesById As String = "", Optional ByVal strName As String = "") As ArrayList
        Dim strSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName()
        Dim strTableName As String = objBaseRecordObject.GetTableName()
        Dim strSearchCondition As String = ""

        If gudShowTimeOffTypesById.Length > 0 Then
            strSearchCondition += IIf(strSearchCondition = "", "", " and ") + " " + strTableName & ".ShowTimeOffTypesById = '" & Replace(gudShowTimeOffTypesById, "'", "''") & "'"
        End If
        If strName.Length > 0 Then
            strSearchCondition += IIf(strSearchCondition = "", "", " and ") + " " + strTableName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If
        strSQL += IIf(strSearchCondition = "", "", " where") + strSearchCondition

        strSQL += " ORDER BY " & strTableName & ".Name "

        Return Me.Search(strSQL)
    End Function


    ''' <summary>
    ''' The id is quoted with single quotes doubled and compared to the primary key column.
    ''' </summary>
    Public Function DeleteShowTimeOffTypesBy(ByVal strId As String) As Boolean
        Dim strSQL As String = " Delete from " & objBaseRecordObject.GetTableName() & " where " & objBaseRecordObject.GetPrimaryFieldName() & " = '" & Replace(strId, "'", "''") & "'"
        Return ExecuteSQL(strSQL)
    End Function
End Class
