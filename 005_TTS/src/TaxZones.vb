''' <summary>
''' Builds SQL queries over the table named by the TaxZone record handed to the base constructor and
''' runs them through inherited BaseTable helpers. Both query methods take the same optional
''' filters. Each filter left at its default adds nothing, and each one that is set adds a condition
''' joined with AND. By default they also leave out one fixed StatusId, and they sort newest-created
''' first. GetTaxZoneDataTable can also choose columns and append join clauses, and it returns a
''' DataTable. GetTaxZones always selects every column and returns what the inherited Search yields.
''' </summary>
Public Class TaxZones
    Inherits BaseTable

    ''' <summary>
    ''' The queries below take their table name from objBaseRecordObject.GetTableName, so the record
    ''' type passed here decides which table is read.
    ''' </summary>
    Public Sub New()
        MyBase.New(New TaxZone)
    End Sub

    ''' <summary>
    ''' An empty string or the date #1/1/1900# means no filter. String arguments must not be
    ''' Nothing, because .Length is read on them directly.
    ''' </summary>
    Public Function GetTaxZoneDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudTaxZoneId As String = "", Optional ByVal strName As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900#, Optional ByVal dtCreationDate As DateTime = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As DateTime = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim dtMyDataTable As DataTable

        Dim strSQL As String = " SELECT "
        Dim TableName As String = Me.objBaseRecordObject.GetTableName
        Dim strCondition As String = ""


        ' Without strfield every column is selected. Otherwise the names are joined with ", " and
        ' FROM follows the last one, so {"Name", "AccountId"} gives " SELECT Name, AccountId FROM
        ' " plus the table name.
        If strfield Is Nothing Then
            strSQL &= " * FROM " & Me.objBaseRecordObject.GetTableName
        Else
            Dim i As Integer = 0
            For Each fieldname As String In strfield
                ' Matching the index against the count minus one is how the last name is found, so
                ' it gets FROM instead of a trailing comma.
                If i = strfield.Count - 1 Then
                    strSQL &= fieldname & " FROM " & Me.objBaseRecordObject.GetTableName
                Else
                    strSQL &= fieldname & ", "
                End If
                i += 1
            Next

        End If

        ' Join strings are appended in order after a space and before any WHERE, so each must be a
        ' complete clause. Filter columns are prefixed with TableName, which keeps them
        ' unambiguous once other tables are joined.
        If Not strJoin Is Nothing Then
            For Each field_join As String In strJoin
                strSQL &= " " & field_join
            Next
        End If
        ' A condition is prefixed with " and " only when one already exists, so the first has
        ' none. Single quotes are doubled so the value stays inside its SQL literal. Id filters
        ' match exactly.
        If gudTaxZoneId.Length > 0 Then
            strCondition &= IIf(strCondition = "", "", " and ") & " " & TableName & ".TaxZoneId = '" & gudTaxZoneId.Replace("'", "''") & "'"
        End If


        ' The name is wrapped in % on both sides, so "Nor" matches any name containing it, such as
        ' "North".
        If strName.Length > 0 Then
            strCondition &= IIf(strCondition = "", "", " and ") & " " & TableName & ".Name like '%" & strName.Replace("'", "''") & "%'"
        End If


        If gudStatusId.Length > 0 Then
            strCondition &= IIf(strCondition = "", "", " and ") & " " & TableName & ".StatusId = '" & gudStatusId.Replace("'", "''") & "'"
        End If


        ' Dates are compared for equality as text produced by Utilities.SqlDate, so a row matches
        ' only if its stored value equals that exactly.
        If dtStatusChangeDate <> #1/1/1900# Then
            strCondition &= IIf(strCondition = "", "", " and ") & " " & TableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If


        If dtCreationDate <> #1/1/1900# Then
            strCondition &= IIf(strCondition = "", "", " and ") & " " & TableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If


        If gudCreatedById.Length > 0 Then
            strCondition &= IIf(strCondition = "", "", " and ") & " " & TableName & ".CreatedById = '" & gudCreatedById.Replace("'", "''") & "'"
        End If


        If dtModificationDate <> #1/1/1900# Then
            strCondition &= IIf(strCondition = "", "", " and ") & " " & TableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If


        If gudModifyById.Length > 0 Then
            strCondition &= IIf(strCondition = "", "", " and ") & " " & TableName & ".ModifyById = '" & gudModifyById.Replace("'", "''") & "'"
        End If


        If gudAccountId.Length > 0 Then
            strCondition &= IIf(strCondition = "", "", " and ") & " " & TableName & ".AccountId = '" & gudAccountId.Replace("'", "''") & "'"
        End If


        ' The status filter matches by name through a subquery on tblStatus, partially, so several
        ' StatusIds can qualify at once.
        If strStatus.Length > 0 Then
            strCondition &= IIf(strCondition = "", "", " and ") & " " & TableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & strStatus.Replace("'", "''") & "%')"
        End If


        ' Account names are matched the same way, through tblAccount, so every account whose name
        ' contains the text qualifies.
        If strAccount.Length > 0 Then
            strCondition &= IIf(strCondition = "", "", " and ") & " " & TableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & strAccount.Replace("'", "''") & "%')"
        End If

        ' When bWithOutDelete is True, the default, rows with this fixed StatusId are excluded,
        ' together with any filters above. Passing False keeps them.
        If bWithOutDelete Then
            strCondition &= IIf(strCondition = "", "", " and ")
            strCondition &= " " & TableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If


        ' " where" is added only if some condition exists. For example, gudStatusId "abc" with the
        ' default exclusion gives " where  T.StatusId = 'abc' and  T.StatusId  <> '…'", where T is
        ' the table name.
        strSQL += IIf(strCondition = "", "", " where") + strCondition
        strSQL &= " ORDER BY " & TableName & ".CreationDate  DESC"

        ' Only the first table of the returned DataSet is used.
        dtMyDataTable = GetDataSet(strSQL).Tables(0)

        Return dtMyDataTable
    End Function

    ''' <summary>
    ''' Takes the same filters as GetTaxZoneDataTable but has no column or join options, so any new
    ''' filter must be added to both methods to keep them alike.
    ''' </summary>
    Public Function GetTaxZones(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudTaxZoneId As String = "", Optional ByVal strName As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900#, Optional ByVal dtCreationDate As DateTime = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As DateTime = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "") As ArrayList
        Dim strSQL As String = " SELECT * FROM " & Me.objBaseRecordObject.GetTableName
        Dim TableName As String = Me.objBaseRecordObject.GetTableName
        Dim strCondition As String = ""

        If gudTaxZoneId.Length > 0 Then
            strCondition &= IIf(strCondition = "", "", " and ") & " " & TableName & ".TaxZoneId = '" & gudTaxZoneId.Replace("'", "''") & "'"
        End If


        If strName.Length > 0 Then
            strCondition &= IIf(strCondition = "", "", " and ") & " " & TableName & ".Name like '%" & strName.Replace("'", "''") & "%'"
        End If


        If gudStatusId.Length > 0 Then
            strCondition &= IIf(strCondition = "", "", " and ") & " " & TableName & ".StatusId = '" & gudStatusId.Replace("'", "''") & "'"
        End If


        If dtStatusChangeDate <> #1/1/1900# Then
            strCondition &= IIf(strCondition = "", "", " and ") & " " & TableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If


        If dtCreationDate <> #1/1/1900# Then
            strCondition &= IIf(strCondition = "", "", " and ") & " " & TableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If


        If gudCreatedById.Length > 0 Then
            strCondition &= IIf(strCondition = "", "", " and ") & " " & TableName & ".CreatedById = '" & gudCreatedById.Replace("'", "''") & "'"
        End If


        If dtModificationDate <> #1/1/1900# Then
            strCondition &= IIf(strCondition = "", "", " and ") & " " & TableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If


        If gudModifyById.Length > 0 Then
            strCondition &= IIf(strCondition = "", "", " and ") & " " & TableName & ".ModifyById = '" & gudModifyById.Replace("'", "''") & "'"
        End If


        If gudAccountId.Length > 0 Then
            strCondition &= IIf(strCondition = "", "", " and ") & " " & TableName & ".AccountId = '" & gudAccountId.Replace("'", "''") & "'"
        End If


        If strStatus.Length > 0 Then
            strCondition &= IIf(strCondition = "", "", " and ") & " " & TableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & strStatus.Replace("'", "''") & "%')"
        End If


        If strAccount.Length > 0 Then
            strCondition &= IIf(strCondition = "", "", " and ") & " " & TableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & strAccount.Replace("'", "''") & "%')"
        End If

        If bWithOutDelete Then
            strCondition &= IIf(strCondition = "", "", " and ")
            strCondition &= " " & TableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If


        ' The WHERE assembly and the newest-first ordering match GetTaxZoneDataTable, so both
        ' methods return the same rows in the same order.
        strSQL &= IIf(strCondition = "", "", " where") + strCondition
        strSQL &= " ORDER BY " & TableName & ".CreationDate  DESC"

        ' The built SQL goes to the inherited Search, whose ArrayList is returned unchanged.
        Return Search(strSQL)
    End Function

End Class
