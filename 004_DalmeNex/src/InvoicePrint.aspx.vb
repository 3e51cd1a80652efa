Imports TTS
''' <summary>
''' Renders a printable invoice for the signed-in employee's account, filling client details, totals
''' and two billing grids from the invoice id in the query string.
''' </summary>
Public Class InvoicePrint
    Inherits System.Web.UI.Page
    Dim objInvoice As New TTS.Invoice
    Dim objInvoices As New Invoices
    Dim objInvoiceClient As New TTS.Client
    Dim objInvoiceClients As New Clients
    Public objGeneralPreference As New GeneralPreferences
    Public objGeneralPreferences As New GeneralPreferencess
    Public objOrganization As New Organization
    Public objOrganizations As New Organizations
    Public objInvoiceSetup As New InvoiceSetup
    Public objInvoiceSetups As New InvoiceSetups
    Dim objEmployeePic As New TTS.EmployeePic
    Dim objEmployeesPics As New EmployeePics
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Requests with no object type in session are sent to the login page, and the response
        ' ends before anything else runs.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        ' The InvoiceId value is required. Guid.Parse below throws a FormatException if the value
        ' is not a valid GUID, for example "abc".
        If Request.QueryString("InvoiceId") = Nothing Then
            Response.Write("You are not authorize to use this page")
            Response.End()
        End If
        Dim ID As New Guid
        ID = Guid.Parse(Request.QueryString("InvoiceId").ToString)
        ' Setup, preferences and organization are all looked up by the session employee's
        ' AccountId, not the invoice's. These lookups run on every request, postbacks included.
        objInvoiceSetup = objInvoiceSetups.GetById(Session("ses_objEmployee").AccountId.ToString())
        objGeneralPreference = objGeneralPreferences.GetById(Session("ses_objEmployee").AccountId.ToString())
        objOrganization = objOrganizations.GetById(Session("ses_objEmployee").AccountId.ToString())
        ' The logo is served by a separate handler keyed by AccountId. The image control is hidden
        ' when no logo is stored.
        If Not objGeneralPreference.Logo Is Nothing Then
            img.ImageUrl = "ShowCompanyLogo.ashx?ID=" + objGeneralPreference.AccountId.ToString
        Else
            img.Visible = False
        End If
        If Not IsPostBack Then
            ' The print button only calls the browser's print dialog on the client and causes no
            ' postback.
            btnPrint.Attributes("onclick") = "window.print(); "
            objInvoice = objInvoices.GetById(ID.ToString)
            ' The invoice is shown only when its AccountId matches the session employee's. Any
            ' other invoice ends the response with a message.
            If objInvoice.AccountId.ToString() <> Session("ses_objEmployee").AccountId.ToString() Then
                Response.Write("You are not authorize to use this page")
                Response.End()
            End If
            ' The signature belongs to the invoice's creator, not to the employee viewing the
            ' page.
            objEmployeePic = objEmployeesPics.GetById(objInvoice.CreatedById.ToString())
            If Not objEmployeePic.Signature Is Nothing Then
                imgSig.ImageUrl = "GetElectronicSignature.ashx?ID=" + objInvoice.CreatedById.ToString
            Else
                imgSig.Visible = False
            End If
            txtOutOfGrid3GrandTotal.Text = objInvoice.GrandTotal.ToString
            txtOutOfGridSubTotal.Text = objInvoice.SubTotal.ToString
            txtOutOfGridTax1.Text = objInvoice.Tax1.ToString
            txtOutOfGridTax2.Text = objInvoice.Tax2.ToString
            objInvoiceClient = objInvoiceClients.GetById(objInvoice.ClientId.ToString)
            lblAddress.Text = objInvoiceClient.Address1
            ' City and state get a trailing ", " only when present, so the labels read "City,
            ' State, Zip" with no dangling comma when a part is blank.
            If objInvoiceClient.City <> Nothing Then
                lblCity.Text = objInvoiceClient.City + ", "
            End If
            lblCompanyName.Text = objInvoiceClient.ClientName
            lblFaxNumber.Text = objInvoiceClient.Fax
            lblInvoiceDate.Text = objInvoice.InvoiceDate.ToShortDateString
            ' The displayed number joins the account's prefix to the invoice number, for example
            ' prefix "INV-" and number 42 give "INV-42".
            lblInvoice.Text = objInvoiceSetup.InvoiceNoPrefix + objInvoice.InvoiceNo.ToString
            lblPhoneNumber.Text = objInvoiceClient.Telephone1
            If objInvoiceClient.State <> Nothing Then
                lblState.Text = objInvoiceClient.State + ", "
            End If
            lblZipCode.Text = objInvoiceClient.Zipcode
            lblPONumber.Text = objInvoice.PONumber
            lblStartDate.Text = "12/12/2014"
            lblEndDate.Text = "12/20/2014"
            FillTimeSheetGrid(objInvoice.InvoiceId.ToString)
            FillExpenseGrid(objInvoice.InvoiceId.ToString)
            ' Column 0 of both grids is hidden when the setup turns off project names. Columns are
            ' hidden only after the grids are bound.
            If Not objInvoiceSetup.ShowProjectNameInInvoiceReport Then
                grdTimeSheetBillingList.Columns(0).Visible = False
                grdExpenseBillingList.Columns(0).Visible = False
            End If
            ' Columns 2 and 3 are hidden only in the timesheet grid. The expense grid keeps all
            ' its columns.
            If Not objInvoiceSetup.ShowBillingRateInInvoiceReport Then
                grdTimeSheetBillingList.Columns(2).Visible = False
                grdTimeSheetBillingList.Columns(3).Visible = False
            End If

        End If
    End Sub


    Private Sub LoadTag()
        Dim StartTags As StartTags = CType(Me.Page.FindControl("tagStartTags"), StartTags)
        StartTags.SetFilePrivileges()
        Dim HeaderTag As HeaderTag = CType(Me.Page.FindControl("tagHeader"), HeaderTag)
        HeaderTag.strHeader = "Invoice"
        Dim FormTagA As FormTagA = CType(Me.Page.FindControl("tagFormA"), FormTagA)
        FormTagA.strHeader = "Invoice"
        Dim FormTagC As FormTagC = CType(Me.Page.FindControl("tagFormC"), FormTagC)
        FormTagC.strHeader = "Invoice"
    End Sub
    ''' <summary>
    ''' The rows are limited to this invoice and the session account. With no rows, the section
    ''' heading is hidden, but the empty grid is still bound.
    ''' </summary>
    Sub FillTimeSheetGrid(ByVal invoiceId As String)
        Dim objInvoiceTimeSheets As New InvoiceTimesheets
        Dim dt As DataTable = objInvoiceTimeSheets.GetInvoiceTimeSheetByDataTableForPrintVersion(invoiceId, Session("ses_objEmployee").AccountId.ToString)
        If dt.Rows.Count = 0 Then
            lblTimesheet.Visible = False
        End If
        grdTimeSheetBillingList.DataSource = dt
        grdTimeSheetBillingList.DataBind()
    End Sub
    Sub FillExpenseGrid(ByVal invoiceId As String)
        Dim objInvoiceExpenses As New InvoiceExpenses
        ' This call takes the account id first and the invoice id second, the reverse of the
        ' timesheet query.
        Dim dtExp As DataTable = objInvoiceExpenses.GetInvoiceExpenseDataTableForPrintVersion(Session("ses_objEmployee").AccountId.ToString(), invoiceId)
        If dtExp.Rows.Count = 0 Then
            lblexpense.Visible = False
        End If
        grdExpenseBillingList.DataSource = dtExp
        grdExpenseBillingList.DataBind()
    End Sub

    Protected Sub btnback_Click(sender As Object, e As EventArgs)
        ' Returns to the invoice list without keeping any state from this page.
        Response.Redirect("Invoice.aspx")
    End Sub
End Class
