''' <summary>
''' Edits the email template that belongs to one email notification, chosen by the
''' EmailNotificationId query string. On every request Page_Load checks the session, loads the
''' notification and sets the page headings from its name. On the first request only, it binds the
''' recipient-type and status lists and then copies the stored template into the form. The update
''' button reloads the template, overwrites it from the form and saves it. Failed data calls put the
''' exception in session under ses_objException and redirect to ErrorPage.aspx; the object fields
''' carry the loaded records between the methods of one request.
''' </summary>
Public Class EmailNotificationTemplate
    Inherits System.Web.UI.Page

    Dim GeneralPreferences As New TTS.GeneralPreferences
    Dim GeneralPreferencess As New TTS.GeneralPreferencess
    Private objEmailNotificationTemplate As New TTS.EmailNotificationTemplate
    Private objEmailNotificationTemplates As New TTS.EmailNotificationTemplates
    ''' <summary>
    ''' Filled in Page_Load on every request, including postbacks, because LoadTag reads its Name
    ''' for both headings.
    ''' </summary>
    Private objEmailNotification As New TTS.EmailNotification
    Private objEmailNotifications As New TTS.EmailNotifications

    Dim strEmailNotificationId As String = ""
    ''' <summary>
    ''' Passed as the third argument to TTS.Utilities.GetStatus and not reassigned in this page, so
    ''' it stays True.
    ''' </summary>
    Dim bSetStatusEnabeDisable As Boolean = True
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        strEmailNotificationId = Request.QueryString("EmailNotificationId")

        ' A missing or empty id ends the response here, so later code can assume
        ' strEmailNotificationId is non-empty, such as the New Guid call in GetValuse.
        If strEmailNotificationId Is Nothing OrElse strEmailNotificationId.Length = 0 Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If
        Try
            objEmailNotification = objEmailNotifications.GetById(strEmailNotificationId)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' Runs on postbacks too, because the heading controls are set in code and not restored
        ' from form input.
        LoadTag()

        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        ' On postbacks the form controls keep the user's edits, so binding and filling them again
        ' would overwrite what was typed before the update handler reads it.
        If Not IsPostBack() Then
            Dim tagNavigation As NavigationTag = Page.FindControl("tagNavigation")
            With tagNavigation
                .AddLink("Email Notification", "EmailNotification.aspx")
                .AddLink("Template", "EmailNotificationTemplate.aspx?EmailNotificationId=" & strEmailNotificationId)
            End With

            Dim tagMenu As MenuTag = Page.FindControl("tagMenu")
            With tagMenu
                .strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"
                .strMenuItem = "Email Setup"
                .strMenuSub = "Email Notification"
            End With

            Try
                ' The template is looked up with the same id as the notification, not a template
                ' id of its own.
                objEmailNotificationTemplate = objEmailNotificationTemplates.GetById(strEmailNotificationId)
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
            ' Both lists must be bound before SetValue, because SetValue selects existing items by
            ' value and finds nothing in an empty list.
            RecipientTypeDropDown()
            FillStatusRadioList()
            SetValue()
        End If
        ' Hidden on every load; imgupdate_Click runs after Page_Load and shows it again, so the
        ' confirmation appears only in the response to a successful update.
        LabEmail.Visible = False

    End Sub
    Private Sub FillStatusRadioList()
        Dim objStatus As New TTS.Status
        Dim objStatusCol As New ArrayList
        Try
            objStatusCol = TTS.Utilities.GetStatus("", True, bSetStatusEnabeDisable, "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        radStatus.DataSource = objStatusCol
        radStatus.DataValueField = "StatusId"
        radStatus.DataTextField = "Name"
        ' Index 0 is the default choice; SetValuesStatus replaces it when the stored status
        ' matches an item.
        radStatus.SelectedIndex = 0
        radStatus.DataBind()
    End Sub
    ''' <summary>
    ''' Linear search by item value; if nothing matches, the earlier selection stays, which on first
    ''' load is index 0.
    ''' </summary>
    Private Sub SetValuesStatus(ByVal strStatusId As String)
        Dim i As Integer = 0
        For i = 0 To radStatus.Items.Count() - 1
            If strStatusId = radStatus.Items(i).Value Then
                radStatus.SelectedIndex = i
                Exit For
            End If
        Next
    End Sub

    Private Sub LoadTag()

        Dim tagStartTags As StartTags = Page.FindControl("tagStartTags")
        tagStartTags.SetFilePrivileges()

        Dim tagHeader As HeaderTag = Page.FindControl("tagHeader")
        With tagHeader
            .strHeader = objEmailNotification.Name & " - Template"
        End With

        Dim tagFormA As FormTagA = Page.FindControl("tagFormA")
        With tagFormA
            .strHeader = objEmailNotification.Name & " - Template"
        End With
    End Sub
    Private Sub RecipientTypeDropDown()
        Dim objRecipientType As New TTS.RecipientType
        Dim objRecipientTypes As New TTS.RecipientTypes
        Dim objRecipientTypeCol As New ArrayList
        Try
            objRecipientTypeCol = objRecipientTypes.GetRecipientTypes("", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ddRecipientType.DataSource = objRecipientTypeCol
        ddRecipientType.DataValueField = "RecipientTypeId"
        ddRecipientType.DataTextField = "Name"
        ddRecipientType.DataBind()

    End Sub
    Private Sub SetRecipientTypeDropdown()

        ' Comparing a Guid with Nothing compares it with the empty Guid, so a template without a
        ' notification id leaves the dropdown at its default item.
        If Not objEmailNotificationTemplate.EmailNotificationId = Nothing Then
            Dim intRecipientContinentIndex As Integer
            Dim i As Integer = 0
            For intRecipientContinentIndex = 0 To ddRecipientType.Items.Count() - 1
                ' The match is by text, so the Guid's ToString form must equal the item value
                ' written by DataValueField for an item to be selected.
                If objEmailNotificationTemplate.RecipientTypeId.ToString = ddRecipientType.Items(intRecipientContinentIndex).Value Then
                    ddRecipientType.SelectedIndex = intRecipientContinentIndex
                    ddRecipientType.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

    Private Sub ClearValue()
        txtSubject.Text = ""
        txtBody.Text = ""
        ddRecipientType.SelectedIndex = -1
        txtDescription.Text = ""
        ' Resets status to the second list item instead of the first item that FillStatusRadioList
        ' picks.
        radStatus.SelectedIndex = 1
        ViewState("IDExpr") = Nothing
    End Sub

    Private Sub SetValue()
        txtSubject.Text = objEmailNotificationTemplate.Subject.ToString
        txtBody.Text = objEmailNotificationTemplate.Body.ToString
        SetRecipientTypeDropdown()
        ' Relies on FillStatusRadioList having already bound radStatus, since the match is made
        ' against its items.
        SetValuesStatus(objEmailNotificationTemplate.StatusId.ToString)
        txtDescription.Text = objEmailNotificationTemplate.Description.ToString

        imgupdate.Visible = True
    End Sub
    Private Sub btnback_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Response.Redirect("EmailNotification.aspx")
    End Sub

    Private Sub imgupdate_Click(sender As Object, e As EventArgs) Handles imgupdate.Click

        ' The template is read again from the store before the form values are copied in, so any
        ' property GetValuse does not set keeps its stored value.
        If strEmailNotificationId.Length > 0 Then
            Try
                objEmailNotificationTemplate = objEmailNotificationTemplates.GetById(strEmailNotificationId)
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try

            GetValuse(True)
            SaveValues()
            LabEmail.Visible = True

        End If
    End Sub
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ClearValue()
    End Sub
    Private Sub GetValuse(
                            Optional ByVal bEdit As Boolean = False
                         )


        objEmailNotificationTemplate.EmailNotificationId = New Guid(strEmailNotificationId)
        ' Server time is converted to the employee's time zone from the session object;
        ' FindSystemTimeZoneById throws if that id is unknown on the server.
        objEmailNotificationTemplate.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        objEmailNotificationTemplate.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
        objEmailNotificationTemplate.StatusId = New Guid(radStatus.SelectedItem.Value)
        objEmailNotificationTemplate.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        ' Creator and creation date are set from the current employee and time on every save, just
        ' like the modification fields.
        objEmailNotificationTemplate.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
        objEmailNotificationTemplate.CreationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        objEmailNotificationTemplate.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
        objEmailNotificationTemplate.Subject = txtSubject.Text.ToString
        objEmailNotificationTemplate.Body = txtBody.Text.ToString
        objEmailNotificationTemplate.RecipientTypeId = DropDownValue(ddRecipientType)
        objEmailNotificationTemplate.RecipientId = New Guid("00000000-0000-0000-0000-000000000000")
        objEmailNotificationTemplate.Description = txtDescription.Text.ToString

    End Sub


    Private Sub SaveValues()
        Try
            ' Only TTS.TSException is sent to the error page; any other exception from Save goes
            ' up to the page's normal error handling.
            objEmailNotificationTemplates.Save(objEmailNotificationTemplate, False, True)
        Catch ex As TTS.TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub
    ''' <summary>
    ''' Returns the empty Guid when the list has no items; otherwise it parses the selected value,
    ''' and a DropDownList with items and no explicit choice reports its first item as selected.
    ''' </summary>
    Private Function DropDownValue(ByRef dd As DropDownList) As Guid
        Dim guidReturnValue As New Guid
        If dd.Items.Count > 0 Then
            guidReturnValue = New Guid(dd.SelectedItem.Value)
        End If
        Return guidReturnValue
    End Function
End Class
