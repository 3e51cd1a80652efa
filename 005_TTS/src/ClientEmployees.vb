Imports Encryption
''' <summary>
''' Data-access class for the employee table: every method builds a SQL string against the table
''' named by objBaseRecordObject and runs it through the inherited Search or GetDataSet.
''' </summary>
Public Class ClientEmployees
    Inherits BaseTable
    Public Sub New()
        ' Hands a new ClientEmployee to BaseTable; the methods below read the table and primary
        ' field names through the inherited objBaseRecordObject.
        MyBase.New(New ClientEmployee)
    End Sub

    ''' <summary>
    ''' Returns True when at least one row has this integer ID, the fixed StatusId value and this
    ''' AccountId; all three conditions must match at once.
    ''' </summary>
    Public Function IDCheck(ByVal nID As Integer, ByVal strAccountId As String) As Boolean
        Dim objList As New ArrayList
        Dim strQuery As String
        ' nID is an Integer, so it is concatenated without quotes, while the account id is quoted
        ' and passed through SqlEscape.
        strQuery = " Select * from " & objBaseRecordObject.GetTableName() & " where ID = " & nID.ToString() & " and statusId ='ac0122d5-3eb2-4d37-adc4-ec6210805968'  and AccountId = '" & SqlEscape(strAccountId.ToString()) & "'"
        objList = Search(strQuery)
        ' Only the row count matters; the loaded records are discarded.
        If objList.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Checks whether a login id is in use among rows carrying the fixed StatusId, ignoring the
    ''' account.
    ''' </summary>
    Public Function LoginIdCheck(ByVal strLoginId As String) As Boolean
        Dim objList As New ArrayList
        Dim strQuery As String
        ' The inner select collects primary keys of rows with the login id; the outer select keeps
        ' only those rows whose StatusId equals the fixed value.
        strQuery = " Select * from " & objBaseRecordObject.GetTableName() & " where " & objBaseRecordObject.GetPrimaryFieldName() & " in (Select " & objBaseRecordObject.GetPrimaryFieldName() & " from " & objBaseRecordObject.GetTableName() & " where LoginId = '" & SqlEscape(strLoginId) & " ')and statusId ='ac0122d5-3eb2-4d37-adc4-ec6210805968'"
        objList = Search(strQuery)
        If objList.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Looks up the employee for a login id within one account and returns the first match; it only
    ''' queries and writes nothing.
    ''' </summary>
    Public Function ResetPassword(ByVal strLoginId As String, ByVal strAccountId As String) As ClientEmployee
        Dim objList As New ArrayList
        Dim strQuery As String
        strQuery = " Select * from " & objBaseRecordObject.GetTableName() & " where " & objBaseRecordObject.GetPrimaryFieldName() & " in (Select " & objBaseRecordObject.GetPrimaryFieldName() & " from " & objBaseRecordObject.GetTableName() & " where LoginId = '" & SqlEscape(strLoginId) & " ')and statusId ='ac0122d5-3eb2-4d37-adc4-ec6210805968'  and AccountId = '" & SqlEscape(strAccountId.ToString()) & "'"
        objList = Search(strQuery)
        If objList.Count > 0 Then
            ' Search returns an ArrayList of Objects, so the first element is converted to
            ' ClientEmployee on return.
            Return objList(0)
        End If
        ' With no match the caller gets a new, empty ClientEmployee rather than Nothing, so
        ' callers must test its fields instead of testing for Nothing.
        Return New ClientEmployee
    End Function

    ''' <summary>
    ''' Finds the employee by login id and fixed StatusId, then passes the match to
    ''' AccountExpireConfirm. bAccountValid is changed only inside that call, so it keeps the
    ''' caller's value when no login matches.
    ''' </summary>
    Public Function LoginVerify(ByVal strLoginId As String, ByVal strPassword As String, Optional ByRef bAccountValid As Boolean = False) As ClientEmployee
        Dim objList As New ArrayList
        Dim objClientEmployee As New ClientEmployee
        Dim strQuery As String
        ' The filter uses only LoginId and StatusId; strPassword plays no part in the query.
        strQuery = " Select * from " & objBaseRecordObject.GetTableName() & " where LoginId = '" & SqlEscape(strLoginId) & "' and statusId = 'ac0122d5-3eb2-4d37-adc4-ec6210805968'"
        objList = Search(strQuery)
        If objList.Count > 0 Then
            ' With several matching rows, only the first returned by Search is used.
            objClientEmployee = objList(0)
            ' The result replaces the found record, so an expired or missing account yields a
            ' blank employee instead.
            objClientEmployee = AccountExpireConfirm(objClientEmployee, bAccountValid)
        End If
        Return objClientEmployee
    End Function

    ''' <summary>
    ''' Checks that the employee's account row has the fixed StatusId and an ExpiryDate of now or
    ''' later. If so, the same object is returned. If not, a fresh ClientEmployee with AccountId set
    ''' to Nothing is returned and bAccountValid is set to True.
    ''' </summary>
    Private Function AccountExpireConfirm(ByRef objClientEmployee As ClientEmployee, Optional ByRef bAccountValid As Boolean = False) As ClientEmployee
        Dim objClientEmployeeTemp As New ClientEmployee
        Dim objAccount As New Accounts
        ' GETDATE() is the SQL Server current date and time, so an account whose ExpiryDate is
        ' earlier than the moment of the query is excluded.
        Dim strQuery As String = " Select * from tblAccount where StatusId = 'ac0122d5-3eb2-4d37-adc4-ec6210805968' and ExpiryDate >= GETDATE() and AccountId = '" & objClientEmployee.AccountId.ToString() & "'"
        Dim objAccountList = objAccount.Search(strQuery)
        If objAccountList.Count > 0 Then
            Return objClientEmployee
        End If

        ' The returned object has AccountId cleared, so callers can tell this outcome from a real
        ' employee by checking AccountId.
        objClientEmployeeTemp.AccountId = Nothing
        ' The flag is set to True only on this no-account path; the success path leaves it
        ' unchanged.
        bAccountValid = True
        Return objClientEmployeeTemp
    End Function

    ''' <summary>
    ''' Builds a filtered SELECT and returns the first table of the result set. Every string filter
    ''' applies only when it is non-empty, and every date filter only when it differs from 1 January
    ''' 1900. Callers must pass empty strings rather than Nothing, because each string's Length is
    ''' read.
    ''' </summary>
    Public Function GetClientEmployeeDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudClientEmployeeId As String = "", Optional ByVal gudPrefixId As String = "", Optional ByVal strFirstName As String = "", Optional ByVal strMiddleInitial As String = "", Optional ByVal strLastName As String = "", Optional ByVal gudClientId As String = "", Optional ByVal gudTimesZoneId As String = "", Optional ByVal strLoginId As String = "", Optional ByVal strPassword As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strPrefix As String = "", Optional ByVal strClient As String = "", Optional ByVal strTimesZone As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim dtResult As DataTable
        Dim strQuery As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName()
        Dim strWhereClause As String = ""
        Dim strJoinValue As String
        ' With no field list the query selects every column; otherwise the listed expressions are
        ' joined with commas.
        If strfield Is Nothing Then
            strQuery &= " * FROM " & objBaseRecordObject.GetTableName()
        Else
            Dim strfieldValue As String
            Dim i As Integer = 0
            For Each strfieldValue In strfield
                ' The last field is followed by the FROM clause instead of a comma. For example,
                ' strfield {"FirstName", "LastName"} gives " SELECT FirstName, LastName FROM "
                ' plus the table name.
                If i = strfield.Count - 1 Then
                    strQuery &= strfieldValue & " FROM " & objBaseRecordObject.GetTableName()
                Else
                    strQuery &= strfieldValue & ", "
                End If
                i += 1
            Next
        End If
        ' Join strings are appended as given, after FROM and before WHERE. Each filter below is
        ' prefixed with the table name, so columns stay unambiguous when joined tables share
        ' names.
        If strJoin IsNot Nothing Then
            For Each strJoinValue In strJoin
                strQuery = strQuery & " " & strJoinValue
            Next
        End If
        If gudClientEmployeeId.Length > 0 Then
            ' The first condition gets no connector and every later one is preceded by " and ", so
            ' the pieces join into a single AND chain.
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".ClientEmployeeId = '" & SqlEscape(gudClientEmployeeId) & "'"
        End If
        If gudPrefixId.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".PrefixId = '" & SqlEscape(gudPrefixId) & "'"
        End If
        If strFirstName.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            ' Name, login and password filters use LIKE with % on both sides, so they match
            ' substrings. SqlEscape doubles quotes only, so a % or _ typed by the caller also acts
            ' as a wildcard.
            strWhereClause += " " & strTableName & ".FirstName like '%" & SqlEscape(strFirstName) & "%'"
        End If
        If strMiddleInitial.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".MiddleInitial like '%" & SqlEscape(strMiddleInitial) & "%'"
        End If
        If strLastName.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".LastName like '%" & SqlEscape(strLastName) & "%'"
        End If
        If gudClientId.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".ClientId = '" & SqlEscape(gudClientId) & "'"
        End If
        If gudTimesZoneId.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".TimesZoneId = '" & SqlEscape(gudTimesZoneId) & "'"
        End If
        If strLoginId.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".LoginId like '%" & SqlEscape(strLoginId) & "%'"
        End If
        If strPassword.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".Password like '%" & SqlEscape(strPassword) & "%'"
        End If
        If gudStatusId.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".StatusId = '" & SqlEscape(gudStatusId) & "'"
        End If
        ' 1 January 1900 is the default meaning "no filter", so that exact date can never be
        ' searched for. Dates are compared with =, so a stored time part must match too.
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".CreatedById = '" & SqlEscape(gudCreatedById) & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".ModifyById = '" & SqlEscape(gudModifyById) & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".AccountId = '" & SqlEscape(gudAccountId) & "'"
        End If
        ' Name filters on related tables are turned into IN subqueries on the foreign key. For
        ' example, strClient "Acme" keeps rows whose ClientId is among tblClient rows with a Name
        ' containing "Acme".
        If strPrefix.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".PrefixId in (Select PrefixId from tblPrefix where Name like '%" & SqlEscape(strPrefix) & "%')"
        End If
        If strClient.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".ClientId in (Select ClientId from tblClient where Name like '%" & SqlEscape(strClient) & "%')"
        End If
        If strTimesZone.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".TimesZoneId in (Select TimesZoneId from tblTimesZone where Name like '%" & SqlEscape(strTimesZone) & "%')"
        End If
        If strStatus.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & SqlEscape(strStatus) & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & SqlEscape(strAccount) & "%')"
        End If
        ' On by default, this excludes rows whose StatusId equals a second fixed value; pass False
        ' to include them.
        If bWithOutDelete = True Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        ' " where" has no trailing space because every condition already starts with one. For
        ' example, strFirstName "Ann" with the default bWithOutDelete gives " where tbl.FirstName
        ' like '%Ann%' and  tbl.StatusId  <> '...'".
        strQuery = strQuery + IIf(strWhereClause = "", "", " where") + strWhereClause
        ' Newest rows by CreationDate come first.
        strQuery += " ORDER BY " & strTableName & ".CreationDate  DESC"
        ' Only the first table of the returned DataSet is used.
        dtResult = GetDataSet(strQuery).Tables(0)
        Return dtResult
    End Function

    ''' <summary>
    ''' Applies the same filters as GetClientEmployeeDataTable, without field selection or joins,
    ''' and returns records from Search rather than a DataTable. A change to one filter list usually
    ''' has to be mirrored in the other.
    ''' </summary>
    Public Function GetClientEmployees(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudClientEmployeeId As String = "", Optional ByVal gudPrefixId As String = "", Optional ByVal strFirstName As String = "", Optional ByVal strMiddleInitial As String = "", Optional ByVal strLastName As String = "", Optional ByVal gudClientId As String = "", Optional ByVal gudTimesZoneId As String = "", Optional ByVal strLoginId As String = "", Optional ByVal strPassword As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strPrefix As String = "", Optional ByVal strClient As String = "", Optional ByVal strTimesZone As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "") As ArrayList
        Dim arrResults As ArrayList
        ' Always selects every column of the single table, since no join or field list can be
        ' passed here.
        Dim strQuery As String = " SELECT * FROM " & objBaseRecordObject.GetTableName()
        Dim strTableName As String = objBaseRecordObject.GetTableName()
        Dim strWhereClause As String = ""
        If gudClientEmployeeId.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".ClientEmployeeId = '" & SqlEscape(gudClientEmployeeId) & "'"
        End If
        If gudPrefixId.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".PrefixId = '" & SqlEscape(gudPrefixId) & "'"
        End If
        If strFirstName.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".FirstName like '%" & SqlEscape(strFirstName) & "%'"
        End If
        If strMiddleInitial.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".MiddleInitial like '%" & SqlEscape(strMiddleInitial) & "%'"
        End If
        If strLastName.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".LastName like '%" & SqlEscape(strLastName) & "%'"
        End If
        If gudClientId.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".ClientId = '" & SqlEscape(gudClientId) & "'"
        End If
        If gudTimesZoneId.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".TimesZoneId = '" & SqlEscape(gudTimesZoneId) & "'"
        End If
        If strLoginId.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".LoginId like '%" & SqlEscape(strLoginId) & "%'"
        End If
        If strPassword.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".Password like '%" & SqlEscape(strPassword) & "%'"
        End If
        If gudStatusId.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".StatusId = '" & SqlEscape(gudStatusId) & "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".CreatedById = '" & SqlEscape(gudCreatedById) & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".ModifyById = '" & SqlEscape(gudModifyById) & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".AccountId = '" & SqlEscape(gudAccountId) & "'"
        End If
        If strPrefix.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".PrefixId in (Select PrefixId from tblPrefix where Name like '%" & SqlEscape(strPrefix) & "%')"
        End If
        If strClient.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".ClientId in (Select ClientId from tblClient where Name like '%" & SqlEscape(strClient) & "%')"
        End If
        If strTimesZone.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".TimesZoneId in (Select TimesZoneId from tblTimesZone where Name like '%" & SqlEscape(strTimesZone) & "%')"
        End If
        If strStatus.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & SqlEscape(strStatus) & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & SqlEscape(strAccount) & "%')"
        End If
        ' As in the DataTable variant, the default True excludes the second fixed StatusId.
        If bWithOutDelete = True Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        strQuery = strQuery + IIf(strWhereClause = "", "", " where") + strWhereClause
        strQuery += " ORDER BY " & strTableName & ".CreationDate  DESC"
        ' Search returns the rows as an ArrayList of records, here in descending CreationDate
        ' order.
        arrResults = Search(strQuery)
        Return arrResults
    End Function

    ''' <summary>
    ''' Makes a value safe to place inside single quotes in the SQL text by doubling each quote, so
    ''' "O'Neil" becomes "O''Neil".
    ''' </summary>
    Private Shared Function SqlEscape(ByVal strValue As String) As String
        ' Nothing is returned unchanged; when concatenated with &, it then adds an empty string to
        ' the query.
        If strValue Is Nothing Then
            Return strValue
        End If
        Return strValue.Replace("'", "''")
    End Function
End Class
