Imports TTS
Imports System.Data.SqlClient
Imports System.Security
Imports System.Web
Imports System.Web.UI.WebControls

Public Class Login
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Set by btnLogin_Click from the trimmed text boxes and read later in the same request by the
    ''' verification methods and by SaveData for the login cookie.
    ''' </summary>
    Dim strLoginId As String
    Dim strPassword As String
    Dim objAccounts As New Accounts
    Dim colAccounts As New ArrayList
    ''' <summary>
    ''' Page fields are rebuilt on every request, so this starts False each time and only Page_Load,
    ''' which runs before btnLogin_Click, can turn it on.
    ''' </summary>
    Dim bFirstTime As Boolean = False
    ''' <summary>
    ''' Shared by both login paths and SaveData for the expiry, machine and user-count checks.
    ''' </summary>
    Dim objLicenseExecution As New LicenseExecution
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Both labels are hidden at the start of every request so a message shows only for the
        ' attempt just made.
        labInvalidLogin.Visible = False
        labExpireAccount.Visible = False
        Try
            ' Any failure here, such as an unreachable database, writes the exception message and
            ' source to the page and ends the response, so nothing below runs.
            colAccounts = objAccounts.GetAccounts(True, "", "ac0122d5-3eb2-4d37-adc4-ec6210805968", #1/1/1900#, "", "a1b12e00-02a0-41ad-a751-6f7d1bef48a8", #1/1/1900#, #1/1/1900#, 0, "", "", "", "", "", #1/1/1900#, "", "", "", "", "")
        Catch ex As Exception
            Response.Write("OOP! There is issue in installation of BraveTra application, kindly contact for support at support@bravetra.example or Live chat at www.bravetra.example  or  Call at  ")
            Response.Write("")
            Response.Write("Error Message : " + ex.Message)
            Response.Write("Error Source : " + ex.Source)
            Response.End()
        End Try
        ' No stored accounts means the installation is not yet activated: the activation panel is
        ' shown and the next login button click goes to SaveData instead of a normal login.
        If colAccounts.Count = 0 Then
            pActivation.Visible = True
            bFirstTime = True
        End If
        ' Default text for the expiry label; click handlers run after Page_Load, so any specific
        ' message they set replaces this for that request.
        labExpireAccount.Text = "Your Account has expired; please update your Account  at https://www.bravetra.example for further usage!"
        ' List items persist in view state across postbacks, so adding them again on a postback
        ' would duplicate the radio options.
        If Not IsPostBack Then
            FillType()
        End If
    End Sub
    ''' <summary>
    ''' Values 1 and 2 are the ones btnLogin_Click branches on to choose the employee or
    ''' client-employee login; Employee is preselected.
    ''' </summary>
    Private Sub FillType()
        Dim item1, item2 As New ListItem
        item1.Value = 1
        item1.Text = "Employee"
        item1.Selected = True
        item2.Value = 2
        item2.Text = "Client Employee"
        radType.Items.Add(item1)
        radType.Items.Add(item2)
    End Sub
    Protected Sub btnLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogin.Click
        strLoginId = Trim(txtEmailAddress.Text.ToString)
        strPassword = Trim(txtPassword.Text.ToString)
        ' In first-time mode the credentials and activation key go to the activation service
        ' regardless of the selected user type.
        If bFirstTime Then
            SaveData()
        Else
            ' Only values 1 and 2 from FillType are handled; any other selection does nothing.
            If radType.SelectedValue = 1 Then
                LoginEmployeeVerification()
            ElseIf radType.SelectedValue = 2 Then
                LoginClienttVerification()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Checks run in a fixed order and the first failing one decides the message: lookup result,
    ''' then activation panel, license expiry, machine MAC, allowed user count, and finally the
    ''' decrypted stored password; only when all pass is the session filled and the user redirected.
    ''' </summary>
    Private Sub LoginEmployeeVerification()
        Dim objEmployee As New Employee
        Dim objEmployees As New Employees
        Dim blnAccountExpired As Boolean = False
        Try
            objEmployee = objEmployees.LoginVerify(strLoginId, strPassword, False, blnAccountExpired)
        Catch ex As Exception
            Session("ses_objException") = ex
            ' Response.Redirect ends the response here, so the checks below never see the unset
            ' employee.
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' Any EmployeeId other than the all-zero Guid counts as a found employee; otherwise the
        ' expiry flag passed to LoginVerify decides which message is shown.
        If objEmployee.EmployeeId.ToString <> "00000000-0000-0000-0000-000000000000" Then
            ' If the panel is visible on this request, for example because Page_Load found no
            ' accounts, the entered activation key is processed instead of the license checks.
            If pActivation.Visible Then
                SaveData()
            Else
                If objLicenseExecution.ValidExpireDate(objEmployee.AccountId.ToString) Then

                    ' GetMAC recomputes this machine's address on every call, so a change in which
                    ' adapter is up first makes this comparison fail.
                    If objLicenseExecution.GetMac(objEmployee.AccountId.ToString) = GetMAC() Then
                        If objLicenseExecution.NumberOFEmployeeCreatationAllowForLogin(objEmployee.Account) Then
                            Dim objDecrpt As New Encryption.RijndaelEnhancedEncryptionForPassword()
                            ' Ordinal comparison is case-sensitive, so the trimmed typed password
                            ' must match the decrypted stored one exactly.
                            If String.Equals(strPassword, objDecrpt.PerformDecryption(objEmployee.Password.ToString), StringComparison.Ordinal) Then
                                ' Type 1 and the employee object are what mark an employee
                                ' session; the cookie keeps the login id for three days.
                                Session("ses_object_type") = 1
                                Session("ses_objEmployee") = objEmployee
                                Session("ses_Language_Culture") = objEmployee.Account.Language.Culture
                                Response.Cookies("TS_EmployeeLoginId").Value = strLoginId
                                Response.Cookies("TS_EmployeeLoginId").Expires = DateTime.Now.AddDays(3)

                                ' Redirect ends the response, so nothing after the success branch
                                ' runs.
                                Response.Redirect("Dashboard.aspx")
                            Else
                                labInvalidLogin.Visible = True
                            End If
                        Else

                            labExpireAccount.Text = "Your database has been altered, Therefore you are not able to Login. Kindly contact BraveTra"
                            labExpireAccount.Visible = True
                        End If
                    Else
                        labExpireAccount.Text = "Activation Key is not authrozed for this Machine, Kindly update your Activation Key from www.bravetra.example !"
                        labExpireAccount.Visible = True
                        pActivation.Visible = True
                    End If
                Else
                    ' Uses the default expiry text set in Page_Load and shows the activation panel
                    ' so a new key can be entered.
                    labExpireAccount.Visible = True
                    pActivation.Visible = True
                End If
            End If
        Else
            If blnAccountExpired Then
                labExpireAccount.Visible = True
                pActivation.Visible = True
            Else
                labInvalidLogin.Visible = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Follows the same check order as the employee path but has no activation-panel branch, uses
    ''' NumberOFEmployeeCreatationAllow for the user count, stores type 2 in session and lands on
    ''' TimesheetApproval.aspx; exceptions from LoginVerify are not caught here.
    ''' </summary>
    Private Sub LoginClienttVerification()
        Dim objClientEmployee As New TTS.ClientEmployee
        Dim objClientEmployees As New ClientEmployees
        Dim blnAccountExpired As Boolean = False
        objClientEmployee = objClientEmployees.LoginVerify(strLoginId, strPassword, blnAccountExpired)
        If objClientEmployee.ClientEmployeeId.ToString <> "00000000-0000-0000-0000-000000000000" Then

            If objLicenseExecution.ValidExpireDate(objClientEmployee.AccountId.ToString) Then

                If objLicenseExecution.GetMac(objClientEmployee.AccountId.ToString) = GetMAC() Then
                    If objLicenseExecution.NumberOFEmployeeCreatationAllow(objClientEmployee.Account) Then
                        Dim objDecrpt As New Encryption.RijndaelEnhancedEncryptionForPassword()
                        If String.Equals(strPassword, objDecrpt.PerformDecryption(objClientEmployee.Password.ToString), StringComparison.Ordinal) Then

                            Session("ses_object_type") = 2
                            Session("ses_objClientEmployee") = objClientEmployee
                            Session("ses_Language_Culture") = objClientEmployee.Account.Language.Culture

                            Response.Cookies("TS_ClientEmployeeLoginId").Value = strLoginId
                            Response.Cookies("TS_ClientEmployeeLoginId").Expires = DateTime.Now.AddDays(3)

                            Response.Redirect("TimesheetApproval.aspx")
                        Else
                            labInvalidLogin.Visible = True
                        End If
                    Else
                        labExpireAccount.Text = "Your database has been altered, Therefore you are not able to Login. Kindly contact BraveTra"
                        labExpireAccount.Visible = True
                    End If
                Else
                    labExpireAccount.Text = "Activation Key is not authrozed for this Machine, Kindly update your Activation Key from www.bravetra.example !"
                    labExpireAccount.Visible = True
                    pActivation.Visible = True
                End If
            Else
                ' Unlike the employee path, an expired license here shows only the default expiry
                ' text and leaves the activation panel hidden.
                labExpireAccount.Visible = True
            End If

        Else
            If blnAccountExpired Then
                labExpireAccount.Visible = True
            Else
                labInvalidLogin.Visible = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Activation path: sends the raw text box values and this machine's MAC to the activation web
    ''' service, and when it returns a final key plus one account row and one license row, stores
    ''' both locally and signs the user in as an employee.
    ''' </summary>
    Private Sub SaveData()

        Dim objWebService As New Activation.activationSoapClient
        Dim authSoap As New Activation.Authentication
        authSoap.AccountId = New Guid("00000000-0000-0000-0000-000000000000")
        ' These use the untrimmed text box values, unlike strLoginId and strPassword.
        authSoap.Password = txtPassword.Text
        authSoap.Username = txtEmailAddress.Text
        Dim dt1 As New System.Data.DataSet
        Dim strFinalKey As String = ""
        Dim strMacAddress As String = ""

        Dim objAccount As New TTS.Account
        Dim objAccounts As New Accounts
        Dim objEmployee As New Employee
        Try
            strMacAddress = GetMAC()
            ' Either service call failing redirects to ErrorPage.aspx before any local data is
            ' saved.
            dt1 = objWebService.GetAccount(txtEmailAddress.Text, txtPassword.Text, txtActivationKey.Text, authSoap)
            strFinalKey = objWebService.GetFinalActivationKey(txtEmailAddress.Text, txtPassword.Text, txtActivationKey.Text, strMacAddress, authSoap)
        Catch ex As Exception
            Session("ses_objException") = ex

            Response.Redirect("ErrorPage.aspx")
        End Try
        ' A returned final key is taken as activation success; without one, a missing dataset is
        ' reported as bad credentials and a present one as an invalid activation key.
        If strFinalKey IsNot Nothing Then
            ' Any table count other than two ends the method with no message shown.
            If dt1.Tables.Count = 2 Then

                ' Exactly one row is required in each table because SaveAccount and SaveLicense
                ' read only row 0.
                If dt1.Tables("tblAccount").Rows.Count = 1 And dt1.Tables("tblLicense").Rows.Count = 1 Then
                    Try
                        ' The account is saved before the license; if SaveLicense then fails, the
                        ' user is sent to ErrorPage.aspx and nothing here rolls back the saved
                        ' account.
                        objEmployee = SaveAccount(dt1.Tables("tblAccount"))
                        SaveLicense(dt1.Tables("tblLicense"), strFinalKey, strMacAddress)
                    Catch ex As Exception
                        Session("ses_objException") = ex

                        Response.Redirect("ErrorPage.aspx")
                    End Try
                    ' The newly saved license must still be unexpired before the activated user is
                    ' signed in with the same session values and cookie as a normal employee
                    ' login.
                    If objLicenseExecution.ValidExpireDate(objEmployee.AccountId.ToString) Then


                        Session("ses_object_type") = 1
                        Session("ses_objEmployee") = objEmployee
                        Session("ses_Language_Culture") = objEmployee.Account.Language.Culture
                        Response.Cookies("TS_EmployeeLoginId").Value = strLoginId
                        Response.Cookies("TS_EmployeeLoginId").Expires = DateTime.Now.AddDays(3)

                        Response.Redirect("Dashboard.aspx")

                    Else
                        labExpireAccount.Visible = True
                        pActivation.Visible = True
                    End If
                Else
                    labExpireAccount.Visible = True
                    labExpireAccount.Text = "Create you Account at www.bravetra.example for this Machine."
                End If

            End If
        ElseIf dt1 Is Nothing Then
            labInvalidLogin.Visible = True
        Else
            labExpireAccount.Visible = True
            labExpireAccount.Text = "Invalid Activation Key or Activation Key is not valid for this  Machine! <br> You should create new account at www.bravetra.example for this Machine."
        End If
    End Sub
    ''' <summary>
    ''' Copies the listed columns of the first account row into an Account and saves it through
    ''' SaveDownload, returning the Employee that SaveData then signs in.
    ''' </summary>
    Private Function SaveAccount(ByRef dtAccount As DataTable) As Employee
        Dim objAccount As New TTS.Account
        Dim objAccounts As New Accounts
        Dim objemployee As New Employee
        objAccount.AccountId = dtAccount.Rows(0)("AccountId")
        objAccount.StatusId = dtAccount.Rows(0)("StatusId")
        objAccount.StatusChangeDate = dtAccount.Rows(0)("StatusChangeDate")
        objAccount.LoginId = dtAccount.Rows(0)("LoginId")
        objAccount.AccountTypeId = dtAccount.Rows(0)("AccountTypeId")
        objAccount.StartDate = dtAccount.Rows(0)("StartDate")
        objAccount.ExpiryDate = dtAccount.Rows(0)("ExpiryDate")
        objAccount.NumberOfUser = dtAccount.Rows(0)("NumberOfUser")
        objAccount.PaymentCode = dtAccount.Rows(0)("PaymentCode")
        objAccount.Organization = dtAccount.Rows(0)("Organization")
        objAccount.Password = dtAccount.Rows(0)("Password")
        objAccount.InitialKey = dtAccount.Rows(0)("InitialKey")
        objAccount.PackageId = dtAccount.Rows(0)("PackageId")
        objAccount.CreationDate = dtAccount.Rows(0)("CreationDate")
        objAccount.OrganizationInformation = dtAccount.Rows(0)("OrganizationInformation")
        objAccount.Address1 = dtAccount.Rows(0)("Address1")
        objAccount.Address2 = dtAccount.Rows(0)("Address2")
        objAccount.StateProvince = dtAccount.Rows(0)("StateProvince")
        objAccount.City = dtAccount.Rows(0)("City")
        objAccount.CountryId = dtAccount.Rows(0)("CountryId")
        objAccount.Telephone = dtAccount.Rows(0)("Telephone")
        objAccount.Fax = dtAccount.Rows(0)("Fax")
        objAccount.CompanyURL = dtAccount.Rows(0)("CompanyURL")
        objAccount.CurrencyId = dtAccount.Rows(0)("CurrencyId")
        objAccount.UserInterfaceLanguageId = dtAccount.Rows(0)("UserInterfaceLanguageId")
        objAccount.TimeZoneId = dtAccount.Rows(0)("TimeZoneId")
        objAccount.EmailAddress = dtAccount.Rows(0)("EmailAddress")
        objAccount.FirstName = dtAccount.Rows(0)("FirstName")
        objAccount.MiddleName = dtAccount.Rows(0)("MiddleName")
        objAccount.LastName = dtAccount.Rows(0)("LastName")
        objAccount.ZipCode = dtAccount.Rows(0)("ZipCode")

        objemployee = objAccounts.SaveDownload(objAccount, True, True)
        Return objemployee
    End Function
    ''' <summary>
    ''' Builds the license from the service row, the final key from the service, the activation key
    ''' as typed and the MAC computed for this request, then saves it; a save failure redirects to
    ''' ErrorPage.aspx from here.
    ''' </summary>
    Private Sub SaveLicense(ByRef dtLicense As DataTable, strFinalKey As String, strMacAddress As String)
        Dim objLicense As New License
        Dim objLicenses As New Licenses
        objLicense.AccountId = dtLicense.Rows(0)("AccountId")
        objLicense.CreationDate = dtLicense.Rows(0)("CreationDate")
        objLicense.FinalKey = strFinalKey
        objLicense.InitialKey = txtActivationKey.Text
        objLicense.License_ClientMacAddress = strMacAddress
        objLicense.License_ProductId = dtLicense.Rows(0)("License_ProductId")
        objLicense.License_ProductKey = dtLicense.Rows(0)("License_ProductKey")
        objLicense.License_ProductName = dtLicense.Rows(0)("License_ProductName")
        objLicense.License_VersionMajor = dtLicense.Rows(0)("License_VersionMajor")
        objLicense.License_VersionMinner = dtLicense.Rows(0)("License_VersionMinner")
        objLicense.LicenseId = dtLicense.Rows(0)("LicenseId")
        objLicense.StatusId = dtLicense.Rows(0)("StatusId")
        Try
            objLicenses.Save(objLicense, False, True)
        Catch ex As Exception
            Session("ses_objException") = ex

            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub
    ''' <summary>
    ''' Returns the physical address of the first interface, in enumeration order, whose status is
    ''' Up, as uppercase hex without separators, so bytes 0A 1B 2C 3D 4E 5F give 0A1B2C3D4E5F; with
    ''' no interface up it returns an empty string. The first matching adapter is the one stored
    ''' with the license and compared again at login.
    ''' </summary>
    Private Function GetMAC() As String
        Dim strMac As String = ""
        Dim nics() As System.Net.NetworkInformation.NetworkInterface
        Dim nic As System.Net.NetworkInformation.NetworkInterface
        Dim i As Integer
        nics = System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
        For i = 0 To (nics.Length) - 1
            nic = nics(i)
            If nic.OperationalStatus = System.Net.NetworkInformation.OperationalStatus.Up Then
                strMac = strMac + nic.GetPhysicalAddress.ToString()
                ' Exit For keeps the result to a single adapter's address even though it is
                ' appended to strMac.
                Exit For
            End If
        Next
        Return strMac
    End Function
End Class
