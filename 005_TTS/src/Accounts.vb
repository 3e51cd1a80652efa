Partial Public Class Accounts
    Inherits BaseTable

    Private gudEmployeeTypeId As Guid
    Private gudBillingTypeId As Guid
    Private gudDepartmentId As Guid
    Private gudTimeOffPolicyId As Guid
    Private gudHolidayTypeId As Guid
    Private gudLocationId As Guid
    Private gudApprovalId As Guid
    Private gudWorkingDayTypeId As Guid
    Private gudWorkingTypeId As Guid
    Private gudEmployeeId As Guid
    Private gudTaxZoneId As Guid

    Private objEncryptionPassword As New Encryption.RijndaelEnhancedEncryptionForPassword

    Public Sub New()
        ' BaseTable receives a new Account record object; the queries below take their table name
        ' from objBaseRecordObject.GetTableName and run through the inherited Search and
        ' GetDataSet.
        MyBase.New(New Account)
    End Sub

    ''' <summary>
    ''' Returns True only when a row with the given LoginId and the fixed StatusId is found and its
    ''' decrypted password equals the supplied one; every other path keeps the False assigned at the
    ''' start.
    ''' </summary>
    Public Function WebServiceVerify(ByVal objAuthentication As Authentication) As Boolean
        Dim arrResult As New ArrayList
        Dim objEncrypt As Encryption.RijndaelEnhancedEncryptionForPassword
        Dim objAccount As New Account
        objEncrypt = New Encryption.RijndaelEnhancedEncryptionForPassword
        WebServiceVerify = False
        Dim strQuery As String
        ' The lookup runs only when the AccountId text equals the all-zero Guid string; any other
        ' AccountId returns False without a query.
        If objAuthentication.AccountId.ToString = "00000000-0000-0000-0000-000000000000" Then
            ' Single quotes in the username are doubled so the value stays inside the SQL literal,
            ' e.g. O'Neil becomes O''Neil; only rows whose StatusId equals the fixed value can
            ' match.
            strQuery = " Select * from " & objBaseRecordObject.GetTableName & " where LoginId = '" & Replace(objAuthentication.Username, "'", "''") & "' and statusId = 'ac0122d5-3eb2-4d37-adc4-ec6210805968'"
            arrResult = Me.Search(strQuery)
            If arrResult.Count > 0 Then
                ' Only the first row returned is checked; any further rows with the same LoginId
                ' are ignored.
                objAccount = arrResult(0)
                ' The stored value is decrypted with the same encryption class and compared with
                ' the plain supplied password using VB string equality.
                If objAuthentication.Password = objEncrypt.PerformDecryption(objAccount.Password) Then
                    WebServiceVerify = True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Builds a SELECT on the account table, with an optional column list and join clauses, then
    ''' ANDs one condition for each filter argument that differs from its default (empty string,
    ''' zero or the default date), and returns the first table of GetDataSet.
    ''' </summary>
    Public Function GetAccountDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudAccountId As String = "", _
                                        Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, _
                                        Optional ByVal strLoginId As String = "", Optional ByVal gudAccountTypeId As String = "", _
                                        Optional ByVal dtStartDate As Date = #1/1/1900#, Optional ByVal dtExpiryDate As Date = #1/1/1900#, _
                                        Optional ByVal intNumberOfUser As Integer = 0, Optional ByVal gudPaymentCode As String = "", _
                                        Optional ByVal gudOrganization As String = "", Optional ByVal strPassword As String = "", _
                                        Optional ByVal strInitialKey As String = "", Optional ByVal gudPackageId As String = "", _
                                        Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal strStatus As String = "", _
                                        Optional ByVal strAccountType As String = "", Optional ByVal strPaymentCo As String = "", _
                                        Optional ByVal strOrganizati As String = "", Optional ByVal strPackage As String = "", _
                                        Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim strSQL As String = " SELECT "
        Dim tablename As String = objBaseRecordObject.GetTableName
        Dim strAnd As String = ""
        Dim i As Integer
        ' With no column list, every column is selected.
        If strfield Is Nothing Then
            strSQL = strSQL & " * FROM " & objBaseRecordObject.GetTableName
        Else
            i = 0
            For Each item In strfield
                ' FROM follows the last column instead of a comma, e.g. {"LoginId","StartDate"}
                ' gives " SELECT LoginId, StartDate FROM " plus the table name; a non-null empty
                ' array adds neither columns nor FROM.
                If i = strfield.Count - 1 Then
                    strSQL = strSQL & item & " FROM " & objBaseRecordObject.GetTableName
                Else
                    strSQL = strSQL & item & ", "
                End If
                i += 1
            Next
        End If
        ' Each join string is appended verbatim, after a space, between the FROM clause and any
        ' WHERE clause.
        If strJoin Is Nothing = False Then
            For Each Sitem In strJoin
                strSQL = strSQL & " " & Sitem
            Next
        End If

        ' Each condition is qualified with the table name, and " and " is put in front once strAnd
        ' already holds a condition; setting both gudAccountId and gudStatusId yields "
        ' tbl.AccountId = '...' and  tbl.StatusId = '...'".
        If gudAccountId.Length > 0 Then
            strAnd += IIf(strAnd = "", "", " and ") & " " & tablename & ".AccountId = '" & Replace(gudAccountId, "'", "''") & "'"
        End If
        If gudStatusId.Length > 0 Then
            strAnd += IIf(strAnd = "", "", " and ") & " " & tablename & ".StatusId = '" & Replace(gudStatusId, "'", "''") & "'"
        End If
        ' Date filters are skipped while they hold the default date; otherwise Utilities.SqlDate
        ' formats the value for an exact-match comparison.
        If dtStatusChangeDate <> #1/1/1900# Then
            strAnd += IIf(strAnd = "", "", " and ") & " " & tablename & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If strLoginId.Length > 0 Then
            ' LoginId, Password and InitialKey match by substring through LIKE with % on both
            ' sides, so % or _ in the input also act as wildcards.
            strAnd += IIf(strAnd = "", "", " and ") & " " & tablename & ".LoginId like '%" & Replace(strLoginId, "'", "''") & "%'"
        End If
        If gudAccountTypeId.Length > 0 Then
            strAnd += IIf(strAnd = "", "", " and ") & " " & tablename & ".AccountTypeId = '" & Replace(gudAccountTypeId, "'", "''") & "'"
        End If
        If dtStartDate <> #1/1/1900# Then
            strAnd += IIf(strAnd = "", "", " and ") & " " & tablename & ".StartDate = '" & Utilities.SqlDate(dtStartDate) & "'"
        End If
        If dtExpiryDate <> #1/1/1900# Then
            strAnd += IIf(strAnd = "", "", " and ") & " " & tablename & ".ExpiryDate = '" & Utilities.SqlDate(dtExpiryDate) & "'"
        End If
        ' A zero or negative count adds no filter; a positive count is inserted unquoted as a
        ' number.
        If intNumberOfUser > 0 Then
            strAnd += IIf(strAnd = "", "", " and ") & " " & tablename & ".NumberOfUser = " & intNumberOfUser & ""
        End If
        If gudPaymentCode.Length > 0 Then
            strAnd += IIf(strAnd = "", "", " and ") & " " & tablename & ".PaymentCode = '" & Replace(gudPaymentCode, "'", "''") & "'"
        End If
        If gudOrganization.Length > 0 Then
            strAnd += IIf(strAnd = "", "", " and ") & " " & tablename & ".Organization = '" & Replace(gudOrganization, "'", "''") & "'"
        End If
        If strPassword.Length > 0 Then
            strAnd += IIf(strAnd = "", "", " and ") & " " & tablename & ".Password like '%" & Replace(strPassword, "'", "''") & "%'"
        End If
        If strInitialKey.Length > 0 Then
            strAnd += IIf(strAnd = "", "", " and ") & " " & tablename & ".InitialKey like '%" & Replace(strInitialKey, "'", "''") & "%'"
        End If
        If gudPackageId.Length > 0 Then
            strAnd += IIf(strAnd = "", "", " and ") & " " & tablename & ".PackageId = '" & Replace(gudPackageId, "'", "''") & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strAnd += IIf(strAnd = "", "", " and ") & " " & tablename & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If strStatus.Length > 0 Then
            ' Name filters search a lookup table for a name substring and keep rows whose id
            ' appears in that subquery's result.
            strAnd += IIf(strAnd = "", "", " and ") & " " & tablename & ".StatusId in (Select StatusId from tblStatus where Name like '%" & Replace(strStatus, "'", "''") & "%')"
        End If
        If strAccountType.Length > 0 Then
            strAnd += IIf(strAnd = "", "", " and ") & " " & tablename & ".AccountTypeId in (Select AccountTypeId from tblAccountType where Name like '%" & Replace(strAccountType, "'", "''") & "%')"
        End If
        If strPaymentCo.Length > 0 Then
            strAnd += IIf(strAnd = "", "", " and ") & " " & tablename & ".PaymentCode in (Select PaymentCoId from tblPaymentCo where Name like '%" & Replace(strPaymentCo, "'", "''") & "%')"
        End If
        If strOrganizati.Length > 0 Then
            strAnd += IIf(strAnd = "", "", " and ") & " " & tablename & ".OrganizatiId in (Select OrganizatiId from tblOrganizati where Name like '%" & Replace(strOrganizati, "'", "''") & "%')"
        End If
        If strPackage.Length > 0 Then
            strAnd += IIf(strAnd = "", "", " and ") & " " & tablename & ".PackageId in (Select PackageId from tblPackage where Name like '%" & Replace(strPackage, "'", "''") & "%')"
        End If
        ' With the default True, rows whose StatusId equals the fixed value are excluded even when
        ' no other filter is set, so in that case the WHERE clause is never empty.
        If bWithOutDelete = True Then
            strAnd += IIf(strAnd = "", "", " and ")
            strAnd += " " & tablename & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        ' WHERE is added only when at least one condition was built; because each condition starts
        ' with a space, " where" joins cleanly to it.
        strSQL += IIf(strAnd = "", "", " where") & strAnd
        ' Only the first table of the returned DataSet is used.
        GetAccountDataTable = GetDataSet(strSQL).Tables(0)

    End Function
End Class
