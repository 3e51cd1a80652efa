' Handles account search, sign-up lookup, login and first-time setup for the account table.
' GetAccounts, GetAccountandRegistration and LoginVerify build SQL text from their arguments and
' pass it to the inherited Search or GetDataSet. The save methods branch on fixed AccountTypeId,
' PackageId and StatusId GUIDs. One path writes the account with MyBase.Save and then seeds a
' fixed sequence of default records keyed to it. Another runs SaveLicense, copies its key into
' InitialKey, saves the account again and calls SendEmail. Option Strict Off allows the late-bound
' obj.Password read and the implicit BaseRecord-to-Account assignments below.
Option Strict Off
Imports System.Data.SqlClient
Imports Encryption


Partial Public Class Accounts
    Inherits BaseTable

#Region "Account Search"
    ''' <summary>
    ''' Each argument that differs from its default adds one condition, and all conditions are
    ''' joined with " and ". An empty string, #01/01/1900# or 0 means "do not filter". For example,
    ''' gudAccountId "X" and strLoginId "bob", with bWithOutDelete left True, give "SELECT * FROM T
    ''' where T.AccountId = 'X' and T.LoginId like '%bob%' and T.StatusId &lt;&gt; '…'". Here T is
    ''' the table name. Text values have single quotes doubled so they stay inside the quoted
    ''' literal.
    ''' </summary>
    Function GetAccounts(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudAccountId As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #01/01/1900#, Optional ByVal strLoginId As String = "", Optional ByVal gudAccountTypeId As String = "", Optional ByVal dtStartDate As Date = #01/01/1900#, Optional ByVal dtExpiryDate As Date = #01/01/1900#, Optional ByVal intNumberOfUser As Integer = 0, Optional ByVal gudPaymentCode As String = "", Optional ByVal gudOrganization As String = "", Optional ByVal strPassword As String = "", Optional ByVal strInitialKey As String = "", Optional ByVal gudPackageId As String = "", Optional ByVal dtCreationDate As Date = #01/01/1900#, Optional ByVal strStatus As String = "", Optional ByVal strAccountType As String = "", Optional ByVal strPaymentCo As String = "", Optional ByVal strOrganizati As String = "", Optional ByVal strPackage As String = "") As ArrayList
        Dim strSQL As String = " SELECT * FROM " & Me.objBaseRecordObject.GetTableName()
        Dim strTblName As String = Me.objBaseRecordObject.GetTableName()
        Dim strWhere As String = ""
        If (gudAccountId.Length > 0) Then
            ' The separator is empty only while strWhere is still empty, so the first condition
            ' has no leading " and ". Every later condition gets one.
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTblName & ".AccountId = '" & Replace(gudAccountId, "'", "''") & "'"
        End If
        If (gudStatusId.Length > 0) Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTblName & ".StatusId = '" & Replace(gudStatusId, "'", "''") & "'"
        End If
        ' Dates are compared with the 1900-01-01 default, so a caller cannot filter on that exact
        ' date. Any other date becomes an equality test on the value formatted by
        ' Utilities.SqlDate.
        If (dtStatusChangeDate <> #01/01/1900#) Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTblName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If (strLoginId.Length > 0) Then
            strWhere += IIf(strWhere = "", "", " and ")
            ' LoginId is a substring match, not an equality. "bob" matches "bob@x" and "jbob"
            ' alike. Only quotes are escaped, so % or _ in the input still act as LIKE wildcards.
            strWhere += " " & strTblName & ".LoginId like '%" & Replace(strLoginId, "'", "''") & "%'"
        End If
        If (gudAccountTypeId.Length > 0) Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTblName & ".AccountTypeId = '" & Replace(gudAccountTypeId, "'", "''") & "'"
        End If
        If (dtStartDate <> #01/01/1900#) Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTblName & ".StartDate = '" & Utilities.SqlDate(dtStartDate) & "'"
        End If
        If (dtExpiryDate <> #01/01/1900#) Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTblName & ".ExpiryDate = '" & Utilities.SqlDate(dtExpiryDate) & "'"
        End If
        ' Only positive counts filter. The number is appended without quotes because the column is
        ' compared as a number.
        If (intNumberOfUser > 0) Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTblName & ".NumberOfUser = " & intNumberOfUser & ""
        End If
        If (gudPaymentCode.Length > 0) Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTblName & ".PaymentCode = '" & Replace(gudPaymentCode, "'", "''") & "'"
        End If
        If (gudOrganization.Length > 0) Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTblName & ".Organization = '" & Replace(gudOrganization, "'", "''") & "'"
        End If
        If (strPassword.Length > 0) Then
            strWhere += IIf(strWhere = "", "", " and ")
            ' Password is compared directly with the stored column value, in whatever form the
            ' column holds it.
            strWhere += " " & strTblName & ".Password = '" & Replace(strPassword, "'", "''") & "'"
        End If
        If (strInitialKey.Length > 0) Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTblName & ".InitialKey = '" & Replace(strInitialKey, "'", "''") & "'"
        End If
        If (gudPackageId.Length > 0) Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTblName & ".PackageId = '" & Replace(gudPackageId, "'", "''") & "'"
        End If
        If (dtCreationDate <> #01/01/1900#) Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTblName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        ' The name filters from here on match rows of a lookup table by partial Name through an IN
        ' subquery. A search term that matches several names widens the result to all of their
        ' ids.
        If (strStatus.Length > 0) Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTblName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & Replace(strStatus, "'", "''") & "%')"
        End If
        If (strAccountType.Length > 0) Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTblName & ".AccountTypeId in (Select AccountTypeId from tblAccountType where Name like '%" & Replace(strAccountType, "'", "''") & "%')"
        End If
        If (strPaymentCo.Length > 0) Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTblName & ".PaymentCode in (Select PaymentCoId from tblPaymentCo where Name like '%" & Replace(strPaymentCo, "'", "''") & "%')"
        End If
        If (strOrganizati.Length > 0) Then
            strWhere += IIf(strWhere = "", "", " and ")
            ' This compares the OrganizatiId column. The gudOrganization filter above compares the
            ' Organization column.
            strWhere += " " & strTblName & ".OrganizatiId in (Select OrganizatiId from tblOrganizati where Name like '%" & Replace(strOrganizati, "'", "''") & "%')"
        End If
        If (strPackage.Length > 0) Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTblName & ".PackageId in (Select PackageId from tblPackage where Name like '%" & Replace(strPackage, "'", "''") & "%')"
        End If
        ' With the default True, rows whose StatusId equals this fixed GUID are excluded. Passing
        ' False returns them as well.
        If (bWithOutDelete = True) Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTblName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        ' When no condition was added, no where clause is written and Search returns every row of
        ' the table.
        strSQL = strSQL + IIf(strWhere = "", "", " where") + strWhere
        Return Search(strSQL)
    End Function

#End Region
#Region "Account signup"
    ''' <summary>
    ''' Both queries use the same LoginId, InitialKey and fixed StatusId conditions. The dataset
    ''' holds the matching accounts as "tblAccount" and the licenses of those same accounts as
    ''' "tblLicense", each sorted by descending id.
    ''' </summary>
    Function GetAccountandRegistration(ByVal strEmail As String, ByVal strPassword As String, ByVal strActivationKey As String) As DataSet
        Dim strSQLAccountSearch As String = ""
        Dim strSQLLicenseSearch As String = ""

        strSQLAccountSearch = "select * from tblAccount where LoginId = '" & Replace(strEmail, "'", "''") & "' and  InitialKey = '" & Replace(strActivationKey, "'", "''") & "' and StatusId =  'ac0122d5-3eb2-4d37-adc4-ec6210805968' order by AccountId desc"
        strSQLLicenseSearch = "select * from tblLicense  where AccountId in (select AccountId from tblAccount where  LoginId = '" & Replace(strEmail, "'", "''") & "'  and InitialKey = '" & Replace(strActivationKey, "'", "''") & "' and StatusId =  'ac0122d5-3eb2-4d37-adc4-ec6210805968') order by LicenseId desc"
        Return GetDataSet(strSQLAccountSearch, strSQLLicenseSearch, "tblAccount", "tblLicense")
    End Function
#End Region
#Region "Login"
    ''' <summary>
    ''' Narrows candidates in SQL by LoginId, a fixed status GUID and a fixed account type GUID. It
    ''' then decrypts each stored Password and compares it with strPassword. It returns the first
    ''' row that matches. If nothing matches, it returns a new blank Account, not Nothing, so
    ''' callers must check the returned fields.
    ''' </summary>
    Function LoginVerify(ByVal strLoginId As String, ByVal strPassword As String, Optional ByVal bActivation As Boolean = False, Optional ByRef bAccountValid As Boolean = False) As Account
        Dim arlList As New ArrayList
        Dim objAccount As New Account
        Dim strSQL As String = " Select * from " & Me.objBaseRecordObject.GetTableName() & " where LoginId = '" & Replace(strLoginId, "'", "''") & "' and statusId = 'ac0122d5-3eb2-4d37-adc4-ec6210805968' and AccountTypeId = 'a1b12e00-02a0-41ad-a751-6f7d1bef48a8'"

        arlList = Me.Search(strSQL)
        If (arlList.Count > 0) Then
            For Each obj In arlList
                ' obj is typed Object, so obj.Password is resolved at run time. The plain-text
                ' argument is compared with the decrypted stored value; nothing is encrypted here.
                If (strPassword = objEncryptionPassword.PerformDecryption(CStr(obj.Password))) Then 'decryption
                    objAccount = CType(obj, Account)
                    Exit For
                End If
            Next
        End If
        Return objAccount
    End Function
#End Region

#Region "Save Account"
    ''' <summary>
    ''' For the 6c42… account type, only package 334c… is saved and seeded now. Other packages get
    ''' StatusId c641… and only the account row is saved; SaveAfterPayment later seeds such accounts
    ''' when it sees that status. For the a1b1… type, package 01e9… is saved, given a license and
    ''' emailed, and other packages get the same c641… status. Any other type saves nothing and
    ''' returns the argument unchanged.
    ''' </summary>
    Overloads Function SaveBeforePayment(ByRef objSave As BaseRecord, Optional ByVal bIsReturnObjectRequired As Boolean = True, Optional ByVal bIsGuidPK As Boolean = True) As Object

        Dim objAccount As New Account
        ' This is an implicit narrowing from BaseRecord to Account. It throws InvalidCastException
        ' at run time if objSave is not an Account.
        objAccount = objSave
        If (objAccount.AccountTypeId.ToString() = "6c4255f1-91c1-46b0-b0f9-dd183e6426bb") Then
            If (objAccount.PackageId = New Guid("334cc5cb-9a2e-4e37-8fd9-3611967fb94a")) Then
                ' The seeding calls read the Account returned by MyBase.Save, so they must come
                ' after it.
                objAccount = MyBase.Save(objAccount, bIsReturnObjectRequired, bIsGuidPK)
                Me.SaveEmployeeType(objAccount)
                Me.SaveDepartment(objAccount)
                Me.SaveLocation(objAccount)
                Me.SaveTimeOffType(objAccount)
                Me.SaveHolidayType(objAccount)
                Me.SaveWorkingType(objAccount)
                Me.SaveWorkingDayType(objAccount)
                Me.SaveBillingType(objAccount)
                Me.SaveOrganization(objAccount)
                Me.SaveProjectType(objAccount)
                Me.SaveTaxZone(objAccount)
                Me.SaveTaxCode(objAccount)
                Me.SavePriority(objAccount)
                Me.SaveCostCenter(objAccount)
                Me.SaveExpenseType(objAccount)
                Me.SaveExpense(objAccount)
                Me.SaveEmailNotificationAccount(objAccount)
                Me.SavePaymentMethod(objAccount)
                Me.SaveTaskType(objAccount)
                Me.SaveHoliday(objAccount)
                Me.SaveProjectRole(objAccount)
                Me.SaveEmployee(objAccount, "")
                Me.SaveApproval(objAccount)
                Me.SaveApprovalDetial(objAccount)
                Me.SaveEmployeeRole(objAccount)
                Me.SaveTimesheetSetup(objAccount)
                Me.SaveExchangeRate(objAccount)
                Me.SaveGeneralPreferences(objAccount)
            Else

                objAccount.StatusId = New Guid("c641060a-18cc-4b9d-8ff5-c4a602d22477")
                objAccount = MyBase.Save(objAccount, bIsReturnObjectRequired, bIsGuidPK)
            End If
        ElseIf (objAccount.AccountTypeId.ToString = "a1b12e00-02a0-41ad-a751-6f7d1bef48a8") Then
            If (objAccount.PackageId.ToString() = "01e99464-a19a-4278-8eb9-3b01a0bf5932") Then
                Dim objLicense As New License
                ' The account is saved before SaveLicense, which reads AccountId, ExpiryDate and
                ' NumberOfUser to build the key. It is saved a second time so the generated
                ' InitialKey is stored. SendEmail runs only after that second save.
                objAccount = MyBase.Save(objAccount, bIsReturnObjectRequired, bIsGuidPK)
                Me.SaveLicense(objAccount, objLicense)
                objAccount.InitialKey = objLicense.InitialKey
                objAccount = MyBase.Save(objAccount, bIsReturnObjectRequired, bIsGuidPK)
                SendEmail(objAccount)
            Else
                objAccount.StatusId = New Guid("c641060a-18cc-4b9d-8ff5-c4a602d22477")
                objAccount = MyBase.Save(objAccount, bIsReturnObjectRequired, bIsGuidPK)

            End If
        End If
        Return objAccount

    End Function
    ''' <summary>
    ''' Handles only the a1b1… account type, and seeds it whatever its package or status. It returns
    ''' the Employee created by SaveEmployee, not the account. For any other type, nothing is saved
    ''' and a new blank Employee is returned.
    ''' </summary>
    Overloads Function SaveDownload(ByRef objSave As BaseRecord, Optional ByVal bIsReturnObjectRequired As Boolean = True, Optional ByVal bIsGuidPK As Boolean = True) As Object

        Dim objAccount As New Account
        Dim objEmployee As New Employee
        objAccount = objSave

        If (objAccount.AccountTypeId.ToString = "a1b12e00-02a0-41ad-a751-6f7d1bef48a8") Then

            objAccount = MyBase.Save(objAccount, bIsReturnObjectRequired, bIsGuidPK)
            Me.SaveEmployeeType(objAccount)
            Me.SaveDepartment(objAccount)
            Me.SaveLocation(objAccount)
            Me.SaveTimeOffType(objAccount)
            Me.SaveHolidayType(objAccount)
            Me.SaveWorkingType(objAccount)
            Me.SaveWorkingDayType(objAccount)
            Me.SaveBillingType(objAccount)
            Me.SaveOrganization(objAccount)
            Me.SaveProjectType(objAccount)
            Me.SaveTaxZone(objAccount)
            Me.SaveTaxCode(objAccount)
            Me.SavePriority(objAccount)
            Me.SaveCostCenter(objAccount)
            Me.SaveExpenseType(objAccount)
            Me.SaveExpense(objAccount)
            Me.SaveEmailNotificationAccount(objAccount)
            Me.SavePaymentMethod(objAccount)
            Me.SaveTaskType(objAccount)
            Me.SaveHoliday(objAccount)
            Me.SaveProjectRole(objAccount)
            objEmployee = Me.SaveEmployee(objAccount, "")
            Me.SaveApproval(objAccount)
            Me.SaveApprovalDetial(objAccount)
            Me.SaveEmployeeRole(objAccount)
            Me.SaveTimesheetSetup(objAccount)
            Me.SaveExchangeRate(objAccount)
            Me.SaveGeneralPreferences(objAccount)

        End If
        Return objEmployee
    End Function
    ''' <summary>
    ''' Fills a License with fixed product fields and a status, plus a key from
    ''' GenrateKey(ExpiryDate, NumberOfUser, AccountId text, ""). It then saves the license.
    ''' objLicense is ByRef because the Save result replaces the reference, so the caller reads
    ''' InitialKey from the saved object.
    ''' </summary>
    Private Sub SaveLicense(ByVal objAccount As Account, ByRef objLicense As License)
        Dim objencrypter As Encrypter
        Dim objLicenses As New Licenses
        objencrypter = New Encrypter
        objLicense.AccountId = objAccount.AccountId
        objLicense.CreationDate = Now
        objLicense.License_ProductId = 4
        objLicense.License_ProductName = "activation"
        objLicense.License_ProductKey = "{18565886-9452-4b1c-867a-87740c9c2ce4}"
        objLicense.License_VersionMajor = 2
        objLicense.License_VersionMinner = 0
        objLicense.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
        objLicense.InitialKey = objencrypter.GenrateKey(objAccount.ExpiryDate, objAccount.NumberOfUser, objAccount.AccountId.ToString(), "")
        objLicense = objLicenses.Save(objLicense)
    End Sub
    ''' <summary>
    ''' For the 6c42… type, an account still in status c641… is switched to ac01…, saved and seeded,
    ''' and strMonthlyPayment is passed to SaveEmployee. An account already in ac01… is only saved.
    ''' Any other status saves nothing. For the a1b1… type, a license is always generated and the
    ''' account saved and emailed, with no status check and no seeding.
    ''' </summary>
    Overloads Function SaveAfterPayment(ByRef objSave As BaseRecord, Optional ByVal bIsReturnObjectRequired As Boolean = True, Optional ByVal bIsGuidPK As Boolean = True, Optional ByVal strMonthlyPayment As String = "") As Object

        Dim objAccount As New Account
        objAccount = objSave
        If (objAccount.AccountTypeId.ToString() = "6c4255f1-91c1-46b0-b0f9-dd183e6426bb") Then
            If (objAccount.StatusId.ToString() = "c641060a-18cc-4b9d-8ff5-c4a602d22477") Then

                objAccount.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
                objAccount = MyBase.Save(objAccount, bIsReturnObjectRequired, bIsGuidPK)
                Me.SaveEmployeeType(objAccount)
                Me.SaveDepartment(objAccount)
                Me.SaveLocation(objAccount)
                Me.SaveTimeOffType(objAccount)
                Me.SaveHolidayType(objAccount)
                Me.SaveWorkingType(objAccount)
                Me.SaveWorkingDayType(objAccount)
                Me.SaveBillingType(objAccount)
                Me.SaveOrganization(objAccount)
                Me.SaveProjectType(objAccount)
                Me.SaveTaxZone(objAccount)
                Me.SaveTaxCode(objAccount)
                ' This sequence runs SaveExpenseType and SaveExpense before SavePriority and
                ' SaveCostCenter. The other two seeding sequences use the reverse order.
                Me.SaveExpenseType(objAccount)
                Me.SaveExpense(objAccount)
                Me.SavePriority(objAccount)
                Me.SaveCostCenter(objAccount)
                Me.SaveEmailNotificationAccount(objAccount)
                Me.SavePaymentMethod(objAccount)
                Me.SaveTaskType(objAccount)
                Me.SaveHoliday(objAccount)
                Me.SaveProjectRole(objAccount)
                Me.SaveEmployee(objAccount, strMonthlyPayment)
                Me.SaveApproval(objAccount)
                Me.SaveApprovalDetial(objAccount)
                Me.SaveEmployeeRole(objAccount)
                Me.SaveTimesheetSetup(objAccount)
                Me.SaveExchangeRate(objAccount)
                Me.SaveGeneralPreferences(objAccount)

            ElseIf (objAccount.StatusId.ToString() = "ac0122d5-3eb2-4d37-adc4-ec6210805968") Then
                objAccount = MyBase.Save(objAccount, bIsReturnObjectRequired, bIsGuidPK)
            End If
        ElseIf (objAccount.AccountTypeId.ToString = "a1b12e00-02a0-41ad-a751-6f7d1bef48a8") Then
            Dim objLicense As New License
            Me.SaveLicense(objAccount, objLicense)
            objAccount.InitialKey = objLicense.InitialKey
            objAccount = MyBase.Save(objAccount, bIsReturnObjectRequired, bIsGuidPK)
            SendEmail(objAccount)
        End If
        Return objAccount

    End Function

    ''' <summary>
    ''' Creates seven employee types for the account, choosing each name by loop index. Russian
    ''' names are used when UserInterfaceLanguageId is "ru-RU", and English names in every other
    ''' case. CreatedById is Guid.Empty.
    ''' </summary>
    Private Sub SaveEmployeeType(ByVal ObjAccount As Account)
        Dim objEmployeeTypes As New EmployeeTypes
        For intIndex As Integer = 1 To 7
            Dim objEmployeeType As New EmployeeType
            objEmployeeType.AccountId = ObjAccount.AccountId
            objEmployeeType.CreatedById = New Guid("00000000-0000-0000-0000-000000000000")
            ' FindSystemTimeZoneById throws if the account's TimeZoneValue is not a known system
            ' id. That would stop the seeding after the account was already saved. The conversion
            ' runs again for StatusChangeDate, so the two times can differ slightly.
            objEmployeeType.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone().TimeZoneValue))
            objEmployeeType.IsVendor = False
            If (ObjAccount.UserInterfaceLanguageId.ToString() = "ru-RU") Then
                Select Case intIndex
                    Case 1
                        objEmployeeType.Name = "Администратор"
                    Case 2
                        objEmployeeType.Name = "консультант"
                    Case 3
                        objEmployeeType.Name = "подрядчик"
                    Case 4
                        objEmployeeType.Name = "Дневное Почасовой"
                    Case 5
                        objEmployeeType.Name = "Дневное окладе"
                    Case 6
                        objEmployeeType.Name = "Половина времени Почасовой"
                    Case 7
                        objEmployeeType.Name = "Половина времени наемных"
                End Select
            Else
                Select Case intIndex
                    Case 1
                        objEmployeeType.Name = "Administrator"
                    Case 2
                        objEmployeeType.Name = "Consultant"
                    Case 3
                        objEmployeeType.Name = "Contractor"
                    Case 4
                        objEmployeeType.Name = "Full-time Hourly"
                    Case 5
                        objEmployeeType.Name = "Full-time Salaried"
                    Case 6
                        objEmployeeType.Name = "Part-time Hourly"
                    Case 7
                        objEmployeeType.Name = "Part-time Salaried"
                End Select
            End If
            objEmployeeType.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone().TimeZoneValue))
            objEmployeeType.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
            objEmployeeType = objEmployeeTypes.Save(objEmployeeType)
            ' Only the id of the type created at index 1 is kept in gudEmployeeTypeId.
            ' SaveEmployeeType runs before SaveEmployee in every seeding sequence in this class.
            If (intIndex = 1) Then
                gudEmployeeTypeId = objEmployeeType.EmployeeTypeId
            End If
            objEmployeeType = Nothing
        Next
    End Sub

    ''' <summary>
    ''' Creates one default department with ID 1, named in Russian or English by the same "ru-RU"
    ''' test. It stores the saved record's DepartmentId in gudDepartmentId, which is set before
    ''' SaveEmployee runs in each seeding sequence.
    ''' </summary>
    Private Sub SaveDepartment(ByVal ObjAccount As Account)
        Dim objDepartment As New Department
        Dim objDepartments As New Departments
        objDepartment.AccountId = ObjAccount.AccountId
        If (ObjAccount.UserInterfaceLanguageId.ToString() = "ru-RU") Then
            objDepartment.Code = "По Умолчанию"
            objDepartment.Name = "Департамент по умолчанию"
        Else
            objDepartment.Code = "Default"
            objDepartment.Name = "Default Department"
        End If
        objDepartment.CreatedById = New Guid("00000000-0000-0000-0000-000000000000")
        objDepartment.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone().TimeZoneValue))
        objDepartment.ID = 1
        objDepartment.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjAccount.TimeZone().TimeZoneValue))
        objDepartment.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
        objDepartment = objDepartments.Save(objDepartment)
        gudDepartmentId = objDepartment.DepartmentId
    End Sub


#End Region
End Class
