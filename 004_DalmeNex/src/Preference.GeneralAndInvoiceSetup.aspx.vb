' Code-behind for the preferences page that loads, edits and saves three per-account records:
' organization details, general preferences and invoice setup. Each record follows the same path:
' the *DropDown routines fill lists from TTS collections, the SetValue* routines fetch the record
' by the session account id and push its values into the controls, the GetValuse* routines copy
' the controls back into the page-level record object and stamp audit fields, and the SaveValues*
' routines persist it. The Set*Dropdown helpers only select an existing item, so the matching list
' must be bound before the record is shown. A logo upload is resized, held in session as PNG bytes
' and consumed by the next general-preferences save.
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Web
Imports System.Web.UI.WebControls
Imports TTS

Partial Public Class Preference
    Inherits System.Web.UI.Page

#Region "Organization"
    ''' <summary>
    ''' Copies the organization form into objOrganization, and also saves the chosen time zone
    ''' straight onto the account record, so that part is written even if SaveValuesOrganization
    ''' later fails.
    ''' </summary>
    Private Sub GetValuseOrganization(Optional ByVal bEdit As Boolean = False)
        ' An AccountId still equal to Nothing marks a record never saved, so it gets creation
        ' audit fields; otherwise only modification fields are stamped.
        If objOrganization.AccountId = Nothing Then
            objOrganization.OrganizationId = Nothing
            ' New records always start with this fixed status id; the same literal is used for
            ' general preferences and invoice setup.
            objOrganization.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
            ' Timestamps are in the logged-in employee's time zone from the session, not server
            ' time; FindSystemTimeZoneById throws if that id is unknown to the machine.
            objOrganization.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objOrganization.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
            objOrganization.CreationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        Else
            objOrganization.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objOrganization.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
        End If
        ' AccountId is always overwritten from the session, so after this call the record counts
        ' as existing and a later call takes the modification branch.
        objOrganization.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
        objOrganization.Name = txtName.Text
        objOrganization.Email = txtEmail.Text
        objOrganization.Address1 = txtAddress1.Text
        objOrganization.Address2 = txtAddress2.Text
        objOrganization.ZipCode = txtZipCode.Text
        objOrganization.City = txtCity.Text
        objOrganization.CountryId = DropDownValue(ddCountry)
        objOrganization.Telephones = txtTelephone.Text
        objOrganization.Fax = txtFax.Text
        objOrganization.TimeZoneId = DropDownValue(ddTimeZone)
        Dim objAccount As New TTS.Account
        Dim objAccounts As New TTS.Accounts
        ' The Account created just above is replaced by the fetched one; only its TimeZoneId is
        ' changed before saving.
        objAccount = CType(objAccounts.GetById(Session("ses_objEmployee").AccountId.ToString), TTS.Account)
        objAccount.TimeZoneId = DropDownValue(ddTimeZone)
        objAccounts.Save(objAccount, True, True)
    End Sub

    ''' <summary>
    ''' Returns the selected item's value as a Guid, or Guid.Empty when the list has no items,
    ''' because the function result is never assigned in that case. A value that is not a GUID
    ''' string makes New Guid throw FormatException.
    ''' </summary>
    Private Function DropDownValue(ByRef dd As DropDownList) As Guid
        If dd.Items.Count > 0 Then
            DropDownValue = New Guid(dd.SelectedItem.Value)
        End If
    End Function

    ''' <summary>
    ''' Only TSException is caught and sent to the error page with the exception in session; any
    ''' other exception propagates to the caller.
    ''' </summary>
    Private Sub SaveValuesOrganization()
        Try
            objOrganizations.Save(objOrganization, False, True)
        Catch ex As TTS.TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub
#End Region '/Organization

#Region "Page Size"
    ''' <summary>
    ''' Binds the page size list, using PageSizeId as the value and Size as the text; the empty
    ''' string is passed as the lookup filter.
    ''' </summary>
    Private Sub PageSizeDropDown()

        Dim objPageSizes As New TTS.PageSizes
        Dim objPageSizeList As New ArrayList
        Try
            objPageSizeList = objPageSizes.GetPageSizes("")
        Catch ex As Exception
            Session("ses_objException") = ex
            ' Response.Redirect(url) ends the response, so the binding below does not run after a
            ' load failure.
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddPageSize.DataSource = objPageSizeList
        ddPageSize.DataValueField = "PageSizeId"
        ddPageSize.DataTextField = "Size"
        ddPageSize.DataBind()
    End Sub

    ''' <summary>
    ''' Selects the stored page size only when a preferences record exists for the account. The
    ''' match compares strings, so item values must use Guid.ToString's lowercase hyphenated form;
    ''' with no match the current selection is left unchanged.
    ''' </summary>
    Private Sub SetPageSizeDropdown()
        Dim intLoop As Integer
        If objGeneralPreferences.AccountId <> Nothing Then
            For intLoop = 0 To ddPageSize.Items.Count - 1
                If objGeneralPreferences.PageSizeId.ToString = ddPageSize.Items(intLoop).Value Then
                    ddPageSize.SelectedIndex = intLoop
                    ddPageSize.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub
#End Region '/Page Size

#Region "Currency Symbol"
    ''' <summary>
    ''' Binds currency choices with CurrencyId as the value and Symbol as the text.
    ''' </summary>
    Private Sub CurrencySymbDropDown()

        Dim objCurrencySymbs As New TTS.Currencys
        Dim objCurrencySymbList As New ArrayList
        Try
            objCurrencySymbList = objCurrencySymbs.GetCurrencys("", "", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddCurrencySymb.DataSource = objCurrencySymbList
        ddCurrencySymb.DataValueField = "CurrencyId"
        ddCurrencySymb.DataTextField = "Symbol"
        ddCurrencySymb.DataBind()
    End Sub

    ''' <summary>
    ''' Same string match as the page size helper, but against CurrencySymbol, which holds the
    ''' currency id chosen in the list.
    ''' </summary>
    Private Sub SetCurrencySymbDropdown()
        Dim intLoop As Integer
        If objGeneralPreferences.AccountId <> Nothing Then
            For intLoop = 0 To ddCurrencySymb.Items.Count - 1
                If objGeneralPreferences.CurrencySymbol.ToString = ddCurrencySymb.Items(intLoop).Value Then
                    ddCurrencySymb.SelectedIndex = intLoop
                    ddCurrencySymb.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub
#End Region '/Currency Symbol
#Region "Standard And Format"

    ''' <summary>
    ''' The text column depends on the session culture: "en-US" shows Name and "ru-RU" shows ruName.
    ''' Any other culture leaves DataTextField as it was.
    ''' </summary>
    Private Sub StandardandFormatDropDown()

        Dim objStandardandFormats As New TTS.StandardFormats
        Dim objStandardandFormatList As New ArrayList
        Try
            objStandardandFormatList = objStandardandFormats.GetStandardFormats("", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddStandardandFormat.DataSource = objStandardandFormatList
        ddStandardandFormat.DataValueField = "StandardFormatId"
        If Session("ses_Language_Culture") = "en-US" Then
            ddStandardandFormat.DataTextField = "Name"
        ElseIf Session("ses_Language_Culture") = "ru-RU" Then
            ddStandardandFormat.DataTextField = "ruName"
        End If
        ddStandardandFormat.DataBind()
    End Sub

    ''' <summary>
    ''' Selects the stored standard and format id; ddStandardandFormat must already be bound.
    ''' </summary>
    Private Sub SetStandardandFormatDropdown()
        Dim intLoop As Integer
        If objGeneralPreferences.AccountId <> Nothing Then
            For intLoop = 0 To ddStandardandFormat.Items.Count - 1
                If objGeneralPreferences.StandardandFormatId.ToString = ddStandardandFormat.Items(intLoop).Value Then
                    ddStandardandFormat.SelectedIndex = intLoop
                    ddStandardandFormat.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

#End Region '/Standard And Format

#Region "General Preferences"

    ''' <summary>
    ''' Reloads the stored record first, so anything not on the form keeps its stored value, then
    ''' overwrites it from the controls and saves. It then shows the confirmation label and marks
    ''' only the General Preferences tab active.
    ''' </summary>
    Private Sub btnGeneralPreferences_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGeneralPreferences.Click
        Try
            objGeneralPreferences = CType(objGeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString), TTS.GeneralPreferences)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        GetValuseGeneralPreferences(True)
        SaveValuesGeneralPreferences()
        LabGeneralPreferences.Visible = True
        strActiveOrganization = ""
        strActiveGeneralPreferences = "active"
        strActiveInvoiceSetup = ""
        strActiveTaskSetup = ""
        strActiveProjectSetup = ""
        strActiveTimeOffSetup = ""
        strActiveExpenseSetup = ""
        strActiveTimesheetSetup = ""
    End Sub

    ''' <summary>
    ''' Fetches the account's preferences and fills the checkboxes, text boxes and lists; the
    ''' dropdowns must be bound before this runs so the Set*Dropdown calls can find their items.
    ''' </summary>
    Private Sub SetValuePreferences()

        Try
            objGeneralPreferences = CType(objGeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString), TTS.GeneralPreferences)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        chkEnablePasswordComplexity.Checked = objGeneralPreferences.EnablePasswordComplexity
        chkLockSubmittedRecords.Checked = objGeneralPreferences.LockSubmittedRecords
        chkLockInApprovalApprovedRecords.Checked = objGeneralPreferences.LockInApprovalApprovedRecords
        chkUseElectronicSignature.Checked = objGeneralPreferences.UseElectronicSignature
        chkShowAdditionalDepartmentInformationInEmployee.Checked = objGeneralPreferences.ShowAdditionalDepartmentInformationInEmployee
        chkShowEmployeeNameWithCode.Checked = objGeneralPreferences.ShowEmployeeNameWithCode
        chkShowDisableEmployeesInReport.Checked = objGeneralPreferences.ShowDisableEmployeesInReport
        ' A stored 0 is shown as an empty box, matching GetValuseGeneralPreferences, which turns
        ' an empty box back into 0.
        txtPasswordExpiryPeriod.Text = IIf(objGeneralPreferences.PasswordExpiryPeriod = 0, "", objGeneralPreferences.PasswordExpiryPeriod)
        txtSessionTimeOut.Text = IIf(objGeneralPreferences.SessionTimeOut = 0, "", objGeneralPreferences.SessionTimeOut)
        SetPageSizeDropdown()
        SetCurrencySymbDropdown()
        txtFromEmailAddress.Text = objGeneralPreferences.FromEmailAddress.ToString
        SetStandardandFormatDropdown()
        chkShowCompanyOwnLogo.Checked = objGeneralPreferences.ShowCompanyOwnLogo

    End Sub

    ''' <summary>
    ''' Mirror of SetValuePreferences: copies every control into objGeneralPreferences and stamps
    ''' creation or modification audit fields the same way as the organization record.
    ''' </summary>
    Private Sub GetValuseGeneralPreferences(Optional ByVal bEdit As Boolean = False)

        If objGeneralPreferences.AccountId = Nothing Then
            objGeneralPreferences.GeneralPreferencesId = Nothing
            objGeneralPreferences.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
            objGeneralPreferences.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objGeneralPreferences.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
            objGeneralPreferences.CreationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        Else
            objGeneralPreferences.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objGeneralPreferences.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)

        End If

        objGeneralPreferences.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)

        objGeneralPreferences.EnablePasswordComplexity = chkEnablePasswordComplexity.Checked
        objGeneralPreferences.LockSubmittedRecords = chkLockSubmittedRecords.Checked
        objGeneralPreferences.LockInApprovalApprovedRecords = chkLockInApprovalApprovedRecords.Checked
        objGeneralPreferences.UseElectronicSignature = chkUseElectronicSignature.Checked
        objGeneralPreferences.ShowAdditionalDepartmentInformationInEmployee = chkShowAdditionalDepartmentInformationInEmployee.Checked
        objGeneralPreferences.ShowEmployeeNameWithCode = chkShowEmployeeNameWithCode.Checked
        objGeneralPreferences.ShowDisableEmployeesInReport = chkShowDisableEmployeesInReport.Checked
        ' Empty text becomes 0; otherwise the text is converted implicitly, for example "30"
        ' becomes 30, and non-numeric text raises a conversion exception here.
        objGeneralPreferences.PasswordExpiryPeriod = IIf(txtPasswordExpiryPeriod.Text = "", 0, txtPasswordExpiryPeriod.Text)
        objGeneralPreferences.SessionTimeOut = IIf(txtSessionTimeOut.Text = "", 0, txtSessionTimeOut.Text)
        ' An empty list yields Guid.Empty through DropDownValue.
        objGeneralPreferences.PageSizeId = DropDownValue(ddPageSize)
        objGeneralPreferences.CurrencySymbol = DropDownValue(ddCurrencySymb)
        objGeneralPreferences.FromEmailAddress = txtFromEmailAddress.Text
        objGeneralPreferences.StandardandFormatId = DropDownValue(ddStandardandFormat)
        objGeneralPreferences.ShowCompanyOwnLogo = chkShowCompanyOwnLogo.Checked

        ' The logo is replaced only when an upload happened earlier in this session. Clearing the
        ' key stops the same image being applied to a later save; without an upload, Logo keeps
        ' the value loaded from the store.
        If Session("ses_imgLogo") IsNot Nothing Then
            objGeneralPreferences.Logo = Session("ses_imgLogo")
            Session("ses_imgLogo") = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Persists objGeneralPreferences; like the other save routines it sends only TSException to
    ''' the error page.
    ''' </summary>
    Private Sub SaveValuesGeneralPreferences()
        Try
            objGeneralPreferencess.Save(objGeneralPreferences, False, True)
        Catch ex As TTS.TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Encodes the image as PNG bytes. MemoryStream.ToArray still returns the buffer after Close,
    ''' so the order here is valid.
    ''' </summary>
    Private Function ImageToPngBytes(ByVal img As Drawing.Image) As Byte()
        Using stream As New System.IO.MemoryStream()
            img.Save(stream, System.Drawing.Imaging.ImageFormat.Png)
            stream.Close()
            Return stream.ToArray()
        End Using
    End Function



    ''' <summary>
    ''' Runs when the asynchronous upload finishes. Accepted files are scaled to a 40 by 40 PNG and
    ''' kept in session until the General Preferences button saves them.
    ''' </summary>
    Private Sub afuLogoPicture_UploadedComplete(sender As Object, e As AjaxControlToolkit.AsyncFileUploadEventArgs) Handles afuLogoPicture.UploadedComplete
        If afuLogoPicture.HasFile() Then
            ' 512000 bytes is 500 × 1024, so a 510,000-byte file passes and a 513,000-byte file is
            ' refused with an alert.
            If afuLogoPicture.FileContent.Length <= 512000 Then

                ' Decoding the upload as a bitmap throws if the content is not an image format
                ' GDI+ can read.
                Dim bmp As New Bitmap(afuLogoPicture.FileContent)
                Dim newHeight As Integer = 40
                Dim newWidth As Integer = 40
                ' Both sides are fixed at 40, so the aspect ratio is not kept: a 200×100 logo
                ' becomes 40×40.
                Dim b As New Bitmap(bmp, newWidth, newHeight)
                Dim g As Graphics = Graphics.FromImage(b)
                g.SmoothingMode = SmoothingMode.AntiAlias
                g.InterpolationMode = InterpolationMode.HighQualityBicubic
                ' Redraws the source over the scaled copy with antialiasing and bicubic
                ' interpolation, so the pixels encoded are the higher-quality rendering.
                g.DrawImage(bmp, 0, 0, newWidth, newHeight)
                Dim arr As Byte()
                ' The bytes are taken before the graphics and bitmaps are disposed, since encoding
                ' needs b to still be valid.
                arr = ImageToPngBytes(b)
                g.Dispose()
                b.Dispose()
                bmp.Dispose()
                Session("ses_imgLogo") = arr
            Else
                System.Web.UI.ScriptManager.RegisterClientScriptBlock(Me, Me.[GetType](), "Alert()", "alert('Image size must be less than 512 KB');", True)
            End If

        End If
    End Sub

#End Region '/General Preferences

#Region "Invoice Billing Type"
    ''' <summary>
    ''' Binds billing types with the same culture rule as the standard and format list: Name for
    ''' "en-US", ruName for "ru-RU".
    ''' </summary>
    Private Sub InvoiceBillingTypeDropDown()
        Dim objInvoiceBillingTypes As New TTS.InvoiceBillingTypes
        Dim objInvoiceBillingTypeList As New ArrayList
        Try
            objInvoiceBillingTypeList = objInvoiceBillingTypes.GetInvoiceBillingTypes("", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddInvoiceBillingType.DataSource = objInvoiceBillingTypeList
        ddInvoiceBillingType.DataValueField = "InvoiceBillingTypeId"
        If Session("ses_Language_Culture") = "en-US" Then
            ddInvoiceBillingType.DataTextField = "Name"
        ElseIf Session("ses_Language_Culture") = "ru-RU" Then
            ddInvoiceBillingType.DataTextField = "ruName"
        End If
        ddInvoiceBillingType.DataBind()
    End Sub

    ''' <summary>
    ''' Selects the stored billing type only when an invoice setup exists for the account;
    ''' ddInvoiceBillingType must already be bound.
    ''' </summary>
    Private Sub SetInvoiceBillingTypeDropdown()
        Dim intLoop As Integer
        If objInvoiceSetup.AccountId <> Nothing Then
            For intLoop = 0 To ddInvoiceBillingType.Items.Count - 1
                If objInvoiceSetup.InvoiceBillingTypeId.ToString = ddInvoiceBillingType.Items(intLoop).Value Then
                    ddInvoiceBillingType.SelectedIndex = intLoop
                    ddInvoiceBillingType.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub
#End Region '/Invoice Billing Type

#Region "Invoice Setup"

    ''' <summary>
    ''' Fetches the account's invoice setup and fills its controls, selecting the billing type
    ''' through SetInvoiceBillingTypeDropdown.
    ''' </summary>
    Private Sub SetValueInvoiceSetup()

        Try
            objInvoiceSetup = CType(objInvoiceSetups.GetById(Session("ses_objEmployee").AccountId.ToString), TTS.InvoiceSetup)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        chkShowProjectNameInInvoiceReport.Checked = objInvoiceSetup.ShowProjectNameInInvoiceReport
        chkShowBillingRateInInvoiceReport.Checked = objInvoiceSetup.ShowBillingRateInInvoiceReport
        chkShowEntryDateInInvoiceReport.Checked = objInvoiceSetup.ShowEntryDateInInvoiceReport
        chkShowEmployeeNameInInvoiceReport.Checked = objInvoiceSetup.ShowEmployeeNameInInvoiceReport
        chkShowWorkTypeInInvoiceDescription.Checked = objInvoiceSetup.ShowWorkTypeInInvoiceDescription
        chkRoundOffTaxValueInInvoice.Checked = objInvoiceSetup.RoundOffTaxValueInInvoice
        txtInvoiceNoPrefix.Text = objInvoiceSetup.InvoiceNoPrefix
        SetInvoiceBillingTypeDropdown()
        txtInvoiceFooter.Text = objInvoiceSetup.InvoiceFooter.ToString

    End Sub

    ''' <summary>
    ''' Copies the invoice controls into objInvoiceSetup with the same creation or modification
    ''' stamping as the other records; an empty billing list stores Guid.Empty.
    ''' </summary>
    Private Sub GetValuseInvoiceSetup(Optional ByVal bEdit As Boolean = False)

        If objInvoiceSetup.AccountId = Nothing Then
            objInvoiceSetup.InvoiceSetupId = Nothing
            objInvoiceSetup.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
            objInvoiceSetup.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objInvoiceSetup.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
            objInvoiceSetup.CreationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        Else
            objInvoiceSetup.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objInvoiceSetup.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
        End If
        objInvoiceSetup.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
        objInvoiceSetup.ShowProjectNameInInvoiceReport = chkShowProjectNameInInvoiceReport.Checked
        objInvoiceSetup.ShowBillingRateInInvoiceReport = chkShowBillingRateInInvoiceReport.Checked
        objInvoiceSetup.ShowEntryDateInInvoiceReport = chkShowEntryDateInInvoiceReport.Checked
        objInvoiceSetup.ShowEmployeeNameInInvoiceReport = chkShowEmployeeNameInInvoiceReport.Checked
        objInvoiceSetup.ShowWorkTypeInInvoiceDescription = chkShowWorkTypeInInvoiceDescription.Checked
        objInvoiceSetup.RoundOffTaxValueInInvoice = chkRoundOffTaxValueInInvoice.Checked
        objInvoiceSetup.InvoiceNoPrefix = txtInvoiceNoPrefix.Text
        objInvoiceSetup.InvoiceBillingTypeId = DropDownValue(ddInvoiceBillingType)
        objInvoiceSetup.InvoiceFooter = txtInvoiceFooter.Text

    End Sub

    ''' <summary>
    ''' Persists objInvoiceSetup; only TSException is redirected to the error page.
    ''' </summary>
    Private Sub SaveValuesInvoiceSetup()
        Try
            objInvoiceSetups.Save(objInvoiceSetup, False, True)
        Catch ex As TTS.TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub


#End Region '/Invoice Setup

End Class
