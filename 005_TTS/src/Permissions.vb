''' <summary>
''' Reads and deletes permission rows by building SQL text and passing it to the inherited
''' GetDataSet, Search and ExecuteSQL. The constructor gives the base class a Permission instance,
''' and each query takes its table or key field name from objBaseRecordObject. Filters are optional
''' strings, and every non-empty one adds a condition joined with and. Both read methods sort their
''' results by Name.
''' </summary>
Public Class Permissions
    Inherits TTS.BaseTable

    Public Sub New()
        MyBase.New(New Permission)
    End Sub

    Function GetPermissionDataTable(Optional ByVal gudPermissionId As String = "",
        Optional ByVal strName As String = "",
        Optional ByVal strDescription As String = "",
        Optional ByVal strfield() As String = Nothing,
        Optional ByVal strJoin() As String = Nothing) As DataTable

        Dim strSQL As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName()
        Dim strWhere As String = ""
        Dim i As Integer = 0
        ' With no column list the query selects *. Otherwise the columns are joined by commas and
        ' FROM follows the last one, so {Name, Description} gives SELECT Name, Description FROM
        ' and then the table.
        If strfield Is Nothing Then
            strSQL += " * FROM " + objBaseRecordObject.GetTableName()
        Else
            For Each str As String In strfield
                If i = strfield.Count - 1 Then
                    strSQL &= str + " FROM " + objBaseRecordObject.GetTableName()
                Else
                    strSQL &= str + ", "
                End If
                i += 1
            Next
        End If

        ' Each join clause is appended verbatim after a space, between FROM and any where clause,
        ' so each entry must be a complete SQL fragment.
        If Not strJoin Is Nothing Then
            For Each strTemp As String In strJoin
                strSQL &= " " & strTemp
            Next
        End If

        ' The filter arguments must not be Nothing, because Length is read directly. Single quotes
        ' are doubled before the value is embedded, so O'Neil becomes O''Neil.
        If gudPermissionId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".PermissionId = '" & Replace(gudPermissionId, "'", "''") & "'"
        End If

        If strName.Length > 0 Then
            ' Name and Description match as substrings: strName adm becomes like '%adm%'.
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If

        If strDescription.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".Description like '%" & Replace(strDescription, "'", "''") & "%'"
        End If

        ' The where keyword is added only when at least one filter was given; with no filters the
        ' whole table is returned.
        strSQL += IIf(strWhere = "", "", " where") + strWhere

        strSQL += " ORDER BY " & strTableName & ".Name "

        'Send sql to dataset, and return Permission data table
        GetPermissionDataTable = GetDataSet(strSQL).Tables(0)

    End Function

    ''' <summary>
    ''' Applies the same filters as GetPermissionDataTable, but always selects * with no joins and
    ''' returns Search's ArrayList instead of a DataTable.
    ''' </summary>
    Function GetPermissions(Optional ByVal gudPermissionId As String = "",
        Optional ByVal strName As String = "",
        Optional ByVal strDescription As String = "") As ArrayList

        Dim strSQL As String = " SELECT * FROM " + objBaseRecordObject.GetTableName()
        Dim strTableName As String = objBaseRecordObject.GetTableName()
        Dim strWhere As String = ""

        If gudPermissionId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".PermissionId = '" & Replace(gudPermissionId, "'", "''") & "'"
        End If

        If strName.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If

        If strDescription.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".Description like '%" & Replace(strDescription, "'", "''") & "%'"
        End If

        strSQL += IIf(strWhere = "", "", " where") + strWhere

        strSQL += " ORDER BY " & strTableName & ".Name "

        GetPermissions = Search(strSQL)

    End Function

    ''' <summary>
    ''' Deletes the rows whose primary key field equals the given string, with quotes doubled, and
    ''' returns ExecuteSQL's Boolean result.
    ''' </summary>
    Public Function DeletePermission(ByVal intPermissionId As String) As Boolean
        Dim strSQL As String
        strSQL = " Delete from " + objBaseRecordObject.GetTableName() + " where " + objBaseRecordObject.GetPrimaryFieldName() + " = '" + Replace(intPermissionId, "'", "''") + "'"
        DeletePermission = ExecuteSQL(strSQL)
    End Function

End Class
