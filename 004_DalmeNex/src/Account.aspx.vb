' Shows the signed-in user's account and activates a client copy from an activation key. Page_Load
' only checks Session("ses_object_type"), but every other step reads the account from
' Session("ses_objEmployee") and assumes it is present. On the first request Page_Load fills the
' package list, dates and user count. The update button runs SaveData, which sends the account's
' decrypted credentials, the typed key and this machine's MAC address to the activation web
' service. SaveAccount and SaveLicense then store the returned account and license rows. The
' disable button marks the account disabled and returns to login.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports Encryption
Imports System.Configuration.ConfigurationManager
Imports System.Web.UI

Public Class Account
    Inherits System.Web.UI.Page

    Dim strAccountTypeId As String = ""
    Dim objAccount As New TTS.Account
    Dim objAccounts As New TTS.Accounts
    Dim objPackage As New TTS.Package
    Dim objPackages As New TTS.Packages
    ''' <summary>
    ''' Filled from the session account on every request before PackageTypeDropDown reads it.
    ''' </summary>
    Dim strPackageId As String = ""
    Dim objEmployees As New TTS.Employees
    Dim objEncryption As New Encryption.RijndaelEnhancedEncryptionForPassword
    Dim objEncrypter As New TTS.Encrypter
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'Session Confirmation
        If Session("ses_object_type") Is Nothing Then
            ' Requests without a session go to the login page, so nothing below runs for them.
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        ' Runs on postbacks too, so the shared user controls get their privileges and headers on
        ' every request.
        LoadTag()
        strPackageId = Session("ses_objEmployee").Account.PackageId.ToString
        strAccountTypeId = Session("ses_objEmployee").Account.AccountTypeId.ToString

        ' Returning false from confirm cancels the postback, so the disable handler runs only
        ' after the user accepts.
        btnDisable.Attributes("onclick") = "javascript:return confirm('By this Action all records will be delete at Worklog.example. Are you sure to delete your account ? ')"
        ' First request only; on postbacks the text boxes and dropdown keep their posted values
        ' through view state.
        If Page.IsPostBack = False Then

            Dim tagNavigationUserControl As UserControl = Page.FindControl("tagNavigation")
            ' The implicit cast assumes the page holds a control with this ID of this type.
            Dim NavigationTag As NavigationTag = tagNavigationUserControl

            With NavigationTag
                .AddLink("Account", "Account.aspx") '// Add link to session list

            End With

            'For Menu highlight
            Dim tagMenutUserControl As UserControl = Page.FindControl("tagMenu")
            Dim MenuTag As MenuTag = tagMenutUserControl
            MenuTag.strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"
            MenuTag.strMenuItem = "Application Setup"
            MenuTag.strMenuSub = "Account"

            PackageTypeDropDown()


            ' ToShortDateString uses the server's current culture, so the shown format follows
            ' that culture.
            txtStartDate.Text = Session("ses_objEmployee").Account.StartDate.toshortdatestring
            txtExpiryDate.Text = Session("ses_objEmployee").Account.ExpiryDate.toshortdatestring

            txtNoOfUsers1.Text = Session("ses_objEmployee").Account.NumberOfUser.ToString
        End If
    End Sub

    ''' <summary>
    ''' Looks up three user controls by ID and sets file privileges and header text on them; each
    ''' must exist on the page with the matching type.
    ''' </summary>
    Sub LoadTag()
        Dim tagStartTagsUserControl As UserControl = Page.FindControl("tagStartTags")
        Dim StartTags As StartTags = tagStartTagsUserControl
        StartTags.SetFilePrivileges()

        Dim tagHeaderUserControl As UserControl = Page.FindControl("tagHeader")
        Dim HeaderTag As HeaderTag = tagHeaderUserControl
        HeaderTag.strHeader = "Account"

        'Form Tag for Action and Preview
        Dim tagFormA As UserControl = Page.FindControl("tagFormA")
        Dim FormTagA As FormTagA = tagFormA
        FormTagA.strHeader = "Account"
    End Sub
    ''' <summary>
    ''' Binds the packages returned for these fixed filter arguments, using PackageId as the item
    ''' value and Name as the text.
    ''' </summary>
    Private Sub PackageTypeDropDown()
        Dim objPackages As New TTS.Packages
        Dim lstPackage As New ArrayList

        lstPackage = objPackages.GetPackages("", "", 0, True, "a1b12e00-02a0-41ad-a751-6f7d1bef48a8")
        ddPackageType.DataSource = lstPackage
        ddPackageType.DataValueField = "PackageId"
        ddPackageType.DataTextField = "Name"

        ' For any other package the stored value is held until DataBind applies it, and DataBind
        ' raises an error if no bound item has that PackageId. For the excluded ID nothing is
        ' preselected, so the first item shows.
        If strPackageId <> "334cc5cb-9a2e-4e37-8fd9-3611967fb94a" Then
            ddPackageType.SelectedValue = strPackageId
        End If
        ddPackageType.DataBind()
    End Sub
    ''' <summary>
    ''' Sets the status to the disable ID, stamps the change time and saves the account, then sends
    ''' the user to login.
    ''' </summary>
    Protected Sub btnDisble_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim objAccount As New TTS.Account
        Dim objAccounts As New TTS.Accounts

        objAccount = Session("ses_objEmployee").Account

        objAccount.StatusId = New Guid("30c0ecbb-ef4c-405f-96c1-e18f5be92439") ' // Id of Disable

        ' Now() is server-local time, converted into the user's zone; for example 10:00 on a UTC
        ' server becomes 15:30 for a UTC+05:30 zone. An unknown zone ID makes
        ' FindSystemTimeZoneById throw.
        objAccount.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))

        objAccount = objAccounts.Save(objAccount, False, True)

        Response.Redirect("Login.aspx")
    End Sub

    ''' <summary>
    ''' A non-empty final key plus a dataset with two tables of one row each leads to both saves. An
    ''' empty key shows the refusal message; any other table shape shows nothing, so btnUpdate_Click
    ''' redirects.
    ''' </summary>
    Private Sub SaveData()
        Dim objAccount As New TTS.Account
        Dim objAccounts As New TTS.Accounts

        objAccount = Session("ses_objEmployee").Account

        '==To Activate Client Version
        Dim objActivation As New Activation.activationSoapClient
        Dim auth = New Activation.Authentication()
        auth.AccountId = New Guid("00000000-0000-0000-0000-000000000000")
        ' The stored password is encrypted; the service calls below each decrypt it again to send
        ' plain text.
        auth.Password = objEncryption.PerformDecryption(objAccount.Password)
        auth.Username = objAccount.LoginId
        Dim ds As New DataSet
        Dim obj_FinalActivationKey As String = ""
        Dim strMac As String = ""

        Dim objEmployee As New TTS.Employee
        Try
            ' The MAC is read first so the final key the service returns is tied to this machine's
            ' address.
            strMac = GetMAC()
            ds = objActivation.GetAccount(objAccount.LoginId, objEncryption.PerformDecryption(objAccount.Password), txtActivationKey.Text, auth)
            obj_FinalActivationKey = objActivation.GetFinalActivationKey(objAccount.LoginId, objEncryption.PerformDecryption(objAccount.Password), txtActivationKey.Text, strMac, auth)


        Catch ex As Exception
            ' ErrorPage.aspx reads the exception from this session key.
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        'Save account
        If Not String.IsNullOrEmpty(obj_FinalActivationKey) Then
            If ds.Tables.Count = 2 Then
                ' Both tables are looked up by name; the non-short-circuit And evaluates both row
                ' counts.
                If ds.Tables("tblAccount").Rows.Count = 1 And ds.Tables("tblLicense").Rows.Count = 1 Then
                    Try
                        ' The account is saved before the license, so a failure in SaveAccount
                        ' leaves no license row.
                        objEmployee = SaveAccount(ds.Tables("tblAccount"))
                        SaveLicense(ds.Tables("tblLicense"), obj_FinalActivationKey, strMac)
                    Catch ex As Exception
                        Session("ses_objException") = ex
                        Response.Redirect("ErrorPage.aspx")
                    End Try

                Else
                    labExpireAccount.Visible = True
                    labExpireAccount.Text = "Create you Account at www.worklog.example for this Machine."
                End If
            End If
        Else
            labExpireAccount.Visible = True
            labExpireAccount.Text = "Invalid Activation Key or Activation Key is not valid for this  Machine! <br> You should create new account at www.worklog.example for this Machine."
        End If
        '==================End ActivationKey
    End Sub
    ''' <summary>
    ''' Copies the first row's columns by name into a new Account. Every listed column must exist
    ''' and hold a value convertible to its property, or the assignment throws before anything is
    ''' saved.
    ''' </summary>
    Private Function SaveAccount(ByRef dtAccount As DataTable) As TTS.Employee
        Dim objAccount As New TTS.Account
        Dim objAccounts As New TTS.Accounts
        Dim objEmployee As New TTS.Employee


        objAccount.AccountId = dtAccount.Rows(0).Item("AccountId")
        objAccount.StatusId = dtAccount.Rows(0).Item("StatusId")
        objAccount.StatusChangeDate = dtAccount.Rows(0).Item("StatusChangeDate")
        objAccount.LoginId = dtAccount.Rows(0).Item("LoginId")
        objAccount.AccountTypeId = dtAccount.Rows(0).Item("AccountTypeId")
        objAccount.StartDate = dtAccount.Rows(0).Item("StartDate")
        objAccount.ExpiryDate = dtAccount.Rows(0).Item("ExpiryDate")
        objAccount.NumberOfUser = dtAccount.Rows(0).Item("NumberOfUser")
        objAccount.PaymentCode = dtAccount.Rows(0).Item("PaymentCode")
        objAccount.Organization = dtAccount.Rows(0).Item("Organization")
        objAccount.Password = dtAccount.Rows(0).Item("Password")
        objAccount.InitialKey = dtAccount.Rows(0).Item("InitialKey")
        objAccount.PackageId = dtAccount.Rows(0).Item("PackageId")
        objAccount.CreationDate = dtAccount.Rows(0).Item("CreationDate")
        objAccount.OrganizationInformation = dtAccount.Rows(0).Item("OrganizationInformation")
        objAccount.Address1 = dtAccount.Rows(0).Item("Address1")
        objAccount.Address2 = dtAccount.Rows(0).Item("Address2")
        objAccount.StateProvince = dtAccount.Rows(0).Item("StateProvince")
        objAccount.City = dtAccount.Rows(0).Item("City")
        objAccount.CountryId = dtAccount.Rows(0).Item("CountryId")
        objAccount.Telephone = dtAccount.Rows(0).Item("Telephone")
        objAccount.Fax = dtAccount.Rows(0).Item("Fax")
        objAccount.CompanyURL = dtAccount.Rows(0).Item("CompanyURL")
        objAccount.CurrencyId = dtAccount.Rows(0).Item("CurrencyId")
        objAccount.UserInterfaceLanguageId = dtAccount.Rows(0).Item("UserInterfaceLanguageId")
        objAccount.TimeZoneId = dtAccount.Rows(0).Item("TimeZoneId")
        objAccount.EmailAddress = dtAccount.Rows(0).Item("EmailAddress")
        objAccount.FirstName = dtAccount.Rows(0).Item("FirstName")
        objAccount.MiddleName = dtAccount.Rows(0).Item("MiddleName")
        objAccount.LastName = dtAccount.Rows(0).Item("LastName")
        objAccount.ZipCode = dtAccount.Rows(0).Item("ZipCode")

        ' SaveDownload stores the account and returns the resulting Employee.
        objEmployee = objAccounts.SaveDownload(objAccount, True, True)
        Return objEmployee

    End Function
    ''' <summary>
    ''' Builds a License from the first row of the service's license table, adding the final key and
    ''' MAC address passed in. It saves through Licenses and routes failures to the error page the
    ''' same way SaveData does.
    ''' </summary>
    Private Sub SaveLicense(ByRef dtLicense As DataTable, ByVal strFinalKey As String, ByVal strMacAddress As String)
        Dim objLicense As New TTS.License
        Dim objLicenses As New TTS.Licenses

        objLicense.AccountId = dtLicense.Rows(0).Item("AccountId")
        objLicense.CreationDate = dtLicense.Rows(0).Item("CreationDate")
        objLicense.FinalKey = strFinalKey
        ' Reads the key from the text box again, so it matches the key sent to the service in this
        ' same request.
        objLicense.InitialKey = txtActivationKey.Text
        objLicense.License_ClientMacAddress = strMacAddress
        objLicense.License_ProductId = dtLicense.Rows(0).Item("License_ProductId")
        objLicense.License_ProductKey = dtLicense.Rows(0).Item("License_ProductKey")
        objLicense.License_ProductName = dtLicense.Rows(0).Item("License_ProductName")
        objLicense.License_VersionMajor = dtLicense.Rows(0).Item("License_VersionMajor")
        objLicense.License_VersionMinner = dtLicense.Rows(0).Item("License_VersionMinner")
        objLicense.LicenseId = dtLicense.Rows(0).Item("LicenseId")
        objLicense.StatusId = dtLicense.Rows(0).Item("StatusId")
        Try
            objLicenses.Save(objLicense, False, True)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub
    ''' <summary>
    ''' Returns the physical address of the first interface, in GetAllNetworkInterfaces order, whose
    ''' status is Up. The address is hex digits without separators, such as "001A2B3C4D5E". It is an
    ''' empty string when no interface is up.
    ''' </summary>
    Private Function GetMAC() As String
        Dim SMacAddress As String = ""
        For Each nic As System.Net.NetworkInformation.NetworkInterface In System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces
            If nic.OperationalStatus = System.Net.NetworkInformation.OperationalStatus.Up Then
                SMacAddress = SMacAddress & nic.GetPhysicalAddress.ToString
                ' Exit For keeps only one address, so the concatenation never joins two.
                Exit For

            End If
        Next
        Return SMacAddress
    End Function

    Private Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdate.Click
        SaveData()
        ' The redirect reloads the page, so Page_Load refills the fields from session. A refused
        ' key stays on the page with its message.
        If Not labExpireAccount.Visible Then Response.Redirect("Account.aspx")
    End Sub
End Class
