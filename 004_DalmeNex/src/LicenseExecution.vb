' Answers licence questions for an account by reading the first licence record returned for it and
' asking the shared Encrypter to pull values out of that record's FinalKey. ValidExpireDate
' compares the key's expiry with a stored expiry date, and GetMac returns the key's client MAC.
' The private user count feeds the two employee checks, which count the account's employees and
' compare the two numbers. When an account has no licence record, the lookups fall back to False,
' zero or an empty string.
Imports Microsoft.VisualBasic
Imports TTS
Public Class LicenseExecution
    Dim objEncrypter As New Encrypter
    'checks that the licence key has not expired
    Public Function ValidExpireDate(ByVal m_gudAccountId As String) As Boolean
        Dim objLicense As New License
        Dim objLicenses As New Licenses
        Dim lstLicenses As New ArrayList
        Dim blnValidateDate As Boolean = False
        ' Only item 0 of the returned list is read, so if one account has several records the
        ' others are ignored.
        lstLicenses = objLicenses.GetLicenses(True, "", "", "", 0, "", "", 0, 0, "", "ac0122d5-3eb2-4d37-adc4-ec6210805968", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", m_gudAccountId, "", "")
        If lstLicenses.Count > 0 Then
            objLicense = lstLicenses.Item(0)
            Dim datExpiryDateOfWhileUploadingLicKey = objLicenses.GetExpiryDate(objLicense.LicenseId.ToString)
            ' DateDiff counts whole days from the stored expiry to the key's expiry date: a key
            ' date two days after the stored date gives 2, and two days before gives -2.
            Dim difference = DateDiff(DateInterval.Day, datExpiryDateOfWhileUploadingLicKey, objEncrypter.GetExpriDate(objLicense.FinalKey, True).Date)
            ' Greater than -1 means zero or more, so a key date on or after the stored date passes
            ' and any earlier key date fails.
            If difference > -1 Then
                blnValidateDate = True
            End If
        End If
        Return blnValidateDate
    End Function
    'gets the number of users that the licence key allows
    Private Function ValidateNumberOfUser(ByVal m_gudAccountId As String) As Integer

        Dim objLicense As New License
        Dim lstLicenses As New ArrayList
        Dim objLicenses As New Licenses
        Dim dtNoOfUser As Integer = 0
        lstLicenses = objLicenses.GetLicenses(True, "", "", "", 0, "", "", 0, 0, "", "ac0122d5-3eb2-4d37-adc4-ec6210805968", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", m_gudAccountId, "", "")
        If lstLicenses.Count > 0 Then
            objLicense = lstLicenses.Item(0)
            ' Stays 0 when the account has no licence record, which makes the creation check below
            ' always return False.
            dtNoOfUser = objEncrypter.GetNumberOfUsers(objLicense.FinalKey, True)
        End If
        Return dtNoOfUser

    End Function
    'checks number of Employees allows
    Public Function NumberOFEmployeeCreatationAllow(ByVal objAccount As TTS.Account) As Boolean
        Dim blnValidate As Boolean = False
        Dim lstEmployee As New ArrayList
        Dim objEmployees As New Employees
        Dim objAccounts As New Accounts
        lstEmployee = objEmployees.GetEmployees(True, "", "", "", "", "", "", "", "", "", "ac0122d5-3eb2-4d37-adc4-ec6210805968", #1/1/1900#, "", "", "", "", "", "", objAccount.AccountId.ToString, 0, "", "", "", "", "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, False, "", "", "", 0D, "", 0D, #1/1/1900#, #1/1/1900#, "", False, "", "", "", #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")
        Dim dtblNoOfUser = ValidateNumberOfUser(objAccount.AccountId.ToString)
        Dim intLstEmployeeCount = lstEmployee.Count
        ' Strict comparison: with a limit of 5, creation is allowed while 4 or fewer employees
        ' exist and refused once there are 5.
        If dtblNoOfUser > intLstEmployeeCount Then
            blnValidate = True
        End If
        Return blnValidate
    End Function
    ' check for number of employee create permit when user try to login and in that case no user created in system then also 
    ' allow that user to get login
    Public Function NumberOFEmployeeCreatationAllowForLogin(ByVal objAccount As TTS.Account) As Boolean
        Dim blnValidate As Boolean = False
        Dim lstEmployee As New ArrayList
        Dim objEmployees As New Employees
        Dim objAccounts As New Accounts
        lstEmployee = objEmployees.GetEmployees(True, "", "", "", "", "", "", "", "", "", "ac0122d5-3eb2-4d37-adc4-ec6210805968", #1/1/1900#, "", "", "", "", "", "", objAccount.AccountId.ToString, 0, "", "", "", "", "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, False, "", "", "", 0D, "", 0D, #1/1/1900#, #1/1/1900#, "", False, "", "", "", #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")
        Dim dtblNoOfUser = ValidateNumberOfUser(objAccount.AccountId.ToString)
        Dim intLstEmployeeCount = lstEmployee.Count
        ' Unlike the creation check, equality passes here, so a limit of 5 with 5 employees allows
        ' login. An account with no employees also passes even when the limit is 0 because no
        ' licence record exists.
        If dtblNoOfUser >= intLstEmployeeCount Then
            blnValidate = True
        End If
        Return blnValidate
    End Function
    Public Function GetMac(ByVal m_gudAccountId As String) As String
        Dim objLicense As New License
        Dim lstLicenses As New ArrayList
        Dim objLicenses As New Licenses
        Dim stMac As String = ""
        lstLicenses = objLicenses.GetLicenses(True, "", "", "", 0, "", "", 0, 0, "", "ac0122d5-3eb2-4d37-adc4-ec6210805968", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", m_gudAccountId, "", "")
        If lstLicenses.Count > 0 Then
            objLicense = lstLicenses.Item(0)
            ' An empty string is returned when the account has no licence record.
            stMac = objEncrypter.GetClientMAC(objLicense.FinalKey)
        End If

        Return stMac
    End Function

End Class
