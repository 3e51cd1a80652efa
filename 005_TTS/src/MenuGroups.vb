' Builds SQL text for reading and deleting menu groups and runs it through the inherited BaseTable
' helpers Search, GetDataSet and ExecuteSQL. Every caller-supplied value is passed through
' EscapeSql and placed inside a quoted literal, except the integer SequenceOrder. The role-based
' lookups start from a person's roles in one account and walk through role menu items and menu
' items up to the groups that own them. The filtered queries share one pattern for building the
' WHERE clause.
Imports TTSL

Public Class MenuGroups
    Inherits BaseTable

    Public Sub New()
        ' The base constructor receives a new MenuGroup record, and the table and key names used
        ' below are read from objBaseRecordObject.
        MyBase.New(New MenuGroup())
    End Sub

    ''' <summary>
    ''' Doubles each single quote so the value stays inside one SQL string literal, so O'Neil
    ''' becomes O''Neil.
    ''' </summary>
    Private Shared Function EscapeSql(ByVal strValue As String) As String
        Return Replace(strValue, "'", "''")
    End Function

    '<doc>
    'Gets the menu groups for the selected employee
    '</doc>
    Public Function GetEmployeeMenuGroup(ByVal gudEmployeeId As String, ByVal gudAccountId As String) As ArrayList
        Dim strSQL As String
        ' The nested IN chain takes the employee's roles in the account, then those roles' menu
        ' items, then the groups those items belong to. A group reached through several roles
        ' still appears only once, and groups come back ordered by SequenceOrder.
        strSQL = " select * from tblMenuGroup where MenuGroupId in " & _
                            "(select MenuGroupId  from tblMenuItem where MenuItemId  " & _
                            "in (select MenuItemId from tblRoleMenuItem where RoleId in " & _
                            "(Select RoleId from tblEmployeeRole where EmployeeId = '" & EscapeSql(gudEmployeeId.ToString) & "' and AccountId = '" & EscapeSql(gudAccountId.ToString) & "')))order by SequenceOrder"

        Return Me.Search(strSQL)
    End Function

    '<doc>
    'Gets the menu groups for the selected Client Employee
    '</doc>
    Public Function GetClientEmployeeMenuGroup(ByVal gudClientEmployeeId As String, ByVal gudAccountId As String) As ArrayList
        Dim strSQL As String
        ' Same chain as the employee lookup, but the roles come from the client employee role
        ' table.
        strSQL = " select * from tblMenuGroup where MenuGroupId in " & _
                            "(select MenuGroupId  from tblMenuItem where MenuItemId  " & _
                            "in (select MenuItemId from tblRoleMenuItem where RoleId in " & _
                            "(Select RoleId from tblClientEmployeeRole where ClientEmployeeId = '" & EscapeSql(gudClientEmployeeId) & "'  and AccountId = '" & EscapeSql(gudAccountId.ToString) & "')))order by SequenceOrder"

        Return Me.Search(strSQL)
    End Function

    Public Function GetMenuGroupDataTable(Optional ByVal gudMenuGroupId As String = "", _
        Optional ByVal strName As String = "", _
        Optional ByVal strDescription As String = "", _
        Optional ByVal intSequenceOrder As Integer = 0, _
        Optional ByVal strfield As String() = Nothing, _
        Optional ByVal strJoin As String() = Nothing _
        ) As DataTable
        Dim dtReturn As DataTable

        Dim strSQL As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName()
            Dim strWhere As String = ""

        ' With no field list the query selects every column; otherwise the fields are joined with
        ' commas and FROM follows the last one, so {"A","B"} gives "A, B FROM" plus the table
        ' name.
        If (strfield Is Nothing) Then
            strSQL &= " * FROM " & objBaseRecordObject.GetTableName()
        Else
            Dim nCount = 0
            For Each str As String In strfield
                If nCount = strfield.Count - 1 Then
                    strSQL &= str & " FROM " & objBaseRecordObject.GetTableName()
                Else
                    strSQL &= str & ", "
                End If
                nCount += 1
            Next
        End If

        ' Join clauses are appended verbatim in array order, after FROM and before any WHERE.
        If Not (strJoin Is Nothing) Then
            For Each str As String In strJoin
                strSQL &= " " & str
            Next
        End If


        ' Each non-empty filter adds one condition, joined by " and ". Name and Description match
        ' substrings, and a SequenceOrder of 0 or less means no filter, so strName "Adm" with
        ' order 2 gives " where T.Name like '%Adm%' and  T.SequenceOrder = 2".
        If gudMenuGroupId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTableName & ".MenuGroupId = '" & EscapeSql(gudMenuGroupId) & "'"
        End If

        If strName.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTableName & ".Name like '%" & EscapeSql(strName) & "%'"
        End If

        If strDescription.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTableName & ".Description like '%" & EscapeSql(strDescription) & "%'"
        End If

        If intSequenceOrder > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTableName & ".SequenceOrder = " & intSequenceOrder & ""
        End If

        ' WHERE is emitted only when at least one filter produced a condition.
        strSQL += IIf(strWhere = "", "", " where") & strWhere
        strSQL &= " ORDER BY " & strTableName & ".SequenceOrder "

        ' Only the first table of the returned DataSet is used.
        dtReturn = GetDataSet(strSQL).Tables(0)


        Return dtReturn

    End Function

    ''' <summary>
    ''' Applies the same filters as GetMenuGroupDataTable but always selects all columns, takes no
    ''' joins, and returns records through Search instead of a DataTable.
    ''' </summary>
    Public Function GetMenuGroups(Optional ByVal gudMenuGroupId As String = "", _
        Optional ByVal strName As String = "", _
        Optional ByVal strDescription As String = "", _
        Optional ByVal intSequenceOrder As Integer = 0 _
        ) As ArrayList
        Dim strSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName()
        Dim strTableName As String = objBaseRecordObject.GetTableName()
        Dim strWhere As String = ""


        If gudMenuGroupId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTableName & ".MenuGroupId = '" & EscapeSql(gudMenuGroupId) & "'"
        End If

        If strName.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTableName & ".Name like '%" & EscapeSql(strName) & "%'"
        End If

        If strDescription.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTableName & ".Description like '%" & EscapeSql(strDescription) & "%'"
        End If

        If intSequenceOrder > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTableName & ".SequenceOrder = " & intSequenceOrder & ""
        End If

        strSQL += IIf(strWhere = "", "", " where") & strWhere
        strSQL &= " ORDER BY " & strTableName & ".SequenceOrder "

        Return Me.Search(strSQL)

    End Function

    Public Function DeleteMenuGroup(ByVal intMenuGroupId As String) As Boolean
        ' Matches on the record's primary field name, so a single id removes at most the rows
        ' carrying that key; the result is whatever ExecuteSQL reports.
        Dim strSQL As String = " Delete from " & objBaseRecordObject.GetTableName() & _
        " where " & objBaseRecordObject.GetPrimaryFieldName() & " = '" & EscapeSql(intMenuGroupId) & "'"
        Return Me.ExecuteSQL(strSQL)
    End Function
End Class
