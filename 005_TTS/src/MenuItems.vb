Imports TTSL
#Region " Menu Items "

''' <summary>
''' Table-level access for menu item records. Every query is built as SQL text and run through an
''' inherited method: Search returns records in an ArrayList, GetDataSet feeds the DataTable
''' variant, and ExecuteSQL runs the delete.
''' </summary>
Public Class MenuItems
    Inherits BaseTable

    ''' <summary>
    ''' Hands a new MenuItem to the BaseTable constructor. The generic queries further down read
    ''' their table and key field names from objBaseRecordObject.
    ''' </summary>
    Public Sub New()
        MyBase.New(New MenuItem)
    End Sub 'New

    ''' <summary>
    ''' Prepares a value for use between single quotes in the SQL text by doubling each quote, so
    ''' it's becomes it''s. Nothing becomes an empty string.
    ''' </summary>
    Private Shared Function EscapeSql(ByVal strValue As String) As String
        Return If(strValue, "").Replace("'", "''")
    End Function

#Region " GetEmployeeMenuItems "
    ''' <summary>
    ''' Returns the menu items an employee may see, optionally limited to one group. An
    ''' administrator skips the role check. Anyone else only gets items linked in tblRoleMenuItem to
    ''' a role the employee holds in tblEmployeeRole. Without a group id, items are joined to
    ''' tblMenuGroup, so only items whose MenuGroupId matches a group row come back.
    ''' </summary>
    Public Function GetEmployeeMenuItems(ByVal strEmployeeId As String, Optional ByVal bIsSystemAdministrator As Boolean = False, Optional ByVal strOrderByClause As String = "SequenceOrder", Optional ByVal strGroupMenuId As String = "") As ArrayList
        Dim arrResults As ArrayList
        Dim strSQL As String
        ' Two flags pick one of four queries: administrator with or without a group, and
        ' non-administrator with or without a group. The non-administrator queries have the same
        ' shapes plus the role subquery. In this single-line form, the second If belongs to the
        ' Else branch.
        If bIsSystemAdministrator = True Then strSQL = If(strGroupMenuId.Length > 0, "Select  * from tblMenuItem where(MenuGroupId = '" & EscapeSql(strGroupMenuId.ToString) & "')", "Select  tblMenuItem.* from tblMenuItem,tblMenuGroup  where tblMenuGroup.MenuGroupId = tblMenuItem.MenuGroupId ") Else If strGroupMenuId.Length > 0 Then strSQL = "Select  * from tblMenuItem where(MenuGroupId = '" & EscapeSql(strGroupMenuId.ToString) & "') and MenuItemId in (select MenuItemId from tblRoleMenuItem where RoleId in (Select RoleId from tblEmployeeRole where EmployeeId = '" & EscapeSql(strEmployeeId) & "'))" Else strSQL = "Select  tblMenuItem.* from tblMenuItem,tblMenuGroup  where tblMenuGroup.MenuGroupId = tblMenuItem.MenuGroupId and MenuItemId in (select MenuItemId from tblRoleMenuItem where RoleId in (Select RoleId from tblEmployeeRole where EmployeeId = '" & EscapeSql(strEmployeeId) & "'))"

        ' The order clause is used only when a group id is given and the clause is not blank. It
        ' is appended exactly as written, so it must be a valid ORDER BY expression for these
        ' columns. Without a group id, the query has no ORDER BY.
        If Len(Trim(strOrderByClause)) <> 0 And strGroupMenuId.Length > 0 Then
            strSQL = strSQL & " ORDER BY " & strOrderByClause
        End If

        arrResults = Search(strSQL)

        GetEmployeeMenuItems = arrResults
    End Function 'GetEmployeeMenuItems

    ''' <summary>
    ''' Returns a slice of one group's items, still limited by the employee's roles and sorted by
    ''' SequenceOrder. Both bounds are exclusive: nStart 0 and nEnd 10 keep SequenceOrder values
    ''' strictly between them, so 1 through 9 for whole numbers.
    ''' </summary>
    Public Function GetEmployeeMenuItems(ByVal strEmployeeId As String, ByVal strGroupMenuId As String, ByVal nStart As Integer, ByVal nEnd As Integer) As ArrayList
        Dim arrResults As ArrayList
        Dim strSQL As String

        ' The integer bounds are concatenated unquoted as numbers. Only the string ids go through
        ' EscapeSql.
        strSQL = "Select  * from tblMenuItem where(MenuGroupId = '" & EscapeSql(strGroupMenuId) & "') and MenuItemId in (select MenuItemId from tblRoleMenuItem where RoleId in (Select RoleId from tblEmployeeRole where EmployeeId = '" & EscapeSql(strEmployeeId) & "')) and SequenceOrder > " & nStart & "  and SequenceOrder < " & nEnd & " Order by SequenceOrder"

        arrResults = Search(strSQL)

        GetEmployeeMenuItems = arrResults
    End Function 'GetEmployeeMenuItems
#End Region

#Region " GetClientEmployeeMenuItems "
    ''' <summary>
    ''' The same slice query as the four-argument GetEmployeeMenuItems. Role membership is read from
    ''' tblClientEmployeeRole by ClientEmployeeId instead of from tblEmployeeRole.
    ''' </summary>
    Public Function GetClientEmployeeMenuItems(ByVal strClientEmployeeId As String, ByVal strGroupMenuId As String, ByVal nStart As Integer, ByVal nEnd As Integer) As ArrayList
        Dim arrResults As ArrayList
        Dim strSQL As String

        strSQL = "Select  * from tblMenuItem where(MenuGroupId = '" & EscapeSql(strGroupMenuId) & "') and MenuItemId in (select MenuItemId from tblRoleMenuItem where RoleId in (Select RoleId from tblClientEmployeeRole where ClientEmployeeId = '" & EscapeSql(strClientEmployeeId) & "')) and SequenceOrder > " & nStart & "  and SequenceOrder < " & nEnd & " Order by SequenceOrder"

        arrResults = Search(strSQL)

        GetClientEmployeeMenuItems = arrResults
    End Function 'GetClientEmployeeMenuItems

    ''' <summary>
    ''' Returns items of one group for a client employee within one account. The role subquery also
    ''' requires AccountId to match, so a role held under another account grants nothing here. The
    ''' argument order is group, then client employee, then account, which differs from the other
    ''' overload.
    ''' </summary>
    Public Function GetClientEmployeeMenuItems(ByVal strGroupMenuId As String, ByVal strClientEmployeeId As String, ByVal strAccountId As String) As ArrayList
        Dim arrResults As ArrayList
        Dim strSQL As String

        ' The ParentMenuItemId test keeps only rows whose parent is null or equals the literal key
        ' in the query. Items that have a real parent are fetched by GetClientEmployeeMenuSubItems
        ' instead.
        strSQL = "select * from tblMenuItem where MenuGroupId = '" & EscapeSql(strGroupMenuId) & "' and (parentMenuItemId is null or parentMenuItemId = '00000000-0000-0000-0000-000000000000')  and MenuItemId in (select MenuItemId from tblRoleMenuItem where RoleId in ( select RoleId from tblClientEmployeeRole where ClientEmployeeId = '" & EscapeSql(strClientEmployeeId) & "' and AccountId = '" & EscapeSql(strAccountId) & "') ) Order by SequenceOrder"

        arrResults = Search(strSQL)

        GetClientEmployeeMenuItems = arrResults
    End Function
#End Region

#Region " GetMenuItems "
    ''' <summary>
    ''' The employee counterpart of the three-argument GetClientEmployeeMenuItems. It uses the same
    ''' ParentMenuItemId filter and takes roles from tblEmployeeRole for the given employee and
    ''' account.
    ''' </summary>
    Public Function GetMenuItems(ByVal strGroupMenuId As String, ByVal strEmployeeId As String, ByVal strAccountId As String) As ArrayList
        Dim arrResults As ArrayList
        Dim strSQL As String

        strSQL = "select * from tblMenuItem where MenuGroupId = '" & EscapeSql(strGroupMenuId) & "' and (parentMenuItemId is null or parentMenuItemId = '00000000-0000-0000-0000-000000000000')  and MenuItemId in (select MenuItemId from tblRoleMenuItem where RoleId in ( select RoleId from tblEmployeeRole where EmployeeId = '" & EscapeSql(strEmployeeId) & "' and AccountId = '" & EscapeSql(strAccountId) & "') ) Order by SequenceOrder"

        arrResults = Search(strSQL)

        GetMenuItems = arrResults
    End Function

    ''' <summary>
    ''' Returns the direct children of one item (ParentMenuItemId equal to strItemMenuId) within one
    ''' group. It is limited to items granted by the employee's roles for the account. Only one
    ''' level is returned; a deeper level needs another call with a child's id.
    ''' </summary>
    Public Function GetMenuSubItems(ByVal strGroupMenuId As String, ByVal strItemMenuId As String, ByVal strEmployeeId As String, ByVal strAccountId As String) As ArrayList
        Dim arrResults As ArrayList
        Dim strSQL As String

        strSQL = " Select * from tblMenuItem where ParentMenuItemId ='" & EscapeSql(strItemMenuId) & "' and MenuGroupId = '" & EscapeSql(strGroupMenuId) & "'  and MenuItemId in (select MenuItemId from tblRoleMenuItem where RoleId in ( select RoleId from tblEmployeeRole where EmployeeId = '" & EscapeSql(strEmployeeId) & "' and AccountId = '" & EscapeSql(strAccountId) & "') ) Order by SequenceOrder"

        arrResults = Search(strSQL)

        GetMenuSubItems = arrResults
    End Function
#End Region

#Region " GetClientEmployeeMenuSubItems "
    ''' <summary>
    ''' The client employee version of GetMenuSubItems. It resolves roles through
    ''' tblClientEmployeeRole by ClientEmployeeId and AccountId.
    ''' </summary>
    Public Function GetClientEmployeeMenuSubItems(ByVal strGroupMenuId As String, ByVal strItemMenuId As String, ByVal strClientEmployeeId As String, ByVal strAccountId As String) As ArrayList
        Dim arrResults As ArrayList
        Dim strSQL As String

        strSQL = " Select * from tblMenuItem where ParentMenuItemId ='" & EscapeSql(strItemMenuId) & "' and MenuGroupId = '" & EscapeSql(strGroupMenuId) & "'  and MenuItemId in (select MenuItemId from tblRoleMenuItem where RoleId in ( select RoleId from tblClientEmployeeRole where ClientEmployeeId = '" & EscapeSql(strClientEmployeeId) & "' and AccountId = '" & EscapeSql(strAccountId) & "') ) Order by SequenceOrder"

        arrResults = Search(strSQL)

        GetClientEmployeeMenuSubItems = arrResults
    End Function 'GetClientEmployeeMenuSubItems
#End Region

#Region " GetMenuItemDataTable "
    ''' <summary>
    ''' A filtered search that returns a DataTable. Each non-empty string argument adds one
    ''' condition, and all conditions are joined with and. strfield chooses the select list and
    ''' strJoin adds raw join text after the FROM clause. Rows are always sorted by the table's Name
    ''' column.
    ''' </summary>
    Public Function GetMenuItemDataTable(Optional ByVal gudMenuItemId As String = "", Optional ByVal gudParentMenuItemId As String = "", Optional ByVal strName As String = "", Optional ByVal strDescription As String = "", Optional ByVal intSequenceOrder As Integer = Nothing, Optional ByVal gudMenuGroupId As String = "", Optional ByVal gudFileId As String = "", Optional ByVal strMenuGroup As String = "", Optional ByVal strFile As String = "", Optional ByVal strfield As String() = Nothing, Optional ByVal strJoin As String() = Nothing) As DataTable
        Dim strSQL As String = " SELECT "

        Dim strTable As String = objBaseRecordObject.GetTableName()
        Dim strWhereClause As String = ""
        ' With no column list, every column is selected. Otherwise the FROM clause is written only
        ' after the last column, so a supplied array needs at least one entry to produce a FROM.
        If strfield Is Nothing Then
            strSQL &= " * FROM " & objBaseRecordObject.GetTableName()
        Else
            ' count tracks the position so the last column can be detected. For the columns Name
            ' and SequenceOrder, the text becomes " SELECT Name, SequenceOrder FROM" followed by
            ' the table name.
            Dim count As Integer = 0
            For Each item In strfield
                If count = strfield.Count - 1 Then
                    strSQL &= item & " FROM " & objBaseRecordObject.GetTableName()
                Else
                    strSQL &= item & ", "
                End If
                count = count + 1
            Next
        End If
        ' Join fragments are appended verbatim, each after a space, and before any where clause.
        ' They are not escaped, so they must already be valid SQL.
        If strJoin IsNot Nothing Then
            For Each item In strJoin
                strSQL &= " " & item
            Next
        End If
        'Search by MenuItemId
        If gudMenuItemId.Length > 0 Then
            ' Every filter follows this pattern: the IIf prefix adds and only when a condition
            ' already exists, and each column is qualified with the table name so joined tables
            ' cannot make it ambiguous. For an id A and a name x, the clause reads "
            ' table.MenuItemId = 'A' and  table.Name like '%x%'".
            strWhereClause = strWhereClause & IIf(strWhereClause = "", "", " and ") & " " & strTable & ".MenuItemId = '" & EscapeSql(gudMenuItemId) & "'"
        End If 'Search by MenuItemId

        'Search by ParentMenuItemId
        If gudParentMenuItemId.Length > 0 Then
            strWhereClause = strWhereClause & IIf(strWhereClause = "", "", " and ") & " " & strTable & ".ParentMenuItemId = '" & EscapeSql(gudParentMenuItemId) & "'"
        End If 'Search by ParentMenuItemId


        'Search by Name
        If strName.Length > 0 Then
            ' like with % on both sides matches the text anywhere in the column, and Description
            ' works the same way.
            strWhereClause = strWhereClause & IIf(strWhereClause = "", "", " and ") & " " & strTable & ".Name like '%" & EscapeSql(strName) & "%'"
        End If 'Search by Name

        'Search by Description
        If strDescription.Length > 0 Then
            strWhereClause = strWhereClause & IIf(strWhereClause = "", "", " and ") & " " & strTable & ".Description like '%" & EscapeSql(strDescription) & "%'"
        End If 'Search by Description

        'Search by SequenceOrder
        If intSequenceOrder > 0 Then
            ' intSequenceOrder defaults to Nothing, which is 0 for an Integer. Only a positive
            ' value adds this filter; 0 or a negative value is ignored.
            strWhereClause = strWhereClause & IIf(strWhereClause = "", "", " and ") & " " & strTable & ".SequenceOrder = " & intSequenceOrder & ""
        End If 'Search by SequenceOrder

        'Search by MenuGroupId
        If gudMenuGroupId.Length > 0 Then
            strWhereClause = strWhereClause & IIf(strWhereClause = "", "", " and ") & " " & strTable & ".MenuGroupId = '" & EscapeSql(gudMenuGroupId) & "'"
        End If 'Search by MenuGroupId

        'Search by FileId
        If gudFileId.Length > 0 Then
            strWhereClause = strWhereClause & IIf(strWhereClause = "", "", " and ") & " " & strTable & ".FileId = '" & EscapeSql(gudFileId) & "'"
        End If 'Search by FileId

        'Search by MenuGroup
        If strMenuGroup.Length > 0 Then
            ' Filters by group name rather than id. The subquery takes every group whose Name
            ' contains the text, so several groups can match.
            strWhereClause = strWhereClause & IIf(strWhereClause = "", "", " and ") & " " & strTable & ".MenuGroupId in (Select MenuGroupId from tblMenuGroup where Name like '%" & EscapeSql(strMenuGroup) & "%')"
        End If 'Search by MenuGroup

        'Search by File
        If strFile.Length > 0 Then
            ' The same substring lookup, made against tblFile names and filtering on FileId.
            strWhereClause = strWhereClause & IIf(strWhereClause = "", "", " and ") & " " & strTable & ".FileId in (Select FileId from tblFile where Name like '%" & EscapeSql(strFile) & "%')"
        End If 'Search by File

        ' where is added only when at least one filter was set. The leading space in each
        ' condition separates it from the keyword.
        strSQL = strSQL & IIf(strWhereClause = "", "", " where") & strWhereClause
        strSQL = strSQL & " ORDER BY " & strTable & ".Name "
        ' The rows are taken from the first table of the returned DataSet.
        Dim MenuItemDT As DataTable = GetDataSet(strSQL).Tables(0)
        GetMenuItemDataTable = MenuItemDT
    End Function 'GetMenuItemDataTable
#End Region

#Region " GetMenuItems "
    ''' <summary>
    ''' Uses the same filters and Name ordering as GetMenuItemDataTable. It always selects every
    ''' column, accepts no column or join lists, and returns records through Search.
    ''' </summary>
    Public Function GetMenuItems(Optional ByVal gudMenuItemId As String = "", Optional ByVal gudParentMenuItemId As String = "", Optional ByVal strName As String = "", Optional ByVal strDescription As String = "", Optional ByVal intSequenceOrder As Integer = Nothing, Optional ByVal gudMenuGroupId As String = "", Optional ByVal gudFileId As String = "", Optional ByVal strMenuGroup As String = "", Optional ByVal strFile As String = "") As ArrayList

        Dim strSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName()

        Dim strTable As String = objBaseRecordObject.GetTableName()
        Dim strWhereClause As String = ""

        'Search by MenuItemId
        If gudMenuItemId.Length > 0 Then
            strWhereClause = strWhereClause & IIf(strWhereClause = "", "", " and ") & " " & strTable & ".MenuItemId = '" & EscapeSql(gudMenuItemId) & "'"
        End If 'Search by MenuItemId

        'Search by ParentMenuItemId
        If gudParentMenuItemId.Length > 0 Then
            strWhereClause = strWhereClause & IIf(strWhereClause = "", "", " and ") & " " & strTable & ".ParentMenuItemId = '" & EscapeSql(gudParentMenuItemId) & "'"
        End If 'Search by ParentMenuItemId


        'Search by Name
        If strName.Length > 0 Then
            strWhereClause = strWhereClause & IIf(strWhereClause = "", "", " and ") & " " & strTable & ".Name like '%" & EscapeSql(strName) & "%'"
        End If 'Search by Name

        'Search by Description
        If strDescription.Length > 0 Then
            strWhereClause = strWhereClause & IIf(strWhereClause = "", "", " and ") & " " & strTable & ".Description like '%" & EscapeSql(strDescription) & "%'"
        End If 'Search by Description

        'Search by SequenceOrder
        If intSequenceOrder > 0 Then
            strWhereClause = strWhereClause & IIf(strWhereClause = "", "", " and ") & " " & strTable & ".SequenceOrder = " & intSequenceOrder & ""
        End If 'Search by SequenceOrder

        'Search by MenuGroupId
        If gudMenuGroupId.Length > 0 Then
            strWhereClause = strWhereClause & IIf(strWhereClause = "", "", " and ") & " " & strTable & ".MenuGroupId = '" & EscapeSql(gudMenuGroupId) & "'"
        End If 'Search by MenuGroupId

        'Search by FileId
        If gudFileId.Length > 0 Then
            strWhereClause = strWhereClause & IIf(strWhereClause = "", "", " and ") & " " & strTable & ".FileId = '" & EscapeSql(gudFileId) & "'"
        End If 'Search by FileId

        'Search by MenuGroup
        If strMenuGroup.Length > 0 Then
            strWhereClause = strWhereClause & IIf(strWhereClause = "", "", " and ") & " " & strTable & ".MenuGroupId in (Select MenuGroupId from tblMenuGroup where Name like '%" & EscapeSql(strMenuGroup) & "%')"
        End If 'Search by MenuGroup

        'Search by File
        If strFile.Length > 0 Then
            strWhereClause = strWhereClause & IIf(strWhereClause = "", "", " and ") & " " & strTable & ".FileId in (Select FileId from tblFile where Name like '%" & EscapeSql(strFile) & "%')"
        End If 'Search by File

        strSQL = strSQL & IIf(strWhereClause = "", "", " where") & strWhereClause
        strSQL = strSQL & " ORDER BY " & strTable & ".Name "


        Return Search(strSQL)
    End Function 'GetMenuItems
#End Region

#Region " DeleteMenuItem "
    Public Function DeleteMenuItem(ByVal strMenuItemId As String) As Boolean
        Dim strSQL As String
        ' The key column name comes from objBaseRecordObject.GetPrimaryFieldName, and the id is
        ' quoted and escaped like the other string values.
        strSQL = " Delete from " & objBaseRecordObject.GetTableName() & " where " & objBaseRecordObject.GetPrimaryFieldName() & " = '" & EscapeSql(strMenuItemId) & "'"
        ' Returns ExecuteSQL's Boolean result. Only this one statement is run.
        DeleteMenuItem = ExecuteSQL(strSQL)

    End Function
#End Region

End Class

#End Region
