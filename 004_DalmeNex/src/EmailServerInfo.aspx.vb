''' <summary>
''' Lets a signed-in user view and edit one stored SMTP mail server configuration. On the first
''' request the page fetches the stored records, shows the first one in the form and keeps its id in
''' ViewState, and later postbacks rely on that id. Saving reloads the record by id, copies the form
''' fields onto it and passes it to the collection's Save. Data-access failures are put in the
''' session and the user is sent to the error page.
''' </summary>
Public Class EmailServerInfo
    Inherits System.Web.UI.Page
    Dim GeneralPreferences As New TTS.GeneralPreferences
    Dim GeneralPreferencess As New TTS.GeneralPreferencess
    Dim objEmailServerInfo As New TTS.EmailServerInfo
    Dim objEmailServerInfos As New TTS.EmailServerInfos
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A missing session object type is treated as not signed in, and Response.End stops the
        ' rest of the page from running.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        LoadTag()
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        ' The form is filled only on the first request, so a postback keeps what the user typed.
        If Not IsPostBack Then
            Dim objNav As NavigationTag = Page.FindControl("tagNavigation")
            With objNav
                .AddLink("Email Server Informantion", "EmailServerInfo.aspx")
            End With

            Dim tm As MenuTag = Page.FindControl("tagMenu")
            With tm
                .strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"
                .strMenuItem = "Email Setup"
                .strMenuSub = "Email Server Info"
            End With

            SetValue()
        End If
        ' The saved notice is hidden on every load and shown again only by the update handler.
        LabEmail.Visible = False
    End Sub
    Private Sub LoadTag()
        Dim tagS As StartTags = Page.FindControl("tagStartTags")
        tagS.SetFilePrivileges()

        Dim tagH As HeaderTag = Page.FindControl("tagHeader")
        tagH.strHeader = "Email Server Informantion"

        Dim tagF As FormTagA = Page.FindControl("tagFormA")
        tagF.strHeader = "Email Server Informantion"
    End Sub

    Private Sub SetValue()
        Dim a As New ArrayList
        Try
            ' Empty filters are passed and only the first record returned is edited; with none,
            ' the form stays blank and the update button is not made visible here.
            a = objEmailServerInfos.GetEmailServerInfos("", "", "", "", "", "", False, 0, False)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        If a.Count > 0 Then
            objEmailServerInfo = a.Item(0)

            txtSMTPServerName.Text = objEmailServerInfo.SMTPServerName.ToString
            txtAdministratorEmailAddress.Text = objEmailServerInfo.AdministratorEmailAddress.ToString
            txtSMTPUserName.Text = objEmailServerInfo.SMTPUserName.ToString
            ' The stored password is never put back into its box, so it is not required when
            ' editing, and leaving it empty keeps the old value.
            rfvtxtSMTPUserPassword.Enabled = False
            txtRequestMailTo.Text = objEmailServerInfo.RequestMailTo.ToString
            chkAllowEmail.Checked = objEmailServerInfo.AllowEmail
            ' A port equal to Nothing shows as an empty box, and GetValuse writes 0 back for an
            ' empty box, so the value survives a round trip.
            txtSMTPPort.Text = IIf(objEmailServerInfo.SMTPPort = Nothing, "", objEmailServerInfo.SMTPPort)
            chkSTMPSSL.Checked = objEmailServerInfo.STMPSSL
            imgupdate.Visible = True
            ViewState("IDExpr") = objEmailServerInfo.EmailServerInfoId.ToString
        End If
    End Sub
    Private Sub btnback_Click(sender As Object, e As EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub

    Private Sub imgupdate_Click(sender As Object, e As EventArgs) Handles imgupdate.Click
        If Not ViewState("IDExpr") Is Nothing Then
            Try
                ' Reloading by id before copying the form means fields the form leaves unset, such
                ' as an untouched password, keep their stored values.
                objEmailServerInfo = objEmailServerInfos.GetById(ViewState("IDExpr").ToString)
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
            Call GetValuse(True)
            Call SaveValues()
            LabEmail.Visible = True
        End If

    End Sub
    Private Sub GetValuse(Optional bEdit As Boolean = False)
        If Not ViewState("IDExpr") Is Nothing Then
            objEmailServerInfo.EmailServerInfoId = New System.Guid(ViewState("IDExpr").ToString)
        End If


        objEmailServerInfo.SMTPServerName = txtSMTPServerName.Text.ToString
        objEmailServerInfo.AdministratorEmailAddress = txtAdministratorEmailAddress.Text.ToString
        objEmailServerInfo.SMTPUserName = txtSMTPUserName.Text.ToString
        If txtSMTPUserPassword.Text <> "" Then
            objEmailServerInfo.SMTPUserPassword = txtSMTPUserPassword.Text.ToString
        End If
        objEmailServerInfo.RequestMailTo = txtRequestMailTo.Text.ToString
        objEmailServerInfo.AllowEmail = chkAllowEmail.Checked()
        objEmailServerInfo.SMTPPort = IIf(txtSMTPPort.Text = "", 0, (txtSMTPPort.Text))
        objEmailServerInfo.STMPSSL = chkSTMPSSL.Checked()
    End Sub
    Private Sub SaveValues()
        Try
            objEmailServerInfos.Save(objEmailServerInfo, False, True)
        Catch ex As TTS.TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub
    ''' <summary>
    ''' With no items nothing is returned, which for a Guid gives Guid.Empty.
    ''' </summary>
    Private Function DropDownValue(ByRef dd As System.Web.UI.WebControls.DropDownList) As Guid
        If dd.Items.Count > 0 Then
            Return New System.Guid(dd.SelectedItem.Value)
        End If
    End Function
End Class
