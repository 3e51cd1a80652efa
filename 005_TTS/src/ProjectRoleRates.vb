Partial Public Class ProjectRoleRates
    Inherits BaseTable

    ''' <summary>
    ''' Hands the base class a new ProjectRoleRate record. Both query methods take their table name
    ''' from objBaseRecordObject.GetTableName().
    ''' </summary>
    Public Sub New()
        MyBase.New(New ProjectRoleRate)
    End Sub

    ''' <summary>
    ''' Returns the ProjectRoleRate rows matching the supplied filters, ordered by creation date
    ''' </summary>
    ''' <param name="strfield">(Optional) columns to select; all columns when omitted</param>
    ''' <param name="strJoin">(Optional) join clauses appended after the FROM clause</param>
    ''' <returns>DataTable of ProjectRoleRates</returns>
    Public Function GetProjectRoleRateDataTable(Optional ByVal bWithOutDelete As Boolean = True, _
    Optional ByVal gudProjectRoleRateId As String = "", _
        Optional ByVal gudProjectId As String = "", _
        Optional ByVal gudWorkingTypeId As String = "", _
        Optional ByVal gudStatusId As String = "", _
        Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, _
        Optional ByVal dtCreationDate As Date = #1/1/1900#, _
        Optional ByVal gudCreatedById As String = "", _
        Optional ByVal dtModificationDate As Date = #1/1/1900#, _
        Optional ByVal gudModifyById As String = "", _
        Optional ByVal gudAccountId As String = "", _
        Optional ByVal strWorkingType As String = "", _
        Optional ByVal strStatus As String = "", _
        Optional ByVal strAccount As String = "", _
        Optional ByVal strfield() As String = Nothing, _
        Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim where As String
        Dim dst As DataTable
        Dim sql As String = " SELECT "
        ' The table name qualifies every filter column, so a column with the same name in a table
        ' added through strJoin does not make the WHERE clause ambiguous.
        Dim strTable As String = objBaseRecordObject.GetTableName()
        where = ""

        '' add join
        Dim kk As Integer = 0
        ' With no field list the query selects every column with *. Otherwise the fields are
        ' joined with ", " and FROM follows the last one. For example, {"A","B"} gives " SELECT A,
        ' B FROM table". An empty array adds no fields and no FROM.
        If strfield Is Nothing Then
            sql = sql & " * FROM " & objBaseRecordObject.GetTableName()
        Else
            kk = 0
            For Each field As String In strfield
                ' kk counts the fields already written, so only the final element is followed by
                ' FROM instead of a comma.
                If kk = strfield.Count - 1 Then
                    sql = sql & field & " FROM " & objBaseRecordObject.GetTableName()
                Else
                    sql = sql & field & ", "
                End If
                kk += 1
            Next

        End If
        ' Join clauses are added after FROM in array order, each preceded by a space, so each
        ' element must be a complete clause.
        If Not strJoin Is Nothing Then
            For Each strjoinstring As String In strJoin
                sql = sql & " " & strjoinstring
            Next

        End If
        '' end join

        If gudProjectRoleRateId.Length > 0 Then
            where &= IIf(where = "", "", " and ") & " " & strTable & ".ProjectRoleRateId = '" & SqlText(gudProjectRoleRateId) & "'"
        End If

        ' Each filter is skipped while its argument keeps the default. The " and " separator is
        ' added only once where already holds a condition. An argument passed as Nothing would
        ' throw on .Length, because only the empty string means "no filter".
        If gudProjectId.Length > 0 Then
            where &= IIf(where = "", "", " and ") & " " & strTable & ".ProjectId = '" & SqlText(gudProjectId) & "'"
        End If

        If gudWorkingTypeId.Length > 0 Then
            where &= IIf(where = "", "", " and ") & " " & strTable & ".WorkingTypeId = '" & SqlText(gudWorkingTypeId) & "'"
        End If

        If gudStatusId.Length > 0 Then
            where &= IIf(where = "", "", " and ") & " " & strTable & ".StatusId = '" & SqlText(gudStatusId) & "'"
        End If

        ' The 1/1/1900 default means "no date filter", so rows dated exactly 1/1/1900 cannot be
        ' selected this way. Other dates must match exactly, in the form Utilities.SqlDate
        ' produces.
        If dtStatusChangeDate <> #1/1/1900# Then
            where &= IIf(where = "", "", " and ") & " " & strTable & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        If dtCreationDate <> #1/1/1900# Then
            where &= IIf(where = "", "", " and ") & " " & strTable & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        If gudCreatedById.Length > 0 Then
            where &= IIf(where = "", "", " and ") & " " & strTable & ".CreatedById = '" & SqlText(gudCreatedById) & "'"
        End If

        If dtModificationDate <> #1/1/1900# Then
            where &= IIf(where = "", "", " and ") & " " & strTable & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        If gudModifyById.Length > 0 Then
            where &= IIf(where = "", "", " and ") & " " & strTable & ".ModifyById = '" & SqlText(gudModifyById) & "'"
        End If
        If gudAccountId.Length > 0 Then
            where &= IIf(where = "", "", " and ") & " " & strTable & ".AccountId = '" & SqlText(gudAccountId) & "'"
        End If

        ' The three name filters match by substring: they keep rows whose id appears among lookup
        ' rows whose Name contains the text. SqlText escapes only quotes, so % and _ in the text
        ' still act as LIKE wildcards.
        If strWorkingType.Length > 0 Then
            where &= IIf(where = "", "", " and ") & " " & strTable & ".WorkingTypeId in (Select WorkingTypeId from tblWorkingType where Name like '%" & SqlText(strWorkingType) & "%')"
        End If

        If strStatus.Length > 0 Then
            where &= IIf(where = "", "", " and ") & " " & strTable & ".StatusId in (Select StatusId from tblStatus where Name like '%" & SqlText(strStatus) & "%')"
        End If

        If strAccount.Length > 0 Then
            where &= IIf(where = "", "", " and ") & " " & strTable & ".AccountId in (Select AccountId from tblAccount where Name like '%" & SqlText(strAccount) & "%')"
        End If

        ' This condition is added by default. It drops rows whose StatusId equals one fixed id.
        ' Passing False returns those rows as well.
        If bWithOutDelete Then
            where &= IIf(where = "", "", " and ")
            where = where & " " & strTable & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        ' The first condition already begins with a space, so this builds " where  table.X =
        ' '...'". For example, gudProjectId "P1" with the default bWithOutDelete gives " where
        ' table.ProjectId = 'P1' and  table.StatusId  <> '...'".
        sql &= IIf(where = "", "", " where") & where
        sql = sql & " ORDER BY " & strTable & ".CreationDate "

        ' Only the first table of the returned DataSet is used. Ordering by CreationDate in SQL
        ' keeps the rows in creation order.
        dst = BaseTable.GetDataSet(sql).Tables(0)

        Return dst
    End Function


    ''' <summary>
    ''' Returns the ProjectRoleRates matching the supplied filters, ordered by creation date
    ''' </summary>
    ''' <returns>ArrayList of ProjectRoleRates</returns>
    Public Function GetProjectRoleRates(Optional ByVal bWithOutDelete As Boolean = True, _
            Optional ByVal gudProjectRoleRateId As String = "", _
        Optional ByVal gudProjectId As String = "", _
        Optional ByVal gudWorkingTypeId As String = "", _
        Optional ByVal gudStatusId As String = "", _
        Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, _
        Optional ByVal dtCreationDate As Date = #1/1/1900#, _
        Optional ByVal gudCreatedById As String = "", _
        Optional ByVal dtModificationDate As Date = #1/1/1900#, _
        Optional ByVal gudModifyById As String = "", _
        Optional ByVal gudAccountId As String = "", _
        Optional ByVal strWorkingType As String = "", _
        Optional ByVal strStatus As String = "", _
        Optional ByVal strAccount As String = "") As ArrayList

        ' Uses the same filters and defaults as GetProjectRoleRateDataTable, but always selects
        ' every column with no joins. Filter changes need to be made in both methods to keep them
        ' consistent.
        Dim where As String
        Dim sql As String = " SELECT * FROM " + objBaseRecordObject.GetTableName()
        Dim strTable As String = objBaseRecordObject.GetTableName()

        where = ""

        ' Conditions are added in the same order as in the DataTable version, so identical
        ' arguments produce identical WHERE text.
        If gudProjectRoleRateId.Length > 0 Then
            where &= IIf(where = "", "", " and ") & " " & strTable & ".ProjectRoleRateId = '" & SqlText(gudProjectRoleRateId) & "'"
        End If

        If gudProjectId.Length > 0 Then
            where &= IIf(where = "", "", " and ") & " " & strTable & ".ProjectId = '" & SqlText(gudProjectId) & "'"
        End If

        If gudWorkingTypeId.Length > 0 Then
            where &= IIf(where = "", "", " and ") & " " & strTable & ".WorkingTypeId = '" & SqlText(gudWorkingTypeId) & "'"
        End If

        If gudStatusId.Length > 0 Then
            where &= IIf(where = "", "", " and ") & " " & strTable & ".StatusId = '" & SqlText(gudStatusId) & "'"
        End If

        If dtStatusChangeDate <> #1/1/1900# Then
            where &= IIf(where = "", "", " and ") & " " & strTable & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        If dtCreationDate <> #1/1/1900# Then
            where &= IIf(where = "", "", " and ") & " " & strTable & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        If gudCreatedById.Length > 0 Then
            where &= IIf(where = "", "", " and ") & " " & strTable & ".CreatedById = '" & SqlText(gudCreatedById) & "'"
        End If

        If dtModificationDate <> #1/1/1900# Then
            where &= IIf(where = "", "", " and ") & " " & strTable & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        If gudModifyById.Length > 0 Then
            where &= IIf(where = "", "", " and ") & " " & strTable & ".ModifyById = '" & SqlText(gudModifyById) & "'"
        End If

        If gudAccountId.Length > 0 Then
            where &= IIf(where = "", "", " and ") & " " & strTable & ".AccountId = '" & SqlText(gudAccountId) & "'"
        End If

        If strWorkingType.Length > 0 Then
            where &= IIf(where = "", "", " and ") & " " & strTable & ".WorkingTypeId in (Select WorkingTypeId from tblWorkingType where Name like '%" & SqlText(strWorkingType) & "%')"
        End If

        If strStatus.Length > 0 Then
            where &= IIf(where = "", "", " and ") & " " & strTable & ".StatusId in (Select StatusId from tblStatus where Name like '%" & SqlText(strStatus) & "%')"
        End If

        If strAccount.Length > 0 Then
            where &= IIf(where = "", "", " and ") & " " & strTable & ".AccountId in (Select AccountId from tblAccount where Name like '%" & SqlText(strAccount) & "%')"
        End If

        ' As in the DataTable version, the fixed StatusId exclusion applies unless the caller
        ' passes False.
        If bWithOutDelete Then
            where &= IIf(where = "", "", " and ")
            where = where & " " & strTable & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        ' With no arguments, where still holds the StatusId exclusion, so a WHERE clause is always
        ' present unless bWithOutDelete is False.
        sql &= IIf(where = "", "", " where") & where
        sql = sql & " ORDER BY " & strTable & ".CreationDate "

        ' The finished SQL goes to Search, inherited from BaseTable, which produces the ArrayList
        ' that is returned.
        Return Me.Search(sql)

    End Function

    ''' <summary>
    ''' Doubles each single quote so a value stays inside its quoted SQL literal. For example,
    ''' O'Brien becomes O''Brien. Nothing is returned unchanged.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        If value Is Nothing Then Return value
        Return value.Replace("'", "''")
    End Function

End Class
