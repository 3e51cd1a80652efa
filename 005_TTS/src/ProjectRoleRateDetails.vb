Imports System.Data.SqlClient

''' <summary>
''' Runs queries on the table named by objBaseRecordObject.GetTableName(). The two query methods
''' build the same WHERE clause from the same optional filters, so a filter added or changed in one
''' needs the same change in the other, or their results will differ.
''' </summary>
Public Class ProjectRoleRateDetails
    Inherits BaseTable

    ''' <summary>
    ''' Initialize a new instance for the ProjectRoleRateDetails class
    ''' </summary>
    Public Sub New()
        ' Hands the base class a new ProjectRoleRateDetail instance. Both methods below read their
        ' table name from objBaseRecordObject, so that object has to be in place before any query
        ' runs.
        MyBase.New(New ProjectRoleRateDetail)
    End Sub

    ''' <summary>
    ''' Builds one SELECT statement as text from the filters and returns the rows as a DataTable.
    ''' Each filter is skipped while it holds its default: an empty string, zero for the numbers,
    ''' 1/1/1900 for the dates and False for bSelected. So this method can't ask for a zero rate, a
    ''' zero resource count, that exact date, or Selected = 0. A string filter passed as Nothing
    ''' fails, because .Length is read on every one of them.
    ''' </summary>
    Public Function GetProjectRoleRateDetailDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudProjectRoleRateDetailId As String = "", _
                                           Optional ByVal gudProjectRoleRateId As String = "", Optional ByVal gudPorjectRoleId As String = "", Optional ByVal intNumberOfResources As Integer = 0, Optional ByVal gudBillingRateCurrencyId As String = "", Optional ByVal dcBillingRate As Decimal = 0, Optional ByVal gudEmployeeRateCurrencyId As String = "", Optional ByVal dcEmployeeRate As Decimal = 0, Optional ByVal bSelected As Boolean = False, Optional ByVal dtStartDate As Date = #1/1/1900#, Optional ByVal dtEndDate As Date = #1/1/1900#, Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strProjectRoleRate As String = "", Optional ByVal strPorjectRole As String = "", Optional ByVal strBillingRateCurrency As String = "", Optional ByVal strEmployeeRateCurrency As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", _
                                           Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable

        ' The leading space is kept so that the later concatenations don't run words together.
        Dim strText = " SELECT "
        ' The name used in FROM. Every condition below prefixes its column with it, which keeps
        ' the columns unambiguous once strJoin brings in other tables that may share column names.
        Dim strTable As String = objBaseRecordObject.GetTableName()

        Dim strWhere As String = ""

        ' With no field list every column is selected, and the FROM clause is appended at once.
        If strfield Is Nothing Then
            strText += " * FROM " + objBaseRecordObject.GetTableName()
        Else
            ' Counts the position in the field list, so the last field can be recognised by
            ' comparing it with Count - 1.
            Dim intCount As Integer = 0
            ' Field names are joined with ", ", and the FROM clause is written together with the
            ' last one, so the array needs at least one entry. For example, {"Name","Rate"} on
            ' table T gives " SELECT Name, Rate FROM T". Names go in verbatim, so they may be
            ' qualified or aliased.
            For Each field In strfield
                If intCount = strfield.Count - 1 Then
                    strText += field + " " + "FROM " + objBaseRecordObject.GetTableName()
                Else
                    strText += field + ", "
                End If

                intCount = intCount + 1
            Next
        End If

        ' Each join entry is appended verbatim after the FROM clause and before WHERE, each
        ' preceded by a space. So it must be a complete clause, for example an INNER JOIN with its
        ' ON condition.
        If Not strJoin Is Nothing Then
            For Each field In strJoin
                strText += " " + field
            Next
        End If

        ' Every filter follows the same pattern. IIf adds " and " only when strWhere already holds
        ' a condition, then the condition is appended with a leading space. Single quotes inside
        ' text values are doubled, so the value stays inside one SQL string literal.
        If gudProjectRoleRateDetailId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTable + ".ProjectRoleRateDetailId = " + "'" + gudProjectRoleRateDetailId.Replace("'", "''") + "'"
        End If

        ' Id filters compare with equality against the quoted text as given. Its format is not
        ' checked here.
        If gudProjectRoleRateId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTable + ".ProjectRoleRateId = " + "'" + gudProjectRoleRateId.Replace("'", "''") + "'"
        End If

        If gudPorjectRoleId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTable + ".ProjectRoleId = " + "'" + gudPorjectRoleId.Replace("'", "''") + "'"
        End If

        ' Numeric filters are written without quotes, and only values above zero filter; a
        ' negative value is ignored just like zero.
        If intNumberOfResources > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".NumberOfResources = " & intNumberOfResources & ""
        End If

        If gudBillingRateCurrencyId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTable + ".BillingRateCurrencyId = " + "'" + gudBillingRateCurrencyId.Replace("'", "''") + "'"
        End If

        ' Decimal rates pass through Utilities.SqlNumber before being written unquoted into the
        ' statement. The same applies to dcEmployeeRate below.
        If dcBillingRate > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".BillingRate = " & Utilities.SqlNumber(dcBillingRate) & ""
        End If

        If gudEmployeeRateCurrencyId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTable + ".EmployeeRateCurrencyId = " + "'" + gudEmployeeRateCurrencyId.Replace("'", "''") + "'"
        End If

        If dcEmployeeRate > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".EmployeeRate = " & Utilities.SqlNumber(dcEmployeeRate) & ""
        End If

        ' Only True adds a condition, written as the literal 1 for the column.
        If bSelected Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTable + ".Selected =  1"
        End If

        ' Dates are formatted by Utilities.SqlDate inside single quotes and compared with
        ' equality. A date filter therefore matches only rows holding exactly that value, not a
        ' range.
        If dtStartDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".StartDate = " & "'" & Utilities.SqlDate(dtStartDate) & "'"
        End If

        If dtEndDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".EndDate = " & "'" & Utilities.SqlDate(dtEndDate) & "'"
        End If

        If gudStatusId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTable + ".StatusId = " + "'" + gudStatusId.Replace("'", "''") + "'"
        End If

        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".StatusChangeDate = " & "'" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        If dtCreationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".CreationDate = " & "'" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        If gudCreatedById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTable + ".CreatedById = " + "'" + gudCreatedById.Replace("'", "''") + "'"
        End If

        If dtModificationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".ModificationDate = " & "'" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        If gudModifyById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTable + ".ModifyById = " + "'" + gudModifyById.Replace("'", "''") + "'"
        End If

        ' AccountId by id here; strAccount further down filters the same column by account name,
        ' and both may apply together.
        If gudAccountId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTable + ".AccountId = " + "'" + gudAccountId.Replace("'", "''") + "'"
        End If
        ' Name filters match by substring. The text is wrapped in % for LIKE inside a subquery on
        ' the named lookup table, and a row passes if its id is among the ids that subquery
        ' returns. For example, strPorjectRole "Dev" keeps rows whose ProjectRoleId belongs to any
        ' role whose Name contains "Dev".
        If strProjectRoleRate.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTable + ".ProjectRoleRateId in (Select ProjectRoleRateId from tblProjectRoleRate where Name like '%" + strProjectRoleRate.Replace("'", "''") + "%')"
        End If
        If strPorjectRole.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTable + ".ProjectRoleId in (Select ProjectRoleId from tblProjectRole where Name like '%" + strPorjectRole.Replace("'", "''") + "%')"
        End If
        ' The subquery selects a column named after the filter, BillingRateCurrencyId, from
        ' tblBillingRateCurrency, so the lookup table must carry that column name. The same holds
        ' for tblEmployeeRateCurrency below.
        If strBillingRateCurrency.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTable + ".BillingRateCurrencyId in (Select BillingRateCurrencyId from tblBillingRateCurrency where Name like '%" + strBillingRateCurrency.Replace("'", "''") + "%')"
        End If
        If strEmployeeRateCurrency.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTable + ".EmployeeRateCurrencyId in (Select EmployeeRateCurrencyId from tblEmployeeRateCurrency where Name like '%" + strEmployeeRateCurrency.Replace("'", "''") + "%')"
        End If
        If strStatus.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTable + ".StatusId in (Select StatusId from tblStatus where Name like '%" + strStatus.Replace("'", "''") + "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTable + ".AccountId in (Select AccountId from tblAccount where Name like '%" + strAccount.Replace("'", "''") + "%')"
        End If

        ' On by default and appended last. It excludes rows whose StatusId equals the fixed id
        ' literal, and GetProjectRoleRateDetails repeats the same literal.
        If bWithOutDelete Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTable + ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        ' " where" gets no trailing space because each condition starts with one. With gudStatusId
        ' "X", bWithOutDelete False and the other filters at their defaults, the tail reads "
        ' where T.StatusId = 'X'". With nothing to filter, no WHERE is written at all.
        strText += IIf(strWhere = "", "", " where") + strWhere
        ' Rows are ordered by CreationDate in the database's default ascending direction. This is
        ' appended after any join, so a join cannot add its own ORDER BY.
        strText += " ORDER BY " + strTable + ".CreationDate "


        ' Only the first table of the returned data set is used.
        Dim dtResults = BaseTable.GetDataSet(strText).Tables(0)

        Return dtResults

    End Function

    ''' <summary>
    '''  This method would fetch a Object list from the database based on the filter conditions.
    ''' </summary>
    ''' <param name="bWithOutDelete">Boolean variable to check whether to add delete status check condition.True will add condition and false will not.</param>
    ''' <param name="gudAccountId">Filter condition value for the AccountId column</param>
    ''' <returns>An arraylist of ProjectRoleRateDetail objects</returns>
    Public Function GetProjectRoleRateDetails(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudProjectRoleRateDetailId As String = "", _
                                           Optional ByVal gudProjectRoleRateId As String = "", Optional ByVal gudPorjectRoleId As String = "", Optional ByVal intNumberOfResources As Integer = 0, Optional ByVal gudBillingRateCurrencyId As String = "", Optional ByVal dcBillingRate As Decimal = 0, Optional ByVal gudEmployeeRateCurrencyId As String = "", Optional ByVal dcEmployeeRate As Decimal = 0, Optional ByVal bSelected As Boolean = False, Optional ByVal dtStartDate As Date = #1/1/1900#, Optional ByVal dtEndDate As Date = #1/1/1900#, Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strProjectRoleRate As String = "", Optional ByVal strPorjectRole As String = "", Optional ByVal strBillingRateCurrency As String = "", Optional ByVal strEmployeeRateCurrency As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "") As ArrayList

        ' Takes the same filters as GetProjectRoleRateDetailDataTable but always selects every
        ' column of this table only, with no field list or join. The row set handed to Search
        ' therefore matches the table's own columns.
        Dim strText As String = " SELECT * FROM " + objBaseRecordObject.GetTableName()

        Dim strTable As String = objBaseRecordObject.GetTableName()

        Dim strWhere As String = ""

        ' The conditions from here on mirror GetProjectRoleRateDetailDataTable clause for clause,
        ' with the same defaults meaning "no filter", the same quote doubling and the same " and "
        ' joining.
        If gudProjectRoleRateDetailId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTable + ".ProjectRoleRateDetailId = " + "'" + gudProjectRoleRateDetailId.Replace("'", "''") + "'"
        End If

        If gudProjectRoleRateId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTable + ".ProjectRoleRateId = " + "'" + gudProjectRoleRateId.Replace("'", "''") + "'"
        End If

        If gudPorjectRoleId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTable + ".ProjectRoleId = " + "'" + gudPorjectRoleId.Replace("'", "''") + "'"
        End If

        ' As in the other method, only a count above zero filters.
        If intNumberOfResources > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".NumberOfResources = " & intNumberOfResources & ""
        End If

        If gudBillingRateCurrencyId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTable + ".BillingRateCurrencyId = " + "'" + gudBillingRateCurrencyId.Replace("'", "''") + "'"
        End If

        If dcBillingRate > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".BillingRate = " & Utilities.SqlNumber(dcBillingRate) & ""
        End If

        If gudEmployeeRateCurrencyId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTable + ".EmployeeRateCurrencyId = " + "'" + gudEmployeeRateCurrencyId.Replace("'", "''") + "'"
        End If

        If dcEmployeeRate > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".EmployeeRate = " & Utilities.SqlNumber(dcEmployeeRate) & ""
        End If

        ' Only True adds this condition. False means no filter, not Selected = 0.
        If bSelected Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTable + ".Selected = 1"
        End If

        If dtStartDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".StartDate = " & "'" & Utilities.SqlDate(dtStartDate) & "'"
        End If

        If dtEndDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".EndDate = " & "'" & Utilities.SqlDate(dtEndDate) & "'"
        End If

        If gudStatusId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTable + ".StatusId = " + "'" + gudStatusId.Replace("'", "''") + "'"
        End If

        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".StatusChangeDate = " & "'" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        ' Equality on CreationDate, formatted by Utilities.SqlDate. A stored time part must match
        ' exactly for a row to be returned.
        If dtCreationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".CreationDate = " & "'" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        If gudCreatedById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTable + ".CreatedById = " + "'" + gudCreatedById.Replace("'", "''") + "'"
        End If

        If dtModificationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".ModificationDate = " & "'" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        If gudModifyById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTable + ".ModifyById = " + "'" + gudModifyById.Replace("'", "''") + "'"
        End If

        If gudAccountId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTable + ".AccountId = " + "'" + gudAccountId.Replace("'", "''") + "'"
        End If
        ' Substring match through a subquery on tblProjectRoleRate by Name, exactly as in the
        ' data-table method.
        If strProjectRoleRate.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTable + ".ProjectRoleRateId in (Select ProjectRoleRateId from tblProjectRoleRate where Name like '%" + strProjectRoleRate.Replace("'", "''") + "%')"
        End If
        If strPorjectRole.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTable + ".ProjectRoleId in (Select ProjectRoleId from tblProjectRole where Name like '%" + strPorjectRole.Replace("'", "''") + "%')"
        End If
        If strBillingRateCurrency.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTable + ".BillingRateCurrencyId in (Select BillingRateCurrencyId from tblBillingRateCurrency where Name like '%" + strBillingRateCurrency.Replace("'", "''") + "%')"
        End If
        If strEmployeeRateCurrency.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTable + ".EmployeeRateCurrencyId in (Select EmployeeRateCurrencyId from tblEmployeeRateCurrency where Name like '%" + strEmployeeRateCurrency.Replace("'", "''") + "%')"
        End If
        If strStatus.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTable + ".StatusId in (Select StatusId from tblStatus where Name like '%" + strStatus.Replace("'", "''") + "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTable + ".AccountId in (Select AccountId from tblAccount where Name like '%" + strAccount.Replace("'", "''") + "%')"
        End If

        ' Same fixed-id exclusion as in GetProjectRoleRateDetailDataTable. Pass False to include
        ' those rows.
        If bWithOutDelete Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTable + ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        ' The clause is assembled the same way as in the other method, and the rows are ordered by
        ' CreationDate ascending.
        strText += IIf(strWhere = "", "", " where") + strWhere
        strText += " ORDER BY " + strTable + ".CreationDate "

        ' The finished SQL string is passed to Search, and its ArrayList is returned unchanged.
        Return Search(strText)


    End Function

End Class
