Imports System.Web.UI.WebControls
''' <summary>
''' Shows and saves the payment receivable (total, received, balance, paid flag) for one invoice.
''' Page_Load checks the session, reads InvoiceId from the query string, loads the invoice and stops
''' unless its account matches the logged-in employee's account. It then sets the headers, and on
''' the first request only, it sets up navigation and fills the boxes through SetValue. The update
''' click reloads the receivable, copies the boxes into it with GetValuse, which also recomputes the
''' balance, and saves it through SaveValues before returning to Invoice.aspx. strInvoiceId and
''' objInvoice are set in Page_Load on every request, and the click handlers rely on them.
''' </summary>
Public Class InvoiceReceivable
    Inherits System.Web.UI.Page

    Dim GeneralPreferences As New TTS.GeneralPreferences
    Dim GeneralPreferencess As New TTS.GeneralPreferencess
    ''' <summary>
    ''' Replaced by the loaded record in SetValue and imgupdate_Click, because fields do not survive
    ''' between requests.
    ''' </summary>
    Dim objInvoiceReceivable As New TTS.InvoiceReceivable
    Dim objInvoiceReceivables As New TTS.InvoiceReceivables
    Dim objInvoice As New TTS.Invoice
    Dim objInvoices As New TTS.Invoices
    ''' <summary>
    ''' Read again on every request so the click handlers, which run after Page_Load, can use it.
    ''' </summary>
    Dim strInvoiceId As String = ""

#Region " Page Events "

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        strInvoiceId = Request.QueryString("InvoiceId")
        If String.IsNullOrEmpty(strInvoiceId) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If

        Try
            objInvoice = objInvoices.GetById(strInvoiceId)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' Confirms that the invoice belongs to the employee's own account before any data is shown
        ' or saved.
        If objInvoice.AccountId.ToString() <> Session("ses_objEmployee").AccountId.ToString() Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If

        ' Runs on postbacks too, because the header text is rebuilt on each request from the
        ' invoice loaded above.
        LoadTag()
        ' The boxes are filled only on the first request, so a postback keeps the values the user
        ' typed.
        If Not IsPostBack Then
            With CType(Page.FindControl("tagNavigation"), NavigationTag)
                .AddLink("Invoice", "Invoice.aspx")
                .AddLink("Invoice Receivable", "InvoiceReceivable.aspx")
            End With
            Dim menutag As MenuTag = CType(Page.FindControl("tagMenu"), MenuTag)
            menutag.strMenuId = "f07577ad-5e6d-49cc-a2e8-c4545860786f"
            menutag.strMenuItem = "Billing Invoice"
            SetValue()
        End If
    End Sub
#End Region
#Region "Loading Controls Tags"
    Private Sub LoadTag()
        Dim tagStarTags As StartTags = CType(Page.FindControl("tagStartTags"), StartTags)
        tagStarTags.SetFilePrivileges()

        Dim tagHead As HeaderTag = CType(Page.FindControl("tagHeader"), HeaderTag)
        tagHead.strHeader = "Invoice #" & objInvoice.InvoiceNo & " Receivable"

        Dim tagAdd As FormTagA = CType(Page.FindControl("tagFormA"), FormTagA)
        tagAdd.strHeader = "Invoice #" & objInvoice.InvoiceNo & " Receivable"

    End Sub
#End Region

#Region "Setting Controls and Values"
    Private Sub SetValue()

        Try
            objInvoiceReceivable = objInvoiceReceivables.GetInvoiceReceivable(strInvoiceId, Session("ses_objEmployee").AccountId.ToString)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' The first branch starts the boxes from the invoice's GrandTotal with zero received. The
        ' second shows the stored amounts and turns zeros into blanks.
        If objInvoiceReceivable.InvoiceReceivableId.ToString = "00000000-0000-0000-0000-000000000000" Then
            txtTotalAmount.Text = objInvoice.GrandTotal
            txtBalanceAmount.Text = objInvoice.GrandTotal
            txtReceiveAmount.Text = 0
            chkPaymentRecevied.Checked = False
        Else
            txtTotalAmount.Text = IIf(objInvoiceReceivable.TotalAmount = 0, "", objInvoiceReceivable.TotalAmount)
            txtReceiveAmount.Text = IIf(objInvoiceReceivable.ReceiveAmount = 0, "", objInvoiceReceivable.ReceiveAmount)
            txtBalanceAmount.Text = IIf(objInvoiceReceivable.BalanceAmount = 0, "", objInvoiceReceivable.BalanceAmount)
            chkPaymentRecevied.Checked = objInvoiceReceivable.PaymentRecevied
        End If
        imgupdate.Visible = True
    End Sub

    Private Sub btnback_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnback.Click
        Response.Redirect("Invoice.aspx")
    End Sub

    Private Sub imgupdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgupdate.Click
        Try
            ' Reloaded here because the instance from the first request is gone. The save then
            ' works on the stored record with its id and audit fields.
            objInvoiceReceivable = objInvoiceReceivables.GetInvoiceReceivable(strInvoiceId, Session("ses_objEmployee").AccountId.ToString)
            GetValuse(False)
            SaveValues()
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        Response.Redirect("Invoice.aspx")

    End Sub

    ''' <summary>
    ''' Copies the boxes into the receivable and treats a blank box as 0. It then derives the
    ''' balance and ignores the typed balance. With a total of 500 and 200 received, the balance
    ''' becomes 300 and the flag follows the checkbox. With 500 received, the balance becomes 0 and
    ''' the flag is forced to True.
    ''' </summary>
    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)

        ' One branch stamps the modification fields. The other sets the initial status and the
        ' creation fields.
        If objInvoiceReceivable.InvoiceReceivableId.ToString <> "00000000-0000-0000-0000-000000000000" Then
            objInvoiceReceivable.ModificationDate = Now
            objInvoiceReceivable.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
        Else
            objInvoiceReceivable.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
            objInvoiceReceivable.StatusChangeDate = Now
            objInvoiceReceivable.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
            objInvoiceReceivable.CreationDate = Now
        End If
        objInvoiceReceivable.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
        objInvoiceReceivable.InvoiceId = New Guid(strInvoiceId)
        objInvoiceReceivable.TotalAmount = IIf(txtTotalAmount.Text = "", 0, txtTotalAmount.Text)
        objInvoiceReceivable.ReceiveAmount = IIf(txtReceiveAmount.Text = "", 0, txtReceiveAmount.Text)
        objInvoiceReceivable.BalanceAmount = IIf(txtBalanceAmount.Text = "", 0, txtBalanceAmount.Text)
        objInvoiceReceivable.PaymentRecevied = chkPaymentRecevied.Checked

        If objInvoiceReceivable.TotalAmount = objInvoiceReceivable.ReceiveAmount Then
            objInvoiceReceivable.BalanceAmount = 0
            objInvoiceReceivable.PaymentRecevied = True
        Else
            objInvoiceReceivable.BalanceAmount = objInvoiceReceivable.TotalAmount - objInvoiceReceivable.ReceiveAmount
        End If

    End Sub

    Private Sub SaveValues()
        Try
            ' Only TSException is handled here; any other error reaches the catch in
            ' imgupdate_Click.
            objInvoiceReceivables.Save(objInvoiceReceivable, False, True)
        Catch ex As TTS.TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

#End Region
End Class
