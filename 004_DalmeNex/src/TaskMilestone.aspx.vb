Imports TTS
Imports TTS.Utilities
Imports TTS.Validation
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' Shows an edit form for one project milestone and saves the employee's changes to it. Page_Load
''' requires a session, a ProjectMilestoneId query value and a milestone whose AccountId matches the
''' logged-in employee's account. It then loads the milestone and its project, sets the page headers
''' and, on the first request only, builds navigation, the menu and the status list and fills the
''' form. On update, imgupdate_Click reloads the milestone by the id kept in ViewState, checks the
''' entered ID number, copies the form into the object through GetValuse, saves it and redirects. A
''' Source of "MyProject" makes every return link point at that project's task page instead of the
''' general one.
''' </summary>
Public Class TaskMilestone : Inherits System.Web.UI.Page
    Dim GeneralPreferences As New GeneralPreferences
    Dim GeneralPreferencess As New GeneralPreferencess
    Dim objProjectMilestone As New TTS.ProjectMilestone
    Dim objProjectMilestones As New ProjectMilestones
    Dim objProject As New TTS.Project
    Dim objProjects As New Projects
    Dim strProjectId As String = ""
    Dim strProjectMilestoneId As String = ""
    Dim strSource As String = ""

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        strProjectMilestoneId = Request.QueryString("ProjectMilestoneId")
        ' In VB a string compared with Nothing also matches an empty string, so a missing or blank
        ' id both end the response here.
        If strProjectMilestoneId = Nothing Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If

        strProjectId = Request.QueryString("ProjectId")
        strSource = Request.QueryString("Source")
        Try
            ' The milestone and its project must be loaded before LoadTag, because the headers are
            ' built from objProject.ProjectName.
            objProjectMilestone = objProjectMilestones.GetById(strProjectMilestoneId)
            objProject = objProjectMilestone.Project
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' The milestone's AccountId is compared with the account stored on the session employee,
        ' and a mismatch stops the page before anything is drawn.
        If objProjectMilestone.AccountId <> New Guid(Session("ses_objEmployee").AccountId.ToString) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If

        LoadTag()
        ' Registered on every load, postbacks included, so the table setup script runs again after
        ' each round trip.
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        If Not IsPostBack Then
            Dim ctrlNavigationTag As UserControl = CType(Page.FindControl("tagNavigation"), UserControl)
            With CType(ctrlNavigationTag, NavigationTag)
                If strSource = "MyProject" Then
                    .AddLink("My Project", "EmployeeProject.aspx")
                    .AddLink("Task", "EmployeeTask.aspx?ProjectId=" & strProjectId)
                Else
                    .AddLink("My Task", "EmployeeTask.aspx")
                End If
                .AddLink("Milestone", "TaskMilestone.aspx?ProjectId=" & strProjectId & "&ProjectMilestoneId=" & strProjectMilestoneId)
            End With

            Dim ctrlMenu As UserControl = CType(Page.FindControl("tagMenu"), UserControl)
            With CType(ctrlMenu, MenuTag)
                .strMenuId = "318b650a-47c3-4b39-9c6d-0bc758f25a3b"
                If strSource = "MyProject" Then
                    .strMenuItem = "My Project"
                Else
                    .strMenuItem = "My Task"
                End If
                ' Holds the milestone id across postbacks. imgupdate_Click and GetValuse both
                ' depend on it, so GetValuse takes its edit branch whenever this page posts back.
                ViewState("IDExpr") = strProjectMilestoneId
                FillStatusRadioList()
                SetValue(strProjectMilestoneId)
            End With
        End If
        ' Reset on every load. Click handlers run after Page_Load, so the label appears only on a
        ' request where imgupdate_Click shows it.
        LabID.Visible = False

    End Sub

    Private Sub LoadTag()
        Dim ctrlStartTags As UserControl = CType(Page.FindControl("tagStartTags"), UserControl)
        With CType(ctrlStartTags, StartTags)
            .SetFilePrivileges()
        End With
        Dim ctrlHead As UserControl = CType(Page.FindControl("tagHeader"), UserControl)
        With CType(ctrlHead, HeaderTag)
            .strHeader = objProject.ProjectName & " - Milestones"
        End With

        Dim ctrlForm As UserControl = CType(Page.FindControl("tagFormA"), UserControl)
        With CType(ctrlForm, FormTagA)
            .strHeader = objProject.ProjectName & " - Milestone"
        End With

    End Sub

    Private Sub FillStatusRadioList()
        Dim objStatus As New TTS.Status
        Dim listStatus As New Collections.ArrayList
        Try
            listStatus = Utilities.GetStatus("", True, True, "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        radStatus.DataSource = listStatus
        radStatus.DataValueField = "StatusId"
        radStatus.DataTextField = "Name"
        ' Sets a default choice for the list. SetValue later calls SetValuesStatus, which replaces
        ' this choice with the milestone's own status whenever that status is among the items.
        radStatus.SelectedValue = "ac0122d5-3eb2-4d37-adc4-ec6210805968".ToString
        radStatus.DataBind()
    End Sub

    Private Sub SetValuesStatus(ByVal strStatusId As String)
        Dim j As Integer = 0
        ' Stops at the first item whose value equals the status id. If none matches, the current
        ' selection is left as it was.
        For j = 0 To radStatus.Items.Count - 1
            If strStatusId = radStatus.Items.Item(j).Value Then
                radStatus.SelectedIndex = j
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Loads the milestone again by id and copies its fields into the form controls.
    ''' </summary>
    Private Sub SetValue(ByVal strID As String)
        Try
            objProjectMilestone = objProjectMilestones.GetById(strID)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' An ID of 0 is shown as a blank box. GetValuse turns a blank box back into 0.
        txtID.Text = IIf(objProjectMilestone.ID = Nothing, "", objProjectMilestone.ID)
        ' 1/1/1900 serves as "no date" and is shown blank. GetValuse maps a blank box back to
        ' 1/1/1900.
        txtMilestoneDate.Text = IIf(objProjectMilestone.MilestoneDate = #1/1/1900#, "", objProjectMilestone.MilestoneDate.ToShortDateString)
        txtMilestoneDescription.Text = objProjectMilestone.MilestoneDescription.ToString
        txtComments.Text = objProjectMilestone.Comments.ToString
        chkCompleted.Checked = objProjectMilestone.Completed
        SetValuesStatus(objProjectMilestone.StatusId.ToString)
        imgupdate.Visible = True

    End Sub

    ''' <summary>
    ''' Returns to the same task page that the navigation links point at, chosen by Source.
    ''' </summary>
    Private Sub btnback_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnback.Click
        If strSource = "MyProject" Then
            Response.Redirect("EmployeeTask.aspx?ProjectId=" & strProjectId)
        Else
            Response.Redirect("EmployeeTask.aspx")
        End If

    End Sub

    Private Sub imgupdate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgupdate.Click
        If ViewState("IDExpr") IsNot Nothing Then
            Try
                objProjectMilestone = objProjectMilestones.GetById(ViewState("IDExpr").ToString)
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
            ' The ID check only matters when the number was changed. For example, with a stored ID
            ' of 5, typing 7 shows LabID and saves nothing if IDCheck returns true for 7 in this
            ' account and project. Leaving 5 always goes on to save.
            If objProjectMilestone.ID <> CInt(txtID.Text) _
                And objProjectMilestones.IDCheck(CInt(txtID.Text.ToString), Session("ses_objEmployee").AccountId.ToString, strProjectId) Then
                LabID.Visible = True
            Else
                Call GetValuse(True)
                Call SaveValues()
                If strSource = "MyProject" Then
                    Response.Redirect("EmployeeTask.aspx?ProjectId=" & strProjectId)
                Else
                    Response.Redirect("EmployeeTask.aspx")
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the form into objProjectMilestone. It must run after the milestone has been reloaded
    ''' in imgupdate_Click.
    ''' </summary>
    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)
        ' SetStatusGUID can replace objProjectMilestone with a different object, so the loaded
        ' ProjectId is kept here and restored at the end.
        Dim gLoadedProjectId As Guid = objProjectMilestone.ProjectId
        If ViewState("IDExpr") IsNot Nothing Then
            objProjectMilestone.ProjectMilestoneId = New Guid(ViewState("IDExpr").ToString)
            If objProjectMilestone.StatusId <> New Guid(radStatus.SelectedItem.Value) Then
                ' Runs only when the chosen status differs from the stored one. The fields
                ' assigned afterwards go onto the object it returns.
                objProjectMilestone = objProjectMilestones.SetStatusGUID(ViewState("IDExpr").ToString, radStatus.SelectedItem.Value)
            End If
            ' Timestamps are the server's current time converted into the time zone set on the
            ' session employee.
            objProjectMilestone.ModificationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objProjectMilestone.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
        Else
            objProjectMilestone.StatusId = New Guid(radStatus.SelectedItem.Value)
            objProjectMilestone.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objProjectMilestone.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
            objProjectMilestone.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        End If
        objProjectMilestone.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
        ' A blank box becomes 0. Any other text is converted implicitly to the integer ID.
        objProjectMilestone.ID = IIf(txtID.Text = "", 0, txtID.Text)
        objProjectMilestone.MilestoneDate = IIf(txtMilestoneDate.Text = "", #1/1/1900#, txtMilestoneDate.Text)
        objProjectMilestone.MilestoneDescription = txtMilestoneDescription.Text.ToString
        objProjectMilestone.Comments = txtComments.Text.ToString
        objProjectMilestone.Completed = chkCompleted.Checked
        objProjectMilestone.ProjectId = gLoadedProjectId

    End Sub

    Private Sub SaveValues()
        Dim Ex As TSException
        Try
            ' Only a TSException is caught and sent to ErrorPage.aspx. Any other exception type
            ' propagates out of this method.
            objProjectMilestones.Save(objProjectMilestone, False, True)
        Catch Ex
            Session("ses_objException") = Ex
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub

    ''' <summary>
    ''' When the list has items, returns the selected item's value parsed as a Guid.
    ''' </summary>
    Private Function DropDownValue(ByRef dd As DropDownList) As Guid
        If dd.Items.Count > 0 Then
            Return New Guid(dd.SelectedItem.Value)
        End If
    End Function
End Class
