''' <summary>
''' Reads and deletes rows of the table named by objBaseRecordObject, which links a RoleId to a
''' FileId under a RoleFileId key. GetRoleFileDataTable and GetRoleFiles build the same AND-joined
''' WHERE clause from optional filters. The first returns a DataTable and also accepts a column list
''' and join fragments; the second passes the SQL to Search for an ArrayList. Every value is placed
''' in single quotes with embedded quotes doubled, so O'Neil becomes O''Neil.
''' </summary>
Public Class RoleFiles
    Inherits BaseTable
    Public Sub New()
        MyBase.New(New RoleFile)
    End Sub
    Public Function GetRoleFileDataTable(Optional ByVal gudRoleFileId As String = "", Optional ByVal gudRoleId As String = "", Optional ByVal gudFileId As String = "", Optional ByVal strRole As String = "", Optional ByVal strFile As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim StrSql As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""
        ' With no field list every column is selected; otherwise the names are joined by commas
        ' and FROM follows only the last one, so {"RoleId","FileId"} gives " SELECT RoleId, FileId
        ' FROM " followed by the table name.
        If strfield Is Nothing Then
            StrSql &= " * FROM " & objBaseRecordObject.GetTableName
        Else
            Dim intCount As Integer = 0
            For Each strValue As String In strfield
                If intCount = strfield.Count - 1 Then
                    StrSql &= strValue & " FROM " & objBaseRecordObject.GetTableName
                Else
                    StrSql &= strValue & ", "
                End If
                intCount += 1
            Next
        End If
        ' Join fragments land between FROM and WHERE, each after one space, so each must be a
        ' complete clause on its own.
        If strJoin Is Nothing = False Then
            For Each strValue As String In strJoin
                StrSql &= " " & strValue
            Next
        End If
        ' An empty string skips a filter, and Nothing fails because Length is read directly. IIf
        ' inserts " and " only once a condition already exists.
        If gudRoleFileId.Length > 0 Then
            strWhere &= Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & strTableName & ".RoleFileId = '" & Replace(gudRoleFileId, "'", "''") & "'"
        End If
        If gudRoleId.Length > 0 Then
            strWhere &= Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & strTableName & ".RoleId = '" & Replace(gudRoleId, "'", "''") & "'"
        End If
        If gudFileId.Length > 0 Then
            strWhere &= Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & strTableName & ".FileId = '" & Replace(gudFileId, "'", "''") & "'"
        End If
        ' Names match by substring through a subquery, so strRole "adm" keeps links to any role
        ' whose Name contains adm.
        If strRole.Length > 0 Then
            strWhere &= Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & strTableName & ".RoleId in (Select RoleId from tblRole where Name like '%" & Replace(strRole, "'", "''") & "%')"
        End If
        If strFile.Length > 0 Then
            strWhere &= Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & strTableName & ".FileId in (Select FileId from tblFile where Name like '%" & Replace(strFile, "'", "''") & "%')"
        End If
        ' Every condition starts with a space, so gudRoleId "x" alone yields " where T.RoleId =
        ' 'x'" for table T; with no filters no WHERE is added and every row is returned.
        StrSql &= Microsoft.VisualBasic.IIf(strWhere = "", "", " where") & strWhere
        GetRoleFileDataTable = GetDataSet(StrSql).Tables(0)
    End Function
    ''' <summary>
    ''' Uses the same filters as GetRoleFileDataTable, but always selects every column and adds no
    ''' joins.
    ''' </summary>
    Public Function GetRoleFiles(Optional ByVal gudRoleFileId As String = "", Optional ByVal gudRoleId As String = "", Optional ByVal gudFileId As String = "", Optional ByVal strRole As String = "", Optional ByVal strFile As String = "") As ArrayList
        Dim StrSql As String = " SELECT * FROM " & objBaseRecordObject.GetTableName
        Dim strTable As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""
        If gudRoleFileId.Length > 0 Then
            strWhere &= Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & strTable & ".RoleFileId = '" & Replace(gudRoleFileId, "'", "''") & "'"
        End If
        If gudRoleId.Length > 0 Then
            strWhere &= Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & strTable & ".RoleId = '" & Replace(gudRoleId, "'", "''") & "'"
        End If
        If gudFileId.Length > 0 Then
            strWhere &= Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & strTable & ".FileId = '" & Replace(gudFileId, "'", "''") & "'"
        End If
        If strRole.Length > 0 Then
            strWhere &= Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & strTable & ".RoleId in (Select RoleId from tblRole where Name like '%" & Replace(strRole, "'", "''") & "%')"
        End If
        If strFile.Length > 0 Then
            strWhere &= Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & strTable & ".FileId in (Select FileId from tblFile where Name like '%" & Replace(strFile, "'", "''") & "%')"
        End If
        StrSql &= Microsoft.VisualBasic.IIf(strWhere = "", "", " where") & strWhere
        GetRoleFiles = Search(StrSql)
    End Function
    ''' <summary>
    ''' The key column comes from objBaseRecordObject, and the Boolean is whatever ExecuteSQL
    ''' reports.
    ''' </summary>
    Public Function DeleteRoleFile(ByVal intRoleFileId As String) As Boolean
        Dim StrSql As String
        StrSql = " Delete from " & objBaseRecordObject.GetTableName & " where " & objBaseRecordObject.GetPrimaryFieldName & " = '" & Replace(intRoleFileId, "'", "''") & "'"
        DeleteRoleFile = ExecuteSQL(StrSql)
    End Function
End Class
