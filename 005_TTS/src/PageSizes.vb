' Builds and runs SQL queries against the page-size table, taking the table and key names from the
' PageSize record passed to BaseTable. GetPageSizeDataTable returns raw rows as a DataTable and
' can take a column list and join clauses. GetPageSizes runs the same id filter through the base
' Search and returns an ArrayList. DeletePageSize removes one row by key.
Imports TTS
Namespace Global.TTS
Public Class PageSizes
    Inherits BaseTable

    ''' <summary>
    ''' Passes a fresh PageSize record to BaseTable; the queries below read table and key names
    ''' through objBaseRecordObject.
    ''' </summary>
    Public Sub New()
        MyBase.New(New PageSize())
    End Sub

#Region "Fetch Records"
    ''' <summary>
    ''' An empty gudPageSizeId adds no WHERE clause, so every row comes back. With strfield
    ''' {"A","B"} the loop gives " SELECT A, B FROM " plus the table name.
    ''' </summary>
    Function GetPageSizeDataTable(Optional ByVal gudPageSizeId As String = "", _
                Optional ByVal strfield() As String = Nothing, _
                Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim strsqlsearch As String
        strsqlsearch = " SELECT "
        Dim strTableName As String
        strTableName = objBaseRecordObject.GetTableName
        Dim strSearch As String
        strSearch = ""
        If strfield Is Nothing Then

            strsqlsearch = strsqlsearch & " * FROM " & objBaseRecordObject.GetTableName()
        Else
            Dim i As Integer
            i = 0
            Dim strFieldName As String
            For Each strFieldName In strfield

                ' The last field is found by position, so it gets FROM and the table name instead
                ' of a trailing comma.
                If i = strfield.Count - 1 Then
                    strsqlsearch = strsqlsearch & strFieldName & " FROM " & objBaseRecordObject.GetTableName()
                Else
                    strsqlsearch = strsqlsearch & strFieldName & ", "
                End If
                i = i + 1
            Next

        End If

        If strJoin IsNot Nothing Then
            Dim strJoinStatement As String
            For Each strJoinStatement In strJoin
                ' Join text is appended as given, so each entry must be a complete JOIN clause; it
                ' lands between FROM and any WHERE.
                strsqlsearch = strsqlsearch & " " & strJoinStatement
            Next
        End If


        If gudPageSizeId.Length > 0 Then
            strSearch += IIf(strSearch = "", "", " and ")
            ' Single quotes in the id are doubled so the value stays inside the quoted literal.
            strSearch += " " & strTableName & ".PageSizeId = " & "'" & Replace(gudPageSizeId, "'", "''") & "'"
        End If

        ' " where" has no trailing space; each condition starts with its own space, giving "...
        ' where Table.PageSizeId = '...'".
        strsqlsearch = strsqlsearch & IIf(strSearch = "", "", " where") & strSearch

        Dim dscList As DataSet
        dscList = GetDataSet(strsqlsearch)
        ' Only the first table of the returned DataSet is used.
        Return dscList.Tables(0)
    End Function

    Function GetPageSizes(Optional ByVal gudPageSizeId As String = "") As ArrayList
        Dim strsqlsearch As String
        strsqlsearch = " SELECT * FROM " & objBaseRecordObject.GetTableName()
        Dim strTableName As String
        strTableName = objBaseRecordObject.GetTableName
        Dim strSearch As String
        strSearch = ""

        If gudPageSizeId.Length > 0 Then
            strSearch += IIf(strSearch = "", "", " and ")
            strSearch += " " & strTableName & ".PageSizeId = " & "'" & Replace(gudPageSizeId, "'", "''") & "'"

        End If

        strsqlsearch = strsqlsearch & IIf(strSearch = "", "", " where") & strSearch

        Return Search(strsqlsearch)
    End Function
#End Region

#Region "Delete Records"
    Function DeletePageSize(ByVal intPageSizeId As Integer) As Boolean
        Dim strsqlDelete As String
        ' The key column name comes from the record object, and the id is concatenated unquoted as
        ' a number.
        strsqlDelete = " Delete from " & objBaseRecordObject.GetTableName() & " where " & objBaseRecordObject.GetPrimaryFieldName() & " = " & intPageSizeId & ""
        Return ExecuteSQL(strsqlDelete)
    End Function
#End Region

End Class
End Namespace
