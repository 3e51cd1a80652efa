''' <summary>
''' Reads and deletes role rows from the table named by objBaseRecordObject. GetRoleDataTable and
''' GetRoles share one filter scheme: RoleId matches exactly, while Name, Abreviation and LDAPRole
''' match by substring. The IsVendor flag filter is applied unless bBothRole is set. Both sort by
''' Name; the first returns a DataTable and accepts a column list and join fragments, and the second
''' hands a SELECT * to Search for an ArrayList.
''' </summary>
Public Class Roles
    Inherits BaseTable
    Public Sub New()
        MyBase.New(New Role)
    End Sub
    Public Function GetRoleDataTable(Optional ByVal gudRoleId As String = "", Optional ByVal strName As String = "", Optional ByVal strAbreviation As String = "", Optional ByVal strLDAPRole As String = "", Optional ByVal bIsVendor As Boolean = False, Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing, Optional ByVal bWithSARole As Boolean = False, Optional ByVal bBothRole As Boolean = False) As DataTable
        Dim StrSql As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""
        ' With no strfield every column is selected; {"RoleId","Name"} gives " SELECT RoleId, Name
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
        ' Join fragments sit after FROM and before WHERE and ORDER BY, each after a single space.
        If strJoin Is Nothing = False Then
            For Each strValue As String In strJoin
                StrSql &= " " & strValue
            Next
        End If
        If gudRoleId.Length > 0 Then
            strWhere &= Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & strTableName & ".RoleId = '" & Replace(gudRoleId, "'", "''") & "'"
        End If
        ' Text filters use LIKE with % on both sides, so strName "Man" matches any Name containing
        ' Man; single quotes are doubled first.
        If strName.Length > 0 Then
            strWhere &= Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & strTableName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If
        If strAbreviation.Length > 0 Then
            strWhere &= Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & strTableName & ".Abreviation like '%" & Replace(strAbreviation, "'", "''") & "%'"
        End If
        If strLDAPRole.Length > 0 Then
            strWhere &= Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & strTableName & ".LDAPRole like '%" & Replace(strLDAPRole, "'", "''") & "%'"
        End If
        ' The vendor flag is always filtered unless bBothRole is True, so a call with defaults
        ' returns only roles whose IsVendor is 0; setting bIsVendor to True switches the filter to
        ' 1.
        If bBothRole = False Then
            If bIsVendor Then
                strWhere &= Microsoft.VisualBasic.IIf(strWhere = "", "", " and ")
                strWhere &= " " & strTableName & ".IsVendor = 1 "
            Else
                strWhere &= Microsoft.VisualBasic.IIf(strWhere = "", "", " and ")
                strWhere &= " " & strTableName & ".IsVendor = 0 "
            End If
        End If
        ' When bWithSARole is True, the row with this fixed RoleId is removed from the result.
        If bWithSARole Then
            strWhere &= Microsoft.VisualBasic.IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTableName & ".RoleId <> 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'"
        End If
        ' Because the vendor condition is added under the defaults, the WHERE clause is empty only
        ' when bBothRole is True and no other filter is set.
        StrSql &= Microsoft.VisualBasic.IIf(strWhere = "", "", " where") & strWhere
        ' ORDER BY follows WHERE and is qualified with the table name, so Name stays unambiguous
        ' when joins bring in other Name columns.
        StrSql &= " ORDER BY " & strTableName & ".Name "
        GetRoleDataTable = GetDataSet(StrSql).Tables(0)

    End Function
    ''' <summary>
    ''' Applies the same filters and Name ordering as GetRoleDataTable to every column of the table,
    ''' and returns the list that Search builds.
    ''' </summary>
    Public Function GetRoles(Optional ByVal gudRoleId As String = "", Optional ByVal strName As String = "", Optional ByVal strAbreviation As String = "", Optional ByVal strLDAPRole As String = "", Optional ByVal bIsVendor As Boolean = False, Optional ByVal bWithSARole As Boolean = False, Optional ByVal bBothRole As Boolean = False) As ArrayList
        Dim StrSql As String = " SELECT * FROM " & objBaseRecordObject.GetTableName
        Dim strTable As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""
        If gudRoleId.Length > 0 Then
            strWhere &= Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & strTable & ".RoleId = '" & Replace(gudRoleId, "'", "''") & "'"
        End If
        If strName.Length > 0 Then
            strWhere &= Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & strTable & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If
        If strAbreviation.Length > 0 Then
            strWhere &= Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & strTable & ".Abreviation like '%" & Replace(strAbreviation, "'", "''") & "%'"
        End If
        If strLDAPRole.Length > 0 Then
            strWhere &= Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & strTable & ".LDAPRole like '%" & Replace(strLDAPRole, "'", "''") & "%'"
        End If
        If bBothRole = False Then
            If bIsVendor Then
                strWhere &= Microsoft.VisualBasic.IIf(strWhere = "", "", " and ")
                strWhere &= " " & strTable & ".IsVendor = 1 "
            Else
                strWhere &= Microsoft.VisualBasic.IIf(strWhere = "", "", " and ")
                strWhere &= " " & strTable & ".IsVendor = 0 "
            End If
        End If
        If bWithSARole Then
            strWhere &= Microsoft.VisualBasic.IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTable & ".RoleId <> 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'"
        End If
        StrSql &= Microsoft.VisualBasic.IIf(strWhere = "", "", " where") & strWhere
        StrSql &= " ORDER BY " & strTable & ".Name "
        GetRoles = Search(StrSql)
    End Function
    ''' <summary>
    ''' Deletes by the primary key column from objBaseRecordObject using the quoted, quote-doubled
    ''' id; the Boolean comes from ExecuteSQL.
    ''' </summary>
    Public Function DeleteRole(ByVal strRoleId As String) As Boolean
        Dim StrSql As String
        StrSql = " Delete from " & objBaseRecordObject.GetTableName & " where " & objBaseRecordObject.GetPrimaryFieldName & " = '" & Replace(strRoleId, "'", "''") & "'"
        DeleteRole = ExecuteSQL(StrSql)
    End Function
End Class
