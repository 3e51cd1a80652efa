''' <summary>
''' Employee data access built on BaseTable. It composes SQL text by concatenation, runs it through
''' the inherited Search, GetDataSet and ExecuteSQL helpers, and returns Employee objects,
''' ArrayLists, DataTables or Booleans. String parameters that end up inside quoted SQL literals
''' pass through SqlQuote first, while integers, column lists, join text and the inherited table and
''' key names go in as they are. Two fixed status values recur: the one the existing comments call
''' active, used by the login and uniqueness checks, and the one DeleteEmployeeAndChildRecord
''' writes, which GetEmployees and GetEmployeeDataTable exclude by default and both IDCheck
''' overloads always exclude. LoginVerify leans on the private AccountExpireConfirm, and
''' NumberOFEmployeeCreatationAllow leans on GetEmployees and the Accounts table class.
''' </summary>
Public Class Employees
    Inherits BaseTable

    Sub New()
        ' Gives BaseTable a new Employee. The queries below take their table name and primary key
        ' column from the inherited objBaseRecordObject rather than hard-coding them, except
        ' GetEmployee, which names dbo.tblEmployee directly.
        MyBase.New(New Employee)
    End Sub

    'Doubles single quotes so a value can be placed inside a quoted SQL literal
    Private Shared Function SqlQuote(ByVal strValue As String) As String
        ' A Nothing argument comes back as Nothing. Because & treats Nothing as an empty string,
        ' such a value ends up as '' inside the query rather than raising an error here.
        If strValue Is Nothing Then
            Return strValue
        End If
        ' Example: the text it's becomes it''s, which SQL Server reads back as it's inside a
        ' quoted literal, so the quote cannot end the literal early.
        Return strValue.Replace("'", "''")
    End Function

    'code start (LoginIdcheck function)
    '*********************************************************
    ' Functionality: To check if login ID is already used
    ' Parameters: login ID
    ' Returns: bool
    ' Date Created: September 18, 2005
    '*********************************************************
    Public Function LoginIdCheck(ByVal strLoginId As String) As Boolean
        Dim arList As New ArrayList
        Dim strSQL As String

        ' Returns True when at least one row carries this login ID with the active status. The
        ' inner select picks the key values of rows with that LoginId, and the outer query keeps
        ' only those whose statusId is active, so an inactive row with the same login is not
        ' counted. Unlike EmployeeNumberCheck and ResetPassword, no AccountId condition is added,
        ' so the check spans every account.
        strSQL = _
         " Select * from " & objBaseRecordObject.GetTableName() & " where " & _
         objBaseRecordObject.GetPrimaryFieldName() & " in (Select " & _
         objBaseRecordObject.GetPrimaryFieldName() & " from " & _
         objBaseRecordObject.GetTableName() & " where LoginId = '" & _
         SqlQuote(strLoginId) & " ')and statusId =  'ac0122d5-3eb2-4d37-adc4-ec6210805968'"
        'ac0122d5-3eb2-4d37-adc4-ec6210805968 for  active

        arList = Search(strSQL)

        ' Any count above zero gives True, including when duplicates exist. An empty result falls
        ' through to False.
        If arList.Count > 0 Then
            Return True
        End If

        Return False
    End Function
    'code end

    'added for delete employee and childtable employee reference
    Public Function DeleteEmployeeAndChildRecord(ByVal strEmployeeId As String, ByVal strAccountId As String) As Boolean
        ' Rewrites the statusId of an employee and of its rows in thirteen related tables to one
        ' fixed value; nothing is removed. Every statement filters on both AccountId and
        ' EmployeeId, so rows that share the employee id under another account are left alone.
        Dim strSql As String
        ' The status written here is the value that GetEmployees and GetEmployeeDataTable drop
        ' when bWithOutDelete is True, and that both IDCheck overloads always skip. After this
        ' call the employee disappears from those results and its ID number becomes free again for
        ' IDCheck. Each piece ends in spaces rather than a semicolon, so the statements simply run
        ' one after another in a single text.
        strSql = "UPDATE tblAccountExpense SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & SqlQuote(strAccountId) & "' and EmployeeId = '" & SqlQuote(strEmployeeId) & "'   "
        strSql = strSql & "UPDATE tblAccountInitial SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & SqlQuote(strAccountId) & "' and EmployeeId = '" & SqlQuote(strEmployeeId) & "'   "
        strSql = strSql & "UPDATE tblEmployee SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & SqlQuote(strAccountId) & "' and EmployeeId = '" & SqlQuote(strEmployeeId) & "'   "
        strSql = strSql & "UPDATE tblEmployeeAttendance SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & SqlQuote(strAccountId) & "' and EmployeeId = '" & SqlQuote(strEmployeeId) & "'   "
        strSql = strSql & "UPDATE tblEmployeeBillingRateHistory SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & SqlQuote(strAccountId) & "' and EmployeeId = '" & SqlQuote(strEmployeeId) & "'   "
        strSql = strSql & "UPDATE tblEmployeeTimeOff SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & SqlQuote(strAccountId) & "' and EmployeeId = '" & SqlQuote(strEmployeeId) & "'   "
        strSql = strSql & "UPDATE tblEmployeeTimeOffStatus SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & SqlQuote(strAccountId) & "' and EmployeeId = '" & SqlQuote(strEmployeeId) & "'   "
        strSql = strSql & "UPDATE tblInvoiceTimesheet SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & SqlQuote(strAccountId) & "' and EmployeeId = '" & SqlQuote(strEmployeeId) & "'   "
        strSql = strSql & "UPDATE tblProjectEmployeeBillingRateHistory SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & SqlQuote(strAccountId) & "' and EmployeeId = '" & SqlQuote(strEmployeeId) & "'   "
        strSql = strSql & "UPDATE tblProjectEmployeeRateDetail SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & SqlQuote(strAccountId) & "' and EmployeeId = '" & SqlQuote(strEmployeeId) & "'   "
        strSql = strSql & "UPDATE tblProjectRoleEmployee SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & SqlQuote(strAccountId) & "' and EmployeeId = '" & SqlQuote(strEmployeeId) & "'   "
        strSql = strSql & "UPDATE tblProjectTeam SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & SqlQuote(strAccountId) & "' and EmployeeId = '" & SqlQuote(strEmployeeId) & "'   "
        strSql = strSql & "UPDATE tblTaskTeam SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & SqlQuote(strAccountId) & "' and EmployeeId = '" & SqlQuote(strEmployeeId) & "'   "
        strSql = strSql & "UPDATE tblTimesheet SET statusId =  '30c0ecbb-ef4c-405f-96c1-e18f5be92439' where  AccountId ='" & SqlQuote(strAccountId) & "' and EmployeeId = '" & SqlQuote(strEmployeeId) & "'   "
        ' All fourteen UPDATE statements reach ExecuteSQL as one string in one call, and its
        ' Boolean is returned unchanged. A table with no rows for this employee just has its
        ' UPDATE affect nothing, which is not an error in SQL.
        Return ExecuteSQL(strSql)
    End Function

    '*********************************************************
    ' Functionality: To check if Employee Number is already used
    ' Parameters: Employee Number, AccountId
    ' Returns: bool
    ' Date Created: dec 26, 2010
    '*********************************************************
    Public Function EmployeeNumberCheck(ByVal strEmployeeNumber As String, ByVal strAccountId As String) As Boolean
        Dim arList As New ArrayList
        Dim strSQL As String

        ' Same nested shape as LoginIdCheck, but it compares the ID column with strEmployeeNumber
        ' written as a quoted string, and also requires the given AccountId. Numbers are therefore
        ' only compared within one account. The active status and AccountId conditions sit on the
        ' outer query, so an inactive row holding the number does not make the result True.
        strSQL = _
         " Select * from " & objBaseRecordObject.GetTableName() & " where " & _
         objBaseRecordObject.GetPrimaryFieldName() & " in (Select " & _
         objBaseRecordObject.GetPrimaryFieldName() & " from " & _
         objBaseRecordObject.GetTableName() & " where ID = '" & _
         SqlQuote(strEmployeeNumber) & " ')and statusId ='ac0122d5-3eb2-4d37-adc4-ec6210805968'  and AccountId = '" & SqlQuote(strAccountId) & "'"
        'ac0122d5-3eb2-4d37-adc4-ec6210805968 for  active

        arList = Search(strSQL)

        If arList.Count > 0 Then
            Return True
        End If

        Return False
    End Function

    '*********************************************************
    ' Functionality: To check the number of employees in a compay against the number allocated to the company
    ' Parameters: AccountId
    ' Returns: bool
    ' Date Created: Jan 3, 2011
    '*********************************************************
    Public Function NumberOFEmployeeCreatationAllow(ByVal strAccountId As String) As Boolean
        Dim boolReturnValue As Boolean = False
        Dim arList As New ArrayList
        Dim objAccount As New Account
        Dim objAccountdetail As New Accounts
        ' Counts the account's employees by calling GetEmployees positionally. The eleventh
        ' argument puts the active status into gudStatusId, and the nineteenth puts strAccountId
        ' into gudAccountId. The leading True keeps bWithOutDelete on, a condition the equality on
        ' the active status already implies. Adding, removing or reordering parameters of
        ' GetEmployees would shift these positional values onto other filters.
        arList = GetEmployees(True, "", "", "", "", _
                    "", "", "", "", "", "ac0122d5-3eb2-4d37-adc4-ec6210805968", #1/1/1900#, "", "", "", "", "", "", _
                    strAccountId)
        ' Loads the account row through the Accounts table class. Its NumberOfUser value acts as
        ' the cap on active employees.
        objAccount = CType(objAccountdetail.GetById(strAccountId), Account)
        ' Strictly greater: with NumberOfUser 5, four active employees give True and five give
        ' False. The result therefore says whether one more employee still fits under the cap.
        If objAccount.NumberOfUser > arList.Count Then
            boolReturnValue = True
        Else
            boolReturnValue = False
        End If
        Return boolReturnValue
    End Function

    ''' <summary>
    ''' Looks up the active employee with this login ID inside the given account and returns it; the
    ''' method only reads and writes nothing back. With no match it returns a new Employee rather
    ''' than Nothing, so callers must inspect the returned fields instead of testing for Nothing.
    ''' </summary>
    Public Function ResetPassword(ByVal strLoginId As String, ByVal strAccountId As String) As Employee

        Dim arList As New ArrayList
        Dim strSQL As String

        strSQL = _
         " Select * from " & objBaseRecordObject.GetTableName() & " where " & _
         objBaseRecordObject.GetPrimaryFieldName() & " in (Select " & _
         objBaseRecordObject.GetPrimaryFieldName() & " from " & _
         objBaseRecordObject.GetTableName() & " where LoginId = '" & _
         SqlQuote(strLoginId) & " ')and statusId ='ac0122d5-3eb2-4d37-adc4-ec6210805968'  and AccountId = '" & SqlQuote(strAccountId) & "'"
        'ac0122d5-3eb2-4d37-adc4-ec6210805968 for  active

        arList = Search(strSQL)
        ' When several rows match, the query has no ORDER BY, so which one comes first is not
        ' fixed.
        If arList.Count > 0 Then
            Return DirectCast(arList(0), Employee)
        End If
        Return New Employee
    End Function
    '*********************************************************
    ' Functionality: To find the active employee for a login ID and check the account expiry.
    ' Parameters: Login Id, Password
    ' Returns: Employee object of the login, else an empty Employee object
    ' Creation Date: Sept 17, 2005
    '*********************************************************
    Public Function LoginVerify(ByVal strLoginId As String, ByVal strPassword As String, Optional ByVal bActivation As Boolean = False, Optional ByRef bAccountValid As Boolean = False) As Employee
        Dim arList As New ArrayList
        Dim strSQL As String
        Dim objEmployee As New Employee
        ' Only the login ID and the active status are matched in SQL, with no account condition,
        ' and the first row Search returns is taken.
        strSQL = " Select * from " & objBaseRecordObject.GetTableName() & " where LoginId = '" & SqlQuote(strLoginId) & "' and statusId = 'ac0122d5-3eb2-4d37-adc4-ec6210805968'"
        arList = Search(strSQL)
        If arList.Count > 0 Then
            ' The cast relies on Search producing Employee items for this table class, as the
            ' other methods here also assume.
            objEmployee = CType(arList(0), Employee)
            ' With bActivation False (the default), the employee goes through AccountExpireConfirm
            ' and bAccountValid is set True to report that the check ran. Whether the check passed
            ' shows only in the returned object, which is swapped for a blank Employee with
            ' AccountId set to Nothing when the account is not active or has expired. With
            ' bActivation True, the row is returned unchecked and bAccountValid keeps the caller's
            ' value.
            If Not bActivation Then
                objEmployee = AccountExpireConfirm(objEmployee)
                bAccountValid = True
            End If
        End If
        ' With no matching row, the blank Employee created above is returned and bAccountValid is
        ' not touched.
        Return objEmployee
    End Function
    ''' <summary>
    ''' Login Verify function can be used to login user , However its should verify the account is Active or not
    ''' This function will be used to show the valid password of Employee on forgot password and dependency check to see 
    ''' Employee is having Active Account or not
    ''' </summary>
    Public Function LoginVerifyDisableAccount(ByVal strLoginId As String, ByVal strPassword As String, Optional ByVal bActivation As Boolean = False) As Employee
        Dim arList As New ArrayList
        Dim strSQL As String
        ' objEmployee starts as a blank Employee, so the method returns an object even when
        ' nothing matches.
        Dim objEmployee As New Employee
        Dim objListEmployee As Employee
        ' Matches only active rows with this login ID, again with no account condition. Unlike
        ' LoginVerify, no account expiry check follows, so an employee of an expired account can
        ' still be returned here.
        strSQL = " Select * from " & objBaseRecordObject.GetTableName() & " where LoginId = '" & SqlQuote(strLoginId) & "'  and statusId = 'ac0122d5-3eb2-4d37-adc4-ec6210805968'"          'ac0122d5-3eb2-4d37-adc4-ec6210805968 for active

        arList = Search(strSQL)

        If arList.Count > 0 Then
            ' The stored Password of every matching row is decrypted with
            ' RijndaelEnhancedEncryptionForPassword and compared with strPassword. If several rows
            ' match, the last one in the list wins. If none match, the blank Employee from above
            ' is returned.
            For Each objListEmployee In arList
                If strPassword = New Encryption.RijndaelEnhancedEncryptionForPassword().PerformDecryption(objListEmployee.Password) Then
                    objEmployee = objListEmployee
                End If
            Next
        End If
        Return objEmployee
    End Function
    ''To check employee account expiry date 
    Private Function AccountExpireConfirm(ByRef objEmployee As Employee) As Employee
        Dim objEmployeeAcc As New Employee
        Dim objAccount As New Accounts
        ' The account passes when tblAccount holds a row with this AccountId, the active status
        ' and an ExpiryDate not earlier than the database server's current time. Because the test
        ' is >=, an ExpiryDate equal to the moment of the query still passes.
        Dim strSQL As String = " Select * from tblAccount where StatusId = 'ac0122d5-3eb2-4d37-adc4-ec6210805968' and ExpiryDate >= GETDATE() and AccountId = '" & objEmployee.AccountId.ToString() & "'"          'ac0122d5-3eb2-4d37-adc4-ec6210805968 for active

        Dim arlAccounts As ArrayList = objAccount.Search(strSQL)
        ' objEmployee is ByRef but never reassigned, so the caller's variable keeps the original
        ' employee. Only the return value signals the outcome: either the same object, or a new
        ' Employee whose AccountId was set to Nothing.
        If arlAccounts.Count > 0 Then
            Return objEmployee
        Else
            objEmployeeAcc.AccountId = Nothing
            Return objEmployeeAcc
        End If
    End Function
    ''' <summary>
    ''' Builds one filtered SELECT over the employee table and returns the first table of the
    ''' resulting DataSet. Each optional argument left at its default adds no condition, and every
    ''' other argument adds a condition joined with and. Unlike GetEmployees, the caller can name
    ''' the columns through strfield and append raw clauses through strJoin, and there is no
    ''' gudProjectEmployee filter. String arguments must not be Nothing, because each one is tested
    ''' with .Length.
    ''' </summary>
    Public Function GetEmployeeDataTable(Optional ByVal bWithOutDelete As Boolean = True, _
                    Optional ByVal gudEmployeeId As String = "", _
                    Optional ByVal strFirstName As String = "", _
                    Optional ByVal strMiddleInitial As String = "", _
                    Optional ByVal strLastName As String = "", _
                    Optional ByVal strAddress1 As String = "", _
                    Optional ByVal strAddress2 As String = "", _
                    Optional ByVal strCity As String = "", _
                    Optional ByVal strState As String = "", _
                    Optional ByVal strEmailAddress As String = "", _
                    Optional ByVal gudStatusId As String = "", _
                    Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900#, _
                    Optional ByVal strLoginId As String = "", _
                    Optional ByVal strPassword As String = "", _
                    Optional ByVal gudEmployeeTypeId As String = "", _
                    Optional ByVal strZip As String = "", _
                    Optional ByVal strHomePhone As String = "", _
                    Optional ByVal strCellPhone As String = "", _
                    Optional ByVal gudAccountId As String = "", _
                    Optional ByVal intID As Integer = 0, _
                    Optional ByVal gudCountryId As String = "", _
                    Optional ByVal strWorkPhoneNo As String = "", _
                    Optional ByVal gudTimezoneId As String = "", _
                    Optional ByVal strJobTitle As String = "", _
                    Optional ByVal gudDepartmentId As String = "", _
                    Optional ByVal gudEmployeeManagerId As String = "", _
                    Optional ByVal gudLocationId As String = "", _
                    Optional ByVal gudEmployeeStatusId As String = "", _
                    Optional ByVal gudEmployeeTimeOffPolicyId As String = "", _
                    Optional ByVal gudTimeOffApprovalTypeId As String = "", _
                    Optional ByVal gudHolidayTypeId As String = "", _
                    Optional ByVal dtHiredDate As DateTime = #1/1/1900#, _
                    Optional ByVal dtTerminationDate As DateTime = #1/1/1900#, _
                    Optional ByVal bForecPasswordChnage As Boolean = False, _
                    Optional ByVal gudWorkTypeId As String = "", _
                    Optional ByVal gudBillingTypeId As String = "", _
                    Optional ByVal gudEmployeeRateCurrencyId As String = "", _
                    Optional ByVal dcEmployeeRate As Decimal = Nothing, _
                    Optional ByVal gudBillingRateCurrencyId As String = "", _
                    Optional ByVal dcBillingRate As Decimal = Nothing, _
                    Optional ByVal dtBillingRateStartDate As DateTime = #1/1/1900#, _
                    Optional ByVal dtBillingRateEndDate As DateTime = #1/1/1900#, _
                    Optional ByVal strAccessAllowedFromIP As String = "", _
                    Optional ByVal bShowPic As Boolean = False, _
                    Optional ByVal strColor As String = "", _
                    Optional ByVal strLayout As String = "", _
                    Optional ByVal strLayoutTop As String = "", _
                    Optional ByVal dtCreationDate As DateTime = #1/1/1900#, _
                    Optional ByVal gudCreatedById As String = "", _
                    Optional ByVal dtModificationDate As DateTime = #1/1/1900#, _
                    Optional ByVal gudModifyById As String = "", _
                    Optional ByVal strStatus As String = "", _
                    Optional ByVal strEmployeeType As String = "", _
                    Optional ByVal strAccount As String = "", _
                    Optional ByVal strCountry As String = "", _
                    Optional ByVal strTimezone As String = "", _
                    Optional ByVal strDepartment As String = "", _
                    Optional ByVal strEmployeeManager As String = "", _
                    Optional ByVal strLocation As String = "", _
                    Optional ByVal strEmployeeStatus As String = "", _
                    Optional ByVal strEmployeeTimeOffPolicy As String = "", _
                    Optional ByVal strTimeOffApprovalType As String = "", _
                    Optional ByVal strHolidayType As String = "", _
                    Optional ByVal strWorkType As String = "", _
                    Optional ByVal strBillingType As String = "", _
                    Optional ByVal strEmployeeRateCurrency As String = "", _
                    Optional ByVal strBillingRateCurrency As String = "", _
                    Optional ByVal strfield() As String = Nothing, _
                    Optional ByVal strJoin() As String = Nothing) As DataTable

        Dim strSearch As String
        strSearch = " SELECT "
        Dim strTable As String
        ' strTable qualifies every column in the where clause. This keeps the conditions
        ' unambiguous when strJoin brings in other tables with columns of the same name.
        strTable = objBaseRecordObject.GetTableName()
        Dim strWhere As String

        strWhere = ""

        'Set the where clause
        'Match for  EmployeeId
        'Match for  FirstName
        'Match for  MiddleInitial
        'Match for  LastName
        'Match for  Address1
        'Match for  Address2
        'Match for  City
        'Match for  State
        'Match for  EmailAddress
        'Match for  StatusId
        'Match for  StatusChangeDate
        'Match for  LoginId
        'Match for  Password
        'Match for  EmployeeTypeId
        'Match for  Zip
        'Match for  HomePhone
        'Match for  CellPhone
        'Match for  AccountId
        'Match for  Id
        'Match for  CountryId
        'Match for  WorkPhoneNo
        'Match for  TimezoneId
        'Match for  JobTitle
        'Match for  DepartmentId
        'Match for  EmployeeManagerId
        'Match for  LocationId
        'Match for  EmployeeStatusId
        'Match for  EmployeeTimeOffPolicyId
        'Match for  TimeOffApprovalTypeId
        'Match for  HolidayTypeId
        'Match for  HiredDate
        'Match for  TerminationDate
        'Match for  ForecPasswordChnage
        'Match for  WorkTypeId
        'Match for  BillingTypeId
        'Match for  EmployeeRateCurrencyId
        'Match for  EmployeeRate
        'Match for  BillingRateCurrencyId
        'Match for  BillingRate
        'Match for  BillingRateStartDate
        'Match for  BillingRateEndDate
        'Match for  AccessAllowedFromIP
        'Match for  ShowPic
        'Match for  Color
        'Match for  Layout
        'Match for  LayoutTop
        'Match for  CreationDate
        'Match for  CreatedById
        'Match for  ModificationDate
        'Match for  ModifyById

        Dim strConditon As String
        ' With strfield Nothing, every column is selected. Otherwise the entries are written in
        ' order, separated by commas, and the FROM clause is attached only after the last one.
        ' Example: {"EmployeeId", "FirstName"} gives SELECT EmployeeId, FirstName FROM followed by
        ' the table name. An empty array writes neither columns nor FROM, so strfield must be
        ' Nothing or hold at least one column.
        If strfield Is Nothing Then
            strSearch = strSearch & " * FROM " & objBaseRecordObject.GetTableName()
        Else
            Dim intcount As Integer = 0
            For Each strConditon In strfield

                ' strfield.Count is the LINQ extension on the array and equals its Length. The
                ' index check is what tells the last entry apart from the rest.
                If (intcount = strfield.Count - 1) Then
                    strSearch = strSearch & strConditon & " FROM " & objBaseRecordObject.GetTableName()
                Else
                    strSearch = strSearch & strConditon & ", "
                End If
                intcount = intcount + 1
            Next

        End If


        ' Each strJoin entry is appended after the FROM clause as given, preceded by one space and
        ' without quoting. Entries must therefore be complete SQL fragments, such as a JOIN with
        ' its ON condition, supplied in the order they should appear.
        If Not strJoin Is Nothing Then

            For Each strConditon In strJoin
                strSearch = strSearch & " " & strConditon
            Next
        End If
        ' The same pattern serves every filter below. strWhere stays empty until the first
        ' condition, the IIf inserts and only before the second and later ones, and each condition
        ' starts with a space so it can follow where directly. Identifier arguments compare with
        ' =, while free-text ones use like '%value%' and match anywhere in the column; for
        ' example, strCity ond matches a City of London.
        If gudEmployeeId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".EmployeeId = '" & SqlQuote(gudEmployeeId) & "'"
        End If

        If strFirstName.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".FirstName like '%" & SqlQuote(strFirstName) & "%'"
        End If

        If strMiddleInitial.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".MiddleInitial like '%" & SqlQuote(strMiddleInitial) & "%'"
        End If

        If strLastName.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".LastName like '%" & SqlQuote(strLastName) & "%'"
        End If

        If strAddress1.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".Address1 like '%" & SqlQuote(strAddress1) & "%'"
        End If

        If strAddress2.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".Address2 like '%" & SqlQuote(strAddress2) & "%'"
        End If

        If strCity.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".City like '%" & SqlQuote(strCity) & "%'"
        End If

        If strState.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".State like '%" & SqlQuote(strState) & "%'"
        End If

        If strEmailAddress.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".EmailAddress like '%" & SqlQuote(strEmailAddress) & "%'"
        End If

        ' gudStatusId compares the id exactly, while strStatus further down matches status names
        ' instead. If both are given, both conditions must hold.
        If gudStatusId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".StatusId = '" & SqlQuote(gudStatusId) & "'"
        End If

        ' Date filters treat #1/1/1900# as "not given", so that exact date cannot be searched for.
        ' Any other date is formatted by Utilities.SqlDate and compared with =.
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        If strLoginId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".LoginId like '%" & SqlQuote(strLoginId) & "%'"
        End If

        If strPassword.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".Password like '%" & SqlQuote(strPassword) & "%'"
        End If

        If gudEmployeeTypeId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".EmployeeTypeId = '" & SqlQuote(gudEmployeeTypeId) & "'"
        End If

        If strZip.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".Zip like '%" & SqlQuote(strZip) & "%'"
        End If

        If strHomePhone.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".HomePhone like '%" & SqlQuote(strHomePhone) & "%'"
        End If

        If strCellPhone.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".CellPhone like '%" & SqlQuote(strCellPhone) & "%'"
        End If

        If gudAccountId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".AccountId = '" & SqlQuote(gudAccountId) & "'"
        End If

        ' intID is numeric, so it goes in without quotes. Zero and negative values add no
        ' condition.
        If intID > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".ID = " & intID & ""
        End If

        If gudCountryId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".CountryId = '" & SqlQuote(gudCountryId) & "'"
        End If

        If strWorkPhoneNo.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".WorkPhoneNo like '%" & SqlQuote(strWorkPhoneNo) & "%'"
        End If

        If gudTimezoneId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".TimezoneId = '" & SqlQuote(gudTimezoneId) & "'"
        End If

        If strJobTitle.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".JobTitle like '%" & SqlQuote(strJobTitle) & "%'"
        End If

        If gudDepartmentId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".DepartmentId = '" & SqlQuote(gudDepartmentId) & "'"
        End If

        If gudEmployeeManagerId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".EmployeeManagerId = '" & SqlQuote(gudEmployeeManagerId) & "'"
        End If

        If gudLocationId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".LocationId = '" & SqlQuote(gudLocationId) & "'"
        End If

        If gudEmployeeStatusId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".EmployeeStatusId = '" & SqlQuote(gudEmployeeStatusId) & "'"
        End If

        If gudEmployeeTimeOffPolicyId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".EmployeeTimeOffPolicyId = '" & SqlQuote(gudEmployeeTimeOffPolicyId) & "'"
        End If

        If gudTimeOffApprovalTypeId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".TimeOffApprovalTypeId = '" & SqlQuote(gudTimeOffApprovalTypeId) & "'"
        End If

        If gudHolidayTypeId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".HolidayTypeId = '" & SqlQuote(gudHolidayTypeId) & "'"
        End If

        If dtHiredDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".HiredDate = '" & Utilities.SqlDate(dtHiredDate) & "'"
        End If

        If dtTerminationDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".TerminationDate = '" & Utilities.SqlDate(dtTerminationDate) & "'"
        End If

        ' A Boolean's Nothing is False, so this test is the same as bForecPasswordChnage = True.
        ' Passing True adds ForecPasswordChnage = 1, and passing False adds nothing, so rows
        ' holding 0 cannot be selected through this argument.
        If bForecPasswordChnage <> Nothing Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".ForecPasswordChnage = " & If(bForecPasswordChnage, "1", "0") & ""
        End If

        If gudWorkTypeId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".WorkTypeId = '" & SqlQuote(gudWorkTypeId) & "'"
        End If

        If gudBillingTypeId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".BillingTypeId = '" & SqlQuote(gudBillingTypeId) & "'"
        End If

        If gudEmployeeRateCurrencyId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".EmployeeRateCurrencyId = '" & SqlQuote(gudEmployeeRateCurrencyId) & "'"
        End If

        ' Decimal's Nothing is 0, so only a positive rate adds a condition, written unquoted by
        ' Utilities.SqlNumber. A zero or negative rate is never filtered on.
        If dcEmployeeRate > Nothing Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".EmployeeRate = " & Utilities.SqlNumber(dcEmployeeRate) & ""
        End If

        If gudBillingRateCurrencyId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".BillingRateCurrencyId = '" & SqlQuote(gudBillingRateCurrencyId) & "'"
        End If

        If dcBillingRate > Nothing Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".BillingRate = " & Utilities.SqlNumber(dcBillingRate) & ""
        End If

        If dtBillingRateStartDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".BillingRateStartDate = '" & Utilities.SqlDate(dtBillingRateStartDate) & "'"
        End If

        If dtBillingRateEndDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".BillingRateEndDate = '" & Utilities.SqlDate(dtBillingRateEndDate) & "'"
        End If

        If strAccessAllowedFromIP.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".AccessAllowedFromIP like '%" & SqlQuote(strAccessAllowedFromIP) & "%'"
        End If

        ' Works like bForecPasswordChnage: only True adds a condition, ShowPic = 1.
        If bShowPic <> Nothing Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".ShowPic = " & If(bShowPic, "1", "0") & ""
        End If

        If strColor.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".Color like '%" & SqlQuote(strColor) & "%'"
        End If

        If strLayout.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".Layout like '%" & SqlQuote(strLayout) & "%'"
        End If

        If strLayoutTop.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".LayoutTop like '%" & SqlQuote(strLayoutTop) & "%'"
        End If

        If dtCreationDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        If gudCreatedById.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".CreatedById = '" & SqlQuote(gudCreatedById) & "'"
        End If

        If dtModificationDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        If gudModifyById.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".ModifyById = '" & SqlQuote(gudModifyById) & "'"
        End If


        ' The name-based filters from here on match a lookup table's Name with like and keep rows
        ' whose id appears in the results. Example: strDepartment Sales keeps employees whose
        ' DepartmentId belongs to any tblDepartment row whose name contains Sales, so several
        ' departments can match at once.
        If strStatus.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".StatusId in (Select StatusId from tblStatus where Name like '%" & SqlQuote(strStatus) & "%')"
        End If

        If strEmployeeType.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".EmployeeTypeId in (Select EmployeeTypeId from tblEmployeeType where Name like '%" & SqlQuote(strEmployeeType) & "%')"
        End If

        If strAccount.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            ' strAccount matches tblAccount names. Employees of several accounts can come back
            ' when more than one account name contains the text, even if gudAccountId is left
            ' empty.
            strWhere = strWhere & " " & strTable & ".AccountId in (Select AccountId from tblAccount where Name like '%" & SqlQuote(strAccount) & "%')"
        End If

        If strCountry.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".CountryId in (Select CountryId from tblCountry where Name like '%" & SqlQuote(strCountry) & "%')"
        End If

        If strTimezone.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".TimezoneId in (Select TimezoneId from tblTimezone where Name like '%" & SqlQuote(strTimezone) & "%')"
        End If

        If strDepartment.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".DepartmentId in (Select DepartmentId from tblDepartment where Name like '%" & SqlQuote(strDepartment) & "%')"
        End If

        If strEmployeeManager.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".EmployeeManagerId in (Select EmployeeManagerId from tblEmployeeManager where Name like '%" & SqlQuote(strEmployeeManager) & "%')"
        End If

        If strLocation.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".LocationId in (Select LocationId from tblLocation where Name like '%" & SqlQuote(strLocation) & "%')"
        End If

        If strEmployeeStatus.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".EmployeeStatusId in (Select EmployeeStatusId from tblEmployeeStatus where Name like '%" & SqlQuote(strEmployeeStatus) & "%')"
        End If

        If strEmployeeTimeOffPolicy.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".EmployeeTimeOffPolicyId in (Select EmployeeTimeOffPolicyId from tblEmployeeTimeOffPolicy where Name like '%" & SqlQuote(strEmployeeTimeOffPolicy) & "%')"
        End If

        If strTimeOffApprovalType.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".TimeOffApprovalTypeId in (Select TimeOffApprovalTypeId from tblTimeOffApprovalType where Name like '%" & SqlQuote(strTimeOffApprovalType) & "%')"
        End If

        If strHolidayType.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".HolidayTypeId in (Select HolidayTypeId from tblHolidayType where Name like '%" & SqlQuote(strHolidayType) & "%')"
        End If

        If strWorkType.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".WorkTypeId in (Select WorkTypeId from tblWorkType where Name like '%" & SqlQuote(strWorkType) & "%')"
        End If

        If strBillingType.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".BillingTypeId in (Select BillingTypeId from tblBillingType where Name like '%" & SqlQuote(strBillingType) & "%')"
        End If

        If strEmployeeRateCurrency.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".EmployeeRateCurrencyId in (Select EmployeeRateCurrencyId from tblEmployeeRateCurrency where Name like '%" & SqlQuote(strEmployeeRateCurrency) & "%')"
        End If

        If strBillingRateCurrency.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".BillingRateCurrencyId in (Select BillingRateCurrencyId from tblBillingRateCurrency where Name like '%" & SqlQuote(strBillingRateCurrency) & "%')"
        End If

        ' bWithOutDelete, True by default, is applied last and hides rows carrying the status
        ' DeleteEmployeeAndChildRecord writes. Pass False to include them.
        If bWithOutDelete Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If




        ' where is added only when at least one condition exists, and CreationDate descending puts
        ' the newest rows first. Example: only strLastName ray, with the default bWithOutDelete,
        ' gives SELECT * FROM T where T.LastName like '%ray%' and T.StatusId <> the written status
        ' ORDER BY T.CreationDate DESC, where T is the table name.
        strSearch = strSearch & IIf(strWhere = "", "", " where") & strWhere
        strSearch = strSearch & " ORDER BY " & strTable & ".CreationDate  DESC"

        Dim dsData As DataSet

        dsData = GetDataSet(strSearch)
        Dim dt As DataTable
        ' Only the first table of the DataSet is returned. Its rows are plain DataRows, not
        ' Employee objects, and the column set follows strfield and strJoin.
        dt = dsData.Tables(0)
        Return dt
    End Function

    'This function is access the apply filter constraint data
    Public Function GetEmployees(Optional ByVal bWithOutDelete As Boolean = True, _
                    Optional ByVal gudEmployeeId As String = "", _
                    Optional ByVal strFirstName As String = "", _
                    Optional ByVal strMiddleInitial As String = "", _
                    Optional ByVal strLastName As String = "", _
                    Optional ByVal strAddress1 As String = "", _
                    Optional ByVal strAddress2 As String = "", _
                    Optional ByVal strCity As String = "", _
                    Optional ByVal strState As String = "", _
                    Optional ByVal strEmailAddress As String = "", _
                    Optional ByVal gudStatusId As String = "", _
                    Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900#, _
                    Optional ByVal strLoginId As String = "", _
                    Optional ByVal strPassword As String = "", _
                    Optional ByVal gudEmployeeTypeId As String = "", _
                    Optional ByVal strZip As String = "", _
                    Optional ByVal strHomePhone As String = "", _
                    Optional ByVal strCellPhone As String = "", _
                    Optional ByVal gudAccountId As String = "", _
                    Optional ByVal intID As Integer = 0, _
                    Optional ByVal gudCountryId As String = "", _
                    Optional ByVal strWorkPhoneNo As String = "", _
                    Optional ByVal gudTimezoneId As String = "", _
                    Optional ByVal strJobTitle As String = "", _
                    Optional ByVal gudDepartmentId As String = "", _
                    Optional ByVal gudEmployeeManagerId As String = "", _
                    Optional ByVal gudLocationId As String = "", _
                    Optional ByVal gudEmployeeStatusId As String = "", _
                    Optional ByVal gudEmployeeTimeOffPolicyId As String = "", _
                    Optional ByVal gudTimeOffApprovalTypeId As String = "", _
                    Optional ByVal gudHolidayTypeId As String = "", _
                    Optional ByVal dtHiredDate As DateTime = #1/1/1900#, _
                    Optional ByVal dtTerminationDate As DateTime = #1/1/1900#, _
                    Optional ByVal bForecPasswordChnage As Boolean = False, _
                    Optional ByVal gudWorkTypeId As String = "", _
                    Optional ByVal gudBillingTypeId As String = "", _
                    Optional ByVal gudEmployeeRateCurrencyId As String = "", _
                    Optional ByVal dcEmployeeRate As Decimal = Nothing, _
                    Optional ByVal gudBillingRateCurrencyId As String = "", _
                    Optional ByVal dcBillingRate As Decimal = Nothing, _
                    Optional ByVal dtBillingRateStartDate As DateTime = #1/1/1900#, _
                    Optional ByVal dtBillingRateEndDate As DateTime = #1/1/1900#, _
                    Optional ByVal strAccessAllowedFromIP As String = "", _
                    Optional ByVal bShowPic As Boolean = False, _
                    Optional ByVal strColor As String = "", _
                    Optional ByVal strLayout As String = "", _
                    Optional ByVal strLayoutTop As String = "", _
                    Optional ByVal dtCreationDate As DateTime = #1/1/1900#, _
                    Optional ByVal gudCreatedById As String = "", _
                    Optional ByVal dtModificationDate As DateTime = #1/1/1900#, _
                    Optional ByVal gudModifyById As String = "", _
                    Optional ByVal strStatus As String = "", _
                    Optional ByVal strEmployeeType As String = "", _
                    Optional ByVal strAccount As String = "", _
                    Optional ByVal strCountry As String = "", _
                    Optional ByVal strTimezone As String = "", _
                    Optional ByVal strDepartment As String = "", _
                    Optional ByVal strEmployeeManager As String = "", _
                    Optional ByVal strLocation As String = "", _
                    Optional ByVal strEmployeeStatus As String = "", _
                    Optional ByVal strEmployeeTimeOffPolicy As String = "", _
                    Optional ByVal strTimeOffApprovalType As String = "", _
                    Optional ByVal strHolidayType As String = "", _
                    Optional ByVal strWorkType As String = "", _
                    Optional ByVal strBillingType As String = "", _
                    Optional ByVal strEmployeeRateCurrency As String = "", _
                    Optional ByVal strBillingRateCurrency As String = "", _
                    Optional ByVal gudProjectEmployee As String = "") As ArrayList
        ' Accepts the same filters as GetEmployeeDataTable and builds them the same way, but
        ' always selects every column, has no strfield or strJoin, and adds gudProjectEmployee. It
        ' returns the rows through Search as an ArrayList whose items the other methods cast to
        ' Employee. NumberOFEmployeeCreatationAllow calls it with positional arguments, so the
        ' parameter order must stay as it is.
        Dim strSearch As String
        strSearch = " SELECT * FROM " & objBaseRecordObject.GetTableName()
        Dim strTable As String
        strTable = objBaseRecordObject.GetTableName()
        Dim strWhere As String

        ' Conditions are combined exactly as in GetEmployeeDataTable: each argument not at its
        ' default appends one condition, joined by and. String arguments must not be Nothing,
        ' since .Length is read on each.
        strWhere = ""

        'Set the where clause
        'Match for  EmployeeId
        'Match for  FirstName
        'Match for  MiddleInitial
        'Match for  LastName
        'Match for  Address1
        'Match for  Address2
        'Match for  City
        'Match for  State
        'Match for  EmailAddress
        'Match for  StatusId
        'Match for  StatusChangeDate
        'Match for  LoginId
        'Match for  Password
        'Match for  EmployeeTypeId
        'Match for  Zip
        'Match for  HomePhone
        'Match for  CellPhone
        'Match for  AccountId
        'Match for  Id
        'Match for  CountryId
        'Match for  WorkPhoneNo
        'Match for  TimezoneId
        'Match for  JobTitle
        'Match for  DepartmentId
        'Match for  EmployeeManagerId
        'Match for  LocationId
        'Match for  EmployeeStatusId
        'Match for  EmployeeTimeOffPolicyId
        'Match for  TimeOffApprovalTypeId
        'Match for  HolidayTypeId
        'Match for  HiredDate
        'Match for  TerminationDate
        'Match for  ForecPasswordChnage
        'Match for  WorkTypeId
        'Match for  BillingTypeId
        'Match for  EmployeeRateCurrencyId
        'Match for  EmployeeRate
        'Match for  BillingRateCurrencyId
        'Match for  BillingRate
        'Match for  BillingRateStartDate
        'Match for  BillingRateEndDate
        'Match for  AccessAllowedFromIP
        'Match for  ShowPic
        'Match for  Color
        'Match for  Layout
        'Match for  LayoutTop
        'Match for  CreationDate
        'Match for  CreatedById
        'Match for  ModificationDate
        'Match for  ModifyById

        If gudEmployeeId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".EmployeeId = '" & SqlQuote(gudEmployeeId) & "'"
        End If

        If strFirstName.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".FirstName like '%" & SqlQuote(strFirstName) & "%'"
        End If

        If strMiddleInitial.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".MiddleInitial like '%" & SqlQuote(strMiddleInitial) & "%'"
        End If

        If strLastName.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".LastName like '%" & SqlQuote(strLastName) & "%'"
        End If

        If strAddress1.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".Address1 like '%" & SqlQuote(strAddress1) & "%'"
        End If

        If strAddress2.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".Address2 like '%" & SqlQuote(strAddress2) & "%'"
        End If

        If strCity.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".City like '%" & SqlQuote(strCity) & "%'"
        End If

        If strState.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".State like '%" & SqlQuote(strState) & "%'"
        End If

        If strEmailAddress.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".EmailAddress like '%" & SqlQuote(strEmailAddress) & "%'"
        End If

        ' The active status passed by NumberOFEmployeeCreatationAllow lands in this exact-match
        ' condition.
        If gudStatusId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".StatusId = '" & SqlQuote(gudStatusId) & "'"
        End If

        ' #1/1/1900# again means no date filter, here and for the other date arguments below.
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        If strLoginId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".LoginId like '%" & SqlQuote(strLoginId) & "%'"
        End If

        If strPassword.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".Password like '%" & SqlQuote(strPassword) & "%'"
        End If

        If gudEmployeeTypeId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".EmployeeTypeId = '" & SqlQuote(gudEmployeeTypeId) & "'"
        End If

        If strZip.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".Zip like '%" & SqlQuote(strZip) & "%'"
        End If

        If strHomePhone.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".HomePhone like '%" & SqlQuote(strHomePhone) & "%'"
        End If

        If strCellPhone.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".CellPhone like '%" & SqlQuote(strCellPhone) & "%'"
        End If

        ' Exact AccountId match; NumberOFEmployeeCreatationAllow fills it through the nineteenth
        ' positional argument.
        If gudAccountId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".AccountId = '" & SqlQuote(gudAccountId) & "'"
        End If

        If intID > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".ID = " & intID & ""
        End If

        If gudCountryId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".CountryId = '" & SqlQuote(gudCountryId) & "'"
        End If

        If strWorkPhoneNo.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".WorkPhoneNo like '%" & SqlQuote(strWorkPhoneNo) & "%'"
        End If

        If gudTimezoneId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".TimezoneId = '" & SqlQuote(gudTimezoneId) & "'"
        End If

        If strJobTitle.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".JobTitle like '%" & SqlQuote(strJobTitle) & "%'"
        End If

        If gudDepartmentId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".DepartmentId = '" & SqlQuote(gudDepartmentId) & "'"
        End If

        If gudEmployeeManagerId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".EmployeeManagerId = '" & SqlQuote(gudEmployeeManagerId) & "'"
        End If

        If gudLocationId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".LocationId = '" & SqlQuote(gudLocationId) & "'"
        End If

        If gudEmployeeStatusId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".EmployeeStatusId = '" & SqlQuote(gudEmployeeStatusId) & "'"
        End If

        If gudEmployeeTimeOffPolicyId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".EmployeeTimeOffPolicyId = '" & SqlQuote(gudEmployeeTimeOffPolicyId) & "'"
        End If

        If gudTimeOffApprovalTypeId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".TimeOffApprovalTypeId = '" & SqlQuote(gudTimeOffApprovalTypeId) & "'"
        End If

        If gudHolidayTypeId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".HolidayTypeId = '" & SqlQuote(gudHolidayTypeId) & "'"
        End If

        If dtHiredDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".HiredDate = '" & Utilities.SqlDate(dtHiredDate) & "'"
        End If

        If dtTerminationDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".TerminationDate = '" & Utilities.SqlDate(dtTerminationDate) & "'"
        End If

        ' Only True adds a condition, because False equals a Boolean's Nothing.
        If bForecPasswordChnage <> Nothing Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".ForecPasswordChnage = " & If(bForecPasswordChnage, "1", "0") & ""
        End If

        If gudWorkTypeId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".WorkTypeId = '" & SqlQuote(gudWorkTypeId) & "'"
        End If

        If gudBillingTypeId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".BillingTypeId = '" & SqlQuote(gudBillingTypeId) & "'"
        End If

        If gudEmployeeRateCurrencyId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".EmployeeRateCurrencyId = '" & SqlQuote(gudEmployeeRateCurrencyId) & "'"
        End If

        ' Only positive rates filter, because Decimal's Nothing is 0.
        If dcEmployeeRate > Nothing Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".EmployeeRate = " & Utilities.SqlNumber(dcEmployeeRate) & ""
        End If

        If gudBillingRateCurrencyId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".BillingRateCurrencyId = '" & SqlQuote(gudBillingRateCurrencyId) & "'"
        End If

        If dcBillingRate > Nothing Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".BillingRate = " & Utilities.SqlNumber(dcBillingRate) & ""
        End If

        If dtBillingRateStartDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".BillingRateStartDate = '" & Utilities.SqlDate(dtBillingRateStartDate) & "'"
        End If

        If dtBillingRateEndDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".BillingRateEndDate = '" & Utilities.SqlDate(dtBillingRateEndDate) & "'"
        End If

        If strAccessAllowedFromIP.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".AccessAllowedFromIP like '%" & SqlQuote(strAccessAllowedFromIP) & "%'"
        End If

        If bShowPic <> Nothing Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".ShowPic = " & If(bShowPic, "1", "0") & ""
        End If

        If strColor.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".Color like '%" & SqlQuote(strColor) & "%'"
        End If

        If strLayout.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".Layout like '%" & SqlQuote(strLayout) & "%'"
        End If

        If strLayoutTop.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".LayoutTop like '%" & SqlQuote(strLayoutTop) & "%'"
        End If

        If dtCreationDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        If gudCreatedById.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".CreatedById = '" & SqlQuote(gudCreatedById) & "'"
        End If

        If dtModificationDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        If gudModifyById.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".ModifyById = '" & SqlQuote(gudModifyById) & "'"
        End If


        If strStatus.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            ' Status names are matched with like, so a short fragment can pick up several statuses
            ' at once.
            strWhere = strWhere & " " & strTable & ".StatusId in (Select StatusId from tblStatus where Name like '%" & SqlQuote(strStatus) & "%')"
        End If

        If strEmployeeType.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".EmployeeTypeId in (Select EmployeeTypeId from tblEmployeeType where Name like '%" & SqlQuote(strEmployeeType) & "%')"
        End If

        If strAccount.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".AccountId in (Select AccountId from tblAccount where Name like '%" & SqlQuote(strAccount) & "%')"
        End If

        If strCountry.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".CountryId in (Select CountryId from tblCountry where Name like '%" & SqlQuote(strCountry) & "%')"
        End If

        If strTimezone.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".TimezoneId in (Select TimezoneId from tblTimezone where Name like '%" & SqlQuote(strTimezone) & "%')"
        End If

        If strDepartment.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".DepartmentId in (Select DepartmentId from tblDepartment where Name like '%" & SqlQuote(strDepartment) & "%')"
        End If

        If strEmployeeManager.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".EmployeeManagerId in (Select EmployeeManagerId from tblEmployeeManager where Name like '%" & SqlQuote(strEmployeeManager) & "%')"
        End If

        If strLocation.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".LocationId in (Select LocationId from tblLocation where Name like '%" & SqlQuote(strLocation) & "%')"
        End If

        If strEmployeeStatus.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".EmployeeStatusId in (Select EmployeeStatusId from tblEmployeeStatus where Name like '%" & SqlQuote(strEmployeeStatus) & "%')"
        End If

        If strEmployeeTimeOffPolicy.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".EmployeeTimeOffPolicyId in (Select EmployeeTimeOffPolicyId from tblEmployeeTimeOffPolicy where Name like '%" & SqlQuote(strEmployeeTimeOffPolicy) & "%')"
        End If

        If strTimeOffApprovalType.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".TimeOffApprovalTypeId in (Select TimeOffApprovalTypeId from tblTimeOffApprovalType where Name like '%" & SqlQuote(strTimeOffApprovalType) & "%')"
        End If

        If strHolidayType.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".HolidayTypeId in (Select HolidayTypeId from tblHolidayType where Name like '%" & SqlQuote(strHolidayType) & "%')"
        End If

        If strWorkType.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".WorkTypeId in (Select WorkTypeId from tblWorkType where Name like '%" & SqlQuote(strWorkType) & "%')"
        End If

        If strBillingType.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".BillingTypeId in (Select BillingTypeId from tblBillingType where Name like '%" & SqlQuote(strBillingType) & "%')"
        End If

        If strEmployeeRateCurrency.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".EmployeeRateCurrencyId in (Select EmployeeRateCurrencyId from tblEmployeeRateCurrency where Name like '%" & SqlQuote(strEmployeeRateCurrency) & "%')"
        End If

        If strBillingRateCurrency.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".BillingRateCurrencyId in (Select BillingRateCurrencyId from tblBillingRateCurrency where Name like '%" & SqlQuote(strBillingRateCurrency) & "%')"
        End If

        ' gudProjectEmployee keeps employees who sit, with active status, on the team of any
        ' active project whose projectManagerId equals this value. Example: a manager of two
        ' active projects gets every active team member of both. Someone on both teams still
        ' appears once, because IN only tests membership and does not repeat rows.
        If gudProjectEmployee.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".employeeId in(select employeeId from tblprojectteam " & _
                        " where projectId in (select projectId from tblproject  where   projectManagerId = '" & SqlQuote(gudProjectEmployee) & "' and StatusId ='ac0122d5-3eb2-4d37-adc4-ec6210805968') and StatusId ='ac0122d5-3eb2-4d37-adc4-ec6210805968')"
        End If
        ' Applied last, as in GetEmployeeDataTable, so it combines with the project filter above
        ' as well.
        If bWithOutDelete Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTable & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If




        ' Assembled and ordered as in GetEmployeeDataTable, newest CreationDate first. Search then
        ' turns the rows into the returned list.
        strSearch = strSearch & IIf(strWhere = "", "", " where") & strWhere
        strSearch = strSearch & " ORDER BY " & strTable & ".CreationDate  DESC"

        Return Search(strSearch)

    End Function
    '*********************************************************
    ' Check if the employee ID is already used in the account
    '*********************************************************

    Public Function IDCheck(ByVal nID As Integer, ByVal strAccountId As String) As Boolean
        Dim arList As New ArrayList
        Dim strSQL As String

        ' Unlike EmployeeNumberCheck, ID is compared as a number, and rows in any status except
        ' the one DeleteEmployeeAndChildRecord writes count. Employees in other non-active
        ' statuses therefore still hold their number within the account.
        strSQL = _
         " Select * from " & objBaseRecordObject.GetTableName() & " where " & _
         "ID = " & nID.ToString & " and statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'  and AccountId = '" & SqlQuote(strAccountId.ToString) & "'"

        arList = Search(strSQL)

        If arList.Count > 0 Then
            Return True
        End If

        Return False
    End Function
    '*********************************************************
    ' Returns the highest employee ID in use, to set the employee id auto incremented
    '*********************************************************
    Public Function IDCheck(ByVal strAccountId As String) As Integer
        Dim strSQL As String
        Dim intID As Integer
        ' Returns the highest ID among the account's rows whose status is not the one
        ' DeleteEmployeeAndChildRecord writes. isnull turns the NULL that MAX gives over no rows
        ' into 0. Example: IDs 3 and 7, plus a row at ID 9 in the written status, give 7; an
        ' account with no such rows gives 0.
        strSQL = _
         " Select isnull(MAX(ID),0) AS ID  from " & objBaseRecordObject.GetTableName() & " where " & _
         "statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'  and AccountId = '" & SqlQuote(strAccountId.ToString) & "'"
        Dim dsData As DataSet
        dsData = GetDataSet(strSQL)
        ' The aggregate always yields exactly one row, so Rows(0) exists even for an account with
        ' no employees.
        Dim Row As DataRow = dsData.Tables(0).Rows(0)
        intID = CType(Row("ID"), Integer)
        Return intID
    End Function
    '*********************************************************
    'Date  : 12/10/2015
    ' get employee id and full name for cut of date
    '*********************************************************

    Public Function GetEmployee(ByVal gudAccountId As String) As DataTable
        Dim strSearch As String

        Dim dt As New DataTable
        dt.Columns.Add("EmployeeId", GetType(String))
        dt.Columns.Add("FullName", GetType(String))
        strSearch = ""

        ' Returns EmployeeId and FirstName + ' ' + LastName for the account's rows whose StatusId
        ' differs from one fixed value. That value is not the one DeleteEmployeeAndChildRecord
        ' writes, so rows in the written status are included here. Under SQL Server's default
        ' settings, a NULL FirstName or LastName makes FullName NULL.
        strSearch = " Select EmployeeId, FirstName + ' ' + LastName as FullName From dbo.tblEmployee where StatusId <> 'c641060a-18cc-4b9d-8ff5-c4a602d22477' " & _
                    "AND AccountId = '" & SqlQuote(gudAccountId) & "'"

        Dim dsData As DataSet

        dsData = GetDataSet(strSearch)

        ' dt is replaced by the query's first table, so the returned columns and their types are
        ' those of the query result.
        dt = dsData.Tables(0)
        Return dt

    End Function

    '*********************************************************
    ' get Data Source whth respect to format Type ID
    '*********************************************************

    Public Function GetDataSource(ByVal gFormatTypeID As String) As DataTable
        Dim strSearch As String

        Dim dt As New DataTable
        dt.Columns.Add("DataSourceID", GetType(String))
        dt.Columns.Add("Name", GetType(String))
        strSearch = ""

        ' Lists the tblDataSource rows for one format type id. The method reads no employee data
        ' and only shares this class's query helpers.
        strSearch = " Select Name,DataSourceID, ruName from  dbo.tblDataSource where FormatTypeID = '" & SqlQuote(gFormatTypeID) & "'"

        Dim dsData As DataSet

        dsData = GetDataSet(strSearch)

        ' The returned table comes straight from the query, so its columns are Name, DataSourceID
        ' and ruName, in that order.
        dt = dsData.Tables(0)
        Return dt

    End Function

    '*********************************************************
    ' get file Type 
    '*********************************************************

    Public Function GetFileType() As DataTable
        Dim strSearch As String

        Dim dt As New DataTable
        dt.Columns.Add("FormatTypeID", GetType(String))
        dt.Columns.Add("Name", GetType(String))
        strSearch = ""

        ' Returns every tblFormatType row, unfiltered, with Name, FormatTypeID and ruName. The
        ' FormatTypeID values are the kind GetDataSource filters on.
        strSearch = " Select Name,FormatTypeID, ruName from  dbo.tblFormatType"

        Dim dsData As DataSet

        dsData = GetDataSet(strSearch)

        ' As in GetDataSource, the table built above is replaced by the query's first table.
        dt = dsData.Tables(0)
        Return dt

    End Function


End Class
