' Builds SELECT queries against the client contact table from a long set of optional filters, and
' answers two ID questions scoped to an account. GetClientContactDataTable and GetClientContacts
' build the same WHERE clause in the same way. Every non-empty filter adds one condition, and the
' conditions are joined with AND. Text fields match by substring with LIKE, identifier fields
' match exactly, and name filters go through subqueries on the lookup tables. The first method
' returns a DataTable and can also take a column list and join clauses; the second always selects
' every column and returns the ArrayList from Search. Every string argument placed inside a quoted
' literal first goes through EscapeSql, while dates go through Utilities.SqlDate.
Imports System.Data.SqlClient

#Region " ClientContact DB Table Class"
'#########################################################################
' Begin of Table Class 
'#########################################################################

Public Class ClientContacts
	
	Inherits BaseTable

#Region " Constructor"
	''' <summary>
	''' The base class is built with a fresh ClientContact; every query below takes its table name
	''' from objBaseRecordObject.GetTableName().
	''' </summary>
	Public Sub New()
		MyBase.New(New ClientContact())
    End Sub
#End Region

#Region " Methods"

#Region " Normal"

    ''' <summary>
    ''' Doubles every single quote so a value stays inside the single-quoted SQL literal it is
    ''' placed in; for example O'Brien becomes O''Brien. Only quotes are changed, so % and _ inside
    ''' a value still act as LIKE wildcards in the substring filters.
    ''' </summary>
    Private Shared Function EscapeSql(ByVal strValue As String) As String
        Return Replace(strValue, "'", "''")
    End Function

    ''' <summary>
    ''' Every string filter is read with .Length, so a caller skips a filter by passing an empty
    ''' string, not Nothing. intID is skipped at zero or below, and each date is skipped at
    ''' #1/1/1900#. Example: strFirstName "Ann" and strCity "Rome" with all other defaults give "
    ''' where tbl.FirstName like '%Ann%' and  tbl.City like '%Rome%' and  tbl.StatusId &lt;&gt; "
    ''' followed by the fixed value, then the CreationDate ordering.
    ''' </summary>
    Overloads Function GetClientContactDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudClientContactId As String = "", Optional ByVal intID As Integer = 0, Optional ByVal strFirstName As String = "", _
    Optional ByVal strLastName As String = "", Optional ByVal strEmailAddress As String = "", Optional ByVal strAddress1 As String = "", Optional ByVal strAddress2 As String = "", Optional ByVal gudCountryId As String = "", Optional ByVal strState As String = "", Optional ByVal strCity As String = "", Optional ByVal strZipCode As String = "", _
    Optional ByVal strTelephone1 As String = "", Optional ByVal strTelephone2 As String = "", Optional ByVal strFax As String = "", Optional ByVal gudClientDepartmentId As String = "", Optional ByVal strLocation As String = "", Optional ByVal gudClientId As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900#, Optional ByVal dtCreationDate As DateTime = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As DateTime = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strCountry As String = "", Optional ByVal strClientDepartment As String = "", Optional ByVal strClient As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "" , Optional ByVal strfield() As String = Nothing , Optional ByVal strJoin() As String = Nothing) As DataTable


        Dim gettbl As DataTable

        Dim strSQL As String = " SELECT "


        ' Each condition is qualified with this name, so it stays unambiguous when strJoin brings
        ' other tables into the query.
        Dim strTableName As String = objBaseRecordObject.GetTableName()

        Dim strWhere As String = ""
        ' Without a column list every column is selected. With one, FROM is written right after
        ' the last entry, so the array needs at least one element or the statement gets no FROM
        ' clause.
        If strfield Is Nothing Then
            strSQL = strSQL & " * FROM " & objBaseRecordObject.GetTableName()
        Else
            Dim count As Integer = 0
            For Each str As String In strfield

                ' Example: {"FirstName", "LastName"} yields " SELECT FirstName, LastName FROM "
                ' plus the table name; each entry is used as given, so it may be qualified or
                ' aliased.
                If count = strfield.Count - 1 Then
                    strSQL = strSQL & str & " FROM " & objBaseRecordObject.GetTableName()

                Else
                    strSQL = strSQL & str & ", "

                End If
                count = count + 1
            Next
        End If

        ' Each join string is appended as given, after FROM and before WHERE, with one space in
        ' front. It must therefore be a complete clause, such as a JOIN with its ON condition.
        If Not strJoin Is Nothing Then
            For Each str As String In strJoin
                strSQL = strSQL & " " & str
            Next
        End If

        If gudClientContactId.Length > 0 Then
            ' The separator is added only once strWhere already holds a condition, so the first
            ' condition never starts with "and".
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".ClientContactId = '" + EscapeSql(gudClientContactId) + "'"
        End If
        ' Zero (the default) and negative values leave ID unfiltered; the number is written into
        ' the SQL without quotes.
        If intID > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".ID = " & intID & ""
        End If
        If strFirstName.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            ' Text filters wrap the escaped value in % on both sides, so "ann" also matches
            ' "Joanne"; whether case matters depends on the column's collation.
            strWhere += " " + strTableName + ".FirstName like '%" + EscapeSql(strFirstName) + "%'"
        End If
        If strLastName.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".LastName like '%" + EscapeSql(strLastName) + "%'"
        End If
        If strEmailAddress.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".EmailAddress like '%" + EscapeSql(strEmailAddress) + "%'"
        End If
        If strAddress1.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".Address1 like '%" + EscapeSql(strAddress1) + "%'"
        End If
        If strAddress2.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".Address2 like '%" + EscapeSql(strAddress2) + "%'"
        End If
        If gudCountryId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".CountryId = '" + EscapeSql(gudCountryId) + "'"
        End If
        If strState.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".State like '%" + EscapeSql(strState) + "%'"
        End If
        If strCity.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".City like '%" + EscapeSql(strCity) + "%'"
        End If
        If strZipCode.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".ZipCode like '%" + EscapeSql(strZipCode) + "%'"
        End If
        If strTelephone1.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".Telephone1 like '%" + EscapeSql(strTelephone1) + "%'"
        End If
        If strTelephone2.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".Telephone2 like '%" + EscapeSql(strTelephone2) + "%'"
        End If
        If strFax.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".Fax like '%" + EscapeSql(strFax) + "%'"
        End If
        If gudClientDepartmentId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".ClientDepartmentId = '" + EscapeSql(gudClientDepartmentId) + "'"
        End If
        If strLocation.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".Location like '%" + EscapeSql(strLocation) + "%'"
        End If
        If gudClientId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".ClientId = '" + EscapeSql(gudClientId) + "'"
        End If
        If gudStatusId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".StatusId = '" + EscapeSql(gudStatusId) + "'"
        End If
        ' #1/1/1900# is the "no filter" default, so that exact date can never be searched for.
        ' Other dates match only rows with exactly that value, including the time of day, and the
        ' literal is ISO 8601 text in the invariant culture.
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".CreatedById = '" + EscapeSql(gudCreatedById) + "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".ModifyById = '" + EscapeSql(gudModifyById) + "'"
        End If

        If gudAccountId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".AccountId = '" + EscapeSql(gudAccountId) + "'"
        End If
        ' Each name filter matches the id column against every lookup row whose Name contains the
        ' text, so one call can match several countries. If gudCountryId is also given, both
        ' conditions must hold.
        If strCountry.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".CountryId in (Select CountryId from tblCountry where Name like '%" + EscapeSql(strCountry) + "%')"
        End If
        If strClientDepartment.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".ClientDepartmentId in (Select ClientDepartmentId from tblClientDepartment where Name like '%" + EscapeSql(strClientDepartment) + "%')"
        End If
        If strClient.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".ClientId in (Select ClientId from tblClient where Name like '%" + EscapeSql(strClient) + "%')"
        End If
        If strStatus.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".StatusId in (Select StatusId from tblStatus where Name like '%" + EscapeSql(strStatus) + "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".AccountId in (Select AccountId from tblAccount where Name like '%" + EscapeSql(strAccount) + "%')"
        End If
        ' With the default True, rows whose StatusId equals this fixed value are excluded. Passing
        ' that same value as gudStatusId then returns no rows, since the two conditions are joined
        ' with AND.
        If bWithOutDelete = True Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere = strWhere + " " + strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        ' " where" is added only when at least one condition exists, and with bWithOutDelete True
        ' there is always one. Each condition starts with a space, which separates it from the
        ' keyword.
        strSQL += IIf(strWhere = "", "", " where") & strWhere
        ' Newest rows come first; rows with equal CreationDate come back in no guaranteed order.
        strSQL += " ORDER BY " & strTableName & ".CreationDate  DESC"
        ' Only the first table of the returned DataSet is used.
        gettbl = GetDataSet(strSQL).Tables(0)
        Return gettbl
    End Function


    ''' <summary>
    ''' Takes the same filters, with the same skip rules, as GetClientContactDataTable but has no
    ''' column list or join arguments. Every column of the contact table is selected, and the rows
    ''' come back through Search as an ArrayList.
    ''' </summary>
    Overloads Function GetClientContacts(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudClientContactId As String = "", Optional ByVal intID As Integer = 0, Optional ByVal strFirstName As String = "", _
    Optional ByVal strLastName As String = "", Optional ByVal strEmailAddress As String = "", Optional ByVal strAddress1 As String = "", Optional ByVal strAddress2 As String = "", Optional ByVal gudCountryId As String = "", Optional ByVal strState As String = "", Optional ByVal strCity As String = "", Optional ByVal strZipCode As String = "", _
    Optional ByVal strTelephone1 As String = "", Optional ByVal strTelephone2 As String = "", Optional ByVal strFax As String = "", Optional ByVal gudClientDepartmentId As String = "", Optional ByVal strLocation As String = "", Optional ByVal gudClientId As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900#, Optional ByVal dtCreationDate As DateTime = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As DateTime = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strCountry As String = "", Optional ByVal strClientDepartment As String = "", Optional ByVal strClient As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "") As ArrayList


		' Columns are not qualified here, but the WHERE conditions still use the table name so
		' both builders produce identical clauses.
		Dim strSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName()

        Dim strTableName As String = objBaseRecordObject.GetTableName()

        Dim strWhere As String = ""

        If gudClientContactId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".ClientContactId = '" + EscapeSql(gudClientContactId) + "'"
        End If
        If intID > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".ID = " & intID & ""
        End If
        If strFirstName.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".FirstName like '%" + EscapeSql(strFirstName) + "%'"
        End If
        If strLastName.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".LastName like '%" + EscapeSql(strLastName) + "%'"
        End If
        If strEmailAddress.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".EmailAddress like '%" + EscapeSql(strEmailAddress) + "%'"
        End If
        If strAddress1.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".Address1 like '%" + EscapeSql(strAddress1) + "%'"
        End If
        If strAddress2.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".Address2 like '%" + EscapeSql(strAddress2) + "%'"
        End If
        If gudCountryId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".CountryId = '" + EscapeSql(gudCountryId) + "'"
        End If
        If strState.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".State like '%" + EscapeSql(strState) + "%'"
        End If
        If strCity.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".City like '%" + EscapeSql(strCity) + "%'"
        End If
        If strZipCode.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".ZipCode like '%" + EscapeSql(strZipCode) + "%'"
        End If
        If strTelephone1.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".Telephone1 like '%" + EscapeSql(strTelephone1) + "%'"
        End If
        If strTelephone2.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".Telephone2 like '%" + EscapeSql(strTelephone2) + "%'"
        End If
        If strFax.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".Fax like '%" + EscapeSql(strFax) + "%'"
        End If
        If gudClientDepartmentId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".ClientDepartmentId = '" + EscapeSql(gudClientDepartmentId) + "'"
        End If
        If strLocation.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".Location like '%" + EscapeSql(strLocation) + "%'"
        End If
        If gudClientId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".ClientId = '" + EscapeSql(gudClientId) + "'"
        End If
        If gudStatusId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".StatusId = '" + EscapeSql(gudStatusId) + "'"
        End If
        ' Date filters follow the same sentinel and exact-match rules as in
        ' GetClientContactDataTable.
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".CreatedById = '" + EscapeSql(gudCreatedById) + "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".ModifyById = '" + EscapeSql(gudModifyById) + "'"
        End If

        If gudAccountId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".AccountId = '" + EscapeSql(gudAccountId) + "'"
        End If
        If strCountry.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".CountryId in (Select CountryId from tblCountry where Name like '%" + EscapeSql(strCountry) + "%')"
        End If
        If strClientDepartment.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".ClientDepartmentId in (Select ClientDepartmentId from tblClientDepartment where Name like '%" + EscapeSql(strClientDepartment) + "%')"
        End If
        If strClient.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".ClientId in (Select ClientId from tblClient where Name like '%" + EscapeSql(strClient) + "%')"
        End If
        If strStatus.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".StatusId in (Select StatusId from tblStatus where Name like '%" + EscapeSql(strStatus) + "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".AccountId in (Select AccountId from tblAccount where Name like '%" + EscapeSql(strAccount) + "%')"
        End If

        ' The same fixed StatusId exclusion as in the DataTable variant, on by default.
        If bWithOutDelete = True Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere = strWhere + " " + strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        strSQL += IIf(strWhere = "", "", " where") & strWhere
        strSQL += " ORDER BY " & strTableName & ".CreationDate  DESC"

        ' The finished statement, ORDER BY included, is handed to Search, and its ArrayList is
        ' returned unchanged.
        Return Search(strSQL)
    End Function


#End Region


    ' All Custom Functions should be pasted here....

    Function IDCheck(ByVal nID As Integer, ByVal strAccountId As String, ByVal strClientId As String) As Boolean

        ' Returns True when at least one row has this ID, belongs to both the given account and
        ' the given client, and does not carry the fixed excluded StatusId. A match under another
        ' account or client gives False.
        Dim arlData As New ArrayList
        Dim strSQL As String
        ' nID goes into the SQL without quotes, while the account and client ids are escaped and
        ' quoted. The status exclusion here is always applied, since this method has no
        ' bWithOutDelete switch.
        strSQL = " Select * from " & objBaseRecordObject.GetTableName() & " where ID = " & nID.ToString & " and statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'  and AccountId = '" & EscapeSql(strAccountId.ToString) & "' and ClientId = '" & EscapeSql(strClientId.ToString) & "'"
        arlData = Me.Search(strSQL)
        ' Any number of matching rows above zero gives True, so duplicate IDs within one account
        ' and client are not told apart.
        If arlData.Count > 0 Then
            Return True
        End If
        Return False

    End Function

    ''' <summary>
    ''' Returns the highest ID among the account's rows that do not carry the fixed excluded
    ''' StatusId, or 0 when the account has none.
    ''' </summary>
    Function IDCheck(ByVal strAccountId As String) As Integer

        Dim strSQL As String
        ' isnull turns the NULL that MAX gives over zero rows into 0. An aggregate without GROUP
        ' BY always returns exactly one row, so Rows(0) exists even for an unknown account.
        strSQL = " Select isnull(MAX(ID),0) AS ID  from " & objBaseRecordObject.GetTableName() & " where statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'  and AccountId = '" & EscapeSql(strAccountId.ToString) & "'"
        ' "ID" is the alias set in the query above, and its Object value is converted to Integer
        ' on return.
        Return GetDataSet(strSQL).Tables(0).Rows(0).Item("ID")
    End Function

#End Region

End Class

'#########################################################################
' End of Table Class 
'#########################################################################
#End Region
