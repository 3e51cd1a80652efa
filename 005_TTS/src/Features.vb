''' <summary>
''' Lists and deletes feature rows through the BaseTable helpers, after the constructor gives the
''' base class a new Feature record. Table and key names come from objBaseRecordObject. Both query
''' methods filter by exact FeatureId and by a substring of Name, and both sort by Name. One returns
''' a DataTable with an optional column list and joins, and the other returns the ArrayList from
''' Search.
''' </summary>
Public Class Features
    Inherits BaseTable

    Public Sub New()
        MyBase.New(New Feature())
    End Sub

    ''' <summary>
    ''' Parts are assembled as column list, joins, WHERE, then ORDER BY. Joins must be complete
    ''' clauses, and no argument may be Nothing because each is checked with .Length.
    ''' </summary>
    Public Function GetFeatureDataTable(Optional ByVal gudFeatureId As String = "", Optional ByVal strName As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim strSql As String
        strSql = " SELECT "
        Dim strTableName As String
        strTableName = objBaseRecordObject.GetTableName
        Dim strWhere As String
        strWhere = ""
        ' A null field list selects every column. Otherwise the names are joined with commas and
        ' FROM follows the last one, so {"Name"} yields " SELECT Name FROM " followed by the table
        ' name.
        If strfield Is Nothing Then
            strSql = strSql & " * FROM " & objBaseRecordObject.GetTableName
        Else
            Dim intFieldCount As Integer
            intFieldCount = 0
            Dim strFieldName As String
            For Each strFieldName In strfield
                If intFieldCount = strfield.Count - 1 Then
                    strSql = strSql & strFieldName & " FROM " & objBaseRecordObject.GetTableName()
                Else
                    strSql = strSql & strFieldName & ", "
                End If
                intFieldCount = intFieldCount + 1
            Next
        End If
        Dim strJoinName As String
        If strJoin IsNot Nothing Then
            For Each strJoinName In strJoin
                strSql = strSql & " " & strJoinName
            Next
        End If
        If gudFeatureId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".FeatureId = '" & Replace(gudFeatureId, "'", "''") & "'"
        End If
        If strName.Length > 0 Then
            ' LIKE '%text%' matches any name containing the text, so "mail" matches "Email
            ' Alerts". Quotes are doubled to keep the value inside the literal.
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If
        strSql += IIf(strWhere = "", "", " where") + strWhere
        ' The ORDER BY on Name is always added after the optional WHERE, so every result comes
        ' back ordered by the table's Name column.
        strSql = strSql + " ORDER BY " + strTableName + ".Name "
        Dim tblResults As DataTable
        tblResults = GetDataSet(strSql).Tables(0)
        Return tblResults
    End Function

    Public Function GetFeatures(Optional ByVal gudFeatureId As String = "", Optional ByVal strName As String = "") As ArrayList
        Dim strSql As String
        strSql = " SELECT * FROM " & objBaseRecordObject.GetTableName()
        Dim strTableName As String
        strTableName = objBaseRecordObject.GetTableName
        Dim strWhere As String
        strWhere = ""
        If gudFeatureId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".FeatureId = '" & Replace(gudFeatureId, "'", "''") & "'"
        End If
        If strName.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If

        strSql += IIf(strWhere = "", "", " where") + strWhere
        strSql = strSql + " ORDER BY " + strTableName + ".Name "
        ' Search receives the completed SQL, and its ArrayList is returned as is.
        Return Me.Search(strSql)
    End Function
    Public Function DeleteFeature(ByVal intFeatureId As String) As Boolean
        Dim strSql As String
        ' Removes the row whose primary key column equals the given id and passes back the Boolean
        ' from ExecuteSQL.
        strSql = " Delete from " & objBaseRecordObject.GetTableName() & " where " & objBaseRecordObject.GetPrimaryFieldName() & " = '" & Replace(intFeatureId, "'", "''") & "'"
        Return ExecuteSQL(strSql)
    End Function
End Class
