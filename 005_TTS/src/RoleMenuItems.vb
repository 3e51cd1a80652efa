''' <summary>
''' Reads and deletes rows of the table named by objBaseRecordObject that pair a RoleId with a
''' MenuItemId. GetRoleMenuItemDataTable and GetRoleMenuItems build one AND-joined WHERE clause from
''' optional filters. Ids match exactly, while menu item and role names match by substring through
''' subqueries on tblMenuItem and tblRole. The first returns a DataTable and accepts a column list
''' and join fragments; the second hands its SELECT * to Search for an ArrayList. Values are quoted
''' with embedded single quotes doubled.
''' </summary>
Public Class RoleMenuItems
    Inherits BaseTable
    Public Sub New()
        MyBase.New(New RoleMenuItem)
    End Sub
    Public Function GetRoleMenuItemDataTable(Optional ByVal gudRoleMenuItemId As String = "", Optional ByVal gudMenuItemId As String = "", Optional ByVal gudRoleId As String = "", Optional ByVal strMenuItem As String = "", Optional ByVal strRole As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim StrSql As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""
        ' Without strfield every column is selected. With {"RoleId","MenuItemId"} the text becomes
        ' " SELECT RoleId, MenuItemId FROM " plus the table name, with FROM following only the
        ' last field.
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
        ' Join fragments are appended after FROM, one space apart and before WHERE, so the filter
        ' columns stay table-qualified to remain unambiguous.
        If strJoin Is Nothing = False Then
            For Each strValue As String In strJoin
                StrSql &= " " & strValue
            Next
        End If
        ' An empty string leaves a filter out, and IIf adds " and " only from the second condition
        ' on.
        If gudRoleMenuItemId.Length > 0 Then
            strWhere &= Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & strTableName & ".RoleMenuItemId = '" & Replace(gudRoleMenuItemId, "'", "''") & "'"
        End If
        If gudMenuItemId.Length > 0 Then
            strWhere &= Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & strTableName & ".MenuItemId = '" & Replace(gudMenuItemId, "'", "''") & "'"
        End If
        If gudRoleId.Length > 0 Then
            strWhere &= Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & strTableName & ".RoleId = '" & Replace(gudRoleId, "'", "''") & "'"
        End If
        ' strMenuItem "Home" keeps rows whose MenuItemId belongs to any tblMenuItem row with Home
        ' anywhere in its Name.
        If strMenuItem.Length > 0 Then
            strWhere &= Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & strTableName & ".MenuItemId in (Select MenuItemId from tblMenuItem where Name like '%" & Replace(strMenuItem, "'", "''") & "%')"
        End If
        If strRole.Length > 0 Then
            strWhere &= Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & strTableName & ".RoleId in (Select RoleId from tblRole where Name like '%" & Replace(strRole, "'", "''") & "%')"
        End If
        ' With gudRoleId "r" and strRole "a", the tail is " where T.RoleId = 'r' and  T.RoleId in
        ' (...)" for table T; with no filters no WHERE is added.
        StrSql &= Microsoft.VisualBasic.IIf(strWhere = "", "", " where") & strWhere
        GetRoleMenuItemDataTable = GetDataSet(StrSql).Tables(0)
    End Function
    ''' <summary>
    ''' Uses the same filters as the DataTable variant, without a column list or joins.
    ''' </summary>
    Public Function GetRoleMenuItems(Optional ByVal gudRoleMenuItemId As String = "", Optional ByVal gudMenuItemId As String = "", Optional ByVal gudRoleId As String = "", Optional ByVal strMenuItem As String = "", Optional ByVal strRole As String = "") As ArrayList
        Dim StrSql As String = " SELECT * FROM " & objBaseRecordObject.GetTableName
        Dim strTable As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""
        If gudRoleMenuItemId.Length > 0 Then
            strWhere &= Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & strTable & ".RoleMenuItemId = '" & Replace(gudRoleMenuItemId, "'", "''") & "'"
        End If
        If gudMenuItemId.Length > 0 Then
            strWhere &= Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & strTable & ".MenuItemId = '" & Replace(gudMenuItemId, "'", "''") & "'"
        End If
        If gudRoleId.Length > 0 Then
            strWhere &= Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & strTable & ".RoleId = '" & Replace(gudRoleId, "'", "''") & "'"
        End If
        If strMenuItem.Length > 0 Then
            strWhere &= Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & strTable & ".MenuItemId in (Select MenuItemId from tblMenuItem where Name like '%" & Replace(strMenuItem, "'", "''") & "%')"
        End If
        If strRole.Length > 0 Then
            strWhere &= Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & strTable & ".RoleId in (Select RoleId from tblRole where Name like '%" & Replace(strRole, "'", "''") & "%')"
        End If
        StrSql &= Microsoft.VisualBasic.IIf(strWhere = "", "", " where") & strWhere
        GetRoleMenuItems = Search(StrSql)
    End Function
    ''' <summary>
    ''' The key is a Guid, so its text needs no quote doubling, and the Boolean is whatever
    ''' ExecuteSQL returns.
    ''' </summary>
    Public Function DeleteRoleMenuItem(ByVal intRoleMenuItemId As Guid) As Boolean
        Dim StrSql As String
        StrSql = " Delete from " & objBaseRecordObject.GetTableName & " where " & objBaseRecordObject.GetPrimaryFieldName & " = '" & intRoleMenuItemId.ToString & "'"
        DeleteRoleMenuItem = ExecuteSQL(StrSql)
    End Function
End Class
