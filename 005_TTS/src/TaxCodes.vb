''' <summary>
''' Builds and runs SQL searches over the tax code table, plus two ID lookups scoped to an account.
''' GetTaxCodeDataTable and GetTaxCodes share the same filter logic. Each non-empty string, positive
''' ID or non-1/1/1900 date adds one table-qualified condition, the conditions are joined with and,
''' and by default rows with one fixed StatusId are left out. GetTaxCodeDataTable can also choose
''' the columns and append joins, and returns the raw first DataTable with the oldest rows first.
''' GetTaxCodes always selects every column and hands the query to Search, with the newest rows
''' first. Table names come from objBaseRecordObject, and queries run through the inherited
''' GetDataSet and Search.
''' </summary>
Public Class TaxCodes
    Inherits BaseTable

    Sub New()
        ' Hands BaseTable a fresh TaxCode; every query below takes its table name from
        ' objBaseRecordObject.GetTableName.
        MyBase.New(New TaxCode())
    End Sub

    ''' <summary>
    ''' Doubles each apostrophe so a value placed between single quotes ends at the intended closing
    ''' quote, e.g. it's becomes it''s. It leaves % and _ alone, so those still act as LIKE
    ''' wildcards in the name and formula filters.
    ''' </summary>
    Private Shared Function EscapeSql(ByVal strValue As String) As String
        Return Replace(strValue, "'", "''")
    End Function

    ''' <summary>
    ''' Returns the first table of the result, ordered by CreationDate ascending. strfield lists the
    ''' output columns (all columns when Nothing), and strJoin adds join clauses verbatim after
    ''' FROM. Filters are qualified with the tax code table name so joined tables with the same
    ''' column names do not clash. Example: strName "ab" with every other default gives " SELECT *
    ''' FROM t where t.Name like '%ab%' and t.StatusId &lt;&gt; 'fixed guid' ORDER BY
    ''' t.CreationDate".
    ''' </summary>
    Public Function GetTaxCodeDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudTaxCodeId As String = "", Optional ByVal intID As Integer = Nothing, Optional ByVal strName As String = "", Optional ByVal strFormula As String = "", Optional ByVal gudTaxZoneId As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strTaxZone As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim strSQL As String = " SELECT "
        Dim strTable As String = objBaseRecordObject.GetTableName
        Dim strWhereClause As String = ""
        If strfield Is Nothing Then
            strSQL = strSQL & " * FROM " & objBaseRecordObject.GetTableName
        Else
            Dim intcount As Integer = 0
            For Each strFieldS As String In strfield
                ' The last column is followed by FROM instead of a comma, so {"ID", "Name"} yields
                ' "ID, Name FROM table".
                If intcount = strfield.Count() - 1 Then
                    strSQL = strSQL & strFieldS & " FROM " & objBaseRecordObject.GetTableName
                Else
                    strSQL = strSQL & strFieldS & ", "
                End If
                intcount = intcount + 1
            Next
        End If
        If strJoin IsNot Nothing Then
            For Each stringJoin As String In strJoin
                ' Each join text is appended with a leading space before any where clause, so it
                ' must be complete SQL, such as an INNER JOIN with its ON condition.
                strSQL = strSQL & " " & stringJoin
            Next
        End If
        If gudTaxCodeId.Length > 0 Then
            ' The first condition gets no "and" and every later one is prefixed with it, so the
            ' clause never starts with "and". Each condition also begins with a space, which
            ' separates it from the where keyword added at the end.
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " & strTable & ".TaxCodeId = '" & EscapeSql(gudTaxCodeId) & "'"
        End If
        ' intID defaults to Nothing, which is 0 for an Integer, so a zero or negative ID adds no
        ' filter.
        If intID > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " & strTable & ".ID = " & intID & ""
        End If
        ' Name and Formula match anywhere in the text, because the value is wrapped in % on both
        ' sides.
        If strName.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " & strTable & ".Name like '%" & EscapeSql(strName) & "%'"
        End If

        If strFormula.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " & strTable & ".Formula like '%" & EscapeSql(strFormula) & "%'"
        End If

        If gudTaxZoneId.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " & strTable & ".TaxZoneId = '" & EscapeSql(gudTaxZoneId) & "'"
        End If

        If gudStatusId.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " & strTable & ".StatusId = '" & EscapeSql(gudStatusId) & "'"
        End If

        ' 1/1/1900 is the "not given" value for every date filter, so no search can match rows
        ' on exactly that date. A given date must match exactly; it is written
        ' as ISO 8601 text in the invariant culture.
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " & strTable & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        If dtCreationDate <> #1/1/1900# Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " & strTable & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        If gudCreatedById.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " & strTable & ".CreatedById = '" & EscapeSql(gudCreatedById) & "'"
        End If

        If dtModificationDate <> #1/1/1900# Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " & strTable & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        If gudModifyById.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " & strTable & ".ModifyById = '" & EscapeSql(gudModifyById) & "'"
        End If

        If gudAccountId.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " & strTable & ".AccountId = '" & EscapeSql(gudAccountId) & "'"
        End If
        ' Matches by the related zone's name rather than its Guid; when gudTaxZoneId is also
        ' given, both conditions must hold.
        If strTaxZone.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " & strTable & ".TaxZoneId in (Select TaxZoneId from tblTaxZone where Name like '%" & EscapeSql(strTaxZone) & "%')"
        End If
        If strStatus.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " & strTable & ".StatusId in (Select StatusId from tblStatus where Name like '%" & EscapeSql(strStatus) & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " & strTable & ".AccountId in (Select AccountId from tblAccount where Name like '%" & EscapeSql(strAccount) & "%')"
        End If
        ' True by default, so callers see rows with this one StatusId only when they pass False.
        ' The exclusion is also applied when gudStatusId is given, so asking for that status while
        ' keeping the default returns no rows.
        If bWithOutDelete = True Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")

            strWhereClause = strWhereClause + " " & strTable & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        ' When there are no conditions, no where keyword is written at all.
        strSQL = strSQL + IIf(strWhereClause = "", "", " where") + strWhereClause
        strSQL += " ORDER BY " & strTable & ".CreationDate"
        Dim returnTable As DataTable
        ' Tables(0) is the single result set of the SELECT.
        returnTable = GetDataSet(strSQL).Tables(0)

        Return returnTable
    End Function

    ''' <summary>
    ''' Uses the same filters and rules as GetTaxCodeDataTable, without the column or join options.
    ''' The rows are ordered by newest CreationDate first and returned as whatever Search builds
    ''' from them.
    ''' </summary>
    Public Function GetTaxCodes(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudTaxCodeId As String = "", Optional ByVal intID As Integer = Nothing, Optional ByVal strName As String = "", Optional ByVal strFormula As String = "", Optional ByVal gudTaxZoneId As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strTaxZone As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "") As ArrayList
        Dim strSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName
        Dim strTable As String = objBaseRecordObject.GetTableName
        Dim strWhereClause As String = ""
        If gudTaxCodeId.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " & strTable & ".TaxCodeId = '" & EscapeSql(gudTaxCodeId) & "'"
        End If
        If intID > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " & strTable & ".ID = " & intID & ""
        End If
        If strName.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " & strTable & ".Name like '%" & EscapeSql(strName) & "%'"
        End If

        If strFormula.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " & strTable & ".Formula like '%" & EscapeSql(strFormula) & "%'"
        End If

        If gudTaxZoneId.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " & strTable & ".TaxZoneId = '" & EscapeSql(gudTaxZoneId) & "'"
        End If

        If gudStatusId.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " & strTable & ".StatusId = '" & EscapeSql(gudStatusId) & "'"
        End If

        ' Uses the same exact-match rule and the same 1/1/1900 "not given" value as the date
        ' filters in GetTaxCodeDataTable.
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " & strTable & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        If dtCreationDate <> #1/1/1900# Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " & strTable & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        If gudCreatedById.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " & strTable & ".CreatedById = '" & EscapeSql(gudCreatedById) & "'"
        End If

        If dtModificationDate <> #1/1/1900# Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " & strTable & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        If gudModifyById.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " & strTable & ".ModifyById = '" & EscapeSql(gudModifyById) & "'"
        End If

        If gudAccountId.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " & strTable & ".AccountId = '" & EscapeSql(gudAccountId) & "'"
        End If
        If strTaxZone.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " & strTable & ".TaxZoneId in (Select TaxZoneId from tblTaxZone where Name like '%" & EscapeSql(strTaxZone) & "%')"
        End If
        If strStatus.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " & strTable & ".StatusId in (Select StatusId from tblStatus where Name like '%" & EscapeSql(strStatus) & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " & strTable & ".AccountId in (Select AccountId from tblAccount where Name like '%" & EscapeSql(strAccount) & "%')"
        End If
        If bWithOutDelete = True Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")

            strWhereClause = strWhereClause + " " & strTable & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        strSQL = strSQL + IIf(strWhereClause = "", "", " where") + strWhereClause
        ' DESC here, unlike the ascending order in GetTaxCodeDataTable.
        strSQL += " ORDER BY " & strTable & ".CreationDate  DESC"
        Return Search(strSQL)
    End Function

    ''' <summary>
    ''' True when the account already has a row with this ID whose StatusId is not the excluded
    ''' fixed value. Rows with that status do not count, so their IDs read as unused.
    ''' </summary>
    Public Function IDCheck(ByVal nID As Integer, ByVal strAccountId As String) As Boolean
        Dim objPickupTime As New ArrayList
        Dim strSQL As String = " Select * from " & objBaseRecordObject.GetTableName & " where ID = " & nID.ToString & " and statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'  and AccountId = '" & EscapeSql(strAccountId.ToString) & "'"

        objPickupTime = Search(strSQL)
        If objPickupTime.Count > 0 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns the highest ID in use for the account, ignoring rows with the excluded StatusId.
    ''' isnull turns the empty case into 0: IDs 3 and 7 give 7, and an account with no rows gives 0.
    ''' </summary>
    Public Function IDCheck(ByVal strAccountId As String) As Integer
        Dim strSQL As String = " Select isnull(MAX(ID),0) AS ID  from " & objBaseRecordObject.GetTableName & " where statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'  and AccountId = '" & EscapeSql(strAccountId.ToString) & "'"
        Dim dsVehicles As DataSet = GetDataSet(strSQL)
        ' An aggregate without GROUP BY returns exactly one row, so Rows(0) exists even for an
        ' account with no tax codes.
        Return CInt(dsVehicles.Tables(0).Rows(0)("ID"))
    End Function

End Class
