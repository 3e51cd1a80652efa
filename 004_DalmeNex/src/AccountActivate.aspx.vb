Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports TTS

''' <summary>
''' Lets an employee sign in again to change their account's package and then sends them to the
''' 2Checkout purchase page. A login postback checks the typed password against the decrypted stored
''' one, keeps the employee id in ViewState, shows the package panel and fills it from the account's
''' current package, dates and user count. Changing the monthly package, package type or user count
''' recomputes the shown price through SetAmount. The update button reloads the employee from the
''' ViewState id and redirects to a checkout URL carrying the product, quantity and the account's
''' billing details.
''' </summary>
Public Class AccountActivate
    Inherits System.Web.UI.Page

    Private strAccountTypeId As String = ""

    Dim objAccount As New TTS.Account
    Dim objAccounts As New TTS.Accounts

    Dim objPackage As New TTS.Package
    Dim objPackages As New TTS.Packages
    ''' <summary>
    ''' Set from the signed-in account in ActivateAccountInfo and read by PackageTypeDropDown to
    ''' preselect the current package, so it holds a value only during the login postback.
    ''' </summary>
    Dim strPackageId As String = ""

    Dim objEmployees As New TTS.Employees

    Dim objApplicationPayment As New TTS.ApplicationPayment 'New-CS
    Dim objApplicationPayments As New TTS.ApplicationPayments 'New-CS

    Dim objEmployee As New TTS.Employee
    ''' <summary>
    ''' Filled, trimmed, by btnLogin_Click before LoginEmployeeVerification reads them.
    ''' </summary>
    Dim strLoginId, strPassword As String

    ''' <summary>
    ''' Runs on every request, so the invalid-login label shows only on the postback where a failed
    ''' login made it visible.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.labInvalidLogin.Visible = False
    End Sub

    ''' <summary>
    ''' If the lookup throws, the exception goes into session and the request is redirected to the
    ''' error page, so the checks below run only after a successful call.
    ''' </summary>
    Private Sub LoginEmployeeVerification()
        Try
            objEmployee = objEmployees.LoginVerifyDisableAccount(strLoginId, strPassword, False)

        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' An employee that was not found has an empty EmployeeId; that case and a password
        ' mismatch show the same invalid-login label.
        If objEmployee.EmployeeId <> System.Guid.Empty Then
            ' The stored password is decrypted and compared ordinally, so case matters, and an
            ' empty stored password always fails.
            If Not String.IsNullOrEmpty(objEmployee.Password) AndAlso String.Equals(strPassword, New Encryption.RijndaelEnhancedEncryptionForPassword().PerformDecryption(objEmployee.Password), StringComparison.Ordinal) Then 'sucess  

                Me.PackagesInfo.Visible = True
                Me.Verification.Visible = False
                ' Page fields are rebuilt on each request, so the id is kept in ViewState for
                ' btnUpdate_Click to reload the employee.
                ViewState.Item("EmpId") = objEmployee.EmployeeId
                ActivateAccountInfo()
            Else
                labInvalidLogin.Visible = True
            End If
        Else
            labInvalidLogin.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Needs objEmployee to hold the signed-in employee. Both dropdowns are bound before SetAmount
    ''' runs because SetAmount reads their SelectedValue.
    ''' </summary>
    Sub ActivateAccountInfo()

        strPackageId = objEmployee.Account.PackageId.ToString
        strAccountTypeId = objEmployee.Account.AccountTypeId.ToString
        Call MonthlyPackageDropDown()
        Call PackageTypeDropDown()
        ' The user-count box is prefilled with the account's current count only for the package
        ' whose price is multiplied by the user count; for any other package it is disabled.
        If strPackageId <> "1671513e-b01c-4343-8c16-94a2dc1395c4" Then
            Me.txtNoOfUsers.Enabled = False
        Else
            Me.txtNoOfUsers.Text = objEmployee.Account.NumberOfUser.ToString
        End If
        Call SetAmount()
        Me.txtStartDate.Text = objEmployee.Account.StartDate.ToShortDateString
        Me.txtExpiryDate.Text = objEmployee.Account.ExpiryDate.ToShortDateString
        Me.txtNoOfUsers1.Text = objEmployee.Account.NumberOfUser.ToString

    End Sub

    ''' <summary>
    ''' Binds the packages from GetPackages to the package-type list, keyed by PackageId and showing
    ''' Name.
    ''' </summary>
    Private Sub PackageTypeDropDown()

        Dim objPackages As New TTS.Packages
        Dim arrPackages As New ArrayList
        arrPackages = objPackages.GetPackages("", "", 0, True, "")

        ddPackageType.DataSource = arrPackages
        ddPackageType.DataValueField = "PackageId"
        ddPackageType.DataTextField = "Name"

        ' When the account has this one package id, nothing is preselected and the list keeps its
        ' first item; otherwise the account's package becomes the selection when DataBind applies
        ' the value.
        If strPackageId <> "334cc5cb-9a2e-4e37-8fd9-3611967fb94a" Then
            Me.ddPackageType.SelectedValue = strPackageId
        End If
        ddPackageType.DataBind()
    End Sub

    ''' <summary>
    ''' Binds the monthly packages keyed by MonthlyPackageId; nothing is preselected, so the first
    ''' item sets the price until the user changes it.
    ''' </summary>
    Private Sub MonthlyPackageDropDown()

        Dim objMonthlyPackages As New TTS.MonthlyPackages
        Dim arrMonthlyPackages As New ArrayList
        arrMonthlyPackages = objMonthlyPackages.GetMonthlyPackages(True, "", "")

        ddMonthlyPackage.DataSource = arrMonthlyPackages
        ddMonthlyPackage.DataValueField = "MonthlyPackageId"
        ddMonthlyPackage.DataTextField = "Name"

        ddMonthlyPackage.DataBind()

    End Sub

    ''' <summary>
    ''' Looks up the price for the chosen monthly package and package type pair. Only two package
    ''' ids are priced; for any other id the label keeps its previous text.
    ''' </summary>
    Private Sub SetAmount()
        If (ddPackageType.SelectedValue = "1671513e-b01c-4343-8c16-94a2dc1395c4") Then
            objApplicationPayment = objApplicationPayments.GetApplicationPayment(ddMonthlyPackage.SelectedValue, ddPackageType.SelectedValue)

            ' The price is multiplied by the user count, and a blank box counts as zero: an amount
            ' of 10 with a count of 3 shows US$ 30, and a blank box shows US$ 0.
            Me.labAmount.Text = "US$ " & objApplicationPayment.Amount * CInt(IIf(txtNoOfUsers.Text.Length > 0, txtNoOfUsers.Text, 0))

        ElseIf (ddPackageType.SelectedValue = "68ac48eb-bc37-4371-8c8c-e20c62128704") Then
            objApplicationPayment = objApplicationPayments.GetApplicationPayment(ddMonthlyPackage.SelectedValue, ddPackageType.SelectedValue)

            ' This package has a flat price, shown without any multiplication.
            Me.labAmount.Text = "US$ " & objApplicationPayment.Amount

        End If
    End Sub

    ''' <summary>
    ''' Reloads the employee by the id kept in ViewState at login, because objEmployee is a new,
    ''' empty object on this postback.
    ''' </summary>
    Protected Sub btnUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            objEmployee = objEmployees.GetById(ViewState.Item("EmpId").ToString)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' A per-user purchase needs a count; when the box is blank the LabID label is shown and no
        ' redirect happens.
        If (ddPackageType.SelectedValue = "1671513e-b01c-4343-8c16-94a2dc1395c4") And txtNoOfUsers.Text.Length = 0 Then
            LabID.Visible = True

        Else
            ' Both branches append the same billing fields from the account and differ only in
            ' quantity: the user count for the per-user package and 1 for the other. A package id
            ' outside these two leaves the page unchanged.
            Dim strPaymentUrl As String = "https://www.2checkout.com/checkout/purchase?sid=YOUR_SELLER_ID"
            If (ddPackageType.SelectedValue = "1671513e-b01c-4343-8c16-94a2dc1395c4") Then 'Retail,New-CS,Start
                objApplicationPayment = objApplicationPayments.GetApplicationPayment(ddMonthlyPackage.SelectedValue, ddPackageType.SelectedValue)
                ' product_id is the checkout product id stored with the price row,
                ' merchant_order_id carries the account id, and merchant_product_id carries the
                ' price row's ProductId.
                strPaymentUrl = strPaymentUrl & "&product_id=" & objApplicationPayment.TwoCoId.ToString
                strPaymentUrl = strPaymentUrl & "&quantity=" & CInt(txtNoOfUsers.Text)
                strPaymentUrl = strPaymentUrl & "&fixed=Y"
                strPaymentUrl = strPaymentUrl & "&merchant_order_id=" & objEmployee.AccountId.ToString
                strPaymentUrl = strPaymentUrl & "&card_holder_name=" & objEmployee.Account.FirstName.ToString & " " & objEmployee.Account.MiddleName & " " & objEmployee.Account.LastName
                strPaymentUrl = strPaymentUrl & "&street_address=" & objEmployee.Account.Address1
                strPaymentUrl = strPaymentUrl & "&city=" & objEmployee.Account.City
                strPaymentUrl = strPaymentUrl & "&country=" & objEmployee.Account.Country.Name
                strPaymentUrl = strPaymentUrl & "&email=" & objEmployee.Account.EmailAddress
                strPaymentUrl = strPaymentUrl & "&phone=" & objEmployee.Account.Telephone
                strPaymentUrl = strPaymentUrl & "&middle_initial=" & objEmployee.Account.MiddleName
                strPaymentUrl = strPaymentUrl & "&state=" & objEmployee.Account.StateProvince
                strPaymentUrl = strPaymentUrl & "&last_name=" & objEmployee.Account.LastName
                strPaymentUrl = strPaymentUrl & "&zip=" & objEmployee.Account.ZipCode
                strPaymentUrl = strPaymentUrl & "&merchant_product_id=" & objApplicationPayment.ProductId
                strPaymentUrl = strPaymentUrl & "&street_address2=" & objEmployee.Account.Address2
                strPaymentUrl = strPaymentUrl & "&first_name=" & objEmployee.Account.FirstName

                Response.Redirect(strPaymentUrl)
            ElseIf (ddPackageType.SelectedValue = "68ac48eb-bc37-4371-8c8c-e20c62128704") Then 'Company,New-CS,Gold
                objApplicationPayment = objApplicationPayments.GetApplicationPayment(ddMonthlyPackage.SelectedValue, ddPackageType.SelectedValue)
                strPaymentUrl = strPaymentUrl & "&product_id=" & objApplicationPayment.TwoCoId.ToString
                strPaymentUrl = strPaymentUrl & "&quantity=1"
                strPaymentUrl = strPaymentUrl & "&fixed=Y"
                strPaymentUrl = strPaymentUrl & "&merchant_order_id=" & objEmployee.AccountId.ToString
                strPaymentUrl = strPaymentUrl & "&card_holder_name=" & objEmployee.Account.FirstName.ToString & " " & objEmployee.Account.MiddleName & " " & objEmployee.Account.LastName
                strPaymentUrl = strPaymentUrl & "&street_address=" & objEmployee.Account.Address1
                strPaymentUrl = strPaymentUrl & "&city=" & objEmployee.Account.City
                strPaymentUrl = strPaymentUrl & "&country=" & objEmployee.Account.Country.Name
                strPaymentUrl = strPaymentUrl & "&email=" & objEmployee.Account.EmailAddress
                strPaymentUrl = strPaymentUrl & "&phone=" & objEmployee.Account.Telephone
                strPaymentUrl = strPaymentUrl & "&middle_initial=" & objEmployee.Account.MiddleName
                strPaymentUrl = strPaymentUrl & "&state=" & objEmployee.Account.StateProvince
                strPaymentUrl = strPaymentUrl & "&last_name=" & objEmployee.Account.LastName
                strPaymentUrl = strPaymentUrl & "&zip=" & objEmployee.Account.ZipCode
                strPaymentUrl = strPaymentUrl & "&merchant_product_id=" & objApplicationPayment.ProductId
                strPaymentUrl = strPaymentUrl & "&street_address2=" & objEmployee.Account.Address2
                strPaymentUrl = strPaymentUrl & "&first_name=" & objEmployee.Account.FirstName

                Response.Redirect(strPaymentUrl)
            End If

        End If
    End Sub

    ''' <summary>
    ''' This handler and the two below recompute the shown price, so it follows the current monthly
    ''' package, package type and user count.
    ''' </summary>
    Protected Sub ddMonthlyPackage_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Call SetAmount()
    End Sub

    ''' <summary>
    ''' Keeps the user-count box editable only for the per-user package, matching the rule applied
    ''' in ActivateAccountInfo.
    ''' </summary>
    Protected Sub ddPackageType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If (ddPackageType.SelectedValue <> "1671513e-b01c-4343-8c16-94a2dc1395c4") Then
            Me.txtNoOfUsers.Enabled = False
        Else
            Me.txtNoOfUsers.Enabled = True
        End If
        Call SetAmount()
    End Sub

    Protected Sub txtNoOfUsers_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Call SetAmount()

    End Sub

    ''' <summary>
    ''' Both inputs are trimmed, so spaces around the typed password are dropped before it is
    ''' compared with the stored one.
    ''' </summary>
    Protected Sub btnLogin_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        strLoginId = Trim(txtEmailAddress.Text.ToString)
        strPassword = Trim(txtPassword.Text.ToString)

        Call LoginEmployeeVerification()

    End Sub

End Class
