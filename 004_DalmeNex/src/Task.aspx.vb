Imports TTS
Imports System.IO
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Web.UI.HtmlControls
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html

''' <summary>
''' Code-behind for the task list and task editor of one project. Each request checks the session
''' and that the project belongs to the user's account. The grid and the parent-task tree are
''' rebuilt from the task table after every change. The form handlers copy the edit panel into the
''' page-level objTask and save it together with its team, rate history and notifications. Page
''' fields are re-created on every request, so anything that must survive a postback (the selected
''' task, the chosen parent, the sort) is kept in ViewState.
''' </summary>
Public Class Task
    Inherits System.Web.UI.Page
    Dim GeneralPreferences As New GeneralPreferences
    Dim GeneralPreferencess As New GeneralPreferencess
    ''' <summary>
    ''' Per-account display settings. Page_Load loads them; LoadGridView reads them for the sort
    ''' field and Setup reads them for which grid columns to show.
    ''' </summary>
    Public objTaskSetup As New TaskSetup
    Public objTaskSetups As New TaskSetups
    ''' <summary>
    ''' The working task shared by the load, check and save steps. During an update it first holds
    ''' the stored values, then the form values after GetValuse, and finally the saved copy returned
    ''' by SaveValues.
    ''' </summary>
    Dim objTask As New TTS.Task
    Dim objTasks As New Tasks
    ''' <summary>
    ''' Passed unchanged to the status lookup in FillStatusRadioList.
    ''' </summary>
    Dim bSetStatusEnabeDisable As Boolean = True
    Dim objProject As New TTS.Project
    Dim objProjects As New Projects
    ''' <summary>
    ''' Rate-history record that GetValuseRate fills and SaveValuesRate writes. It is a page field
    ''' so those two calls can work on the same object one after the other.
    ''' </summary>
    Dim objTaskBillingRateHistory As New TTS.TaskBillingRateHistory
    Dim objTaskBillingRateHistorys As New TaskBillingRateHistorys
    Dim objTaskTeams As New TaskTeams
    Dim objTaskTeam As TaskTeam
    ''' <summary>
    ''' Table last bound to the grid. DataGrid fills it with the indented tree; BindGrid replaces it
    ''' with the flat query result when sorting or searching.
    ''' </summary>
    Dim dt As New DataTable
    ''' <summary>
    ''' Start and due dates entered in the form. The save handlers set them just before CheckDate
    ''' compares them with the stored task dates.
    ''' </summary>
    Dim StartDateForCheck As DateTime
    ''' <summary>
    ''' Filled by LoadGridView from the task setup. If the setup matches neither known id, it stays
    ''' empty and no order field is passed to the query.
    ''' </summary>
    Dim strOrderBy As String = ""
    Dim EndDateForCheck As DateTime
    Dim strProjectId As String = ""
    ''' <summary>
    ''' Select list for the grid query. SQL Server style 107 formats the start and due dates as
    ''' month abbreviation, day and year, cut to 12 characters. The 1900 sentinel date comes back as
    ''' a blank. TaskId and ParentTaskId are included so the hierarchy can be rebuilt.
    ''' </summary>
    Dim strField() As String = {"tblTask.TaskId", "tblTask.ID", "tblTask.TaskCode", "tblTask.TaskName", _
                                "  IIF(LEFT(CONVERT(VARCHAR,tblTask.StartDate, 107), 12)='Jan 01, 1900', ' ' ,LEFT(CONVERT(VARCHAR,tblTask.StartDate, 107), 12))  as StartDate", _
                                "  iif(LEFT(CONVERT(VARCHAR,tblTask.DueDate, 107), 12)='Jan 01, 1900',' ',LEFT(CONVERT(VARCHAR,tblTask.DueDate, 107), 12)) as DueDate", _
                                "tbltaskStatus.Name  as TaskStatusName", _
                                "tblPriority.Name as PriorityName", _
                                "tblStatus.Name as StatusName", _
                                "tblTask.ParentTaskId", "tblProject.ProjectName", "tblClient.ClientName"}
    ''' <summary>
    ''' The same select list without the TaskId and ParentTaskId keys, and without blanking the 1900
    ''' sentinel date.
    ''' </summary>
    Dim strFieldWithoutId() As String = {"tblTask.ID", "tblTask.TaskCode", "tblTask.TaskName", _
                                       "  LEFT(CONVERT(VARCHAR,tblTask.StartDate, 107), 12) as StartDate", _
                                       "   LEFT(CONVERT(VARCHAR,tblTask.DueDate, 107), 12) as DueDate", _
                                       "tbltaskStatus.Name  as TaskStatusName", _
                                       "tblPriority.Name as PriorityName", _
                                       "tblStatus.Name as StatusName", "tblProject.ProjectName", "tblClient.ClientName"}
    ''' <summary>
    ''' tblStatus is joined twice. Under the alias tbltaskStatus it resolves TaskStatusId; under its
    ''' own name it resolves StatusId. That is how the two names reach the grid separately as
    ''' TaskStatusName and StatusName.
    ''' </summary>
    Dim strJoin() As String = {" LEFT OUTER JOIN tblStatus as tbltaskStatus on tblTask.TaskStatusId = tblTaskStatus.StatusId", _
                                " LEFT OUTER JOIN tblPriority on tblTask.PriorityId = tblPriority.PriorityId", _
                                " LEFT OUTER JOIN tblStatus on tblTask.StatusId = tblStatus.StatusId", _
                                " LEFT OUTER JOIN tblProject on tblTask.ProjectId = tblProject.ProjectId", _
                                " LEFT OUTER JOIN tblClient on tblProject.ClientId = tblClient.ClientId"}

    ''' <summary>
    ''' One indentation step in the grid. RecursivelyLoadGrid adds one step per tree level, so a
    ''' grandchild of a top-level task gets six non-breaking spaces.
    ''' </summary>
    Const strSpace As String = "&nbsp;&nbsp;&nbsp;"

    ''' <summary>
    ''' The guards run in order before anything else is built: session present, ProjectId in the
    ''' query string, project loadable, project in the user's account. Response.End stops the
    ''' request, so nothing after a failed guard runs. Tags and preferences are set on every
    ''' request. Lookups, grid and tree are loaded only on the first request, because their controls
    ''' keep their items in view state across postbacks.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        strProjectId = Request.QueryString("ProjectId")
        If strProjectId = Nothing Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If
        Try
            objProject = objProjects.GetById(strProjectId)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' The session account id is parsed into a Guid so both sides of the ownership test are
        ' Guid values.
        If objProject.AccountId <> New Guid(Session("ses_objEmployee").AccountId.ToString) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If
        ' The setup must be loaded before DataGrid, because the grid ordering and the column
        ' visibility in Setup read it.
        objTaskSetup = objTaskSetups.GetById(Session("ses_objEmployee").AccountId.ToString)

        LoadTag()
        ' Registered on every request, including postbacks, so the client-side table script runs
        ' again after each update.
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString)
        If Not IsPostBack Then
            ' The second breadcrumb link carries ProjectId so it returns to this same project.
            With DirectCast(Page.FindControl("tagNavigation"), NavigationTag)
                .AddLink("Project", "Project.aspx")
                .AddLink("Task", "Task.aspx?ProjectId=" & strProjectId)
            End With
            With DirectCast(Page.FindControl("tagMenu"), MenuTag)
                .strMenuId = "f07577ad-5e6d-49cc-a2e8-c4545860786f"
                .strMenuItem = "Project"
            End With
            ' The dropdown loaders must run before TransformationToWizard. Its ClearValue selects
            ' fixed values by id in the task-status and currency lists, and setting a value that
            ' is not in a list throws.
            DataGrid()
            FillStatusRadioList()
            MilestoneDropDown()
            TaskTypeDropDown()
            TaskStatusDropDown()
            PriorityDropDown()
            EstimatedCostCurrencyDropDown()
            WorkTypeDropDown()
            EmployeeRateCurrencyDropDown()
            BillingRateCurrencyDropDown()
            AssignEmployee()
            LoadTreeView()
            If Request.QueryString("wizard") = "true" Then
                TransformationToWizard()
            End If
        End If
        ' Both labels are hidden on every request. imgupdate_Click shows LabParentTask again only
        ' for the response in which a task was chosen as its own parent.
        LabID.Visible = False
        LabParentTask.Visible = False
    End Sub

    ''' <summary>
    ''' Turns the page into a single add-task form. It hides the grid, the search, the edit, delete
    ''' and navigation buttons, and the exports, and shows only the wizard save button. ClearValue
    ''' checks the wizard query flag, so the assignee list and ID prefilled here survive the clear
    ''' at the end.
    ''' </summary>
    Private Sub TransformationToWizard()
        upGrid.Visible = False
        upSearch.Visible = False
        upAddIn.Visible = True
        btnSaveMore.Visible = False
        btnAdd.Visible = False
        btnback.Visible = False
        btnCancel.Visible = False
        imgDelete.Visible = False
        imgSave.Visible = False
        imgupdate.Visible = False
        HL_Milestone.Visible = False
        btnWizardSave.Visible = True
        btnCSV.Visible = False
        btnWord.Visible = False
        btnExcel.Visible = False
        btnPDF.Visible = False
        ' The proposed ID is one more than IDCheck returns for this account and project; a return
        ' of 12 gives 13.
        Dim i As Integer = objTasks.IDCheck(Session("ses_objEmployee").AccountId.ToString, strProjectId) + 1
        txtID.Text = i.ToString
        AssignEmployee()
        ClearValue()
    End Sub
    ''' <summary>
    ''' Writes header text into the page's layout tags from the project name. It runs on every
    ''' request, so Page_Load must have loaded objProject first. The FormTagC header is set only
    ''' outside the wizard.
    ''' </summary>
    Private Sub LoadTag()
        With DirectCast(Page.FindControl("tagStartTags"), StartTags)
            .SetFilePrivileges()
        End With
        With DirectCast(Page.FindControl("tagHeader"), HeaderTag)
            .strHeader = objProject.ProjectName & " - Tasks"
        End With
        With DirectCast(Page.FindControl("tagFormA"), FormTagA)
            .strHeader = objProject.ProjectName & " - Task"
        End With
        If Request.QueryString("wizard") <> "true" Then
            With DirectCast(Page.FindControl("tagFormC"), FormTagC)
                .strHeader = objProject.ProjectName & " - Tasks"
            End With
        End If
    End Sub
    ''' <summary>
    ''' Binds the record-status radio list. Index 0 is selected before DataBind. ClearValue later
    ''' selects index 1, so the list needs at least two entries by then.
    ''' </summary>
    Private Sub FillStatusRadioList()

        Dim objStatus As New TTS.Status
        Dim arylstStatus As New ArrayList
        Try
            arylstStatus = TTS.Utilities.GetStatus("", True, bSetStatusEnabeDisable, "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        radStatus.DataSource = arylstStatus
        radStatus.DataValueField = "StatusId"
        radStatus.DataTextField = "Name"
        radStatus.SelectedIndex = 0
        radStatus.DataBind()
    End Sub
    ''' <summary>
    ''' Finds the radio item by its value text. If no item matches, the current selection is kept.
    ''' </summary>
    Private Sub SetValuesStatus(ByVal strStatusId As String)
        Dim intCount As Integer = 0
        For intCount = 0 To radStatus.Items.Count - 1
            If strStatusId = radStatus.Items(intCount).Value Then
                radStatus.SelectedIndex = intCount
                Exit For
            End If
        Next
    End Sub

#Region "Milestone"
    ''' <summary>
    ''' Loads the project's milestones. The argument after the project id depends on whether a task
    ''' is being edited: while no grid row is selected (IDExpr empty) a fixed id is passed; during
    ''' an edit an empty string is passed. That is why SetValue reloads every lookup after IDExpr is
    ''' set. When the list is empty, the milestone link is shown with Re=Task and the project id.
    ''' </summary>
    Private Sub MilestoneDropDown()

        Dim objProjectMilestone As New TTS.ProjectMilestone
        Dim objProjectMilestones As New ProjectMilestones
        Dim arylstProjectMilestone As New ArrayList
        Try
            arylstProjectMilestone = objProjectMilestones.GetProjectMilestones(True, "", 0 _
                                                                        , #1/1/1900#, "", "", False, strProjectId, IIf(ViewState("IDExpr") Is Nothing, New System.Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968").ToString, "") _
                                                                         , #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        If arylstProjectMilestone.Count = 0 Then
            HL_Milestone.Visible = True
            HL_Milestone.NavigateUrl = String.Format("ProjectMilestone.aspx?Re=Task&ProjectId={0}",
                                                     IIf(strProjectId = Nothing, objTask.ProjectId.ToString, strProjectId))
        End If
        ddMilestone.DataSource = arylstProjectMilestone
        ddMilestone.DataValueField = "ProjectMilestoneId"
        ddMilestone.DataTextField = "MilestoneDescription"
        ddMilestone.DataBind()
    End Sub
    ''' <summary>
    ''' Selects the loaded task's milestone by comparing Guid text with the item values. It does
    ''' nothing for an unloaded task (empty TaskId), and leaves the selection alone if no item
    ''' matches. The other Set…Dropdown methods below follow the same pattern for their own field.
    ''' </summary>
    Private Sub SetMilestoneDropdown()
        Dim intCount As Integer = 0
        If objTask.TaskId <> Nothing Then
            For intCount = 0 To ddMilestone.Items.Count - 1
                If objTask.MilestoneId.ToString = ddMilestone.Items(intCount).Value Then
                    ddMilestone.SelectedIndex = intCount
                    ddMilestone.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

#End Region
#Region "TaskType"
    ''' <summary>
    ''' Same query shape as the milestone list: the IDExpr-dependent argument changes the result
    ''' between add and edit mode. Items carry TaskTypeId as the value.
    ''' </summary>
    Private Sub TaskTypeDropDown()

        Dim objTaskType As New TaskType
        Dim objTaskTypes As New TaskTypes
        Dim arylstTaskType As New ArrayList
        Try
            arylstTaskType = objTaskTypes.GetTaskTypes(True, "", 0 _
                                                , "", IIf(ViewState("IDExpr") Is Nothing, New System.Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968").ToString, "") _
                                                 , #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddTaskType.DataSource = arylstTaskType
        ddTaskType.DataValueField = "TaskTypeId"
        ddTaskType.DataTextField = "Name"
        ddTaskType.DataBind()
    End Sub
    ''' <summary>
    ''' Selects objTask.TaskTypeId when a task is loaded.
    ''' </summary>
    Private Sub SetTaskTypeDropdown()
        Dim intCount As Integer = 0
        If objTask.TaskId <> Nothing Then
            For intCount = 0 To ddTaskType.Items.Count - 1
                If objTask.TaskTypeId.ToString = ddTaskType.Items(intCount).Value Then
                    ddTaskType.SelectedIndex = intCount
                    ddTaskType.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

#End Region

#Region "TaskStatus"
    ''' <summary>
    ''' Filtered by one fixed id in the fourth argument whatever the selection is. ClearValue
    ''' selects a fixed default value in this list, so that value must come back here or the
    ''' assignment throws.
    ''' </summary>
    Private Sub TaskStatusDropDown()

        Dim objtaskStatus As New TTS.Status
        Dim objtaskStatuss As New Statuss
        Dim arylsttaskStatus As New ArrayList
        Try
            arylsttaskStatus = objtaskStatuss.GetStatuss(True, "", "", _
                New System.Guid("5cf13ca8-4a68-4f29-a8e2-00f27d1f72ef").ToString, "", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddTaskStatus.DataSource = arylsttaskStatus
        ddTaskStatus.DataValueField = "StatusId"
        ddTaskStatus.DataTextField = "Name"
        ddTaskStatus.DataBind()
    End Sub
    ''' <summary>
    ''' Selects objTask.TaskStatusId when a task is loaded.
    ''' </summary>
    Private Sub SetTaskStatusDropdown()
        Dim intCount As Integer = 0
        If objTask.TaskId <> Nothing Then
            For intCount = 0 To ddTaskStatus.Items.Count - 1
                If objTask.TaskStatusId.ToString = ddTaskStatus.Items(intCount).Value Then
                    ddTaskStatus.SelectedIndex = intCount
                    ddTaskStatus.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub
#End Region

#Region "Priority"
    ''' <summary>
    ''' Priority lookup using the same add/edit-dependent argument as the other lookups.
    ''' </summary>
    Private Sub PriorityDropDown()

        Dim objPriority As New TTS.Priority
        Dim objPrioritys As New Prioritys
        Dim arylstPriority As New ArrayList
        Try
            arylstPriority = objPrioritys.GetPrioritys(True, "", 0 _
                                                , "", 0, IIf(ViewState("IDExpr") Is Nothing, New System.Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968").ToString, "") _
                                                 , #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddPriority.DataSource = arylstPriority
        ddPriority.DataValueField = "PriorityId"
        ddPriority.DataTextField = "Name"
        ddPriority.DataBind()
    End Sub
    ''' <summary>
    ''' Selects objTask.PriorityId when a task is loaded.
    ''' </summary>
    Private Sub SetPriorityDropdown()
        Dim intCount As Integer = 0
        If objTask.TaskId <> Nothing Then
            For intCount = 0 To ddPriority.Items.Count - 1
                If objTask.PriorityId.ToString = ddPriority.Items(intCount).Value Then
                    ddPriority.SelectedIndex = intCount
                    ddPriority.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub
#End Region

#Region "Estimated Cost Currency"
    ''' <summary>
    ''' Reads the exchange-rate table joined to tblCurrency, so each item has CurrencyId as its
    ''' value and the symbol as its text. The account's own currency id is passed as a filter
    ''' argument. ClearValue selects the account currency here, so it must appear in the result.
    ''' </summary>
    Private Sub EstimatedCostCurrencyDropDown()
        Dim dt As New DataTable
        Dim fields() = {"tblCurrencyExchangeRate.CurrencyId", _
                        "tblCurrency.Symbol"}
        Dim joins() As String = {" inner join tblCurrency on tblCurrencyExchangeRate.CurrencyId = tblCurrency.CurrencyId "}
        Dim objCurrencyExchangeRates As New CurrencyExchangeRates
        Try
            dt = objCurrencyExchangeRates.GetCurrencyExchangeRateDataTable(True, "", 0 _
                                                , "", 0, #1/1/1900#, #1/1/1900#, _
                                                Session("ses_objEmployee").Account.CurrencyId.ToString(), IIf(ViewState("IDExpr") Is Nothing, New System.Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968").ToString, "") _
                                                 , #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(),
                                                 "", "", "", "", fields, joins)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ddEstimatedCostCurrency.DataSource = dt
        ddEstimatedCostCurrency.DataValueField = "CurrencyId"
        ddEstimatedCostCurrency.DataTextField = "Symbol"
        ddEstimatedCostCurrency.DataBind()
    End Sub
    ''' <summary>
    ''' Selects objTask.EstimatedCostCurrencyId when a task is loaded.
    ''' </summary>
    Private Sub SetEstimatedCostCurrencyDropdown()
        Dim intCount As Integer = 0
        If objTask.TaskId <> Nothing Then
            For intCount = 0 To ddEstimatedCostCurrency.Items.Count - 1
                If objTask.EstimatedCostCurrencyId.ToString = ddEstimatedCostCurrency.Items(intCount).Value Then
                    ddEstimatedCostCurrency.SelectedIndex = intCount
                    ddEstimatedCostCurrency.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

#End Region

#Region "WorkType"
    ''' <summary>
    ''' Work-type lookup using the same add/edit-dependent argument.
    ''' </summary>
    Private Sub WorkTypeDropDown()

        Dim objWorkingType As New TTS.WorkingType
        Dim objWorkingTypes As New WorkingTypes
        Dim arylstWorkingType As New ArrayList
        Try
            arylstWorkingType = objWorkingTypes.GetWorkingTypes(True, "", 0 _
                                                , "", "", 0, IIf(ViewState("IDExpr") Is Nothing, New System.Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968").ToString, "") _
                                                 , #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddWorkType.DataSource = arylstWorkingType
        ddWorkType.DataValueField = "WorkingTypeId"
        ddWorkType.DataTextField = "Name"
        ddWorkType.DataBind()
    End Sub
    ''' <summary>
    ''' Selects objTask.WorkTypeId when a task is loaded.
    ''' </summary>
    Private Sub SetWorkTypeDropdown()
        Dim intCount As Integer = 0
        If objTask.TaskId <> Nothing Then
            For intCount = 0 To ddWorkType.Items.Count - 1
                If objTask.WorkTypeId.ToString = ddWorkType.Items(intCount).Value Then
                    ddWorkType.SelectedIndex = intCount
                    ddWorkType.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub
#End Region

#Region "Employee Rate Currency"
    ''' <summary>
    ''' The same currency query as the estimated-cost list, bound to the employee-rate currency.
    ''' </summary>
    Private Sub EmployeeRateCurrencyDropDown()
        Dim dt As New DataTable
        Dim fields() = {"tblCurrencyExchangeRate.CurrencyId", _
                        "tblCurrency.Symbol"}
        Dim joins() As String = {" inner join tblCurrency on tblCurrencyExchangeRate.CurrencyId = tblCurrency.CurrencyId "}
        Dim objCurrencyExchangeRates As New CurrencyExchangeRates
        Try
            dt = objCurrencyExchangeRates.GetCurrencyExchangeRateDataTable(True, "", 0 _
                                                , "", 0, #1/1/1900#, #1/1/1900#, _
                                                Session("ses_objEmployee").Account.CurrencyId.ToString(), IIf(ViewState("IDExpr") Is Nothing, New System.Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968").ToString, "") _
                                                 , #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(),
                                                 "", "", "", "", fields, joins)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ddEmployeeRateCurrency.DataSource = dt
        ddEmployeeRateCurrency.DataValueField = "CurrencyId"
        ddEmployeeRateCurrency.DataTextField = "Symbol"
        ddEmployeeRateCurrency.DataBind()
    End Sub
    ''' <summary>
    ''' Selects objTask.EmployeeRateCurrencyId when a task is loaded.
    ''' </summary>
    Private Sub SetEmployeeRateCurrencyDropdown()
        Dim intCount As Integer = 0
        If objTask.TaskId <> Nothing Then
            For intCount = 0 To ddEmployeeRateCurrency.Items.Count - 1
                If objTask.EmployeeRateCurrencyId.ToString = ddEmployeeRateCurrency.Items(intCount).Value Then
                    ddEmployeeRateCurrency.SelectedIndex = intCount
                    ddEmployeeRateCurrency.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub
#End Region

#Region "Billing Rate Currency"
    ''' <summary>
    ''' The same currency query again, bound to the billing-rate currency.
    ''' </summary>
    Private Sub BillingRateCurrencyDropDown()
        Dim dt As New DataTable
        Dim fields() = {"tblCurrencyExchangeRate.CurrencyId", _
                        "tblCurrency.Symbol"}
        Dim joins() As String = {" inner join tblCurrency on tblCurrencyExchangeRate.CurrencyId = tblCurrency.CurrencyId "}
        Dim objCurrencyExchangeRates As New CurrencyExchangeRates
        Try
            dt = objCurrencyExchangeRates.GetCurrencyExchangeRateDataTable(True, "", 0 _
                                                , "", 0, #1/1/1900#, #1/1/1900#, _
                                                Session("ses_objEmployee").Account.CurrencyId.ToString(), IIf(ViewState("IDExpr") Is Nothing, New System.Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968").ToString, "") _
                                                 , #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(),
                                                 "", "", "", "", fields, joins)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ddBillingRateCurrency.DataSource = dt
        ddBillingRateCurrency.DataValueField = "CurrencyId"
        ddBillingRateCurrency.DataTextField = "Symbol"
        ddBillingRateCurrency.DataBind()
    End Sub
    ''' <summary>
    ''' Selects objTask.BillingRateCurrencyId when a task is loaded.
    ''' </summary>
    Private Sub SetBillingRateCurrencyDropdown()
        Dim intCount As Integer = 0
        If objTask.TaskId <> Nothing Then
            For intCount = 0 To ddBillingRateCurrency.Items.Count - 1
                If objTask.BillingRateCurrencyId.ToString = ddBillingRateCurrency.Items(intCount).Value Then
                    ddBillingRateCurrency.SelectedIndex = intCount
                    ddBillingRateCurrency.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Builds the display table as a flattened tree. Each top-level task is followed by its
    ''' descendants, depth first, and the names of deeper rows are indented. The grid binds this
    ''' table with both ids kept. The exports pass False to drop TaskId and ParentTaskId.
    ''' </summary>
    Private Function LoadGridView(Optional ByVal bWithId As Boolean = True) As DataTable

        Dim dt As DataTable
        Dim ds As New DataSet
        Dim idColumn, dueDateColumn, nameColumn, projectColumn, clientColumn, startDateColumn, taskStatusNameColumn, PriorityNameColumn, _
            StatusNameColumn, ParentTaskIdColumn As DataColumn
        dt = New DataTable("tblTask")

        ' The sort setting is compared as text with two fixed ids. Any other value leaves
        ' strOrderBy at its empty initial value for this request.
        If objTaskSetup.SortTaskById.ToString = "44f734c1-ba23-4245-8426-877499fc5e1a" Then
            strOrderBy = "ID"
        End If
        If objTaskSetup.SortTaskById.ToString = "65bfd8e0-9621-43b6-9ef3-f49ff1b82f23" Then
            strOrderBy = "DueDate"
        End If
        ' Copy detaches the returned table so it can be added to this local DataSet; a DataTable
        ' can belong to only one DataSet.
        ds.Tables.Add(objTasks.GetTaskDataTable(True, "", 0, strProjectId, "", "", "", "",
                                             "", "", 0, 0, #1/1/1900#, #1/1/1900#, "",
                                             "", False, False, False, False, False,
                                             0, 0, 0, "", "", 0, "", 0, #1/1/1900#, #1/1/1900#,
                                             "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "",
                                             Session("ses_objEmployee").AccountId.ToString(), "", "", "", "", "", "", "", "", "", "", "",
                                             strField, strJoin, strOrderBy, "").Copy())
        ' TaskId must be the first column, because RemoveAt(0) removes it for the exports.
        dueDateColumn = New DataColumn("TaskId")
        dueDateColumn.DataType = System.Type.GetType("System.Guid")
        dt.Columns.Add(dueDateColumn)

        idColumn = New DataColumn("ID")
        idColumn.DataType = System.Type.GetType("System.Int32")
        dt.Columns.Add(idColumn)

        taskStatusNameColumn = New DataColumn("TaskCode")
        taskStatusNameColumn.DataType = System.Type.GetType("System.String")
        dt.Columns.Add(taskStatusNameColumn)

        nameColumn = New DataColumn("TaskName")
        nameColumn.DataType = System.Type.GetType("System.String")
        dt.Columns.Add(nameColumn)

        projectColumn = New DataColumn("ProjectName")
        nameColumn.DataType = System.Type.GetType("System.String")
        dt.Columns.Add(projectColumn)

        clientColumn = New DataColumn("ClientName")
        nameColumn.DataType = System.Type.GetType("System.String")
        dt.Columns.Add(clientColumn)

        startDateColumn = New DataColumn("StartDate")
        startDateColumn.DataType = System.Type.GetType("System.String")
        dt.Columns.Add(startDateColumn)

        dueDateColumn = New DataColumn("DueDate")
        dueDateColumn.DataType = System.Type.GetType("System.String")
        dt.Columns.Add(dueDateColumn)

        taskStatusNameColumn = New DataColumn("TaskStatusName")
        taskStatusNameColumn.DataType = System.Type.GetType("System.String")
        dt.Columns.Add(taskStatusNameColumn)

        PriorityNameColumn = New DataColumn("PriorityName")
        PriorityNameColumn.DataType = System.Type.GetType("System.String")
        dt.Columns.Add(PriorityNameColumn)

        StatusNameColumn = New DataColumn("StatusName")
        StatusNameColumn.DataType = System.Type.GetType("System.String")
        dt.Columns.Add(StatusNameColumn)

        ParentTaskIdColumn = New DataColumn("ParentTaskId")
        ParentTaskIdColumn.DataType = System.Type.GetType("System.Guid")
        dt.Columns.Add(ParentTaskIdColumn)

        ' The relation links TaskId to ParentTaskId with constraints turned off. No unique key or
        ' existing parent is enforced; GetChildRows only follows matches.
        If Not ds.Relations.Contains("SelfRefenceRelation") Then
            ds.Relations.Add("SelfRefenceRelation", _
            ds.Tables(0).Columns("TaskId"), _
            ds.Tables(0).Columns("ParentTaskId"), False)
        End If

        Dim dtr As DataRow
        Dim dtrNew As DataRow
        Dim intRow As Integer
        Dim strSpaces As String
        intRow = 0
        ' Only rows whose parent is the empty Guid start a walk. Their descendants are appended
        ' right after them, with siblings in query order. A row whose parent id is not in the
        ' result is never emitted.
        For Each dtr In ds.Tables(0).Rows
            If dtr("ParentTaskId").ToString = "00000000-0000-0000-0000-000000000000" Then
                dtrNew = dt.NewRow()
                strSpaces = ""
                dtrNew("TaskId") = dtr("TaskId")
                dtrNew("ID") = dtr("ID")
                dtrNew("TaskCode") = dtr("TaskCode")
                ' Tasks with children get bold, underlined HTML. The same markup reaches the CSV,
                ' Word, Excel and PDF exports.
                If dtr.GetChildRows("SelfRefenceRelation").Count > 0 Then
                    dtrNew("TaskName") = "<b><u>" & dtr("TaskName") & "</u></b>"
                Else
                    dtrNew("TaskName") = dtr("TaskName")
                End If

                dtrNew("ProjectName") = dtr("ProjectName")
                dtrNew("ClientName") = dtr("ClientName")
                dtrNew("StartDate") = dtr("StartDate")
                dtrNew("DueDate") = dtr("DueDate")
                dtrNew("TaskStatusName") = dtr("TaskStatusName")
                dtrNew("PriorityName") = dtr("PriorityName")
                dtrNew("StatusName") = dtr("StatusName")
                dtrNew("ParentTaskId") = dtr("ParentTaskId")
                dt.Rows.Add(dtrNew)
                RecursivelyLoadGrid(dtr, dt, strSpaces)
            End If
            intRow = intRow + 1
        Next

        ' Export form: TaskId at position 0 and ParentTaskId are removed, leaving only display
        ' columns.
        If bWithId = False Then
            dt.Columns.RemoveAt(0)
            dt.Columns.Remove("ParentTaskId")
        End If

        Return dt
    End Function

    ''' <summary>
    ''' Appends each child row after its parent and recurses into it, so the output is in
    ''' depth-first order. sSpace is passed ByRef and grows by one strSpace per level. Trace: the
    ''' top level calls with "". The first child sets it to one step, a grandchild's call adds a
    ''' second step, and each call removes its step after its loop. That way siblings at the same
    ''' depth get the same prefix.
    ''' </summary>
    Private Sub RecursivelyLoadGrid(ByVal oDataRow As DataRow, _
            ByRef objDataTable As DataTable, ByRef sSpace As String)

        Dim bFirstSpace As Boolean = True
        Dim objChildDataRow As DataRow
        Dim objnewChildDataRow As DataRow

        For Each objChildDataRow In oDataRow.GetChildRows("SelfRefenceRelation")
            objnewChildDataRow = objDataTable.NewRow()
            objnewChildDataRow("TaskId") = objChildDataRow("TaskId")
            objnewChildDataRow("ID") = objChildDataRow("ID")
            objnewChildDataRow("TaskCode") = objChildDataRow("TaskCode")
            ' The step is added once per call, when the first child is met, not once per child.
            If bFirstSpace = True Then
                sSpace = sSpace & strSpace
                bFirstSpace = False
            End If
            If objChildDataRow.GetChildRows("SelfRefenceRelation").Count > 0 Then
                objnewChildDataRow("TaskName") = "<b>" & sSpace & "<u>" & objChildDataRow("TaskName") & "</u></b>"
            Else
                objnewChildDataRow("TaskName") = sSpace & objChildDataRow("TaskName")
            End If
            objnewChildDataRow("StartDate") = objChildDataRow("StartDate")
            objnewChildDataRow("DueDate") = objChildDataRow("DueDate")
            objnewChildDataRow("TaskStatusName") = objChildDataRow("TaskStatusName")
            objnewChildDataRow("PriorityName") = objChildDataRow("PriorityName")
            objnewChildDataRow("StatusName") = objChildDataRow("StatusName")
            objnewChildDataRow("ParentTaskId") = objChildDataRow("ParentTaskId")
            objDataTable.Rows.Add(objnewChildDataRow)
            RecursivelyLoadGrid(objChildDataRow, objDataTable, sSpace)
        Next
        ' Removes a step only if this call added one, i.e. it had at least one child. Without
        ' this, a childless row's call would shorten the prefix shared by its siblings.
        If sSpace.Length > 0 And bFirstSpace <> True Then
            sSpace = sSpace.Remove(sSpace.Length - strSpace.Length)
        End If

    End Sub
    ''' <summary>
    ''' Rebinds the grid from the indented tree. The save and delete handlers call it to refresh the
    ''' grid. The empty-result label is shown only when there are no rows.
    ''' </summary>
    Private Sub DataGrid()
        Try
            dt = LoadGridView()
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        Grd.DataSource = dt
        Grd.DataBind()
        Setup()
        If dt.Rows.Count <= 0 Then
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No Task found)"
        Else
            lblNoRecordMessage.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Hides the grid columns at positions 5 and 4 according to the task setup's client-name and
    ''' project-name flags. Every bind path calls it right after DataBind.
    ''' </summary>
    Private Sub Setup()

        If objTaskSetup.ShowClientNameInTask = False Then
            Grd.Columns(5).Visible = False
        End If
        If objTaskSetup.ShowProjectNameInTask = False Then
            Grd.Columns(4).Visible = False
        End If
    End Sub
    ''' <summary>
    ''' IDExpr is stored before SetValue runs, because the lookup loaders that SetValue calls read
    ''' IDExpr to pick their edit-mode argument. The row's data key is the task id.
    ''' </summary>
    Private Sub Grd_SelectedIndexChanging(ByVal sender As Object, _
            ByVal e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value.ToString
        SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString)
        upAddIn.Visible = True
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Clicking the same column again flips between ASC and DESC; a new column always starts at
    ''' ASC. For example, clicking TaskName twice gives ASC, then DESC. The sort expression and its
    ''' direction are kept in ViewState for BindGrid.
    ''' </summary>
    Private Sub Grd_Sorting(ByVal sender As Object, _
                            ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs) _
                            Handles Grd.Sorting

        If ViewState("sortExpr") = e.SortExpression Then

            If ViewState("sortExprType") Is Nothing Then
            Else
                If ViewState("sortExprType") = " DESC" Then
                    ViewState("sortExprType") = " ASC"
                ElseIf ViewState("sortExprType") = " ASC" Then
                    ViewState("sortExprType") = " DESC"
                End If
            End If
        Else
            ViewState("sortExprType") = " ASC"
        End If
        ViewState("sortExpr") = e.SortExpression
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        Setup()
        ClearValue()
        txtSearch.Text = ""
    End Sub
    ''' <summary>
    ''' Returns the flat query result with no tree indentation and no LoadGridView ordering. The
    ''' stored sort is applied through a DataView. A sort expression the view rejects is ignored,
    ''' and the view is returned unsorted.
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim objDataView As New DataView
        Try
            dt = objTasks.GetTaskDataTable(True, "", 0, strProjectId, "", "", "", "",
                                             "", "", 0, 0, #1/1/1900#, #1/1/1900#, "",
                                             "", False, False, False, False, False,
                                             0, 0, 0, "", "", 0, "", 0, #1/1/1900#, #1/1/1900#,
                                             "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "",
                                             Session("ses_objEmployee").AccountId.ToString(), "", "", "", "", "", "", "", "", "", "", "",
                                             strField, strJoin, "", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        If Not ViewState("sortExpr") Is Nothing Then
            objDataView = New DataView
            objDataView.Table = dt
            Try
                objDataView.Sort = ViewState("sortExpr") & ViewState("sortExprType")
            Catch ex As Exception
            End Try
        Else
            objDataView = dt.DefaultView
        End If
        Return objDataView
    End Function
    ''' <summary>
    ''' Returns the flat task list filtered by the search text against the text columns and the
    ''' numeric ID.
    ''' </summary>
    Private Function BindGrid(strSearch As String) As DataView
        Dim objDataView As New DataView
        Try
            dt = objTasks.GetTaskDataTable(True, "", 0, strProjectId, "", "", "", "",
                                             "", "", 0, 0, #1/1/1900#, #1/1/1900#, "",
                                             "", False, False, False, False, False,
                                             0, 0, 0, "", "", 0, "", 0, #1/1/1900#, #1/1/1900#,
                                             "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "",
                                             Session("ses_objEmployee").AccountId.ToString(), "", "", "", "", "", "", "", "", "", "", "",
                                             strField, strJoin, "", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        objDataView = New DataView
        objDataView.Table = dt
        objDataView.Sort = String.Empty

        ' Only the digits of the search are used for the ID test. "T-12a" gives 12, which matches
        ' ID 12. A search with no digits gives 0.
        Dim cleanNumbers As String = strSearch
        Dim rxDigitsOnly As New Regex("[^0-9]")
        cleanNumbers = rxDigitsOnly.Replace(cleanNumbers, "")
        Dim parsedInteger As Integer
        Int32.TryParse(cleanNumbers, parsedInteger)
        ' Wildcard and bracket characters are wrapped in brackets so DataView LIKE treats them as
        ' literals, and single quotes are doubled. "50%'s" becomes "50[%]''s".
        strSearch = Regex.Replace(strSearch, "[\*%\[\]]", "[$0]").Replace("'", "''")

        objDataView.RowFilter = String.Concat("TaskCode LIKE '%" & strSearch & "%' Or TaskName LIKE '%" & strSearch & _
                                             "%' Or StartDate LIKE '%" & strSearch & _
                                             "%' Or DueDate LIKE '%" & strSearch & _
                                             "%' Or TaskStatusName LIKE '%" & strSearch & _
                                             "%' Or PriorityName LIKE '%" & strSearch & _
                                             "%' Or StatusName LIKE '%" & strSearch & _
                                             "%' Or ID in (" & parsedInteger & ")")
        Return objDataView
    End Function
    ''' <summary>
    ''' Resets the edit panel to add mode. Some defaults are selected by value: a fixed task status,
    ''' and the account currency in all three currency lists. Those values must exist in the lists
    ''' or the assignments throw. Clearing IDExpr and PARENTTASKID makes the next save create a new
    ''' top-level task.
    ''' </summary>
    Private Sub ClearValue()
        chkAssignedTo.SelectedIndex = -1
        txtParentTask.Text = ""
        ViewState("PARENTTASKID") = Nothing
        ddMilestone.SelectedIndex = -1
        txtTaskCode.Text = ""
        txtTaskName.Text = ""
        txtTaskDesciption.Text = ""
        ddTaskType.SelectedIndex = -1
        txtDuration.Text = ""
        txtCompletedPersentage.Text = ""
        txtStartDate.Text = ""
        txtDueDate.Text = ""
        ddTaskStatus.SelectedValue = "cdbaef2c-88c1-4690-b4ea-4188ddddca29"
        ddPriority.SelectedIndex = -1
        chkAllEmployeeTask.Checked = False
        chkCompleted.Checked = False
        chkParentTask.Checked = False
        chkBillable.Checked = True
        ddEstimatedCostCurrency.SelectedValue = Session("ses_objEmployee").Account.CurrencyId.ToString()
        txtEstimatedCost.Text = ""
        txtEstimatedTime.Text = ""
        ddWorkType.SelectedIndex = -1
        ddEmployeeRateCurrency.SelectedValue = Session("ses_objEmployee").Account.CurrencyId.ToString()
        txtEmployeeRate.Text = ""
        ddBillingRateCurrency.SelectedValue = Session("ses_objEmployee").Account.CurrencyId.ToString()
        txtBillingRate.Text = ""
        txtBillingRateStartDate.Text = ""
        txtBillingRateEndDate.Text = ""
        ' New tasks default to the second record-status option.
        radStatus.SelectedIndex = 1
        Grd.SelectedIndex = -1
        ViewState("IDExpr") = Nothing
        ' Replaces the blank set above with the project's default billing rate.
        txtBillingRate.Text = objProject.DefaultBillingRate
        ' Outside the wizard, the assignee list and ID are cleared too, the add buttons return,
        ' and the rate inputs that SetValue locks are enabled again. In the wizard, the ID and
        ' assignees prepared by TransformationToWizard are kept.
        If Request.QueryString("wizard") <> "true" Then
            chkAssignedTo.Items.Clear()
            txtID.Text = ""
            lbtnBillingHistory.Visible = False
            imgSave.Visible = True
            btnSaveMore.Visible = True
            imgDelete.Visible = False
            imgupdate.Visible = False
            lbtnBillingHistory.Visible = False
            txtEmployeeRate.Enabled = True
            txtBillingRate.Enabled = True
            txtBillingRateStartDate.Enabled = True
            txtBillingRateEndDate.Enabled = True
            ddEmployeeRateCurrency.Enabled = True
            ddBillingRateCurrency.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Loads the chosen task into the edit panel and switches the buttons to update and delete. The
    ''' rate inputs are locked while editing an existing task. The lookups are reloaded first so the
    ''' Set…Dropdown calls select from the edit-mode lists.
    ''' </summary>
    Private Sub SetValue(ByVal strID As String)
        txtEmployeeRate.Enabled = False
        txtBillingRate.Enabled = False
        txtBillingRateStartDate.Enabled = False
        txtBillingRateEndDate.Enabled = False
        ddEmployeeRateCurrency.Enabled = False
        ddBillingRateCurrency.Enabled = False
        MilestoneDropDown()
        TaskTypeDropDown()
        TaskStatusDropDown()
        PriorityDropDown()
        EstimatedCostCurrencyDropDown()
        WorkTypeDropDown()
        EmployeeRateCurrencyDropDown()
        BillingRateCurrencyDropDown()
        Try
            objTask = objTasks.GetById(strID)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' IIf evaluates both branches, so objTask must be loaded even when the value shows as
        ' blank. Zero is shown as empty here and in the other numeric fields.
        txtID.Text = IIf(objTask.ID = 0, "", objTask.ID)
        txtParentTask.Text = objTask.objParentTask().TaskName
        ' The current parent id is kept so GetValuse writes the same parent back unless a tree
        ' node is picked.
        ViewState("PARENTTASKID") = objTask.ParentTaskId.ToString()
        SetMilestoneDropdown()
        lbtnBillingHistory.Visible = True
        txtTaskCode.Text = objTask.TaskCode.ToString
        txtTaskName.Text = objTask.TaskName.ToString
        txtTaskDesciption.Text = objTask.TaskDesciption.ToString
        SetTaskTypeDropdown()
        txtDuration.Text = IIf(objTask.Duration = 0, "", objTask.Duration)
        txtCompletedPersentage.Text = IIf(objTask.CompletedPersentage = 0, _
                                "" _
                                , objTask.CompletedPersentage)
        ' The 1900 sentinel date is shown as an empty box; the other stored dates follow the same
        ' rule.
        txtStartDate.Text = IIf(objTask.StartDate = CDate("1/1/1900"), _
                                "" _
                                , objTask.StartDate.ToShortDateString)
        txtDueDate.Text = IIf(objTask.DueDate = CDate("1/1/1900"), _
                                "" _
                                , objTask.DueDate.ToShortDateString)
        SetTaskStatusDropdown()
        SetPriorityDropdown()
        chkAllEmployeeTask.Checked = objTask.AllEmployeeTask
        chkCompleted.Checked = objTask.Completed
        chkParentTask.Checked = objTask.ParentTask
        chkBillable.Checked = objTask.Billable
        SetEstimatedCostCurrencyDropdown()
        txtEstimatedCost.Text = IIf(objTask.EstimatedCost = 0, "", objTask.EstimatedCost)
        txtEstimatedTime.Text = IIf(objTask.EstimatedTime = 0, "", objTask.EstimatedTime)
        SetWorkTypeDropdown()
        SetEmployeeRateCurrencyDropdown()
        txtEmployeeRate.Text = IIf(objTask.EmployeeRate = 0, "", objTask.EmployeeRate)
        SetBillingRateCurrencyDropdown()
        txtBillingRate.Text = IIf(objTask.BillingRate = 0, "", objTask.BillingRate)
        txtBillingRateStartDate.Text = IIf(objTask.BillingRateStartDate = CDate("1/1/1900"), _
                              "" _
                              , objTask.BillingRateStartDate.ToShortDateString)
        txtBillingRateEndDate.Text = IIf(objTask.BillingRateEndDate = CDate("1/1/1900"), _
                                 "" _
                                 , objTask.BillingRateEndDate.ToShortDateString)
        SetValuesStatus(objTask.StatusId.ToString)
        AssignEmployee()
        ' This runs after the task's own rate fields are filled, so a history entry valid now
        ' overrides the task's billing rate, period dates and employee rate.
        SetTaskRates(objTask)
        imgSave.Visible = False
        btnSaveMore.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True
        ' JavaScriptStringEncode escapes quotes in the task name, so the confirm() script stays
        ' valid for any name.
        imgDelete.Attributes.Add("onclick", "javascript:return confirm('Delete Task named " _
                                   & HttpUtility.JavaScriptStringEncode(objTask.TaskName) & " ?')")
    End Sub
    ''' <summary>
    ''' Queries rate history for the task's account and task id, passing Now as the final argument.
    ''' The first entry returned fills the rate fields. With no entries, the values SetValue already
    ''' copied from the task remain.
    ''' </summary>
    Private Sub SetTaskRates(ByVal objTask As TTS.Task)
        Dim objBillingRateHistory As New TTS.TaskBillingRateHistory
        Dim objBillingRateHistorys As New TaskBillingRateHistorys
        Dim arylstBillingRateHistory As New ArrayList
        arylstBillingRateHistory = objBillingRateHistorys.GetTaskBillingRateHistorys(True, "", 0, 0, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "",
                                                                                    objTask.AccountId.ToString, "", "", objTask.TaskId.ToString, Now)
        If arylstBillingRateHistory.Count > 0 Then
            objBillingRateHistory = arylstBillingRateHistory.Item(0)
            txtBillingRate.Text = IIf(objBillingRateHistory.BillingRate = 0, "", objBillingRateHistory.BillingRate)
            txtBillingRateStartDate.Text = IIf(objBillingRateHistory.StartDate = CDate("1/1/1900"), "", objBillingRateHistory.StartDate.ToShortDateString)
            txtBillingRateEndDate.Text = IIf(objBillingRateHistory.EnadDate = CDate("1/1/1900"), "", objBillingRateHistory.EnadDate.ToShortDateString)
            txtEmployeeRate.Text = IIf(objBillingRateHistory.EmployeeRate = 0, "", objBillingRateHistory.EmployeeRate)

        End If

    End Sub
    ''' <summary>
    ''' Builds one checkbox per project team member, with the employee id as the value. For a loaded
    ''' task, each member is pre-checked if a task-team row exists. That costs one GetTaskTeams
    ''' query per member.
    ''' </summary>
    Private Sub AssignEmployee()
        chkAssignedTo.Items.Clear()
        Dim objProjectTeam As New ProjectTeam
        Dim objProjectTeams As New ProjectTeams
        Dim arylstProjectTeam As New ArrayList
        arylstProjectTeam = objProjectTeams.GetProjectTeams(True, "", strProjectId, "",
                                                            "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "",
                                                            Session("ses_objEmployee").AccountId.ToString, "", "", "", "")
        For Each objProjectTeam In arylstProjectTeam
            Dim chkAssignedToItem As New System.Web.UI.WebControls.ListItem
            chkAssignedToItem.Value = objProjectTeam.EmployeeId.ToString
            chkAssignedToItem.Text = objProjectTeam.Employee.FullName
            If objTask.TaskId <> Nothing Then
                chkAssignedToItem.Selected = IsEmployeeAssigne(objProjectTeam.EmployeeId.ToString, objTask.TaskId.ToString)
            End If
            chkAssignedTo.Items.Add(chkAssignedToItem)
        Next
        chkAssignedTo.DataBind()
    End Sub
    ''' <summary>
    ''' Any task-team row for this task and employee counts as assigned, whatever its status.
    ''' </summary>
    Private Function IsEmployeeAssigne(ByVal intEmployeeId As String, ByVal intTaskId As String) As Boolean
        Dim bIsEmployeeAssigne As Boolean = False
        Dim arrTaskTeam As ArrayList = objTaskTeams.GetTaskTeams(True, "", intTaskId.ToString, _
                    intEmployeeId, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), _
                    "", "", "", "", "")
        If Not arrTaskTeam.Count <= 0 Then
            bIsEmployeeAssigne = True
        End If
        Return bIsEmployeeAssigne
    End Function

    ''' <summary>
    ''' A non-empty search text filters the list; empty text falls back to the plain (possibly
    ''' sorted) list. ClearValue then drops any selected row from the panel.
    ''' </summary>
    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        Dim strSearch As String = txtSearch.Text.ToString
        If strSearch.Length > 0 Then
            Grd.DataSource = BindGrid(strSearch)
        Else
            Grd.DataSource = BindGrid()
        End If
        Grd.DataBind()
        Setup()
        ClearValue()
    End Sub
    ''' <summary>
    ''' Public helper that lists a task's team as one string. The separator is skipped after the
    ''' last entry, so three members give "A, B, C". A task with no rows gives "".
    ''' </summary>
    Public Function AssignEmployee(ByVal gudTaskId As Guid) As String
        Dim strAssignedEmployee As String = ""
        Dim intrun As Integer = 0
        Dim arrTaskTeam As New ArrayList
        Dim objTaskTeam As New TaskTeam
        arrTaskTeam = objTaskTeams.GetTaskTeams(True, "", gudTaskId.ToString, "",
                                                "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "",
                                                Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "")
        For Each objTaskTeam In arrTaskTeam
            ' intrun counts the entries written so far; when it equals Count − 1 the current entry
            ' is the last.
            strAssignedEmployee = strAssignedEmployee & objTaskTeam.Employee.FullName & IIf(intrun = arrTaskTeam.Count - 1, "", ", ")
            intrun += 1
        Next
        Return strAssignedEmployee
    End Function


    ''' <summary>
    ''' Sends the new-assignment notice only if the account has this template enabled. The parameter
    ''' block is built by concatenation from the sender's name, the task name and the project name.
    ''' SendTime is the current time converted to the employee's timezone. A failure sends the user
    ''' to the error page.
    ''' </summary>
    Private Sub SendEmail(ByVal gudEmployeeId As Guid, ByVal strTaskName As String, ByVal strProjectName As String)
        Dim objEmailNotificationAccount As New EmailNotificationAccounts
        If objEmailNotificationAccount.IsEmailNotificationSend(New System.Guid("68da25e7-d620-4086-abca-5353bbf02fe2").ToString, Session("ses_objEmployee").AccountId.ToString) = True Then
            Try
                Dim objOutgoingMessage As New OutgoingMessage
                Dim strParameter As String = "<Parameter>"
                objOutgoingMessage.EmailTemplateId = New System.Guid("68da25e7-d620-4086-abca-5353bbf02fe2")
                objOutgoingMessage.RecipientId = gudEmployeeId
                objOutgoingMessage.RecipientTypeId = New System.Guid("fdfc3c2d-4923-4502-91c4-e0a70b78ffae")
                objOutgoingMessage.SendTime = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                strParameter = strParameter & "<Name>" & Session("ses_objEmployee").FullName & "</Name>"
                strParameter = strParameter & "<TaskName>" & strTaskName & "</TaskName>"
                strParameter = strParameter & "<ProjectName>" & strProjectName & "</ProjectName>"
                objOutgoingMessage.ParameterString = strParameter & "</Parameter>"
                eLib.Process(objOutgoingMessage, Session("ses_objEmployee").AccountId.ToString, False, "", False)
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Same as SendEmail but with the update template. Exceptions are discarded, so a failed notice
    ''' does not stop the team loop in SaveTaskTeam.
    ''' </summary>
    Private Sub SendEmailUpdate(ByVal gudEmployeeId As Guid, ByVal strTaskName As String, ByVal strProjectName As String)
        Dim objEmailNotificationAccount As New EmailNotificationAccounts
        If objEmailNotificationAccount.IsEmailNotificationSend(New System.Guid("d312c854-1afb-4cab-b3a7-095b07f3a111").ToString, Session("ses_objEmployee").AccountId.ToString) = True Then
            Try
                Dim objOutgoingMessage As New OutgoingMessage
                Dim strParameter As String = "<Parameter>"

                objOutgoingMessage.EmailTemplateId = New System.Guid("d312c854-1afb-4cab-b3a7-095b07f3a111")
                objOutgoingMessage.RecipientId = gudEmployeeId
                objOutgoingMessage.RecipientTypeId = New System.Guid("fdfc3c2d-4923-4502-91c4-e0a70b78ffae")
                objOutgoingMessage.SendTime = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                strParameter = strParameter & "<Name>" & Session("ses_objEmployee").FullName & "</Name>"
                strParameter = strParameter & "<TaskName>" & strTaskName & "</TaskName>"
                strParameter = strParameter & "<ProjectName>" & strProjectName & "</ProjectName>"

                objOutgoingMessage.ParameterString = strParameter & "</Parameter>"

                eLib.Process(objOutgoingMessage, Session("ses_objEmployee").AccountId.ToString, False, "", False)
            Catch ex As Exception
            End Try

        End If
    End Sub
    ''' <summary>
    ''' Walks every checkbox and makes the stored team match it. It looks up the existing row for
    ''' this task and employee. An unchecked employee with a row keeps the row, but its status is
    ''' changed to one fixed id. A checked employee's row, new or existing, gets another fixed
    ''' status id plus creation fields, is saved, and triggers a notice. bisupdated picks the update
    ''' template.
    ''' </summary>
    Private Sub SaveTaskTeam(ByVal bisupdated As Boolean)
        Dim intCount As Integer = 0
        Dim arrTaskTeam As New ArrayList
        Dim strAccountId As String = ""
        For intCount = 0 To chkAssignedTo.Items.Count - 1
            strAccountId = chkAssignedTo.Items(intCount).Value
            ' objTask.TaskId must already hold the saved task's id, so callers run SaveValues
            ' first.
            arrTaskTeam = objTaskTeams.GetTaskTeams(True, "", objTask.TaskId.ToString, strAccountId, _
                                                    "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), _
                                                    "", "", "", "", "")
            Dim bCurrentSelection As Boolean = False
            bCurrentSelection = chkAssignedTo.Items(intCount).Selected
            If arrTaskTeam.Count > 0 Then
                objTaskTeam = arrTaskTeam.Item(0)
            Else
                objTaskTeam = New TaskTeam
            End If
            ' Existing row and now unchecked: the status is changed and the row is saved; it is
            ' not deleted.
            If arrTaskTeam.Count <> 0 And bCurrentSelection = False Then
                objTaskTeam.StatusId = New System.Guid("30c0ecbb-ef4c-405f-96c1-e18f5be92439")
                objTaskTeam.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                objTaskTeam.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                objTaskTeam.ModifyById = Session("ses_objEmployee").EmployeeId
                Try
                    objTaskTeams.Save(objTaskTeam, False, True)
                Catch ex As TSException
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
            ElseIf bCurrentSelection = True Then
                objTaskTeam.StatusId = New System.Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
                objTaskTeam.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                objTaskTeam.CreationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                objTaskTeam.CreatedById = Session("ses_objEmployee").EmployeeId
                objTaskTeam.AccountId = Session("ses_objEmployee").AccountId
                objTaskTeam.EmployeeId = New System.Guid(strAccountId)
                objTaskTeam.TaskId = objTask.TaskId
                Try
                    objTaskTeams.Save(objTaskTeam, False, True)
                    If bisupdated Then
                        SendEmailUpdate(objTaskTeam.EmployeeId, objTask.TaskName, objTask.Project.ProjectName)
                    Else
                        SendEmail(objTaskTeam.EmployeeId, objTask.TaskName, objTask.Project.ProjectName)
                    End If

                Catch ex As TSException
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try

            End If
        Next
    End Sub
    Private Sub btnback_Click(sender As Object, e As EventArgs) Handles btnback.Click
        Response.Redirect("Project.aspx")
    End Sub

    ''' <summary>
    ''' Update path. The stored task is reloaded into objTask so the date and rate comparisons use
    ''' database values. The order then matters: CheckDate and the rate-history steps run before
    ''' GetValuse overwrites objTask with form values, and SaveTaskTeam runs after SaveValues.
    ''' </summary>
    Private Sub imgupdate_Click(sender As Object, e As EventArgs) Handles imgupdate.Click
        If ViewState("IDExpr") Is Nothing Then
            Exit Sub
        Else
            Try
                objTask = objTasks.GetById(ViewState("IDExpr").ToString())
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
            ' A task picked as its own parent is refused: the label is shown and nothing is saved.
            If ViewState("PARENTTASKID") = objTask.TaskId.ToString() Then
                LabParentTask.Visible = True
            Else
                ' A blank date falls back to the stored date, so CheckDate sees no change for it.
                If txtStartDate.Text <> "" Then
                    StartDateForCheck = DateTime.Parse(txtStartDate.Text)
                Else
                    StartDateForCheck = objTask.StartDate
                End If
                If txtDueDate.Text <> "" Then
                    EndDateForCheck = DateTime.Parse(txtDueDate.Text)
                Else
                    EndDateForCheck = objTask.DueDate
                End If
                ' A blank rate counts as 0. If both rates changed, the history is written twice
                ' through the same method.
                If objTask.EmployeeRate <> CDec(IIf(txtEmployeeRate.Text.Length > 0, txtEmployeeRate.Text, 0)) Then

                    UpdateHistoryEmployeeRate()
                End If
                If objTask.BillingRate <> CDec(IIf(txtBillingRate.Text.Length > 0, txtBillingRate.Text, 0)) Then

                    UpdateHistoryBillingRate()
                End If


                ' CheckDate has to come before GetValuse, because GetValuse replaces objTask's
                ' dates with the form's dates.
                CheckDate()
                GetValuse(True)
                SaveValues()

                SaveTaskTeam(True)
                ClearValue()
                upAddIn.Visible = False
                DataGrid()
                LoadTreeView()
                Grd.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes a rate-history entry from the form's current rate fields.
    ''' </summary>
    Private Sub UpdateHistoryEmployeeRate()
        GetValuseRate(False)
        SaveValuesRate()
    End Sub
    ''' <summary>
    ''' Does the same work as UpdateHistoryEmployeeRate.
    ''' </summary>
    Private Sub UpdateHistoryBillingRate()
        GetValuseRate(False)
        SaveValuesRate()
    End Sub
    ''' <summary>
    ''' Clearing outside wizard mode also empties the assignee list, so it is rebuilt from the
    ''' project team before the panel is hidden.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ClearValue()
        AssignEmployee()
        upAddIn.Visible = False
    End Sub

    ''' <summary>
    ''' Prepares an empty panel with the next proposed ID, computed the same way as in
    ''' TransformationToWizard.
    ''' </summary>
    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        ClearValue()
        Dim i As Integer = objTasks.IDCheck(Session("ses_objEmployee").AccountId.ToString, strProjectId) + 1
        txtID.Text = i.ToString
        AssignEmployee()
        upAddIn.Visible = True
    End Sub

    ''' <summary>
    ''' Deletes the task selected in IDExpr through DeleteTaskAndChildRecord, scoped to the account.
    ''' Then the panel is reset and the grid and tree are reloaded.
    ''' </summary>
    Private Sub imgDelete_Click(sender As Object, e As EventArgs) Handles imgDelete.Click
        If ViewState("IDExpr") Is Nothing Then
            Exit Sub
        Else
            Try
                objTasks.DeleteTaskAndChildRecord(ViewState("IDExpr").ToString(), Session("ses_objEmployee").AccountId.ToString())
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
            ClearValue()
            upAddIn.Visible = False
            DataGrid()
            LoadTreeView()
            Grd.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Create path. For a new task objTask is a freshly created object, and CheckDate returns at
    ''' its guard. SaveValues replaces objTask with the saved copy, which gives the rate-history and
    ''' team steps a real TaskId.
    ''' </summary>
    Private Sub imgSave_Click(sender As Object, e As EventArgs) Handles imgSave.Click
        If txtStartDate.Text <> "" Then
            StartDateForCheck = DateTime.Parse(txtStartDate.Text)
        End If
        If txtDueDate.Text <> "" Then
            EndDateForCheck = DateTime.Parse(txtDueDate.Text)
        End If
        CheckDate()
        GetValuse()
        SaveValues()
        SaveTaskBillingRateHistory()
        SaveTaskTeam(False)
        ClearValue()
        upAddIn.Visible = False
        DataGrid()
        LoadTreeView()
        Grd.Focus()

    End Sub

    ''' <summary>
    ''' Writes an opening rate-history entry that copies the rates, the billing period and the audit
    ''' fields from the saved task, with a fixed status id.
    ''' </summary>
    Private Sub SaveTaskBillingRateHistory()
        Dim objBillingRateHistory As New TTS.TaskBillingRateHistory
        Dim objBillingRateHistorys As New TaskBillingRateHistorys
        objBillingRateHistory.AccountId = objTask.AccountId
        objBillingRateHistory.BillingRate = objTask.BillingRate
        objBillingRateHistory.CreatedById = objTask.CreatedById
        objBillingRateHistory.CreationDate = objTask.CreationDate
        objBillingRateHistory.EmployeeRate = objTask.EmployeeRate
        objBillingRateHistory.EnadDate = objTask.BillingRateEndDate
        objBillingRateHistory.StartDate = objTask.BillingRateStartDate
        objBillingRateHistory.StatusChangeDate = objTask.StatusChangeDate
        objBillingRateHistory.StatusId = System.Guid.Parse("ac0122d5-3eb2-4d37-adc4-ec6210805968")
        objBillingRateHistory.TaskId = objTask.TaskId
        objBillingRateHistorys.Save(objBillingRateHistory, True, True)

    End Sub

    ''' <summary>
    ''' Saves a history entry holding only the task id, the two rates and the billing period from
    ''' objTask.
    ''' </summary>
    Private Sub GetTaskOwnRates()
        Dim objBillingRateHistory As New TTS.TaskBillingRateHistory
        Dim objBillingRateHistorys As New TaskBillingRateHistorys
        objBillingRateHistory.TaskId = objTask.TaskId
        objBillingRateHistory.BillingRate = objTask.BillingRate
        objBillingRateHistory.EmployeeRate = objTask.EmployeeRate
        objBillingRateHistory.StartDate = objTask.BillingRateStartDate
        objBillingRateHistory.EnadDate = objTask.BillingRateEndDate
        objBillingRateHistorys.Save(objBillingRateHistory, True, True)

    End Sub

    ''' <summary>
    ''' When an existing task's dates move, the project's dates and every ancestor task's dates move
    ''' by the same number of days. A due-date move also shifts the task's milestone. Example: the
    ''' stored start is 3 days before the entered start, so iDays is 3. The project start and the
    ''' start of each parent, grandparent and so on each gain 3 days, and each is saved.
    ''' </summary>
    Private Sub CheckDate()
        Dim strDueDate As String = txtDueDate.Text
        Dim objProject As New TTS.Project
        Dim objProjectMilestone As New TTS.ProjectMilestone
        Dim objTaskParent As New TTS.Task
        Dim objTasks As New Tasks
        Dim objProjects As New Projects
        Dim objProjectMilestones As New ProjectMilestones
        ' A new task (add) has no stored dates to shift the project by.
        If objTask.TaskId = Guid.Empty Then Exit Sub
        objProject = objTask.Project
        ' The milestone and parent are kept only when set. Otherwise the local objects keep their
        ' empty ids, and the later steps skip them.
        If objTask.Milestone.ProjectMilestoneId <> New System.Guid("00000000-0000-0000-0000-000000000000") Then
            objProjectMilestone = objTask.Milestone
        End If
        If objTask.objParentTask.TaskId <> New System.Guid("00000000-0000-0000-0000-000000000000") Then
            objTaskParent = objTask.objParentTask
        End If
        ' TotalDays is rounded when converted to Integer. Dates parsed from date-only text differ
        ' by whole days, so no rounding normally occurs.
        If objTask.StartDate < StartDateForCheck Then
            Dim ts As TimeSpan = StartDateForCheck - objTask.StartDate
            Dim iDays As Integer = ts.TotalDays
            objProject.StartDate = objProject.StartDate.AddDays(iDays)
            objProjects.Save(objProject, True, True)
            ' Do … Loop While runs the body at least once. It climbs objParentTask one level per
            ' pass until it reaches a task with an empty id.
            Do
                If objTaskParent.TaskId <> New System.Guid("00000000-0000-0000-0000-000000000000") Then
                    objTaskParent.StartDate = objTaskParent.StartDate.AddDays(iDays)
                    objTasks.Save(objTaskParent, True, True)
                    objTaskParent = objTaskParent.objParentTask
                End If
            Loop While Not objTaskParent.TaskId = New System.Guid("00000000-0000-0000-0000-000000000000")

        ElseIf objTask.StartDate > StartDateForCheck Then
            Dim iDays As Integer
            Dim tss As TimeSpan = (objTask.StartDate.Subtract(StartDateForCheck))
            iDays = tss.TotalDays
            iDays = iDays * (-1)
            objProject.StartDate = objProject.StartDate.AddDays(iDays)
            objProjects.Save(objProject, True, True)
            Do
                If objTaskParent.TaskId <> New System.Guid("00000000-0000-0000-0000-000000000000") Then
                    objTaskParent.StartDate = objTaskParent.StartDate.AddDays(iDays)
                    objTasks.Save(objTaskParent, True, True)
                    objTaskParent = objTaskParent.objParentTask
                End If
            Loop While Not objTaskParent.TaskId = New System.Guid("00000000-0000-0000-0000-000000000000")

        End If
        ' Due-date shifting runs only when the stored due date's short text is not "1/1/1900",
        ' i.e. when the task already has a due date.
        If objTask.DueDate.ToShortDateString <> "1/1/1900" Then
            If objTask.DueDate < EndDateForCheck Then
                Dim ts As TimeSpan = EndDateForCheck.Subtract(objTask.DueDate)
                Dim iDays As Integer = ts.TotalDays
                objProject.DueDate = objProject.DueDate.AddDays(iDays)
                objProjects.Save(objProject, True, True)
                If objProjectMilestone.ProjectMilestoneId <> New System.Guid("00000000-0000-0000-0000-000000000000") Then
                    objProjectMilestone.MilestoneDate = objProjectMilestone.MilestoneDate.AddDays(iDays)
                    objProjectMilestones.Save(objProjectMilestone, True, True)
                End If
                Do
                    If objTaskParent.TaskId <> New System.Guid("00000000-0000-0000-0000-000000000000") Then
                        objTaskParent.DueDate = objTaskParent.DueDate.AddDays(iDays)
                        objTasks.Save(objTaskParent, True, True)
                        objTaskParent = objTaskParent.objParentTask
                    End If
                Loop While Not objTaskParent.TaskId = New System.Guid("00000000-0000-0000-0000-000000000000")
            ElseIf objTask.DueDate > EndDateForCheck Then
                Dim iDays As Integer
                Dim tss As TimeSpan = (objTask.DueDate.Subtract(EndDateForCheck))
                iDays = tss.TotalDays
                iDays = iDays * (-1)
                objProject.DueDate = objProject.DueDate.AddDays(iDays)
                objProjects.Save(objProject, True, True)
                If objProjectMilestone.ProjectMilestoneId <> New System.Guid("00000000-0000-0000-0000-000000000000") Then
                    objProjectMilestone.MilestoneDate = objProjectMilestone.MilestoneDate.AddDays(iDays)
                    objProjectMilestones.Save(objProjectMilestone, True, True)
                End If
                Do
                    If objTaskParent.TaskId <> New System.Guid("00000000-0000-0000-0000-000000000000") Then
                        objTaskParent.DueDate = objTaskParent.DueDate.AddDays(iDays)
                        objTasks.Save(objTaskParent, True, True)
                        objTaskParent = objTaskParent.objParentTask
                    End If
                Loop While Not objTaskParent.TaskId = New System.Guid("00000000-0000-0000-0000-000000000000")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Saves a new task like imgSave_Click but without CheckDate, and keeps the panel open for the
    ''' next entry with a fresh proposed ID and assignee list.
    ''' </summary>
    Private Sub btnSaveMore_Click(sender As Object, e As EventArgs) Handles btnSaveMore.Click
        GetValuse()
        SaveValues()
        SaveTaskBillingRateHistory()
        SaveTaskTeam(False)
        ClearValue()
        Dim i As Integer = objTasks.IDCheck(Session("ses_objEmployee").AccountId.ToString, strProjectId) + 1
        txtID.Text = i.ToString
        DataGrid()
        LoadTreeView()
        AssignEmployee()

    End Sub

    ''' <summary>
    ''' Copies the edit panel into objTask. For an edit (IDExpr set) only the modification fields
    ''' are stamped; a new task gets the creation fields and the selected record status. Text fields
    ''' are converted implicitly, so numbers and dates must parse under the server's culture or an
    ''' exception is thrown. Blank numbers become 0 and blank dates become the 1900 sentinel.
    ''' </summary>
    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)

        If ViewState("IDExpr") IsNot Nothing Then
            objTask.TaskId = New System.Guid(ViewState("IDExpr").ToString())
            ' A status change goes through SetStatusGUID. Its result replaces objTask, so every
            ' assignment below applies to that returned object.
            If Not objTask.StatusId = New System.Guid(radStatus.SelectedItem.Value) Then
                objTask = objTasks.SetStatusGUID(ViewState("IDExpr").ToString(), radStatus.SelectedItem.Value)
            End If
            objTask.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objTask.ModifyById = New System.Guid(Session("ses_objEmployee").EmployeeId.ToString())
        Else
            objTask.StatusId = New System.Guid(radStatus.SelectedItem.Value)
            objTask.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objTask.CreatedById = New System.Guid(Session("ses_objEmployee").EmployeeId.ToString())
            objTask.CreationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        End If

        objTask.AccountId = New System.Guid(Session("ses_objEmployee").AccountId.ToString())

        objTask.ID = IIf(txtID.Text = "", 0, txtID.Text)
        objTask.ProjectId = New System.Guid(strProjectId)
        ' With no parent chosen, the empty Guid is stored, which places the task at the top level
        ' of the grid and tree.
        objTask.ParentTaskId = New System.Guid(IIf(ViewState("PARENTTASKID") IsNot Nothing, ViewState("PARENTTASKID"), "00000000-0000-0000-0000-000000000000").ToString())
        objTask.MilestoneId = DropDownValue(ddMilestone)
        objTask.TaskCode = txtTaskCode.Text.ToString
        objTask.TaskName = txtTaskName.Text.ToString
        objTask.TaskDesciption = txtTaskDesciption.Text.ToString
        objTask.TaskTypeId = DropDownValue(ddTaskType)
        objTask.Duration = IIf(txtDuration.Text = "", 0, txtDuration.Text)
        objTask.CompletedPersentage = IIf(txtCompletedPersentage.Text = "", 0, txtCompletedPersentage.Text)
        objTask.StartDate = IIf(txtStartDate.Text = "", CDate("1/1/1900"), txtStartDate.Text)
        objTask.DueDate = IIf(txtDueDate.Text = "", CDate("1/1/1900"), txtDueDate.Text)
        objTask.TaskStatusId = DropDownValue(ddTaskStatus)
        objTask.PriorityId = DropDownValue(ddPriority)
        objTask.AllEmployeeTask = chkAllEmployeeTask.Checked
        objTask.AllProjectTask = False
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
        ' A blank billing start or end date defaults to the task's start date; both fall back to
        ' StartDate.
        objTask.BillingRateStartDate = IIf(txtBillingRateStartDate.Text = "", objTask.StartDate, txtBillingRateStartDate.Text)
        objTask.BillingRateEndDate = IIf(txtBillingRateEndDate.Text = "", objTask.StartDate, txtBillingRateEndDate.Text)


    End Sub

    ''' <summary>
    ''' The saved task returned by Save replaces objTask. For a new task it carries the generated
    ''' TaskId that the later steps use.
    ''' </summary>
    Private Sub SaveValues()
        Try
            objTask = objTasks.Save(objTask, True, True)
        Catch ex As TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub
    ''' <summary>
    ''' An empty list leaves the function's default, Guid.Empty. Otherwise the selected item's value
    ''' is parsed as a Guid; a DropDownList with items always has one selected.
    ''' </summary>
    Private Function DropDownValue(ByRef dd As DropDownList) As Guid

        If dd.Items.Count > 0 Then
            DropDownValue = New System.Guid(dd.SelectedItem.Value)
        End If
    End Function

#Region "Export"

    ''' <summary>
    ''' Renders the export table (no id columns) as an HTML DataGrid and sends it with a Word
    ''' content type and a .doc attachment name. Response.End stops the page, so only this markup is
    ''' sent.
    ''' </summary>
    Private Sub btnWord_Click(sender As Object, e As ImageClickEventArgs) Handles btnWord.Click
        Dim objResponse As HttpResponse = System.Web.HttpContext.Current.Response

        objResponse.Clear()
        objResponse.Charset = ""

        objResponse.ContentType = "application/vnd.ms-word "
        objResponse.AddHeader("content-disposition", "attachment;filename=" & "GridViewExport" & ".doc")

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim dg As New DataGrid
                Try
                    dg.DataSource = LoadGridView(False)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(hw)

                objResponse.Write(sw.ToString())
                objResponse.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Same rendering as the Word export, sent as an Excel .xls attachment.
    ''' </summary>
    Private Sub btnExcel_Click(sender As Object, e As ImageClickEventArgs) Handles btnExcel.Click
        Dim objResponse As HttpResponse = System.Web.HttpContext.Current.Response

        objResponse.Clear()
        objResponse.Charset = ""

        objResponse.ContentType = "application/vnd.ms-excel"
        objResponse.AddHeader("Content-Disposition", "attachment;filename=" & "GridViewExport" & ".xls")

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim dg As New DataGrid
                Try
                    dg.DataSource = LoadGridView(False)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(hw)

                objResponse.Write(sw.ToString())
                objResponse.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Renders the same HTML grid, then HTMLWorker parses it into an A4 PDF written directly to the
    ''' response stream. The margins are 10 points left, right and top, and 0 at the bottom. The
    ''' document must be closed before Response.End, or the PDF is left incomplete.
    ''' </summary>
    Private Sub btnPDF_Click(sender As Object, e As ImageClickEventArgs) Handles btnPDF.Click
        Dim objResponse As HttpResponse = System.Web.HttpContext.Current.Response

        objResponse.Clear()
        objResponse.Charset = ""

        objResponse.ContentType = "application/pdf"
        objResponse.AddHeader("content-disposition", "attachment;filename=" & "GridViewExport" & ".pdf")

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim dg As New DataGrid
                Try
                    dg.DataSource = LoadGridView(False)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(hw)

                Dim sr As StringReader = New StringReader(sw.ToString())
                Dim pdfDoc As Document = New Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As html.simpleparser.HTMLWorker = New html.simpleparser.HTMLWorker(pdfDoc)
                PdfWriter.GetInstance(pdfDoc, objResponse.OutputStream)
                pdfDoc.Open()
                htmlparser.Parse(sr)
                pdfDoc.Close()

                objResponse.End()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Writes the export table as CSV. The header row lists the column names, each followed by a
    ''' comma, so every line ends with a trailing comma. Each value is quoted, with inner quotes
    ''' doubled: Say "hi" becomes "Say ""hi""",. Task names keep the bold, underline and
    ''' non-breaking-space markup added by LoadGridView.
    ''' </summary>
    Private Sub btnCSV_Click(sender As Object, e As ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=" & "GridViewExport" & ".csv")
        Response.Charset = ""
        Response.ContentType = "application/text "

        Dim dt As New DataTable
        Dim sb As New StringBuilder
        Try
            dt = LoadGridView(False)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        For k As Integer = 0 To dt.Columns.Count - 1
            sb.Append(dt.Columns(k).ColumnName + ","c)
        Next
        sb.Append(vbCr & vbLf)
        For i As Integer = 0 To dt.Rows.Count - 1
            For k As Integer = 0 To dt.Columns.Count - 1
                sb.Append("""" & dt.Rows(i)(k).ToString().Replace("""", """""") & """,")
            Next
            sb.Append(vbCr & vbLf)
        Next
        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.End()
    End Sub
#End Region


    ''' <summary>
    ''' Rebuilds the parent-task picker from TaskId, ParentTaskId and TaskName for this project. It
    ''' uses the same self-relation as the grid and adds top-level tasks under the root entry. It is
    ''' called after each save or delete so new tasks can be picked as parents.
    ''' </summary>
    Private Sub LoadTreeView()
        tvParentTask.Nodes.Clear()
        Dim ds As New DataSet
        Dim dtr As DataRow
        Dim fields() As String = {"tblTask.TaskId", "tblTask.ParentTaskId", "tblTask.TaskName"}
        ds.Tables.Add(objTasks.GetTaskDataTable(True, "", 0, strProjectId, "", "", "", "",
                                             "", "", 0, 0, #1/1/1900#, #1/1/1900#, "",
                                             "", False, False, False, False, False,
                                             0, 0, 0, "", "", 0, "", 0, #1/1/1900#, #1/1/1900#,
                                             "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "",
                                             Session("ses_objEmployee").AccountId.ToString(), "", "", "", "", "", "", "", "", "", "", "",
                                             fields, Nothing, "", "").Copy())
        If Not ds.Relations.Contains("SelfRefenceRelation") Then
            ds.Relations.Add("SelfRefenceRelation", _
            ds.Tables(0).Columns("TaskId"), _
            ds.Tables(0).Columns("ParentTaskId"), False)
        End If
        ' The root entry carries the empty Guid. Picking it makes the task top level when saved.
        Dim newNode As New TreeNode
        newNode.Text = "--Root--"
        newNode.Value = "00000000-0000-0000-0000-000000000000"
        tvParentTask.Nodes.Add(newNode)
        For Each dtr In ds.Tables(0).Rows
            If dtr("ParentTaskId").ToString = "00000000-0000-0000-0000-000000000000" Then
                Dim newNodeChild As New TreeNode
                newNodeChild.Text = dtr("TaskName").ToString
                newNodeChild.Value = dtr("TaskId").ToString
                tvParentTask.Nodes.Add(newNodeChild)
                RecursivelyLoadTree(dtr, newNodeChild)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Adds each child row as a child node and recurses, so the tree mirrors the ParentTaskId chain
    ''' at any depth. Rows whose parent is missing from the result do not appear.
    ''' </summary>
    Private Sub RecursivelyLoadTree(ByVal oDataRow As DataRow, _
    ByRef oNode As TreeNode)
        Dim objChildDataRow As DataRow
        Dim objChildnewNode As TreeNode
        For Each objChildDataRow In oDataRow.GetChildRows("SelfRefenceRelation")
            objChildnewNode = New TreeNode
            objChildnewNode.Text = objChildDataRow("TaskName").ToString
            objChildnewNode.Value = objChildDataRow("TaskId").ToString
            oNode.ChildNodes.Add(objChildnewNode)
            RecursivelyLoadTree(objChildDataRow, objChildnewNode)
        Next
    End Sub
    ''' <summary>
    ''' The node's value is the parent's task id; GetValuse reads it from PARENTTASKID on the next
    ''' save.
    ''' </summary>
    Private Sub tvParentTask_SelectedNodeChanged(sender As Object, e As EventArgs) Handles tvParentTask.SelectedNodeChanged
        txtParentTask.Text = tvParentTask.SelectedNode.Text
        ViewState("PARENTTASKID") = tvParentTask.SelectedNode.Value
    End Sub
    ''' <summary>
    ''' The billing-rate start date follows the task start date. With a duration present, the due
    ''' date is recalculated.
    ''' </summary>
    Protected Sub txtStartDate_TextChanged(sender As Object, e As EventArgs)
        txtBillingRateStartDate.Text = txtStartDate.Text
        If txtDuration.Text <> "" Then
            FillEndDate()
        End If

    End Sub
    ''' <summary>
    ''' Computes a due date from the start date and the duration in days, adding one day for each
    ''' Saturday and Sunday inside the first span. Example: start on a Monday, duration 7. nextDate
    ''' is the Sunday 6 days later; that span holds one Saturday and one Sunday, so 2 days are added
    ''' and the result is the Tuesday. The days added are not checked again for weekends. Bad input
    ''' is ignored and the due date is left unchanged.
    ''' </summary>
    Private Sub FillEndDate()
        Try
            Dim dtStart As Date = CDate(txtStartDate.Text)
            Dim Days As Decimal = CDec(txtDuration.Text)
            Dim NoSat As Integer = 0
            Dim NoSun As Integer = 0
            Dim nextDate As Date = dtStart.AddDays(Convert.ToDouble(Days - 1))
            Dim Original As Date = dtStart
            While Original < nextDate
                Original = Original.AddDays(1)
                If Original.DayOfWeek = DayOfWeek.Saturday Then
                    NoSat += 1
                End If
                If Original.DayOfWeek = DayOfWeek.Sunday Then
                    NoSun += 1
                End If
            End While
            nextDate = nextDate.AddDays(NoSat)
            nextDate = nextDate.AddDays(NoSun)
            ' The Date is converted to text in the server's culture format.
            txtDueDate.Text = nextDate
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The billing-rate end date follows the task due date.
    ''' </summary>
    Protected Sub txtDueDate_TextChanged(sender As Object, e As EventArgs)
        txtBillingRateEndDate.Text = txtDueDate.Text

    End Sub

    ''' <summary>
    ''' Checks or unchecks every assignee to match the all-employee box; SaveTaskTeam then persists
    ''' whatever is checked.
    ''' </summary>
    Protected Sub chkAllEmployeeTask_CheckedChanged(sender As Object, e As EventArgs)
        Dim intCount As Integer = 0
        If chkAllEmployeeTask.Checked = True Then
            For intCount = 0 To chkAssignedTo.Items.Count - 1
                chkAssignedTo.Items(intCount).Selected = True
            Next
        Else
            For intCount = 0 To chkAssignedTo.Items.Count - 1
                chkAssignedTo.Items(intCount).Selected = False
            Next
        End If
    End Sub

    ''' <summary>
    ''' Recalculates the due date only when a start date is present.
    ''' </summary>
    Protected Sub txtDuration_TextChanged(sender As Object, e As EventArgs)

        If txtStartDate.Text <> "" Then
            FillEndDate()
        End If

    End Sub

    ''' <summary>
    ''' Needs IDExpr, which is set when a row is selected; the link is shown only by SetValue.
    ''' </summary>
    Private Sub lbtnBillingHistory_Click(sender As Object, e As EventArgs) Handles lbtnBillingHistory.Click
        Response.Redirect("TaskBillingRateHistory.aspx?TaskId=" & ViewState("IDExpr").ToString())
    End Sub
    ''' <summary>
    ''' Prepares objTaskBillingRateHistory from the form's rates and billing period. It first looks
    ''' for an existing history entry with exactly these values for the task. If one exists, that
    ''' entry is stamped as modified; otherwise a new entry gets the creation fields and the
    ''' selected record status. Either way, the rates, dates, account and task id are then
    ''' overwritten from the form.
    ''' </summary>
    Private Sub GetValuseRate(Optional ByVal bEdit As Boolean = False)

        Dim arrTaskBillingRateHistory As New ArrayList

        ' Blank rates become 0 and blank dates become the 1900 sentinel, matching how the values
        ' are stored below.
        arrTaskBillingRateHistory = objTaskBillingRateHistorys.GetTaskBillingRateHistorys(True, "",
        IIf(txtBillingRate.Text = "", 0, txtBillingRate.Text),
        IIf(txtEmployeeRate.Text = "", 0, txtEmployeeRate.Text),
        IIf(txtBillingRateStartDate.Text = "", #1/1/1900#, txtBillingRateStartDate.Text),
        IIf(txtBillingRateEndDate.Text = "", #1/1/1900#, txtBillingRateEndDate.Text),
        "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "",
         Session("ses_objEmployee").AccountId.ToString, "", "", objTask.TaskId.ToString, #1/1/1900#)

        If arrTaskBillingRateHistory.Count > 0 Then
            objTaskBillingRateHistory = arrTaskBillingRateHistory(0)
            objTaskBillingRateHistory.ModificationDate = Now()
            objTaskBillingRateHistory.ModifyById = New System.Guid(Session("ses_objEmployee").EmployeeId.ToString())
        Else
            objTaskBillingRateHistory.StatusId = New System.Guid(radStatus.SelectedItem.Value)
            objTaskBillingRateHistory.StatusChangeDate = Now()
            objTaskBillingRateHistory.CreatedById = New System.Guid(Session("ses_objEmployee").EmployeeId.ToString())
            objTaskBillingRateHistory.CreationDate = Now()
        End If

        objTaskBillingRateHistory.AccountId = New System.Guid(Session("ses_objEmployee").AccountId.ToString())
        objTaskBillingRateHistory.BillingRate = IIf(txtBillingRate.Text = "", 0, txtBillingRate.Text)
        objTaskBillingRateHistory.EmployeeRate = IIf(txtEmployeeRate.Text = "", 0, txtEmployeeRate.Text)
        objTaskBillingRateHistory.StartDate = IIf(txtBillingRateStartDate.Text = "", #1/1/1900#, txtBillingRateStartDate.Text)
        objTaskBillingRateHistory.EnadDate = IIf(txtBillingRateEndDate.Text = "", #1/1/1900#, txtBillingRateEndDate.Text)
        objTaskBillingRateHistory.TaskId = New System.Guid(objTask.TaskId.ToString())
    End Sub

    ''' <summary>
    ''' Saves the record prepared by GetValuseRate; it must be called after it.
    ''' </summary>
    Private Sub SaveValuesRate()

        Try
            objTaskBillingRateHistorys.Save(objTaskBillingRateHistory, False, True)
        Catch ex As TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Wizard version of imgSave_Click. It runs the same date check, task save, opening rate
    ''' history and team save, then leaves for Timesheet.aspx instead of refreshing this page.
    ''' </summary>
    Protected Sub btnWizardSave_Click(sender As Object, e As EventArgs)
        If txtStartDate.Text <> "" Then
            StartDateForCheck = DateTime.Parse(txtStartDate.Text)
        End If
        If txtDueDate.Text <> "" Then
            EndDateForCheck = DateTime.Parse(txtDueDate.Text)
        End If
        CheckDate()
        GetValuse()
        SaveValues()
        SaveTaskBillingRateHistory()
        SaveTaskTeam(False)
        Response.Redirect("Timesheet.aspx")
    End Sub
End Class
