Imports TTS
Imports Encryption

Namespace Global.TTS
''' <summary>
''' Builds SQL text for tblClientEmployeeRole. The table and key names are not written here; they
''' are read through objBaseRecordObject, which is set up from the ClientEmployeeRole passed to the
''' base constructor.
''' </summary>
Public Class ClientEmployeeRoles
    Inherits BaseTable

    Public Sub New()
        MyBase.New(New ClientEmployeeRole)
    End Sub

    ''' <summary>
    ''' Every filter is optional. An empty string skips it, while passing Nothing makes the .Length
    ''' check throw. The non-empty filters are combined with AND.
    ''' </summary>
    Public Function GetClientEmployeeRoleDataTable(Optional ByVal gudClientEmployeeRoleId As String = "", Optional ByVal gudClientEmployeeId As String = "", Optional ByVal gudRoleId As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strClientEmployee As String = "",
                                         Optional ByVal strRole As String = "",
                                         Optional ByVal strAccount As String = "",
                                         Optional ByVal strfield() As String = Nothing,
                                         Optional ByVal strJoin() As String = Nothing) As DataTable

        Dim strsql As String = " SELECT "
        Dim strTblName As String = Me.objBaseRecordObject.GetTableName
        Dim strwhere As String = ""

        ' With a field list, the fields are joined by commas and FROM follows the last one. For
        ' example, {"RoleId","AccountId"} gives " SELECT RoleId, AccountId FROM
        ' tblClientEmployeeRole".
        If strfield Is Nothing Then
            strsql = strsql & " * FROM " + Me.objBaseRecordObject.GetTableName
        Else
            Dim fldcount As Integer = 0
            For Each fld In strfield
                If fldcount = strfield.Count - 1 Then
                    strsql = strsql & fld & " FROM " + Me.objBaseRecordObject.GetTableName
                Else
                    strsql = strsql & fld & ", "
                End If
                fldcount += 1
            Next
        End If
        ' Join clauses are appended verbatim in array order, after FROM and before WHERE.
        If strJoin IsNot Nothing Then
            For Each strjn In strJoin
                strsql = strsql & " " & strjn
            Next
        End If
        If gudClientEmployeeRoleId.Length > 0 Then
            ' Columns are qualified with the table name so that they stay unambiguous once joins
            ' add other tables. Single quotes in the value are doubled, so O'Neil becomes O''Neil
            ' inside the literal.
            strwhere += IIf(strwhere = "", "", " and ") + " " + strTblName + ".ClientEmployeeRoleId = '" + Replace(gudClientEmployeeRoleId, "'", "''") + "'"
        End If
        If gudClientEmployeeId.Length > 0 Then
            strwhere += IIf(strwhere = "", "", " and ") + " " + strTblName + ".ClientEmployeeId = '" + Replace(gudClientEmployeeId, "'", "''") + "'"
        End If
        If gudRoleId.Length > 0 Then
            strwhere += IIf(strwhere = "", "", " and ") + " " + strTblName + ".RoleId = '" + Replace(gudRoleId, "'", "''") + "'"
        End If
        If gudAccountId.Length > 0 Then
            strwhere += IIf(strwhere = "", "", " and ") + " " + strTblName + ".AccountId = '" + Replace(gudAccountId, "'", "''") + "'"
        End If
        If strClientEmployee.Length > 0 Then
            ' The name filters match substrings: the text is wrapped in % for LIKE inside a
            ' subquery on the related table.
            strwhere += IIf(strwhere = "", "", " and ") + " " + strTblName + ".ClientEmployeeId in (Select ClientEmployeeId from tblClientEmployee where Name like '%" + Replace(strClientEmployee, "'", "''") + "%')"
        End If
        If strRole.Length > 0 Then
            strwhere += IIf(strwhere = "", "", " and ") + " " + strTblName + ".RoleId in (Select RoleId from tblRole where Name like '%" + Replace(strRole, "'", "''") + "%')"
        End If
        If strAccount.Length > 0 Then
            strwhere += IIf(strwhere = "", "", " and ") + " " + strTblName + ".AccountId in (Select AccountId from tblAccount where Name like '%" + Replace(strAccount, "'", "''") + "%')"
        End If
        ' For example, gudRoleId "R" and gudAccountId "A" produce " where
        ' tblClientEmployeeRole.RoleId = 'R' and  tblClientEmployeeRole.AccountId = 'A'". With no
        ' filters, no WHERE is added and every row is returned.
        strsql = strsql + IIf(strwhere = "", "", " where") + strwhere
        ' Only the first table of the DataSet that GetDataSet returns is used.
        Dim dt As DataTable = BaseTable.GetDataSet(strsql).Tables(0)
        Return dt

    End Function

    Public Function GetClientEmployeeRoles(Optional ByVal gudClientEmployeeRoleId As String = "", Optional ByVal gudClientEmployeeId As String = "", Optional ByVal gudRoleId As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strClientEmployee As String = "",
                                         Optional ByVal strRole As String = "",
                                         Optional ByVal strAccount As String = "") As ArrayList
        ' These are the same filters as GetClientEmployeeRoleDataTable, but always with SELECT *
        ' and no joins. The two filter blocks have to be edited together.
        Dim strsql As String = " SELECT * FROM " + Me.objBaseRecordObject.GetTableName
        Dim strTblName As String = Me.objBaseRecordObject.GetTableName
        Dim strwhere As String = ""

        If gudClientEmployeeRoleId.Length > 0 Then
            strwhere += IIf(strwhere = "", "", " and ") + " " + strTblName + ".ClientEmployeeRoleId = '" + Replace(gudClientEmployeeRoleId, "'", "''") + "'"
        End If
        If gudClientEmployeeId.Length > 0 Then
            strwhere += IIf(strwhere = "", "", " and ") + " " + strTblName + ".ClientEmployeeId = '" + Replace(gudClientEmployeeId, "'", "''") + "'"
        End If
        If gudRoleId.Length > 0 Then
            strwhere += IIf(strwhere = "", "", " and ") + " " + strTblName + ".RoleId = '" + Replace(gudRoleId, "'", "''") + "'"
        End If
        If gudAccountId.Length > 0 Then
            strwhere += IIf(strwhere = "", "", " and ") + " " + strTblName + ".AccountId = '" + Replace(gudAccountId, "'", "''") + "'"
        End If
        If strClientEmployee.Length > 0 Then
            strwhere += IIf(strwhere = "", "", " and ") + " " + strTblName + ".ClientEmployeeId in (Select ClientEmployeeId from tblClientEmployee where Name like '%" + Replace(strClientEmployee, "'", "''") + "%')"
        End If
        If strRole.Length > 0 Then
            strwhere += IIf(strwhere = "", "", " and ") + " " + strTblName + ".RoleId in (Select RoleId from tblRole where Name like '%" + Replace(strRole, "'", "''") + "%')"
        End If
        If strAccount.Length > 0 Then
            strwhere += IIf(strwhere = "", "", " and ") + " " + strTblName + ".AccountId in (Select AccountId from tblAccount where Name like '%" + Replace(strAccount, "'", "''") + "%')"
        End If
        strsql = strsql + IIf(strwhere = "", "", " where") + strwhere
        ' The finished SQL goes to the inherited Search, and its ArrayList is returned as is.
        Return Me.Search(strsql)

    End Function

    Public Function DeleteClientEmployeeRole(ByVal intClientEmployeeRoleId As String) As Boolean
        ' Matches on the primary-field name taken from the record object, which is
        ' ClientEmployeeRoleId for this table. The value is quote-doubled the same way as in the
        ' searches.
        Dim strSql As String = " Delete from " & Me.objBaseRecordObject.GetTableName() & " where " & Me.objBaseRecordObject.GetPrimaryFieldName() & " = '" & Replace(intClientEmployeeRoleId, "'", "''") & "'"
        Return ExecuteSQL(strSql)
    End Function

    Public Function DeleteClientEmployeeRole(ByVal intClientEmployeeId As String, ByVal intRoleId As String) As Boolean
        ' Removes every row that has this exact employee and role pair, whatever its account. The
        ' result is whatever ExecuteSQL returns.
        Dim strSql As String = " Delete from " & Me.objBaseRecordObject.GetTableName() & " where ClientEmployeeId = '" & Replace(intClientEmployeeId, "'", "''") & "' and RoleId = '" & Replace(intRoleId, "'", "''") & "'"
        Return ExecuteSQL(strSql)
    End Function

End Class
End Namespace
