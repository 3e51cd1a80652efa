Imports TTS
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Xml.XPath

Partial Public Class TaskUpdate
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Holder for the account's general preferences and its loader; Page_Load replaces the holder
    ''' on every request with the record fetched for the signed-in employee's account.
    ''' </summary>
    Dim GeneralPreferences As New GeneralPreferences
    Dim GeneralPreferencess As New GeneralPreferencess

    ''' <summary>
    ''' objTask is the task being edited: SetValue and imgupdate_Click reload it from the store,
    ''' GetValuse overwrites its fields from the form, and SaveValues replaces it with the object
    ''' returned by the save.
    ''' </summary>
    Dim objTask As New TTS.Task
    ''' <summary>
    ''' objOldTask is loaded on every request, postbacks included, and gives the project and account
    ''' scope for the header, the milestone list, the team list and the parent tree.
    ''' </summary>
    Dim objOldTask As New TTS.Task
    Dim objTasks As New Tasks

    ''' <summary>
    ''' Passed unchanged to Utilities.GetStatus when the status radio list is filled.
    ''' </summary>
    Dim bSetStatusEnabeDisable As Boolean = True

    'TaskTeam Variables
    Dim objTaskTeams As New TaskTeams
    ''' <summary>
    ''' Set once per checkbox item in SaveTaskTeam, either to an existing task-team row or to a new
    ''' one.
    ''' </summary>
    Dim objTaskTeam As TaskTeam

    Dim dt As New DataTable
    Dim strTaskId As String = ""
    ''' <summary>
    ''' Select expressions for task queries; CONVERT style 107 gives text like "Jan 01, 1900", so
    ''' the IIF shows the 1900-01-01 empty-date value as a blank.
    ''' </summary>
    Dim strField() As String = {"tblTask.TaskId", "tblTask.ID", "tblTask.TaskCode", "tblTask.TaskName", "  IIF(LEFT(CONVERT(VARCHAR,tblTask.StartDate, 107), 12)='Jan 01, 1900', ' ' ,LEFT(CONVERT(VARCHAR,tblTask.StartDate, 107), 12))  as StartDate", "  iif(LEFT(CONVERT(VARCHAR,tblTask.DueDate, 107), 12)='Jan 01, 1900',' ',LEFT(CONVERT(VARCHAR,tblTask.DueDate, 107), 12)) as DueDate", "tbltaskStatus.Name  as TaskStatusName", "tblPriority.Name as PriorityName", "tblStatus.Name as StatusName", "tblTask.ParentTaskId"}
    ''' <summary>
    ''' The same columns without TaskId and ParentTaskId, and without blanking the 1900-01-01 date.
    ''' </summary>
    Dim strFieldWithoutId() As String = {"tblTask.ID", "tblTask.TaskCode", "tblTask.TaskName", "  LEFT(CONVERT(VARCHAR,tblTask.StartDate, 107), 12) as StartDate", "   LEFT(CONVERT(VARCHAR,tblTask.DueDate, 107), 12) as DueDate", "tbltaskStatus.Name  as TaskStatusName", "tblPriority.Name as PriorityName", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' Outer joins keep tasks whose status or priority has no match; tblStatus is joined twice,
    ''' once under an alias for the task status.
    ''' </summary>
    Dim strJoin() As String = {" LEFT OUTER JOIN tblStatus as tbltaskStatus on tblTask.TaskStatusId = tblTaskStatus.StatusId", " LEFT OUTER JOIN tblPriority on tblTask.PriorityId = tblPriority.PriorityId", " LEFT OUTER JOIN tblStatus on tblTask.StatusId = tblStatus.StatusId"}

    Const strSpace As String = "&nbsp;&nbsp;&nbsp;"

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' A missing session object means no signed-in user. Response.Redirect(url) ends the
        ' response, so nothing below runs for that request.
        If Session("ses_object_type") Is Nothing Then

            Response.Redirect("Login.aspx")
            Response.End()
        End If
        strTaskId = Request.QueryString("TaskId")

        ' A string compares equal to Nothing when it is absent or empty, so both cases stop the
        ' request here.
        If strTaskId = Nothing Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If

        objOldTask = objTasks.GetById(strTaskId)

        ' The task must belong to the signed-in employee's account. Both ids are compared as text,
        ' ignoring case, so GUID text that differs only in letter case still matches.
        If Not String.Equals(objOldTask.AccountId.ToString, Session("ses_objEmployee").AccountId.ToString, StringComparison.OrdinalIgnoreCase) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If

        ' LoadTag reads objOldTask.Project, so it must come after the load and the account check
        ' above.
        LoadTag()
        'to active all jquery effects globally
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString)
        ' Lists are bound and values filled only on the first request; on postbacks the controls
        ' keep their posted state through view state.
        If Not IsPostBack Then

            Dim NavigationTag As NavigationTag = DirectCast(Page.FindControl("tagNavigation"), NavigationTag)
            With NavigationTag
                .AddLink("Dashboard", "Dashboard.aspx")
                .AddLink("Task", "TaskUpdate.aspx")
            End With

            Dim MenuTag As MenuTag = DirectCast(Page.FindControl("tagMenu"), MenuTag)
            With MenuTag
                .strMenuId = "f07577ad-5e6d-49cc-a2e8-c4545860786f"
                .strMenuItem = "Project"
            End With

            ' Every list must be bound before SetValue runs, because the Set*Dropdown helpers
            ' select the item whose value equals the stored id.
            FillStatusRadioList()

            MilestoneDropDown()
            TaskTypeDropDown()
            TaskStatusDropDown()
            PriorityDropDown()
            EstimatedCostCurrencyDropDown()
            WorkTypeDropDown()

            EmployeeRateCurrencyDropDown()
            BillingRateCurrencyDropDown()

            ' objTask is still empty here, so this pass adds team members unchecked. SetValue
            ' calls AssignEmployee again after loading the task, and that pass ticks existing
            ' assignments.
            AssignEmployee()
            LoadTreeView()

            ' IDExpr carries the task id across postbacks; imgupdate_Click and GetValuse depend on
            ' it.
            Me.ViewState("IDExpr") = objOldTask.TaskId.ToString
            SetValue(objOldTask.TaskId.ToString)
        End If
        ' The labels are hidden on each request before event handlers run, so an error label shows
        ' only on the postback whose click handler sets it.
        LabID.Visible = False
        LabParentTask.Visible = False

    End Sub
    ''' <summary>
    ''' Fills both header texts from the task's project name and applies file privileges through the
    ''' start tag control.
    ''' </summary>
    Private Sub LoadTag()

        Dim FormTagA As FormTagA = DirectCast(Page.FindControl("tagFormA"), FormTagA)
        Dim HeaderTag As HeaderTag = DirectCast(Page.FindControl("tagHeader"), HeaderTag)

        Dim StartTags As StartTags = DirectCast(Page.FindControl("tagStartTags"), StartTags)
        StartTags.SetFilePrivileges()
        HeaderTag.strHeader = objOldTask.Project.ProjectName & " - " & "Tasks"
        FormTagA.strHeader = objOldTask.Project.ProjectName & " - " & "Task"
    End Sub
#Region "Status DropDown"

    ''' <summary>
    ''' Binds the status radio list and preselects its first item. Any failure stores the exception
    ''' in the session and redirects to ErrorPage.aspx, which is the pattern every loader on this
    ''' page uses.
    ''' </summary>
    Private Sub FillStatusRadioList()

        Dim objStatus As New TTS.Status
        Dim objStatuss As Statuss
        Dim arlStatuss As New ArrayList

        Try
            arlStatuss = Utilities.GetStatus("", True, bSetStatusEnabeDisable, "")
        Catch Exp As Exception
            Session("ses_objException") = Exp
            Response.Redirect("ErrorPage.aspx")
        End Try

        radStatus.DataSource = arlStatuss
        radStatus.DataValueField = "StatusId"
        radStatus.DataTextField = "Name"
        radStatus.SelectedIndex = 0
        radStatus.DataBind()

    End Sub

    ''' <summary>
    ''' Selects the first radio item whose value equals the given id and stops; if no item matches,
    ''' the current selection stays.
    ''' </summary>
    Private Sub SetValuesStatus(ByVal strStatusId As String)
        'for statuses displayed in radio button list
        Dim i As Integer = 0
        For i = 0 To radStatus.Items.Count - 1
            If strStatusId = radStatus.Items.Item(i).Value Then
                radStatus.SelectedIndex = i
                Exit For
            End If
        Next
    End Sub

#End Region
    ''' <summary>
    ''' Milestones are limited to the task's project and the session account; the remaining
    ''' arguments get the 1/1/1900 date and empty strings.
    ''' </summary>
    Private Sub MilestoneDropDown()

        Dim objProjectMilestone As New TTS.ProjectMilestone
        Dim objProjectMilestones As New ProjectMilestones
        Dim arlProjectMilestones As New ArrayList

        Try
            arlProjectMilestones = objProjectMilestones.GetProjectMilestones(True, "", 0, #1/1/1900#, "", "", False, objOldTask.ProjectId.ToString(), "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "")
        Catch Exp As Exception
            Session("ses_objException") = Exp
            Response.Redirect("ErrorPage.aspx")
        End Try

        ddMilestone.DataSource = arlProjectMilestones
        ddMilestone.DataValueField = "ProjectMilestoneId"
        ddMilestone.DataTextField = "MilestoneDescription"
        ddMilestone.DataBind()

    End Sub

    ''' <summary>
    ''' Runs only when objTask holds a loaded task, meaning a non-empty Guid. The first item whose
    ''' value equals MilestoneId is selected and the loop stops; with no match the list keeps its
    ''' default item.
    ''' </summary>
    Private Sub SetMilestoneDropdown()

        Dim i As Integer
        If objTask.TaskId <> Nothing Then


            For i = 0 To ddMilestone.Items.Count - 1
                If objTask.MilestoneId.ToString = ddMilestone.Items.Item(i).Value Then
                    ddMilestone.SelectedIndex = i
                    ddMilestone.DataBind()
                    Exit For
                End If
            Next
        End If


    End Sub

    ''' <summary>
    ''' Task types for the session account, bound by TaskTypeId and Name.
    ''' </summary>
    Private Sub TaskTypeDropDown()

        Dim objTaskType As New TaskType
        Dim objTaskTypes As New TaskTypes
        Dim arlTaskTypes As New ArrayList

        Try
            arlTaskTypes = objTaskTypes.GetTaskTypes(True, "", 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "")
        Catch Exp As Exception
            Session("ses_objException") = Exp
            Response.Redirect("ErrorPage.aspx")
        End Try

        ddTaskType.DataSource = arlTaskTypes
        ddTaskType.DataValueField = "TaskTypeId"
        ddTaskType.DataTextField = "Name"
        ddTaskType.DataBind()

    End Sub

    ''' <summary>
    ''' Uses the same matching as SetMilestoneDropdown, applied to TaskTypeId.
    ''' </summary>
    Private Sub SetTaskTypeDropdown()

        Dim i As Integer

        If objTask.TaskId <> Nothing Then

            For i = 0 To ddTaskType.Items.Count - 1
                If objTask.TaskTypeId.ToString = ddTaskType.Items.Item(i).Value Then
                    ddTaskType.SelectedIndex = i
                    ddTaskType.DataBind()
                    Exit For
                End If
            Next
        End If


    End Sub

    ''' <summary>
    ''' Task statuses come from GetStatuss with a fixed id argument, which is a different source
    ''' from the status radio list.
    ''' </summary>
    Private Sub TaskStatusDropDown()

        Dim objStatus As New TTS.Status
        Dim objStatuss As New Statuss
        Dim arlStatuss As New ArrayList

        Try
            arlStatuss = objStatuss.GetStatuss(True, "", "", "5cf13ca8-4a68-4f29-a8e2-00f27d1f72ef", "", "")
        Catch Exp As Exception
            Session("ses_objException") = Exp
            Response.Redirect("ErrorPage.aspx")
        End Try

        ddTaskStatus.DataSource = arlStatuss
        ddTaskStatus.DataValueField = "StatusId"
        ddTaskStatus.DataTextField = "Name"
        ddTaskStatus.DataBind()

    End Sub

    ''' <summary>
    ''' Uses the same matching as SetMilestoneDropdown, applied to TaskStatusId.
    ''' </summary>
    Private Sub SetTaskStatusDropdown()

        Dim i As Integer

        If objTask.TaskId <> Nothing Then

            For i = 0 To ddTaskStatus.Items.Count - 1
                If objTask.TaskStatusId.ToString = ddTaskStatus.Items.Item(i).Value Then
                    ddTaskStatus.SelectedIndex = i
                    ddTaskStatus.DataBind()
                    Exit For
                End If
            Next
        End If


    End Sub

    ''' <summary>
    ''' Priorities for the session account, bound by PriorityId and Name.
    ''' </summary>
    Private Sub PriorityDropDown()

        Dim objPriority As New TTS.Priority
        Dim objPrioritys As New Prioritys
        Dim arlPrioritys As New ArrayList

        Try
            arlPrioritys = objPrioritys.GetPrioritys(True, "", 0, "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "")
        Catch Exp As Exception
            Session("ses_objException") = Exp
            Response.Redirect("ErrorPage.aspx")
        End Try

        ddPriority.DataSource = arlPrioritys
        ddPriority.DataValueField = "PriorityId"
        ddPriority.DataTextField = "Name"
        ddPriority.DataBind()

    End Sub

    ''' <summary>
    ''' Uses the same matching as SetMilestoneDropdown, applied to PriorityId.
    ''' </summary>
    Private Sub SetPriorityDropdown()

        Dim i As Integer

        If objTask.TaskId <> Nothing Then

            For i = 0 To ddPriority.Items.Count - 1
                If objTask.PriorityId.ToString = ddPriority.Items.Item(i).Value Then
                    ddPriority.SelectedIndex = i
                    ddPriority.DataBind()
                    Exit For
                End If
            Next
        End If


    End Sub

    ''' <summary>
    ''' All three currency lists are filled by the same GetCurrencys call, so they offer the same
    ''' items.
    ''' </summary>
    Private Sub EstimatedCostCurrencyDropDown()

        Dim objCurrency As New TTS.Currency
        Dim objCurrencys As New Currencys
        Dim arlCurrencys As New ArrayList

        Try
            arlCurrencys = objCurrencys.GetCurrencys("", "", "")
        Catch Exp As Exception
            Session("ses_objException") = Exp
            Response.Redirect("ErrorPage.aspx")
        End Try

        ddEstimatedCostCurrency.DataSource = arlCurrencys
        ddEstimatedCostCurrency.DataValueField = "CurrencyId"
        ddEstimatedCostCurrency.DataTextField = "Name"
        ddEstimatedCostCurrency.DataBind()

    End Sub

    ''' <summary>
    ''' Uses the same matching as SetMilestoneDropdown, applied to EstimatedCostCurrencyId.
    ''' </summary>
    Private Sub SetEstimatedCostCurrencyDropdown()

        Dim i As Integer

        If objTask.TaskId <> Nothing Then

            For i = 0 To ddEstimatedCostCurrency.Items.Count - 1
                If objTask.EstimatedCostCurrencyId.ToString = ddEstimatedCostCurrency.Items.Item(i).Value Then
                    ddEstimatedCostCurrency.SelectedIndex = i
                    ddEstimatedCostCurrency.DataBind()
                    Exit For
                End If
            Next
        End If


    End Sub

    ''' <summary>
    ''' Work types for the session account, bound by WorkingTypeId and Name.
    ''' </summary>
    Private Sub WorkTypeDropDown()

        Dim objWorkingType As New TTS.WorkingType
        Dim objWorkingTypes As New WorkingTypes
        Dim arlWorkingTypes As New ArrayList

        Try
            arlWorkingTypes = objWorkingTypes.GetWorkingTypes(True, "", 0, "", "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "")
        Catch Exp As Exception
            Session("ses_objException") = Exp
            Response.Redirect("ErrorPage.aspx")
        End Try

        ddWorkType.DataSource = arlWorkingTypes
        ddWorkType.DataValueField = "WorkingTypeId"
        ddWorkType.DataTextField = "Name"
        ddWorkType.DataBind()

    End Sub

    ''' <summary>
    ''' Uses the same matching as SetMilestoneDropdown, applied to WorkTypeId.
    ''' </summary>
    Private Sub SetWorkTypeDropdown()

        Dim i As Integer

        If objTask.TaskId <> Nothing Then

            For i = 0 To ddWorkType.Items.Count - 1
                If objTask.WorkTypeId.ToString = ddWorkType.Items.Item(i).Value Then
                    ddWorkType.SelectedIndex = i
                    ddWorkType.DataBind()
                    Exit For
                End If
            Next
        End If


    End Sub

    Private Sub EmployeeRateCurrencyDropDown()

        Dim objCurrency As New TTS.Currency
        Dim objCurrencys As New Currencys
        Dim arlCurrencys As New ArrayList

        Try
            arlCurrencys = objCurrencys.GetCurrencys("", "", "")
        Catch Exp As Exception
            Session("ses_objException") = Exp
            Response.Redirect("ErrorPage.aspx")
        End Try

        ddEmployeeRateCurrency.DataSource = arlCurrencys
        ddEmployeeRateCurrency.DataValueField = "CurrencyId"
        ddEmployeeRateCurrency.DataTextField = "Name"
        ddEmployeeRateCurrency.DataBind()

    End Sub

    ''' <summary>
    ''' Uses the same matching as SetMilestoneDropdown, applied to EmployeeRateCurrencyId.
    ''' </summary>
    Private Sub SetEmployeeRateCurrencyDropdown()

        Dim i As Integer

        If objTask.TaskId <> Nothing Then

            For i = 0 To ddEmployeeRateCurrency.Items.Count - 1
                If objTask.EmployeeRateCurrencyId.ToString = ddEmployeeRateCurrency.Items.Item(i).Value Then
                    ddEmployeeRateCurrency.SelectedIndex = i
                    ddEmployeeRateCurrency.DataBind()
                    Exit For
                End If
            Next
        End If


    End Sub

    Private Sub BillingRateCurrencyDropDown()

        Dim objCurrency As New TTS.Currency
        Dim objCurrencys As New Currencys
        Dim arlCurrencys As New ArrayList

        Try
            arlCurrencys = objCurrencys.GetCurrencys("", "", "")
        Catch Exp As Exception
            Session("ses_objException") = Exp
            Response.Redirect("ErrorPage.aspx")
        End Try

        ddBillingRateCurrency.DataSource = arlCurrencys
        ddBillingRateCurrency.DataValueField = "CurrencyId"
        ddBillingRateCurrency.DataTextField = "Name"
        ddBillingRateCurrency.DataBind()

    End Sub

    ''' <summary>
    ''' Uses the same matching as SetMilestoneDropdown, applied to BillingRateCurrencyId.
    ''' </summary>
    Private Sub SetBillingRateCurrencyDropdown()

        Dim i As Integer

        If objTask.TaskId <> Nothing Then

            For i = 0 To ddBillingRateCurrency.Items.Count - 1
                If objTask.BillingRateCurrencyId.ToString = ddBillingRateCurrency.Items.Item(i).Value Then
                    ddBillingRateCurrency.SelectedIndex = i
                    ddBillingRateCurrency.DataBind()
                    Exit For
                End If
            Next
        End If


    End Sub

    ''' <summary>
    ''' Reloads the task by id and copies each property into the form. A zero number or the 1/1/1900
    ''' date is shown as an empty box, and GetValuse turns an empty box back into 0 or 1/1/1900 when
    ''' saving, so the values round-trip.
    ''' </summary>
    Private Sub SetValue(ByVal strID As String)

        Try
            objTask = objTasks.GetById(strID)
        Catch Exp As Exception
            Session("ses_objException") = Exp
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' An ID of 0 shows as blank, and ID 12 shows as "12"; IIf evaluates both branches before
        ' choosing one.
        txtID.Text = IIf(objTask.ID = 0, "", objTask.ID)
        txtParentTask.Text = objTask.objParentTask.TaskName
        ' Keeps the current parent id, so a save without a new tree selection keeps the same
        ' parent.
        Me.ViewState("PARENTTASKID") = objTask.ParentTaskId.ToString

        SetMilestoneDropdown()

        txtTaskCode.Text = objTask.TaskCode.ToString
        txtTaskName.Text = objTask.TaskName.ToString
        txtTaskDesciption.Text = objTask.TaskDesciption.ToString

        SetTaskTypeDropdown()

        ' For a numeric property, Nothing equals 0, so a duration of zero is shown as blank; the
        ' lines using the same test below behave the same way.
        txtDuration.Text = IIf(objTask.Duration = Nothing, "", objTask.Duration)
        txtCompletedPersentage.Text = IIf(objTask.CompletedPersentage = Nothing, "", objTask.CompletedPersentage)

        ' 1/1/1900 stands for "no date"; any other date is shown in the short date format of the
        ' current culture.
        txtStartDate.Text = IIf(objTask.StartDate = #1/1/1900#, "", objTask.StartDate.ToShortDateString)
        txtDueDate.Text = IIf(objTask.DueDate = #1/1/1900#, "", objTask.DueDate.ToShortDateString)

        SetTaskStatusDropdown()

        SetPriorityDropdown()

        chkAllEmployeeTask.Checked = objTask.AllEmployeeTask
        chkAllProjectTask.Checked = objTask.AllProjectTask
        chkCompleted.Checked = objTask.Completed
        chkParentTask.Checked = objTask.ParentTask
        chkBillable.Checked = objTask.Billable

        SetEstimatedCostCurrencyDropdown()

        txtEstimatedCost.Text = IIf(objTask.EstimatedCost = Nothing, "", objTask.EstimatedCost)
        txtEstimatedTime.Text = IIf(objTask.EstimatedTime = Nothing, "", objTask.EstimatedTime)

        SetWorkTypeDropdown()
        SetEmployeeRateCurrencyDropdown()

        txtEmployeeRate.Text = IIf(objTask.EmployeeRate = Nothing, "", objTask.EmployeeRate)

        SetBillingRateCurrencyDropdown()

        txtBillingRate.Text = IIf(objTask.BillingRate = Nothing, "", objTask.BillingRate)

        txtBillingRateStartDate.Text = IIf(objTask.BillingRateStartDate = #1/1/1900#, "", objTask.BillingRateStartDate.ToShortDateString)
        txtBillingRateEndDate.Text = IIf(objTask.BillingRateEndDate = #1/1/1900#, "", objTask.BillingRateEndDate.ToShortDateString)

        ' The record status is shown in the radio list rather than a dropdown.
        SetValuesStatus(objTask.StatusId.ToString())

        ' objTask is loaded now, so this rebuild ticks the members already on the task.
        AssignEmployee()
        ' The save button is shown only after a task has been loaded into the form.
        imgupdate.Visible = True




    End Sub

    ''' <summary>
    ''' Rebuilds the checkbox list from the project's team members. Clearing it first stops the
    ''' second call on first load from adding every member twice.
    ''' </summary>
    Private Sub AssignEmployee()

        chkAssignedTo.Items.Clear()
        Dim objProjectTeam As New ProjectTeam
        Dim objProjectTeams As New ProjectTeams
        Dim arlProjectTeams As New ArrayList

        arlProjectTeams = objProjectTeams.GetProjectTeams(True, "", objOldTask.ProjectId.ToString, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "")
        Dim objListItem As ListItem

        For Each objProjectTeam In arlProjectTeams
            objListItem = New ListItem
            objListItem.Value = objProjectTeam.EmployeeId.ToString
            objListItem.Text = objProjectTeam.Employee.FullName
            ' Only a loaded task gets its assignments looked up, which costs one query per team
            ' member.
            If objTask.TaskId <> Nothing Then
                objListItem.Selected = Me.IsEmployeeAssigne(objProjectTeam.EmployeeId.ToString, objTask.TaskId.ToString)
            End If
            chkAssignedTo.Items.Add(objListItem)
        Next

        chkAssignedTo.DataBind()
    End Sub

    ''' <summary>
    ''' Returns True when the task-team query for this task and employee returns any row; both
    ''' parameters carry GUID text.
    ''' </summary>
    Private Function IsEmployeeAssigne(ByVal intEmployeeId As String, ByVal intTaskId As String) As Boolean

        Dim bolChecked As Boolean = False

        If objTaskTeams.GetTaskTeams(True, "", intTaskId, intEmployeeId, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "").Count > 0 Then
            bolChecked = True
        End If

        Return bolChecked
    End Function

    ''' <summary>
    ''' Joins the names of the task's team members: rows A, B and C give "A, B, C", because no
    ''' separator is added when i equals Count - 1. No rows gives "".
    ''' </summary>
    Public Function AssignEmployee(gudTaskId As Guid) As String
        Dim EmpName As String = ""

        Dim i As Integer = 0

        Dim arlTaskTeams As New ArrayList
        Dim objTeam As New TaskTeam

        arlTaskTeams = objTaskTeams.GetTaskTeams(True, "", gudTaskId.ToString, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "")


        For Each objTeam In arlTaskTeams

            EmpName = EmpName + objTeam.Employee.FullName & IIf(i = arlTaskTeams.Count - 1, "", ", ")
            i = i + 1
        Next

        Return EmpName
    End Function

    ''' <summary>
    ''' Brings task-team rows in line with the checkboxes. An existing row whose box is unchecked
    ''' gets the deleted status; a checked box saves a row with the available status, creating one
    ''' if none exists. An unchecked box with no row does nothing.
    ''' </summary>
    Private Sub SaveTaskTeam()

        Dim i As Integer = 0
        Dim arlTaskTeams As New ArrayList

        Dim strEmployeeId As String = ""
        For i = 0 To chkAssignedTo.Items.Count - 1
            strEmployeeId = chkAssignedTo.Items(i).Value
            ' Needs objTask.TaskId from the saved task, so this must run after SaveValues.
            arlTaskTeams = objTaskTeams.GetTaskTeams(True, "", objTask.TaskId.ToString, strEmployeeId, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "")
            Dim bolChecked As Boolean = chkAssignedTo.Items(i).Selected

            If arlTaskTeams.Count > 0 Then
                ' When several rows match, only the first is updated.
                objTaskTeam = arlTaskTeams(0)
            Else
                objTaskTeam = New TaskTeam
            End If

            ' This parses as Count And (bolChecked = False). True converts to -1, so one row with
            ' an unchecked box gives 1 And -1 = 1, which is true; a checked box gives Count And 0
            ' = 0, which is false.
            If arlTaskTeams.Count And bolChecked = False Then

                objTaskTeam.StatusId = New Guid("30c0ecbb-ef4c-405f-96c1-e18f5be92439") 'deleted
                ' Timestamps are the server clock converted to the employee's time zone, looked up
                ' by its system id; an unknown id makes FindSystemTimeZoneById throw.
                objTaskTeam.StatusChangeDate = System.TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))

                objTaskTeam.ModificationDate = System.TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                objTaskTeam.ModifyById = Session("ses_objEmployee").EmployeeId

                Try
                    ' Only TSException is redirected to the error page; any other exception
                    ' propagates.
                    objTaskTeams.Save(objTaskTeam, False, True)
                Catch ex As TSException
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
            Else
                If bolChecked = True Then

                    objTaskTeam.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968") 'available


                    objTaskTeam.StatusChangeDate = System.TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))

                    ' Creation fields are set only for a new row, so an existing row keeps its
                    ' original creator and date.
                    If arlTaskTeams.Count = 0 Then
                        objTaskTeam.CreationDate = System.TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                        objTaskTeam.CreatedById = Session("ses_objEmployee").EmployeeId
                    End If
                    ' Account, employee and task are written on both new and reused rows before
                    ' the save.
                    objTaskTeam.AccountId = Session("ses_objEmployee").AccountId


                    objTaskTeam.EmployeeId = New Guid(strEmployeeId)
                    objTaskTeam.TaskId = objTask.TaskId

                    Try
                        objTaskTeams.Save(objTaskTeam, False, True)
                    Catch ex As TSException
                        Session("ses_objException") = ex
                        Response.Redirect("ErrorPage.aspx")
                    End Try
                End If

            End If
        Next

    End Sub

    Private Sub btnback_Click(sender As Object, e As EventArgs) Handles btnback.Click

        Response.Redirect("Dashboard.aspx")

    End Sub

    ''' <summary>
    ''' Validates the ID and the parent choice, then saves the task and its team and returns to the
    ''' dashboard.
    ''' </summary>
    Private Sub imgupdate_Click(sender As Object, e As EventArgs) Handles imgupdate.Click

        ' Without IDExpr in view state the click does nothing.
        If Not Me.ViewState("IDExpr") Is Nothing Then

            Try
                ' Reloads the stored task so unchanged fields start from the saved state rather
                ' than from this request's empty object.
                objTask = objTasks.GetById(Me.ViewState("IDExpr").ToString)
            Catch Exp As Exception
                Session("ses_objException") = Exp
                Response.Redirect("ErrorPage.aspx")
            End Try
            Dim intID As Integer = 0
            ' Non-numeric ID text shows LabID. Empty text is allowed and leaves intID at 0.
            If txtID.Text <> "" AndAlso Not Integer.TryParse(txtID.Text, intID) Then
                LabID.Visible = True
            ElseIf objTask.ID <> intID AndAlso objTasks.IDCheck(intID, Session("ses_objEmployee").AccountId.ToString(), objOldTask.ProjectId.ToString()) Then
                LabID.Visible = True
            Else
                ' A task cannot be its own parent; choosing itself in the tree shows LabParentTask
                ' instead of saving.
                If Me.ViewState("PARENTTASKID") = objTask.TaskId.ToString Then
                    LabParentTask.Visible = True
                Else
                    ' The order matters: form values go into objTask, the save replaces objTask,
                    ' and the team sync uses the saved TaskId before the redirect ends the
                    ' response.
                    GetValuse(True)
                    SaveValues()
                    SaveTaskTeam()
                    LoadTreeView()
                    Response.Redirect("Dashboard.aspx")
                End If

            End If

        End If
    End Sub
    ''' <summary>
    ''' Copies every form field into objTask ready for SaveValues.
    ''' </summary>
    Private Sub GetValuse(Optional bEdit As Boolean = False)
        If Not Me.ViewState("IDExpr") Is Nothing Then
            objTask.TaskId = New Guid(Me.ViewState("IDExpr").ToString)

            ' When the chosen radio status differs, objTask is replaced by the object
            ' SetStatusGUID returns, and every assignment below is written onto that object.
            If objTask.StatusId <> New Guid(radStatus.SelectedItem.Value) Then
                objTask = objTasks.SetStatusGUID(Me.ViewState("IDExpr").ToString, radStatus.SelectedItem.Value)
            End If

            objTask.ModificationDate = System.TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))


            objTask.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
        Else

            objTask.StatusId = New Guid(radStatus.SelectedItem.Value)
            objTask.StatusChangeDate = System.TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))

            objTask.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
            objTask.CreationDate = System.TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))

        End If
        objTask.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)

        ' IIf returns an Object, so box text is converted to the property's type when assigned; an
        ' empty box becomes 0.
        objTask.ID = IIf(txtID.Text = "", 0, txtID.Text)
        objTask.ProjectId = New Guid(objOldTask.ProjectId.ToString())
        ' The empty-GUID text is used when no parent id was ever recorded.
        objTask.ParentTaskId = New Guid(IIf(Not Me.ViewState("PARENTTASKID") Is Nothing, Me.ViewState("PARENTTASKID"), "00000000-0000-0000-0000-000000000000").ToString())
        ' DropDownValue guards against lists that bound no items.
        objTask.MilestoneId = DropDownValue(ddMilestone)
        objTask.TaskCode = txtTaskCode.Text.ToString
        objTask.TaskName = txtTaskName.Text.ToString
        objTask.TaskDesciption = txtTaskDesciption.Text.ToString
        objTask.TaskTypeId = DropDownValue(ddTaskType)
        objTask.Duration = IIf(txtDuration.Text = "", 0, txtDuration.Text)
        objTask.CompletedPersentage = IIf(txtCompletedPersentage.Text = "", 0, txtCompletedPersentage.Text)
        ' An empty box becomes the 1/1/1900 no-date value; other text is converted to a date on
        ' assignment.
        objTask.StartDate = IIf(txtStartDate.Text = "", #1/1/1900#, txtStartDate.Text)
        objTask.DueDate = IIf(txtDueDate.Text = "", #1/1/1900#, txtDueDate.Text)
        objTask.TaskStatusId = DropDownValue(ddTaskStatus)
        objTask.PriorityId = DropDownValue(ddPriority)

        objTask.AllEmployeeTask = chkAllEmployeeTask.Checked
        objTask.AllProjectTask = chkAllProjectTask.Checked
        objTask.Completed = chkCompleted.Checked
        objTask.ParentTask = chkParentTask.Checked
        objTask.Billable = chkBillable.Checked

        objTask.EstimatedCostCurrencyId = DropDownValue(ddEstimatedCostCurrency)
        objTask.EstimatedCost = IIf(txtEstimatedCost.Text = "", 0, txtEstimatedCost.Text)
        objTask.EstimatedTime = IIf(txtEstimatedTime.Text = "", 0, txtEstimatedTime.Text)
        objTask.WorkTypeId = DropDownValue(ddWorkType)
        objTask.EmployeeRateCurrencyId = DropDownValue(ddEmployeeRateCurrency)
        objTask.EmployeeRate = IIf(txtEmployeeRate.Text = "", 0, txtEmployeeRate.Text)

        objTask.BillingRateCurrencyId = DropDownValue(ddBillingRateCurrency)
        objTask.BillingRate = IIf(txtBillingRate.Text = "", 0, txtBillingRate.Text)

        objTask.BillingRateStartDate = IIf(txtBillingRateStartDate.Text = "", #1/1/1900#, txtBillingRateStartDate.Text)
        objTask.BillingRateEndDate = IIf(txtBillingRateEndDate.Text = "", #1/1/1900#, txtBillingRateEndDate.Text)

    End Sub

    ''' <summary>
    ''' objTask is replaced with the returned task so that SaveTaskTeam sees the saved TaskId. Only
    ''' TSException is sent to the error page.
    ''' </summary>
    Private Sub SaveValues()
        Try
            objTask = objTasks.Save(objTask, True, True)
        Catch Exp As TSException
            Session("ses_objException") = Exp
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub
    ''' <summary>
    ''' When the list has no items the function never assigns its result, so it returns the default
    ''' Guid.Empty; otherwise it parses the selected value as a GUID.
    ''' </summary>
    Private Function DropDownValue(ByRef dd As DropDownList) As Guid

        If dd.Items.Count > 0 Then
            DropDownValue = New Guid(dd.SelectedItem.Value)
        End If
    End Function

#Region "tree view for parent task"
    ''' <summary>
    ''' Rebuilds the parent-task picker from every task in the project.
    ''' </summary>
    Private Sub LoadTreeView()

        tvParentTask.Nodes.Clear()

        Dim row As DataRow
        Dim ds As New DataSet
        ' This local array hides the field of the same name, so the query returns only these three
        ' columns.
        Dim strFieldWithoutId() As String = {"tblTask.TaskId", "tblTask.ParentTaskId", "tblTask.TaskName"}

        ' Copy is needed because a DataTable can belong to only one DataSet.
        ds.Tables.Add(objTasks.GetTaskDataTable(True, "", 0, objOldTask.ProjectId.ToString, "", "", "", "", "", "", 0, 0, #1/1/1900#, #1/1/1900#, "", "", False, False, False, False, False, 0, 0, 0, "", "", 0, "", 0, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", strFieldWithoutId, Nothing, "", "").Copy)

        If Not ds.Relations.Contains("SelfRefenceRelation") Then
            ' Passing False skips constraints, so a ParentTaskId that matches no TaskId does not
            ' throw. Such rows are just not reached from any top-level row.
            ds.Relations.Add("SelfRefenceRelation", ds.Tables(0).Columns("TaskId"), ds.Tables(0).Columns("ParentTaskId"), False)
        End If

        ' The root node's value is the same empty-GUID text used for top-level tasks, so choosing
        ' it saves the task with no parent.
        Dim oRootNode As New TreeNode
        oRootNode.Text = "--Root--"
        oRootNode.Value = "00000000-0000-0000-0000-000000000000"

        tvParentTask.Nodes.Add(oRootNode)

        For Each row In ds.Tables(0).Rows

            ' Top-level tasks are added beside the root node, not under it, and each one brings
            ' its descendants below it.
            If row("ParentTaskId").ToString = "00000000-0000-0000-0000-000000000000" Then
                Dim oParentNode As New TreeNode()
                oParentNode.Text = row("TaskName").ToString()
                oParentNode.Value = row("TaskId").ToString()

                tvParentTask.Nodes.Add(oParentNode)
                RecursivelyLoadTree(row, oParentNode)
            End If

        Next
    End Sub

    ''' <summary>
    ''' Walks depth-first: each child is attached and its own children are added before the next
    ''' sibling.
    ''' </summary>
    Private Sub RecursivelyLoadTree(ByVal oDataRow As DataRow, ByRef oNode As TreeNode)

        Dim oChildRows As DataRow()
        Dim intCount As Integer

        oChildRows = oDataRow.GetChildRows("SelfRefenceRelation")

        For intCount = 0 To oChildRows.Length - 1 Step 1
            Dim oChildNode As New TreeNode()
            oChildNode.Text = oChildRows(intCount)("TaskName").ToString()
            oChildNode.Value = oChildRows(intCount)("TaskId").ToString()

            oNode.ChildNodes.Add(oChildNode)
            RecursivelyLoadTree(oChildRows(intCount), oChildNode)

        Next
    End Sub
#End Region

    ''' <summary>
    ''' Ticks or clears every member box. This changes only the form; SaveTaskTeam writes the result
    ''' on save.
    ''' </summary>
    Protected Sub chkAllEmployeeTask_CheckedChanged(sender As Object, e As EventArgs)
        Dim i, j As Integer
        If chkAllEmployeeTask.Checked = True Then
            For i = 0 To chkAssignedTo.Items.Count - 1

                chkAssignedTo.Items(i).Selected = True
            Next
        Else
            For j = 0 To chkAssignedTo.Items.Count - 1

                chkAssignedTo.Items(j).Selected = False
            Next
        End If
    End Sub

    ''' <summary>
    ''' Shows the chosen task's name and stores its id for GetValuse; imgupdate_Click rejects the
    ''' save if the task chose itself.
    ''' </summary>
    Private Sub tvParentTask_SelectedNodeChanged(sender As Object, e As EventArgs) Handles tvParentTask.SelectedNodeChanged

        txtParentTask.Text = tvParentTask.SelectedNode.Text


        Me.ViewState("PARENTTASKID") = tvParentTask.SelectedNode.Value

    End Sub

End Class
