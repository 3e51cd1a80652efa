''' <summary>
''' Summary of tblRoleFilePermission.
''' </summary>
Public Class RoleFilePermissions
    Inherits BaseTable

#Region "Properties"

    ''' <summary>
    ''' Hands the base a RoleFilePermission, which supplies tblRoleFilePermission and
    ''' RoleFilePermissionId as the table and key names.
    ''' </summary>
    Public Sub New()
        MyBase.New(New RoleFilePermission())
    End Sub

    ''' <summary>
    ''' Builds a SELECT with an optional column list and joins, then combines up to five filters
    ''' with AND. Three filters match the id columns exactly; two search names through subqueries.
    ''' There is no ORDER BY, so the database decides row order. Every filter argument must be a
    ''' non-Nothing string, since its Length is read.
    ''' </summary>
    Public Function GetRoleFilePermissionDataTable(Optional ByVal gudRoleFilePermissionId As String = "", Optional ByVal gudPermissionId As String = "", Optional ByVal gudRoleFileId As String = "", Optional ByVal strPermission As String = "", Optional ByVal strRoleFile As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim strSQL As String
        strSQL = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName()
        Dim strWhereClause As String = ""
        Dim intIndex As Integer
        Dim strSingleField As String
        Dim strSingleJoin As String
        If strfield Is Nothing Then
            strSQL = strSQL + " * FROM " + objBaseRecordObject.GetTableName()
        Else
            intIndex = 0
            For Each strSingleField In strfield
                ' The column after the final comma gets FROM. For {"PermissionId","RoleFileId"},
                ' the result is " SELECT PermissionId, RoleFileId FROM
                ' tblRoleFilePermission"-style text built from the table name.
                If intIndex = strfield.Count - 1 Then
                    strSQL = strSQL + strSingleField + " FROM " + objBaseRecordObject.GetTableName()
                Else
                    strSQL = strSQL + strSingleField + ", "
                End If
                intIndex += 1
            Next
        End If

        If strJoin IsNot Nothing Then
            ' Joins are appended verbatim, each after a space, before the WHERE part. They must
            ' therefore be whole clauses that can refer to the main table by its name.
            For Each strSingleJoin In strJoin
                strSQL = strSQL + " " + strSingleJoin
            Next
        End If

        ' Each id filter is skipped when its string is empty, so passing "" for all of them
        ' returns every row.
        If gudRoleFilePermissionId.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            ' Ids are compared as quoted strings with single quotes doubled, so an input a'b
            ' becomes 'a''b' and stays one literal.
            strWhereClause = strWhereClause + " " + strTableName + ".RoleFilePermissionId = '" + Replace(gudRoleFilePermissionId, "'", "''") + "'"
        End If

        If gudPermissionId.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " + strTableName + ".PermissionId = '" + Replace(gudPermissionId, "'", "''") + "'"
        End If

        If gudRoleFileId.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " + strTableName + ".RoleFileId = '" + Replace(gudRoleFileId, "'", "''") + "'"
        End If

        If strPermission.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            ' Permission names are matched indirectly. A row is kept when its PermissionId is
            ' among the tblPermission rows whose Name contains the text anywhere.
            strWhereClause = strWhereClause + " " + strTableName + ".PermissionId in (Select PermissionId from tblPermission where Name like '%" + Replace(strPermission, "'", "''") + "%')"
        End If

        If strRoleFile.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            ' The role-file filter uses the same subquery form, checking RoleFileId against
            ' tblRoleFile rows selected by the Name condition.
            strWhereClause = strWhereClause + " " + strTableName + ".RoleFileId in (Select RoleFileId from tblRoleFile where Name like '%" + Replace(strRoleFile, "'", "''") + "%')"
        End If

        ' For example, gudPermissionId "p" with strPermission "r" gives " where
        ' <table>.PermissionId = 'p' and  <table>.PermissionId in (... like '%r%')". Both
        ' conditions must hold for a row to return.
        strSQL = strSQL + IIf(strWhereClause = "", "", " where") + strWhereClause

        ' Only the first table of the DataSet returned by GetDataSet is kept.
        GetRoleFilePermissionDataTable = GetDataSet(strSQL).Tables(0)
    End Function

    ''' <summary>
    ''' Applies the same five filters as an ArrayList query, always SELECT * with no joins and no
    ''' ordering, run through Search.
    ''' </summary>
    Public Function GetRoleFilePermissions(Optional ByVal gudRoleFilePermissionId As String = "", Optional ByVal gudPermissionId As String = "", Optional ByVal gudRoleFileId As String = "", Optional ByVal strPermission As String = "", Optional ByVal strRoleFile As String = "") As ArrayList
        Dim strSQL As String
        strSQL = " SELECT * FROM " + objBaseRecordObject.GetTableName()
        Dim strTableName As String = objBaseRecordObject.GetTableName()
        Dim strWhereClause As String = ""

        If gudRoleFilePermissionId.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " + strTableName + ".RoleFilePermissionId = '" + Replace(gudRoleFilePermissionId, "'", "''") + "'"
        End If

        If gudPermissionId.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " + strTableName + ".PermissionId = '" + Replace(gudPermissionId, "'", "''") + "'"
        End If

        If gudRoleFileId.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " + strTableName + ".RoleFileId = '" + Replace(gudRoleFileId, "'", "''") + "'"
        End If

        If strPermission.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            ' This subquery is identical to the one in GetRoleFilePermissionDataTable, so a change
            ' to either should be made in both.
            strWhereClause = strWhereClause + " " + strTableName + ".PermissionId in (Select PermissionId from tblPermission where Name like '%" + Replace(strPermission, "'", "''") + "%')"
        End If

        If strRoleFile.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " + strTableName + ".RoleFileId in (Select RoleFileId from tblRoleFile where Name like '%" + Replace(strRoleFile, "'", "''") + "%')"
        End If

        ' With no filters given, the WHERE is left out and Search receives the plain SELECT of
        ' every row.
        strSQL = strSQL + IIf(strWhereClause = "", "", " where") + strWhereClause

        GetRoleFilePermissions = Search(strSQL)
    End Function

    Public Function DeleteRoleFilePermission(ByVal intRoleFilePermissionId As String) As Boolean
        Dim strSQL As String

        ' Deletes by the key column named by GetPrimaryFieldName, with the quote-doubled id as a
        ' string literal. Returns the Boolean from ExecuteSQL.
        strSQL = " Delete from " + objBaseRecordObject.GetTableName() + " where " + objBaseRecordObject.GetPrimaryFieldName() + " = '" + Replace(intRoleFilePermissionId, "'", "''") + "'"

        DeleteRoleFilePermission = ExecuteSQL(strSQL)
    End Function
#End Region

End Class
