''' <summary>
''' Queries and deletes rows of the table named by EmployeeRole, and builds two helpers on the
''' ArrayList search: the first role of an employee within an account, and a readable list of role
''' abbreviations. GetEmployeeRoles and GetEmployeeRoleDataTable build the same WHERE clause from
''' seven optional filters, four exact Guid matches and three name substring lookups through
''' subqueries, ANDed in a fixed order. Only GetEmployeeRoleDataTable also takes a column list and
''' join clauses, and it returns the first table of the DataSet instead of records.
''' </summary>
Public Class EmployeeRoles
    Inherits BaseTable
    Public Sub New()
        MyBase.New(New EmployeeRole)
    End Sub
    Public Function GetEmployeeRole(strEmployeeId As String, strAccountId As String) As EmployeeRole
        Dim objEmployeeRole As New EmployeeRole
        Dim objEmployeeRoles As New ArrayList
        ' Arguments go by position, with the employee id second and the account id fourth. With no
        ' match the blank EmployeeRole made above is returned, so callers get Guid.Empty ids
        ' rather than Nothing; with several matches it takes the first row in whatever order the
        ' database returns.
        objEmployeeRoles = GetEmployeeRoles(, strEmployeeId, , strAccountId)
        If (objEmployeeRoles.Count > 0) Then
            objEmployeeRole = objEmployeeRoles(0)
        End If
        Return objEmployeeRole
    End Function
    Public Function GetEmployeeRolesString(strEmployeeId As String, strAccountId As String) As String
        ' Returned when there is no employee id or no role abbreviation is found.
        Dim strRet As String = "Un-Assign"
        Dim strRoleAbs As String = ""
        ' VB treats Nothing as an empty string when comparing strings, so both Nothing and an
        ' empty id skip the lookup.
        If (strEmployeeId <> Nothing) Then
            Dim objEmployeeRole As New EmployeeRole
            Dim objEmployeeRoles As New ArrayList
            ' An empty account id drops the account filter, so the employee's roles are listed
            ' across all accounts.
            objEmployeeRoles = GetEmployeeRoles(, strEmployeeId, , strAccountId)
            If objEmployeeRoles.Count > 0 Then
                ' Each Role call loads that row's role by id, one lookup per row. Abbreviations PM
                ' and DEV give PM, DEV; a comma is added only after non-blank text, so a blank
                ' first abbreviation leaves no leading comma.
                For Each objEmployeeRole In objEmployeeRoles
                    If Len(Trim(strRoleAbs)) > 0 Then
                        strRoleAbs += ", "
                    End If
                    strRoleAbs += objEmployeeRole.Role.Abreviation
                Next
            End If
        End If
        ' If every abbreviation was empty, the default text stands.
        If strRoleAbs <> "" Then strRet = strRoleAbs
        Return strRet
    End Function
    Public Overloads Function GetEmployeeRoleDataTable(Optional ByVal gudEmployeeRoleId As String = "", Optional ByVal gudEmployeeId As String = "", Optional ByVal gudRoleId As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strEmployee As String = "", Optional ByVal strRole As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim objDataTable As DataTable
        Dim strSQL As String = " SELECT "
        Dim strTableName As String = Me.objBaseRecordObject.GetTableName
        Dim strCriteria As String = ""
        ' With no field list every column is selected; otherwise the fields are joined with commas
        ' and FROM follows the last one, so {"A","B"} gives SELECT A, B FROM and the table name.
        If (strfield Is Nothing) Then
            strSQL &= " * FROM " & Me.objBaseRecordObject.GetTableName
        Else
            Dim intFieldIndex As Integer = 0
            For Each strfld In strfield
                If intFieldIndex = strfield.Count - 1 Then
                    strSQL &= strfld & " FROM " & Me.objBaseRecordObject.GetTableName
                Else
                    strSQL &= strfld & ", "
                End If
                intFieldIndex += 1
            Next
        End If
        ' Join clauses go in as written between FROM and WHERE.
        If Not (strJoin Is Nothing) Then
            For Each strjoinTable In strJoin
                strSQL &= " " & strjoinTable
            Next
        End If
        ' An empty filter is skipped, and a Nothing argument fails on Length; role id R plus
        ' account name N gives where T.RoleId = 'R' and T.AccountId in (...).
        If gudEmployeeRoleId.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria &= " " & strTableName & ".EmployeeRoleId = '" + Replace(gudEmployeeRoleId, "'", "''") + "'"
        End If
        If gudEmployeeId.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria &= " " & strTableName & ".EmployeeId = '" + Replace(gudEmployeeId, "'", "''") + "'"
        End If
        If gudRoleId.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria &= " " & strTableName & ".RoleId = '" + Replace(gudRoleId, "'", "''") + "'"
        End If
        If gudAccountId.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria &= " " & strTableName & ".AccountId = '" + Replace(gudAccountId, "'", "''") + "'"
        End If
        If strEmployee.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria &= " " & strTableName & ".EmployeeId in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" + Replace(strEmployee, "'", "''") + "%')"
        End If
        If strRole.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            ' Role and account names match anywhere in Name, because LIKE has % on both sides.
            strCriteria &= " " & strTableName & ".RoleId in (Select RoleId from tblRole where Name like '%" + Replace(strRole, "'", "''") + "%')"
        End If
        If strAccount.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria &= " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" + Replace(strAccount, "'", "''") + "%')"
        End If
        ' WHERE is added only when a filter was set; each criterion starts with a space, which
        ' separates it from the keyword.
        strSQL += IIf(strCriteria = "", "", " where") + strCriteria
        objDataTable = MyBase.GetDataSet(strSQL).Tables(0)
        Return objDataTable
    End Function
    Public Overloads Function GetEmployeeRoles(Optional ByVal gudEmployeeRoleId As String = "", Optional ByVal gudEmployeeId As String = "", Optional ByVal gudRoleId As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strEmployee As String = "", Optional ByVal strRole As String = "", Optional ByVal strAccount As String = "") As ArrayList
        Dim strSQL As String = " SELECT * FROM " & Me.objBaseRecordObject.GetTableName()
        Dim strTableName As String = Me.objBaseRecordObject.GetTableName()
        Dim strCriteria As String = ""
        If gudEmployeeRoleId.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria &= " " & strTableName & ".EmployeeRoleId = '" + Replace(gudEmployeeRoleId, "'", "''") + "'"
        End If
        If gudEmployeeId.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria &= " " & strTableName & ".EmployeeId = '" + Replace(gudEmployeeId, "'", "''") + "'"
        End If
        If gudRoleId.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria &= " " & strTableName & ".RoleId = '" + Replace(gudRoleId, "'", "''") + "'"
        End If
        If gudAccountId.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria &= " " & strTableName & ".AccountId = '" + Replace(gudAccountId, "'", "''") + "'"
        End If
        If strEmployee.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria &= " " & strTableName & ".EmployeeId in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" + Replace(strEmployee, "'", "''") + "%')"
        End If
        If strRole.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria &= " " & strTableName & ".RoleId in (Select RoleId from tblRole where Name like '%" + Replace(strRole, "'", "''") + "%')"
        End If
        If strAccount.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria &= " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" + Replace(strAccount, "'", "''") + "%')"
        End If
        strSQL += IIf(strCriteria = "", "", " where") + strCriteria
        ' Search turns the resulting rows into an ArrayList of EmployeeRole records.
        Return MyBase.Search(strSQL)
    End Function
    Public Function DeleteEmployeeRole(ByVal gudEmployeeRoleId As String) As Boolean
        ' Deletes the row whose EmployeeRoleId, the primary field set in EmployeeRole, equals the
        ' given value; the Boolean comes from ExecuteSQL.
        Dim strSQL As String = " Delete from " + Me.objBaseRecordObject.GetTableName + " where " + Me.objBaseRecordObject.GetPrimaryFieldName + " = '" + Replace(gudEmployeeRoleId, "'", "''") + "'"
        Return ExecuteSQL(strSQL)
    End Function
End Class
