Imports System.Data.SqlClient
Imports Encryption

''' <summary>
''' Builds filtered SELECT statements over the table named by objBaseRecordObject.GetTableName and
''' runs them, returning either a DataTable or an ArrayList; each query is assembled as text, and
''' the two public methods build the same WHERE clause, so a change to one filter must be made in
''' both.
''' </summary>
Public Class Organizations
    Inherits BaseTable


    ''' <summary>
    ''' Hands a new Organization to the BaseTable constructor; neither query method here hard-codes
    ''' a table name.
    ''' </summary>
    Public Sub New()
        MyBase.New(New Organization)
    End Sub

    ''' <summary>
    ''' Every filter is optional, and an empty string or the date #1/1/1900# leaves that filter out,
    ''' so that exact date cannot itself be searched for; passing Nothing for a string filter raises
    ''' a NullReferenceException at its .Length check. strfield picks the SELECT columns and strJoin
    ''' adds join text.
    ''' </summary>
    Public Function GetOrganizationDataTable( _
              Optional ByVal bWithOutDelete As Boolean = True, _
              Optional ByVal gudOrganizationId As String = "" _
              , Optional ByVal strName As String = "" _
              , Optional ByVal strEmail As String = "" _
              , Optional ByVal strAddress1 As String = "" _
              , Optional ByVal strAddress2 As String = "" _
              , Optional ByVal strZipCode As String = "" _
              , Optional ByVal strCity As String = "" _
              , Optional ByVal gudCountryId As String = "" _
             , Optional ByVal strTelephone As String = "" _
              , Optional ByVal strFax As String = "" _
            , Optional ByVal gudTimeZoneId As String = "" _
              , Optional ByVal gudStatusId As String = "" _
              , Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900# _
            , Optional ByVal gudCreatedById As String = "" _
              , Optional ByVal dtModificationDate As DateTime = #1/1/1900# _
                 , Optional ByVal gudModifyById As String = "" _
                  , Optional ByVal gudAccountId As String = "" _
                   , Optional ByVal strCountry As String = "" _
                    , Optional ByVal strTimeZone As String = "" _
                    , Optional ByVal strStatus As String = "" _
                    , Optional ByVal strAccount As String = "" _
                     , Optional ByVal strfield() As String = Nothing _
                         , Optional ByVal strJoin() As String = Nothing _
               ) As DataTable
        ' The statement is built in three parts, namely column list with FROM, then join text,
        ' then WHERE and ORDER BY, and the joins must come before the WHERE text to form valid
        ' SQL.
        Dim strSqlStatement As String = " SELECT "
        Dim strTableName As String = Me.objBaseRecordObject.GetTableName
        Dim strSqlWhere As String = ""
        Dim sKey As String
        Dim sJoin As String
        ' With no strfield array every column is selected; otherwise each entry is used verbatim
        ' as a column expression.
        If strfield Is Nothing Then
            strSqlStatement = strSqlStatement & " * FROM " & Me.objBaseRecordObject.GetTableName
        Else
            ' i tracks the position so that only the last column gets " FROM table" instead of a
            ' comma, e.g. {"A","B"} on table T gives " SELECT A, B FROM T"; an empty array adds no
            ' columns and no FROM.
            Dim i As Int32 = 0
            For Each sKey In strfield

                If i = (strfield.Count - 1) Then
                    strSqlStatement = strSqlStatement & sKey & " FROM " & Me.objBaseRecordObject.GetTableName
                Else
                    strSqlStatement = strSqlStatement & sKey & ", "

                End If

                i += 1
            Next
        End If
        ' Each join fragment is appended as given, in array order, with one leading space, after
        ' FROM and before any WHERE.
        If strJoin IsNot Nothing Then
            For Each sJoin In strJoin

                strSqlStatement = strSqlStatement & " " & sJoin

            Next
        End If
        ' Each filter appends one condition, prefixed by " and " once strSqlWhere is non-empty, so
        ' conditions combine with AND. With table T, strName "Acme" and gudCountryId "X", the
        ' result is " T.Name like '%Acme%' and  T.CountryId = 'X'".
        If gudOrganizationId.Length > 0 Then
            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".OrganizationId = '" & SqlEscape(gudOrganizationId) & "'"
        End If

        ' Text filters match by substring: the value is wrapped in % on both sides, so "cme" also
        ' finds "Acme".
        If strName.Length > 0 Then

            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".Name like '%" & SqlEscape(strName) & "%'"
        End If

        If strEmail.Length > 0 Then

            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".Email like '%" & SqlEscape(strEmail) & "%'"
        End If

        If strAddress1.Length > 0 Then

            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".Address1 like '%" & SqlEscape(strAddress1) & "%'"
        End If
        If strAddress2.Length > 0 Then

            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".Address2 like '%" & SqlEscape(strAddress2) & "%'"
        End If
        If strZipCode.Length > 0 Then

            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".ZipCode like '%" & SqlEscape(strZipCode) & "%'"
        End If
        If strCity.Length > 0 Then

            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".City like '%" & SqlEscape(strCity) & "%'"
        End If
        ' Id filters use exact equality on a quoted string, unlike the text filters, which use
        ' LIKE.
        If gudCountryId.Length > 0 Then
            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".CountryId = '" & SqlEscape(gudCountryId) & "'"
        End If
        If strTelephone.Length > 0 Then

            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".Telephone like '%" & SqlEscape(strTelephone) & "%'"
        End If
        If strFax.Length > 0 Then

            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".Fax like '%" & SqlEscape(strFax) & "%'"
        End If
        If gudTimeZoneId.Length > 0 Then

            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".TimeZoneId = '" & SqlEscape(gudTimeZoneId) & "'"
        End If

        If gudStatusId.Length > 0 Then
            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".StatusId = '" & SqlEscape(gudStatusId) & "'"
        End If
        ' Dates are compared with =, so a row matches only if its stored value equals the text
        ' Utilities.SqlDate produces for this DateTime.
        If dtStatusChangeDate <> #1/1/1900# Then

            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"

        End If


        If gudCreatedById.Length > 0 Then

            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".CreatedById = '" & SqlEscape(gudCreatedById) & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then

            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"

        End If
        If gudModifyById.Length > 0 Then

            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".ModifyById = '" & SqlEscape(gudModifyById) & "'"
        End If
        If gudAccountId.Length > 0 Then
            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".AccountId = '" & SqlEscape(gudAccountId) & "'"
        End If

        ' Name filters for country, time zone, status and account match the related table's Name
        ' by substring and keep rows whose id is in that set; if the matching id filter is also
        ' set, both conditions must hold.
        If strCountry.Length > 0 Then

            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".CountryId in (Select CountryId from tblCountry where Name like '%" & SqlEscape(strCountry) & "%')"
        End If

        If strTimeZone.Length > 0 Then

            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".TimeZoneId in (Select TimeZoneId from tblTimeZone where Name like '%" & SqlEscape(strTimeZone) & "%')"
        End If
        If strStatus.Length > 0 Then

            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & SqlEscape(strStatus) & "%')"
        End If
        If strAccount.Length > 0 Then

            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & SqlEscape(strAccount) & "%')"
        End If
        ' When bWithOutDelete is True, rows whose StatusId equals this fixed GUID are excluded; it
        ' is ANDed with any other filters, including a gudStatusId equal to that value, which then
        ' returns no rows.
        If bWithOutDelete = True Then
            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ")
            strSqlWhere = strSqlWhere & " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        ' " where" is added only if some condition exists; it has no trailing space because each
        ' condition starts with its own leading space.
        strSqlStatement = strSqlStatement & IIf(strSqlWhere = "", "", " where") & strSqlWhere

        ' Newest rows come first, ordered by CreationDate descending on the base table, which
        ' keeps the column unambiguous when joins are present.
        strSqlStatement = strSqlStatement & " ORDER BY " & strTableName & ".CreationDate  DESC"

        ' Only the first table of the returned DataSet is handed back.
        Dim oDataSet As DataSet = BaseTable.GetDataSet(strSqlStatement)
        Dim oDataTable As DataTable = oDataSet.Tables(0)
        Return oDataTable
    End Function


    ''' <summary>
    ''' Takes the same filters as GetOrganizationDataTable, with the same empty and #1/1/1900#
    ''' rules, but always selects every column, has no join parameters and returns the ArrayList
    ''' from Search.
    ''' </summary>
    Public Function GetOrganizations( _
               Optional ByVal bWithOutDelete As Boolean = True, _
               Optional ByVal gudOrganizationId As String = "" _
               , Optional ByVal strName As String = "" _
               , Optional ByVal strEmail As String = "" _
               , Optional ByVal strAddress1 As String = "" _
               , Optional ByVal strAddress2 As String = "" _
               , Optional ByVal strZipCode As String = "" _
               , Optional ByVal strCity As String = "" _
               , Optional ByVal gudCountryId As String = "" _
              , Optional ByVal strTelephone As String = "" _
                , Optional ByVal strFax As String = "" _
                    , Optional ByVal gudTimeZoneId As String = "" _
               , Optional ByVal gudStatusId As String = "" _
              , Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900# _
                    , Optional ByVal gudCreatedById As String = "" _
               , Optional ByVal dtModificationDate As DateTime = #1/1/1900# _
                 , Optional ByVal gudModifyById As String = "" _
               , Optional ByVal gudAccountId As String = "" _
                   , Optional ByVal strCountry As String = "" _
               , Optional ByVal strTimeZone As String = "" _
                    , Optional ByVal strStatus As String = "" _
                          , Optional ByVal strAccount As String = "" _
                      ) As ArrayList

        ' No column or join options exist here, so the FROM clause is fixed before filters are
        ' added.
        Dim strSqlStatement As String = " SELECT * FROM " & Me.objBaseRecordObject.GetTableName
        Dim strTableName As String = Me.objBaseRecordObject.GetTableName

        Dim strSqlWhere As String = ""

        ' This run of filters mirrors GetOrganizationDataTable condition for condition and in the
        ' same order, so for equal arguments both methods produce the same WHERE text.
        If gudOrganizationId.Length > 0 Then
            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".OrganizationId = '" & SqlEscape(gudOrganizationId) & "'"
        End If

        If strName.Length > 0 Then

            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".Name like '%" & SqlEscape(strName) & "%'"
        End If

        If strEmail.Length > 0 Then

            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".Email like '%" & SqlEscape(strEmail) & "%'"
        End If

        If strAddress1.Length > 0 Then

            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".Address1 like '%" & SqlEscape(strAddress1) & "%'"
        End If
        If strAddress2.Length > 0 Then

            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".Address2 like '%" & SqlEscape(strAddress2) & "%'"
        End If
        If strZipCode.Length > 0 Then

            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".ZipCode like '%" & SqlEscape(strZipCode) & "%'"
        End If
        If strCity.Length > 0 Then

            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".City like '%" & SqlEscape(strCity) & "%'"
        End If
        If gudCountryId.Length > 0 Then
            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".CountryId = '" & SqlEscape(gudCountryId) & "'"
        End If
        If strTelephone.Length > 0 Then

            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".Telephone like '%" & SqlEscape(strTelephone) & "%'"
        End If
        If strFax.Length > 0 Then

            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".Fax like '%" & SqlEscape(strFax) & "%'"
        End If
        If gudTimeZoneId.Length > 0 Then

            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".TimeZoneId = '" & SqlEscape(gudTimeZoneId) & "'"
        End If
        If gudStatusId.Length > 0 Then
            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".StatusId = '" & SqlEscape(gudStatusId) & "'"
        End If
        ' As in the other method, #1/1/1900# means the date is not filtered, and any other value
        ' must equal the stored date exactly.
        If dtStatusChangeDate <> #1/1/1900# Then

            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"

        End If

        If gudCreatedById.Length > 0 Then

            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".CreatedById = '" & SqlEscape(gudCreatedById) & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then

            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"

        End If
        If gudModifyById.Length > 0 Then

            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".ModifyById = '" & SqlEscape(gudModifyById) & "'"
        End If
        If gudAccountId.Length > 0 Then
            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".AccountId = '" & SqlEscape(gudAccountId) & "'"
        End If

        ' The subqueries name tblCountry, tblTimeZone, tblStatus and tblAccount directly, while
        ' the main table name comes from the record object.
        If strCountry.Length > 0 Then

            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".CountryId in (Select CountryId from tblCountry where Name like '%" & SqlEscape(strCountry) & "%')"
        End If

        If strTimeZone.Length > 0 Then

            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".TimeZoneId in (Select TimeZoneId from tblTimeZone where Name like '%" & SqlEscape(strTimeZone) & "%')"
        End If

        If strStatus.Length > 0 Then

            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & SqlEscape(strStatus) & "%')"
        End If

        If strAccount.Length > 0 Then

            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ") & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & SqlEscape(strAccount) & "%')"
        End If


        ' The same fixed StatusId exclusion as above; passing False returns rows with that status
        ' too.
        If bWithOutDelete = True Then
            strSqlWhere = strSqlWhere & IIf(strSqlWhere = "", "", " and ")
            strSqlWhere = strSqlWhere & " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        ' Same joining rule as above: " where" only when a condition was added, relying on each
        ' condition's leading space.
        strSqlStatement = strSqlStatement & IIf(strSqlWhere = "", "", " where") & strSqlWhere

        strSqlStatement = strSqlStatement & " ORDER BY " & strTableName & ".CreationDate  DESC"

        ' The finished statement string is passed to Search, whose ArrayList becomes this method's
        ' result.
        Return Search(strSqlStatement)

    End Function

    ''' <summary>
    ''' Prepares a value for placement inside a single-quoted SQL literal by doubling each quote,
    ''' e.g. O'Brien becomes O''Brien, so the quote is read as data and the literal stays closed.
    ''' </summary>
    Private Shared Function SqlEscape(ByVal strValue As String) As String
        ' Nothing is returned unchanged; the callers here never reach this, as their .Length
        ' checks come first.
        If strValue Is Nothing Then
            Return strValue
        End If
        ' Only quotes are changed: % and _ pass through, so inside the LIKE filters they still act
        ' as wildcards, e.g. a name filter of "a_c" also matches "abc".
        Return strValue.Replace("'", "''")
    End Function

End Class
