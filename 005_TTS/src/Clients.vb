''' <summary>
''' Reads and status-marks client rows by building SQL text and passing it to the inherited
''' BaseTable helpers ExecuteSQL, GetDataSet and Search; the table name for every query comes from
''' GetTableName on the inherited objBaseRecordObject. GetClientDataTable and GetClients share one
''' filter scheme: each optional argument left at its sentinel (empty string, 0, or #1/1/1900#) adds
''' nothing, and each other argument adds one condition joined with " and ". Text values go through
''' EscapeSqlText before being placed between quotes. One fixed StatusId value recurs throughout:
''' DeleteClientAndChildRecord writes it, and the read methods and both IDCheck overloads exclude
''' rows that carry it.
''' </summary>
Public Class Clients
    Inherits BaseTable
    Public Sub New()
        ' Hands a new Client to the base constructor; every query below reads its table name from
        ' objBaseRecordObject, which is inherited.
        MyBase.New(New Client())
    End Sub
    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal, e.g. O'Neil
    ''' becomes O''Neil, which SQL reads back as O'Neil.
    ''' </summary>
    Private Shared Function EscapeSqlText(ByVal strValue As String) As String
        ' Nothing is passed through unchanged rather than calling Replace on it.
        If strValue Is Nothing Then
            Return strValue
        End If
        Return strValue.Replace("'", "''")
    End Function
    ''' <summary>
    ''' Sets the fixed StatusId on matching rows in seven tables instead of removing them, so the
    ''' rows stay in the database but drop out of the default reads in this class.
    ''' </summary>
    Public Function DeleteClientAndChildRecord(ByVal strClientId As String, ByVal strAccountId As String) As Boolean
        ' All seven UPDATE statements go into one string, each ending in spaces so the next starts
        ' as its own statement, and they are sent as one batch in a single ExecuteSQL call.
        Dim strSql As String
        ' Every statement matches on both AccountId and ClientId, so a client id is only affected
        ' within the given account.
        strSql = "UPDATE tblAccountExpenseDetail SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & EscapeSqlText(strAccountId) & "' and ClientId = '" & EscapeSqlText(strClientId) & "'   "
        strSql = strSql & "UPDATE tblClient SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & EscapeSqlText(strAccountId) & "' and ClientId = '" & EscapeSqlText(strClientId) & "'   "
        strSql = strSql & "UPDATE tblClientContact SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & EscapeSqlText(strAccountId) & "' and ClientId = '" & EscapeSqlText(strClientId) & "'   "
        strSql = strSql & "UPDATE tblClientDepartment SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & EscapeSqlText(strAccountId) & "' and ClientId = '" & EscapeSqlText(strClientId) & "'   "
        strSql = strSql & "UPDATE tblClientEmployee SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & EscapeSqlText(strAccountId) & "' and ClientId = '" & EscapeSqlText(strClientId) & "'   "
        strSql = strSql & "UPDATE tblProject SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & EscapeSqlText(strAccountId) & "' and ClientId = '" & EscapeSqlText(strClientId) & "'   "
        strSql = strSql & "UPDATE tblTimesheetDetail SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & EscapeSqlText(strAccountId) & "' and ClientId = '" & EscapeSqlText(strClientId) & "'   "
        ' The Boolean result is whatever ExecuteSQL reports for the whole batch.
        Return ExecuteSQL(strSql)
    End Function
    ''' <summary>
    ''' Returns the first table of the result set, newest CreationDate first. strfield and strJoin
    ''' are pasted into the query as written; every other argument is a filter that is skipped at
    ''' its default. The string arguments must not be Nothing, because each check reads .Length.
    ''' </summary>
    Public Function GetClientDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudClientId As String = "", Optional ByVal intID As Integer = 0, Optional ByVal strClientName As String = "", Optional ByVal strClientNick As String = "", Optional ByVal strEmailAddress As String = "", Optional ByVal strAddress1 As String = "", Optional ByVal strAddress2 As String = "", Optional ByVal gudCountryId As String = "", Optional ByVal strState As String = "", Optional ByVal strCity As String = "", Optional ByVal strZipcode As String = "", Optional ByVal strTelephone1 As String = "", Optional ByVal strTelephone2 As String = "", Optional ByVal strFax As String = "", Optional ByVal dcDefaultBillingRate As Decimal = 0, Optional ByVal strWebsite As String = "", Optional ByVal strDescription As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strCountry As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing, Optional ByVal gudBillingRateCurrencyId As String = "") As DataTable
        Dim dtDataTable As DataTable
        Dim strSql As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""
        Dim intCount As Integer
        Dim strFieldName As String
        Dim strJoinTable As String

        ' With no field list the query selects * from the client table.
        If strfield Is Nothing Then
            strSql = strSql & " * FROM " & objBaseRecordObject.GetTableName
        Else
            ' The loop writes ", " after each field and writes " FROM table" after the last one
            ' instead. For example, with a table named T, {"A","B"} gives " SELECT A, B FROM T".
            intCount = 0
            For Each strFieldName In strfield
                If intCount = (strfield.Count - 1) Then
                    strSql = strSql & strFieldName & " FROM " & objBaseRecordObject.GetTableName
                Else
                    strSql = strSql & strFieldName & ", "
                End If
                intCount += 1
            Next
        End If

        ' Each join string is appended after the FROM clause with a single leading space, in array
        ' order, so it must be a complete JOIN clause.
        If strJoin IsNot Nothing Then
            For Each strJoinTable In strJoin
                strSql += " " & strJoinTable
            Next
        End If

        ' Every filter follows this pattern: " and " is added only when strWhere already holds a
        ' condition, and each column is qualified with the table name so joined tables cannot make
        ' it ambiguous.
        If gudClientId.Length > 0 Then
            ' IIf evaluates both branches and returns Object, which += turns back into text; both
            ' branches here are plain strings, so this has no side effects.
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".ClientId = '" & EscapeSqlText(gudClientId) & "'"
        End If

        ' ID is numeric and is written without quotes; 0 or a negative value means no ID filter.
        If intID > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".ID = " & intID & ""
        End If

        ' Name-type text filters match a substring: the escaped value is wrapped in % wildcards,
        ' so "Ann" also matches "Joanne".
        If strClientName.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".ClientName like '%" & EscapeSqlText(strClientName) & "%'"
        End If

        ' Id-type arguments such as this currency id use exact equality instead of LIKE.
        If gudBillingRateCurrencyId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".BillingRateCurrencyId = '" & EscapeSqlText(gudBillingRateCurrencyId) & "'"
        End If


        If strClientNick.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".ClientNick like '%" & EscapeSqlText(strClientNick) & "%'"
        End If

        If strEmailAddress.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".EmailAddress like '%" & EscapeSqlText(strEmailAddress) & "%'"
        End If

        If strAddress1.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".Address1 like '%" & EscapeSqlText(strAddress1) & "%'"
        End If

        If strAddress2.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".Address2 like '%" & EscapeSqlText(strAddress2) & "%'"
        End If

        If gudCountryId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".CountryId = '" & EscapeSqlText(gudCountryId) & "'"
        End If

        If strState.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".State like '%" & EscapeSqlText(strState) & "%'"
        End If

        If strCity.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".City like '%" & EscapeSqlText(strCity) & "%'"
        End If

        If strZipcode.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".Zipcode like '%" & EscapeSqlText(strZipcode) & "%'"
        End If

        If strTelephone1.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".Telephone1 like '%" & EscapeSqlText(strTelephone1) & "%'"
        End If

        If strTelephone2.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".Telephone2 like '%" & EscapeSqlText(strTelephone2) & "%'"
        End If

        If strFax.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".Fax like '%" & EscapeSqlText(strFax) & "%'"
        End If

        ' The rate filter applies only when the rate is above zero, so callers cannot filter for a
        ' rate of exactly 0. Utilities.SqlNumber formats the decimal for the query.
        If dcDefaultBillingRate > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".DefaultBillingRate = " & Utilities.SqlNumber(dcDefaultBillingRate) & ""
        End If

        If strWebsite.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".Website like '%" & EscapeSqlText(strWebsite) & "%'"
        End If

        If strDescription.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".Description like '%" & EscapeSqlText(strDescription) & "%'"
        End If

        If gudStatusId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".StatusId = '" & EscapeSqlText(gudStatusId) & "'"
        End If

        ' #1/1/1900# marks an unused date argument; any other date adds an equality test on the
        ' value formatted by Utilities.SqlDate.
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        If dtCreationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        If gudCreatedById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".CreatedById = '" & EscapeSqlText(gudCreatedById) & "'"
        End If

        If dtModificationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        If gudModifyById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".ModifyById = '" & EscapeSqlText(gudModifyById) & "'"
        End If

        If gudAccountId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".AccountId = '" & EscapeSqlText(gudAccountId) & "'"
        End If

        ' Country, status and account can also be filtered by name: a subquery collects the ids
        ' whose Name contains the text, and the row's id must be among them.
        If strCountry.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".CountryId in (Select CountryId from tblCountry where Name like '%" & EscapeSqlText(strCountry) & "%')"
        End If

        If strStatus.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & EscapeSqlText(strStatus) & "%')"
        End If

        If strAccount.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & EscapeSqlText(strAccount) & "%')"
        End If

        ' By default rows with the fixed StatusId are left out; passing False includes them. This
        ' condition always comes last among the filters.
        If bWithOutDelete = True Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        ' strWhere starts with a space, so " where" plus strWhere gives valid spacing. For
        ' example, strClientName "O'Neil" with the defaults yields " where  T.ClientName like
        ' '%O''Neil%' and  T.StatusId  <> '…'".
        strSql += IIf(strWhere = "", "", " where") & strWhere
        strSql += " ORDER BY " & strTableName & ".CreationDate  DESC"
        ' Only Tables(0) is read, so any extra result sets produced by a join string are ignored.
        dtDataTable = GetDataSet(strSql).Tables(0)
        Return (dtDataTable)
    End Function
    ''' <summary>
    ''' Applies the same filters as GetClientDataTable, but with a fixed SELECT *, no join or
    ''' currency arguments, an extra employee filter, and the rows returned through Search as an
    ''' ArrayList.
    ''' </summary>
    Public Function GetClients(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudClientId As String = "", Optional ByVal intID As Integer = 0, Optional ByVal strClientName As String = "", Optional ByVal strClientNick As String = "", Optional ByVal strEmailAddress As String = "", Optional ByVal strAddress1 As String = "", Optional ByVal strAddress2 As String = "", Optional ByVal gudCountryId As String = "", Optional ByVal strState As String = "", Optional ByVal strCity As String = "", Optional ByVal strZipcode As String = "", Optional ByVal strTelephone1 As String = "", Optional ByVal strTelephone2 As String = "", Optional ByVal strFax As String = "", Optional ByVal dcDefaultBillingRate As Decimal = 0, Optional ByVal strWebsite As String = "", Optional ByVal strDescription As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strCountry As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strProjectByEmployeeId As String = "") As ArrayList
        ' The full column list is always selected here, because the rows go to Search rather than
        ' into a caller-shaped DataTable.
        Dim strSql As String = " SELECT * FROM " & objBaseRecordObject.GetTableName
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""

        If gudClientId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".ClientId = '" & EscapeSqlText(gudClientId) & "'"
        End If

        If intID > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".ID = " & intID & ""
        End If

        If strClientName.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".ClientName like '%" & EscapeSqlText(strClientName) & "%'"
        End If

        If strClientNick.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".ClientNick like '%" & EscapeSqlText(strClientNick) & "%'"
        End If

        If strEmailAddress.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".EmailAddress like '%" & EscapeSqlText(strEmailAddress) & "%'"
        End If

        If strAddress1.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".Address1 like '%" & EscapeSqlText(strAddress1) & "%'"
        End If

        If strAddress2.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".Address2 like '%" & EscapeSqlText(strAddress2) & "%'"
        End If

        If gudCountryId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".CountryId = '" & EscapeSqlText(gudCountryId) & "'"
        End If

        If strState.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".State like '%" & EscapeSqlText(strState) & "%'"
        End If

        If strCity.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".City like '%" & EscapeSqlText(strCity) & "%'"
        End If

        If strZipcode.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".Zipcode like '%" & EscapeSqlText(strZipcode) & "%'"
        End If

        If strTelephone1.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".Telephone1 like '%" & EscapeSqlText(strTelephone1) & "%'"
        End If

        If strTelephone2.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".Telephone2 like '%" & EscapeSqlText(strTelephone2) & "%'"
        End If

        If strFax.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".Fax like '%" & EscapeSqlText(strFax) & "%'"
        End If

        If dcDefaultBillingRate > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".DefaultBillingRate = " & Utilities.SqlNumber(dcDefaultBillingRate) & ""
        End If

        If strWebsite.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".Website like '%" & EscapeSqlText(strWebsite) & "%'"
        End If

        If strDescription.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".Description like '%" & EscapeSqlText(strDescription) & "%'"
        End If

        If gudStatusId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".StatusId = '" & EscapeSqlText(gudStatusId) & "'"
        End If

        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        If dtCreationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        If gudCreatedById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".CreatedById = '" & EscapeSqlText(gudCreatedById) & "'"
        End If

        If dtModificationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        If gudModifyById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".ModifyById = '" & EscapeSqlText(gudModifyById) & "'"
        End If

        If gudAccountId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".AccountId = '" & EscapeSqlText(gudAccountId) & "'"
        End If

        If strCountry.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".CountryId in (Select CountryId from tblCountry where Name like '%" & EscapeSqlText(strCountry) & "%')"
        End If

        If strStatus.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & EscapeSqlText(strStatus) & "%')"
        End If

        If strAccount.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & EscapeSqlText(strAccount) & "%')"
        End If

        ' Same default exclusion of the fixed StatusId as in GetClientDataTable; here the employee
        ' filter below may still follow it.
        If bWithOutDelete = True Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If


        ' Keeps only clients that own a project without the fixed StatusId that has a
        ' tblProjectTeam row for this employee, also without the fixed StatusId; both levels must
        ' pass for a client to appear.
        If strProjectByEmployeeId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".ClientId in ( Select ClientId from tblProject where  StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'  and ProjectId in ( Select ProjectId From tblProjectTeam  where EmployeeId = '" & EscapeSqlText(strProjectByEmployeeId) & "'  and StatusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439' ))"
        End If

        ' The WHERE clause is assembled exactly as in GetClientDataTable and ordered newest first
        ' by CreationDate.
        strSql += IIf(strWhere = "", "", " where") & strWhere
        strSql += " ORDER BY " & strTableName & ".CreationDate  DESC"

        ' Search runs the finished statement and returns its ArrayList unchanged.
        Return (Search(strSql))
    End Function
    ''' <summary>
    ''' Returns True when at least one row in the account has this ID and lacks the fixed StatusId;
    ''' rows carrying that status do not count, so their IDs read as free.
    ''' </summary>
    Public Function IDCheck(ByVal nID As Integer, ByVal strAccountId As String) As Boolean
        Dim arrList As New ArrayList
        Dim strSql As String
        ' strAccountId.ToString throws if the account id is Nothing, so callers must pass a
        ' string; an empty string matches only rows whose AccountId is empty.
        strSql = " Select * from " & objBaseRecordObject.GetTableName & " where ID = " & nID.ToString & " and statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'  and AccountId = '" & EscapeSqlText(strAccountId.ToString) & "'"
        arrList = Search(strSql)
        ' Only the count of matching rows matters, not their contents.
        If arrList.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Returns the highest ID among the account's rows that lack the fixed StatusId, or 0 when
    ''' there are none. For example, IDs 3 and 7 give 7, and no rows give 0.
    ''' </summary>
    Public Function IDCheck(ByVal strAccountId As String) As Integer
        Dim strSql As String
        ' MAX with no GROUP BY always returns exactly one row, with NULL when nothing matches;
        ' isnull turns that NULL into 0, so the row can always be read.
        strSql = " Select isnull(MAX(ID),0) AS ID  from " & objBaseRecordObject.GetTableName & " where statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'  and AccountId = '" & EscapeSqlText(strAccountId.ToString) & "'"
        ' Rows(0) is always present because of the single aggregate row, and CInt converts the ID
        ' column to an Integer.
        Return CInt(GetDataSet(strSql).Tables(0).Rows(0).Item("ID"))
    End Function
End Class
