Imports System.Drawing
Imports System.Data
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TTS
Partial Public Class EmployeeTask
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Two preference objects: the plural one looks up the account's settings in Page_Load, and the
    ''' result replaces the singular field on every request. Only its PageSize is used in the shown
    ''' code.
    ''' </summary>
    Dim GeneralPreferences As New GeneralPreferences
    Dim GeneralPreferencess As New GeneralPreferencess

    ''' <summary>
    ''' Holds the task being edited. It is created fresh on each request, so each handler that needs
    ''' the stored task reloads it with GetById, SetStatusGUID or Save before reading its fields.
    ''' GetValuse fills it from the form, and SaveValues replaces it with the result of Save.
    ''' </summary>
    Dim objTask As New TTS.Task
    Dim objTasks As New Tasks
    ''' <summary>
    ''' Passed as the third argument of Utilities.GetStatus when the status radio list is built.
    ''' Nothing in the shown code changes it from True.
    ''' </summary>
    Dim bSetStatusEnabeDisable As Boolean = True
    Dim objProject As New TTS.Project
    Dim objProjects As New Projects
    Dim objTaskTeams As New TaskTeams
    Dim objTaskTeam As TaskTeam
    ''' <summary>
    ''' The start and due dates typed on the form, set by the save and update handlers just before
    ''' CheckDate runs. EndDateForCheck keeps its default when the due-date box is blank; CheckDate
    ''' then skips its due-date branch because it also tests the box text.
    ''' </summary>
    Dim StartDateForCheck As DateTime
    Dim EndDateForCheck As DateTime
    ''' <summary>
    ''' The last task table loaded by DataGrid or BindGrid. DataGrid reads its row count to decide
    ''' whether to show the "No Task found" message.
    ''' </summary>
    Dim dt As New DataTable
    ''' <summary>
    ''' Holds the ProjectId query value, or Nothing. Its presence switches the page between project
    ''' mode (one project's tasks, Add button shown) and personal mode (every task of the signed-in
    ''' employee, Add hidden). Most loaders pass it to the data layer or fall back to
    ''' objTask.ProjectId.
    ''' </summary>
    Dim strProjectId As String = ""
    ''' <summary>
    ''' Select list for the grid queries. StartDate and DueDate are formatted in SQL with CONVERT
    ''' style 107, cut to 12 characters, and turned into a single space when they equal Jan 01,
    ''' 1900, the value the page stores for an empty date. The id columns are kept so LoadGridView
    ''' can rebuild the parent/child hierarchy.
    ''' </summary>
    Dim strField() As String = {"tblTask.TaskId", _
                                "tblTask.ProjectId", _
                                "tblProject.ProjectName", _
                                "tblTask.MilestoneId", _
                                "tblTask.ID", _
                                "tblTask.TaskCode", _
                                "tblTask.TaskName", _
                                "  IIF(LEFT(CONVERT(VARCHAR,tblTask.StartDate, 107), 12)='Jan 01, 1900', ' ' ,LEFT(CONVERT(VARCHAR,tblTask.StartDate, 107), 12))  as StartDate", _
                                "  iif(LEFT(CONVERT(VARCHAR,tblTask.DueDate, 107), 12)='Jan 01, 1900',' ',LEFT(CONVERT(VARCHAR,tblTask.DueDate, 107), 12)) as DueDate", _
                                "tbltaskStatus.Name  as TaskStatusName", _
                                "tblPriority.Name as PriorityName", _
                                "tblStatus.Name as StatusName", _
                                "tblTask.ParentTaskId"}

    Dim strFieldWithoutId() As String = {"tblTask.ID", _
                                         "tblProject.ProjectName", _
                                         "tblTask.TaskCode", _
                                         "tblTask.TaskName", _
                                           "  LEFT(CONVERT(VARCHAR,tblTask.StartDate, 107), 12) as StartDate", _
                                            "   LEFT(CONVERT(VARCHAR,tblTask.DueDate, 107), 12) as DueDate", _
                                         "tbltaskStatus.Name  as TaskStatusName", _
                                         "tblPriority.Name as PriorityName", _
                                         "tblStatus.Name as StatusName"}

    ''' <summary>
    ''' Joins used with strField. tblStatus is joined twice: once under the alias tbltaskStatus for
    ''' TaskStatusId, and once under its own name for StatusId. That is why both TaskStatusName and
    ''' StatusName can be selected.
    ''' </summary>
    Dim strJoin() As String = {" LEFT OUTER JOIN tblStatus as tbltaskStatus on tblTask.TaskStatusId = tblTaskStatus.StatusId", _
                               " LEFT OUTER JOIN tblPriority on tblTask.PriorityId = tblPriority.PriorityId", _
                               " LEFT OUTER JOIN tblStatus on tblTask.StatusId = tblStatus.StatusId", _
                               " LEFT OUTER JOIN tblProject on tblTask.ProjectId = tblProject.ProjectId"}
    ''' <summary>
    ''' One indentation step for child task names in the grid: three non-breaking spaces.
    ''' RecursivelyLoadGrid keeps adding it to the running indent string.
    ''' </summary>
    Const strSpace As String = "&nbsp;&nbsp;&nbsp;"

    ''' <summary>
    ''' Set on every load to "MyProject" when a ProjectId is in the query string and to "MyTask"
    ''' otherwise. It is public, so anything holding the page instance can read it.
    ''' </summary>
    Public strSource As String = ""

    ''' <summary>
    ''' Page Load
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Without an employee session object no page state can be built, because almost every
        ' query reads AccountId or EmployeeId from Session("ses_objEmployee"). The request is
        ' therefore sent to the login page.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        ' In project mode the project is loaded first, because LoadTag uses its name for the
        ' headers and ClearValue copies its DefaultBillingRate.
        strProjectId = Request.QueryString("ProjectId")
        If strProjectId <> Nothing Then
            Try
                objProject = objProjects.GetById(strProjectId)
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
            ' The project must belong to the signed-in employee's account. Otherwise the response
            ' is cut short with a plain message, so a ProjectId from another account cannot be
            ' viewed by editing the query string.
            If objProject.AccountId <> New Guid(Session("ses_objEmployee").AccountId.ToString) Then
                Response.Write("You are not authorized to view this page.")
                Response.End()
            End If
            strSource = "MyProject"
        Else
            strSource = "MyTask"
        End If
        ' Runs on every request, postbacks included, so the header controls get their text and
        ' file privileges each time rather than only on the first load.
        LoadTag()

        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        ' Loaded on every request, but its page size is applied to the grid only on the first
        ' load, inside the Not IsPostBack block.
        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString)
        ' On the first load only: the navigation trail, the menu selection, the grid, every lookup
        ' list, the team checkboxes and the parent-task tree are built here. On later postbacks
        ' these controls keep their state, and each handler rebinds only what it changes.
        If Not IsPostBack Then
            Grd.PageSize = GeneralPreferences.PageSize.Size
            Dim uc As UserControl = Page.FindControl("tagNavigation")
            Dim nav As NavigationTag = uc
            With nav
                If strProjectId <> Nothing Then
                    .AddLink("My Project", "EmployeeProject.aspx")
                    .AddLink("Task", "EmployeeTask.aspx?ProjectId=" + strProjectId)
                Else
                    .AddLink("My Task", "EmployeeTask.aspx")
                End If
            End With
            Dim ucm As UserControl = Page.FindControl("tagMenu")
            Dim menu As MenuTag = ucm
            With menu
                .strMenuId = "318b650a-47c3-4b39-9c6d-0bc758f25a3b"
                If strProjectId <> Nothing Then
                    .strMenuItem = "My Project"
                Else
                    .strMenuItem = "My Task"
                    ' In personal mode there is no project to attach a new task to, so adding is
                    ' hidden. Editing through grid selection stays available.
                    btnAdd.Visible = False
                End If
            End With
            ' These calls run while objTask is still a new, empty task. In personal mode, the
            ' milestone list and AssignEmployee therefore use objTask's empty ProjectId; they are
            ' rebuilt for the task's own project when a row is selected.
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
        End If

        ' Both warning labels are hidden at the end of Load on every request. Event handlers run
        ' after Load, so a label appears only in the response whose handler turned it on:
        ' txtID_TextChanged for LabID, imgupdate_Click for LabParentTask.
        LabID.Visible = False
        LabParentTask.Visible = False
    End Sub

    ''' <summary>
    ''' Sets the text of the three header controls, using the project name in project mode. It casts
    ''' each found control straight to its type, so the markup must contain controls with these
    ''' exact IDs and types.
    ''' </summary>
    Private Sub LoadTag()
        Dim uc As UserControl = Page.FindControl("tagStartTags")
        Dim star As StartTags = uc
        star.SetFilePrivileges()

        Dim ucg As UserControl = Page.FindControl("tagHeader")
        Dim head As HeaderTag = ucg
        Dim ucm As UserControl = Page.FindControl("tagFormA")
        Dim form As FormTagA = ucm
        Dim ucmd As UserControl = Page.FindControl("tagFormC")
        Dim form3 As FormTagC = ucmd
        If strProjectId <> Nothing Then
            head.strHeader = objProject.ProjectName + " - Tasks"
            form.strHeader = objProject.ProjectName + " - Task"
            form3.strHeader = objProject.ProjectName + " - Tasks"
        Else
            head.strHeader = "My Tasks"
            form.strHeader = "My Task"
            form3.strHeader = "My Tasks"
        End If
    End Sub

#Region "DropDown"

    ''' <summary>
    ''' Fill Radio Button List for Status and select First
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FillStatusRadioList()
        ' Builds the status radio list from Utilities.GetStatus. Any failure stores the exception
        ' in the session and redirects to the error page.
        Dim objStatus As New TTS.Status
        Dim arrStatus As New ArrayList
        Try
            arrStatus = Utilities.GetStatus("", True, bSetStatusEnabeDisable, "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        radStatus.DataSource = arrStatus
        radStatus.DataValueField = "StatusId"
        radStatus.DataTextField = "Name"
        ' Setting SelectedIndex before DataBind makes the first status the default choice.
        ' ClearValue later picks index 1 instead, so a cleared form defaults to the second item.
        radStatus.SelectedIndex = 0
        radStatus.DataBind()
    End Sub

    ''' <summary>
    ''' Set Status Value
    ''' </summary>
    ''' <param name="strStatusId">String Status Id</param>
    ''' <remarks></remarks>
    Private Sub SetValuesStatus(ByVal strStatusId As String)
        ' Selects the radio item whose value equals the given status id. When nothing matches, the
        ' current selection is left as it is.
        Dim i As Integer = 0
        For i = 0 To radStatus.Items.Count - 1
            If strStatusId = radStatus.Items(i).Value Then
                radStatus.SelectedIndex = i
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Milestone DropDown Items
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MilestoneDropDown()
        ' Loads the milestones for the current project: the query ProjectId in project mode,
        ' otherwise the loaded task's ProjectId. The status filter argument is a fixed GUID while
        ' no grid row is selected (IDExpr empty) and an empty string while one is.
        Dim objProjectMilestone As New TTS.ProjectMilestone
        Dim objProjectMilestones As New ProjectMilestones
        Dim arr As New ArrayList
        Try
            arr = objProjectMilestones.GetProjectMilestones(True, _
                                                           "", _
                                                           0, _
                                                           #1/1/1900#, _
                                                           "", _
                                                           "", _
                                                           False, _
                                                           IIf(strProjectId = Nothing, objTask.ProjectId.ToString, strProjectId), _
                                                           IIf((Me.ViewState("IDExpr") Is Nothing), "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), _
                                                           #1/1/1900#, _
                                                           #1/1/1900#, _
                                                           "", _
                                                           #1/1/1900#, _
                                                           "", _
                                                           Session("ses_objEmployee").AccountId.ToString, _
                                                           "", "", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' The list values are ProjectMilestoneId GUID strings. SetMilestoneDropdown and
        ' DropDownValue depend on that, because they compare against or parse these values as
        ' GUIDs.
        ddMilestone.DataSource = arr
        ddMilestone.DataValueField = "ProjectMilestoneId"
        ddMilestone.DataTextField = "MilestoneDescription"
        ddMilestone.DataBind()
    End Sub

    ''' <summary>
    ''' Set Milestone Id
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetMilestoneDropdown()
        'Milestone Id
        If objTask.TaskId <> Nothing Then
            ' Runs only for a stored task. It finds the list item whose value equals the task's
            ' MilestoneId and selects it; with no match the selection stays where it was.
            For i As Integer = 0 To ddMilestone.Items.Count - 1
                If objTask.MilestoneId.ToString = ddMilestone.Items(i).Value Then
                    ddMilestone.SelectedIndex = i
                    ddMilestone.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Task Type DropDown Items
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub TaskTypeDropDown()
        ' Same pattern as MilestoneDropDown for task types: a fixed status GUID filter when no row
        ' is selected, an empty filter otherwise, restricted to the employee's account.
        Dim objTaskType As New TaskType
        Dim objTaskTypes As New TaskTypes
        Dim arr As New ArrayList
        Try
            arr = objTaskTypes.GetTaskTypes(True, _
                                           "", _
                                           0, _
                                           "", _
                                           IIf((Me.ViewState("IDExpr") Is Nothing), "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), _
                                           #1/1/1900#, _
                                           #1/1/1900#, _
                                           "", _
                                           #1/1/1900#, _
                                           "", _
                                           Session("ses_objEmployee").AccountId.ToString, _
                                           "", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddTaskType.DataSource = arr
        ddTaskType.DataValueField = "TaskTypeId"
        ddTaskType.DataTextField = "Name"
        ddTaskType.DataBind()
    End Sub

    ''' <summary>
    ''' Set Task Type Id
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetTaskTypeDropdown()
        'Task Type Id
        If objTask.TaskId <> Nothing Then
            For i As Integer = 0 To ddTaskType.Items.Count - 1
                If objTask.TaskTypeId.ToString = ddTaskType.Items(i).Value Then
                    ddTaskType.SelectedIndex = i
                    ddTaskType.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Task Status DropDown Items
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub TaskStatusDropDown()
        ' Task statuses come from the status table filtered by a fixed GUID argument. Unlike the
        ' other lists, this call does not depend on the account or on the current selection.
        Dim objStatus As New TTS.Status
        Dim objStatuss As New Statuss
        Dim arr As New ArrayList
        Try
            arr = objStatuss.GetStatuss(True, "", "", "5cf13ca8-4a68-4f29-a8e2-00f27d1f72ef", "", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddTaskStatus.DataSource = arr
        ddTaskStatus.DataValueField = "StatusId"
        ddTaskStatus.DataTextField = "Name"
        ddTaskStatus.DataBind()
    End Sub

    ''' <summary>
    ''' Set Task Status Id
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetTaskStatusDropdown()
        'Task Status Id
        If objTask.TaskId <> Nothing Then
            For i As Integer = 0 To ddTaskStatus.Items.Count - 1
                If objTask.TaskStatusId.ToString = ddTaskStatus.Items(i).Value Then
                    ddTaskStatus.SelectedIndex = i
                    ddTaskStatus.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Task Priority DropDown Items
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PriorityDropDown()
        ' Priority list, filtered by account and by the same selection-dependent status argument
        ' as the other lookup lists.
        Dim objTaskPriority As New TTS.Priority
        Dim objTaskPrioritys As New Prioritys
        Dim arr As New ArrayList
        Try
            arr = objTaskPrioritys.GetPrioritys(True, _
                                                 "", _
                                                 0, _
                                                 "", _
                                                 Nothing, _
                                                 IIf((Me.ViewState("IDExpr") Is Nothing), "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), _
                                                 #1/1/1900#, _
                                                 #1/1/1900#, _
                                                 "", _
                                                 #1/1/1900#, _
                                                 "", _
                                                 Session("ses_objEmployee").AccountId.ToString, _
                                                 "", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddPriority.DataSource = arr
        ddPriority.DataValueField = "PriorityId"
        ddPriority.DataTextField = "Name"
        ddPriority.DataBind()
    End Sub

    ''' <summary>
    ''' Set Task Priority Id
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetPriorityDropdown()
        'Task Priority Id
        If objTask.TaskId <> Nothing Then
            For i As Integer = 0 To ddPriority.Items.Count - 1
                If objTask.PriorityId.ToString = ddPriority.Items(i).Value Then
                    ddPriority.SelectedIndex = i
                    ddPriority.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Task EstimatedCost Currency DropDown Items
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub EstimatedCostCurrencyDropDown()
        ' Currency symbols come from the exchange-rate table joined to tblCurrency, using a local
        ' field and join list that replace the page-level ones for this query. The account's base
        ' currency id is passed as a filter, and ClearValue later selects that same currency as
        ' the default.
        Dim strField() As String = {"tblCurrencyExchangeRate.CurrencyId", "tblCurrency.Symbol"}
        Dim strJoin() As String = {" inner join tblCurrency on tblCurrencyExchangeRate.CurrencyId = tblCurrency.CurrencyId "}
        Dim dv1 As New DataTable
        Dim objCurrencyExchangeRates As New CurrencyExchangeRates

        Try
            ' The returned DataTable binds directly. Its CurrencyId and Symbol columns come from
            ' the two local select fields above.
            dv1 = objCurrencyExchangeRates.GetCurrencyExchangeRateDataTable(True, _
                                                                "", _
                                                                0, _
                                                                "", _
                                                                Nothing, _
                                                                   #1/1/1900#, _
                                                                   #1/1/1900#, _
                                                                   Session("ses_objEmployee").Account.CurrencyId.ToString, _
                                                                   IIf((Me.ViewState("IDExpr") Is Nothing), "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), _
                                                                   #1/1/1900#, _
                                                                   #1/1/1900#, _
                                                                   "", _
                                                                   #1/1/1900#, _
                                                                   "", _
                                                                   Session("ses_objEmployee").AccountId.ToString, _
                                                                   "", "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddEstimatedCostCurrency.DataSource = dv1
        ddEstimatedCostCurrency.DataValueField = "CurrencyId"
        ddEstimatedCostCurrency.DataTextField = "Symbol"
        ddEstimatedCostCurrency.DataBind()
    End Sub

    ''' <summary>
    ''' Set Task EstimatedCost Currency Id
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetEstimatedCostCurrencyDropdown()
        'Task EstimatedCost Currency Id
        If objTask.TaskId <> Nothing Then
            For i As Integer = 0 To ddEstimatedCostCurrency.Items.Count - 1
                If objTask.EstimatedCostCurrencyId.ToString = ddEstimatedCostCurrency.Items(i).Value Then
                    ddEstimatedCostCurrency.SelectedIndex = i
                    ddEstimatedCostCurrency.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Task WorkType DropDown Items
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub WorkTypeDropDown()
        ' Working types for the account. Values are WorkingTypeId GUIDs, which DropDownValue
        ' parses when saving.
        Dim objWorkType As New TTS.WorkingType
        Dim objWorkTypes As New WorkingTypes
        Dim arr As New ArrayList
        Try
            arr = objWorkTypes.GetWorkingTypes(True, _
                                               "", _
                                               0, _
                                               "", _
                                               "", _
                                               0, _
                                               IIf((Me.ViewState("IDExpr") Is Nothing), "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), _
                                               #1/1/1900#, _
                                               #1/1/1900#, _
                                               "", _
                                               #1/1/1900#, _
                                               "", _
                                               Session("ses_objEmployee").AccountId.ToString, _
                                               "", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddWorkType.DataSource = arr
        ddWorkType.DataValueField = "WorkingTypeId"
        ddWorkType.DataTextField = "Name"
        ddWorkType.DataBind()
    End Sub

    ''' <summary>
    ''' Set WorkType Id
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetWorkTypeDropdown()
        'WorkType Id
        If objTask.TaskId <> Nothing Then
            For i As Integer = 0 To ddWorkType.Items.Count - 1
                If objTask.WorkTypeId.ToString = ddWorkType.Items(i).Value Then
                    ddWorkType.SelectedIndex = i
                    ddWorkType.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Task EmployeeRate Currency DropDown Items
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub EmployeeRateCurrencyDropDown()
        ' Same query as EstimatedCostCurrencyDropDown, run separately so the employee-rate list
        ' has its own items and selection.
        Dim strField() As String = {"tblCurrencyExchangeRate.CurrencyId", "tblCurrency.Symbol"}
        Dim strJoin() As String = {" inner join tblCurrency on tblCurrencyExchangeRate.CurrencyId = tblCurrency.CurrencyId "}
        Dim dv1 As New DataTable
        Dim objCurrencyExchangeRates As New CurrencyExchangeRates

        Try
            dv1 = objCurrencyExchangeRates.GetCurrencyExchangeRateDataTable(True, _
                                                                "", _
                                                                0, _
                                                                "", _
                                                                Nothing, _
                                                                   #1/1/1900#, _
                                                                   #1/1/1900#, _
                                                                   Session("ses_objEmployee").Account.CurrencyId.ToString, _
                                                                   IIf((Me.ViewState("IDExpr") Is Nothing), "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), _
                                                                   #1/1/1900#, _
                                                                   #1/1/1900#, _
                                                                   "", _
                                                                   #1/1/1900#, _
                                                                   "", _
                                                                   Session("ses_objEmployee").AccountId.ToString, _
                                                                   "", "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddEmployeeRateCurrency.DataSource = dv1
        ddEmployeeRateCurrency.DataValueField = "CurrencyId"
        ddEmployeeRateCurrency.DataTextField = "Symbol"
        ddEmployeeRateCurrency.DataBind()
    End Sub

    ''' <summary>
    ''' Set Task EmployeeRate Currency Id
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetEmployeeRateCurrencyDropdown()
        'Task EmployeeRate Currency Id
        If objTask.TaskId <> Nothing Then
            For i As Integer = 0 To ddEmployeeRateCurrency.Items.Count - 1
                If objTask.EmployeeRateCurrencyId.ToString = ddEmployeeRateCurrency.Items(i).Value Then
                    ddEmployeeRateCurrency.SelectedIndex = i
                    ddEmployeeRateCurrency.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Task BillingRate Currency DropDown Items
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub BillingRateCurrencyDropDown()
        ' Same currency query again, this time for the billing-rate currency list.
        Dim strField() As String = {"tblCurrencyExchangeRate.CurrencyId", "tblCurrency.Symbol"}
        Dim strJoin() As String = {" inner join tblCurrency on tblCurrencyExchangeRate.CurrencyId = tblCurrency.CurrencyId "}
        Dim dv1 As New DataTable
        Dim objCurrencyExchangeRates As New CurrencyExchangeRates

        Try
            dv1 = objCurrencyExchangeRates.GetCurrencyExchangeRateDataTable(True, _
                                                                "", _
                                                                0, _
                                                                "", _
                                                                Nothing, _
                                                                   #1/1/1900#, _
                                                                   #1/1/1900#, _
                                                                   Session("ses_objEmployee").Account.CurrencyId.ToString, _
                                                                   IIf((Me.ViewState("IDExpr") Is Nothing), "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), _
                                                                   #1/1/1900#, _
                                                                   #1/1/1900#, _
                                                                   "", _
                                                                   #1/1/1900#, _
                                                                   "", _
                                                                   Session("ses_objEmployee").AccountId.ToString, _
                                                                   "", "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddBillingRateCurrency.DataSource = dv1
        ddBillingRateCurrency.DataValueField = "CurrencyId"
        ddBillingRateCurrency.DataTextField = "Symbol"
        ddBillingRateCurrency.DataBind()
    End Sub

    ''' <summary>
    ''' Set Task BillingRate Currency Id
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetBillingRateCurrencyDropdown()
        'Task BillingRate Currency Id
        If objTask.TaskId <> Nothing Then
            For i As Integer = 0 To ddBillingRateCurrency.Items.Count - 1
                If objTask.BillingRateCurrencyId.ToString = ddBillingRateCurrency.Items(i).Value Then
                    ddBillingRateCurrency.SelectedIndex = i
                    ddBillingRateCurrency.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

#End Region

#Region "Grid"

#Region "Grid View"

    ''' <summary>
    ''' Builds the indented hierarchical task table shown in the grid and used by every export. It
    ''' loads a flat task list, links rows to their parents with a self-relation, and writes rows
    ''' depth-first: each top-level task, then its descendants. With bWithId False, two columns are
    ''' dropped for export.
    ''' </summary>
    Private Function LoadGridView(Optional ByVal bWithId As Boolean = True) As DataTable
        Dim objDataSet As New DataSet
        Dim objDataTable As New DataTable("tblTask")
        ' Personal mode passes no project, so tasks come from all projects of the account. Both
        ' branches pass the signed-in EmployeeId as the last argument.
        If strProjectId = Nothing Then
            objDataSet.Tables.Add(objTasks.GetTaskDataTable(True, _
                                                    "", _
                                                    0, _
                                                    "", _
                                                    "", _
                                                    "", _
                                                    "", _
                                                    "", _
                                                    "", _
                                                    "", _
                                                   0, _
                                                   0, _
                                                   #1/1/1900#, _
                                                   #1/1/1900#, _
                                                   "", _
                                                   "", _
                                                   Nothing, _
                                                   Nothing, _
                                                   Nothing, _
                                                   Nothing, _
                                                   Nothing, _
                                                   0, _
                                                   Nothing, _
                                                   0, _
                                                   "", _
                                                   "", _
                                                   Nothing, _
                                                   "", _
                                                   Nothing, _
                                                   #1/1/1900#, _
                                                   #1/1/1900#, _
                                                   "", _
                                                   #1/1/1900#, _
                                                   #1/1/1900#, _
                                                   "", _
                                                   #1/1/1900#, _
                                                   "", _
                                                   Session("ses_objEmployee").AccountId.ToString, _
                                                   "", "", "", "", "", "", "", "", "", "", "", strField, strJoin, "", Session("ses_objEmployee").EmployeeId.ToString).Copy)
        Else
            objDataSet.Tables.Add(objTasks.GetTaskDataTable(True, _
                                                    "", _
                                                    0, _
                                                    strProjectId, _
                                                    "", _
                                                    "", _
                                                    "", _
                                                    "", _
                                                    "", _
                                                    "", _
                                                   0, _
                                                   0, _
                                                   #1/1/1900#, _
                                                   #1/1/1900#, _
                                                   "", _
                                                   "", _
                                                   Nothing, _
                                                   Nothing, _
                                                   Nothing, _
                                                   Nothing, _
                                                   Nothing, _
                                                   0, _
                                                   Nothing, _
                                                   0, _
                                                   "", _
                                                   "", _
                                                   Nothing, _
                                                   "", _
                                                   Nothing, _
                                                   #1/1/1900#, _
                                                   #1/1/1900#, _
                                                   "", _
                                                   #1/1/1900#, _
                                                   #1/1/1900#, _
                                                   "", _
                                                   #1/1/1900#, _
                                                   "", _
                                                   Session("ses_objEmployee").AccountId.ToString, _
                                                   "", "", "", "", "", "", "", "", "", "", "", strField, strJoin, "", Session("ses_objEmployee").EmployeeId.ToString).Copy)
        End If

        'TaskId
        Dim TaskId As New DataColumn("TaskId")
        ' A fresh output schema with typed columns. StartDate and DueDate are strings because the
        ' SQL already formats them as text.
        TaskId.DataType = System.Type.GetType("System.Guid")
        objDataTable.Columns.Add(TaskId)
        'ProjectId
        Dim ProjectId As New DataColumn("ProjectId")
        ProjectId.DataType = System.Type.GetType("System.Guid")
        objDataTable.Columns.Add(ProjectId)
        'MilestoneId
        Dim MilestoneId As New DataColumn("MilestoneId")
        MilestoneId.DataType = System.Type.GetType("System.Guid")
        objDataTable.Columns.Add(MilestoneId)
        'ID
        Dim ID As New DataColumn("ID")
        ID.DataType = System.Type.GetType("System.Int32")
        objDataTable.Columns.Add(ID)
        'ProjectName
        Dim ProjectName As New DataColumn("ProjectName")
        ProjectName.DataType = System.Type.GetType("System.String")
        objDataTable.Columns.Add(ProjectName)
        'TaskCode
        Dim TaskCode As New DataColumn("TaskCode")
        TaskCode.DataType = System.Type.GetType("System.String")
        objDataTable.Columns.Add(TaskCode)
        'TaskName
        Dim TaskName As New DataColumn("TaskName")
        TaskName.DataType = System.Type.GetType("System.String")
        objDataTable.Columns.Add(TaskName)
        'StartDate
        Dim StartDate As New DataColumn("StartDate")
        StartDate.DataType = System.Type.GetType("System.String")
        objDataTable.Columns.Add(StartDate)
        'DueDate
        Dim DueDate As New DataColumn("DueDate")
        DueDate.DataType = System.Type.GetType("System.String")
        objDataTable.Columns.Add(DueDate)
        'TaskStatusName
        Dim TaskStatusName As New DataColumn("TaskStatusName")
        TaskStatusName.DataType = System.Type.GetType("System.String")
        objDataTable.Columns.Add(TaskStatusName)
        'PriorityName
        Dim PriorityName As New DataColumn("PriorityName")
        PriorityName.DataType = System.Type.GetType("System.String")
        objDataTable.Columns.Add(PriorityName)
        'StatusName
        Dim StatusName As New DataColumn("StatusName")
        StatusName.DataType = System.Type.GetType("System.String")
        objDataTable.Columns.Add(StatusName)
        'ParentTaskId
        Dim ParentTaskId As New DataColumn("ParentTaskId")
        ParentTaskId.DataType = System.Type.GetType("System.Guid")
        objDataTable.Columns.Add(ParentTaskId)

        ' The relation links TaskId to ParentTaskId with constraint creation turned off. Rows
        ' whose ParentTaskId points at no loaded task are therefore allowed; they are never
        ' reached, because traversal starts only from top-level rows.
        If Not objDataSet.Relations.Contains("SelfRefenceRelation") Then
            objDataSet.Relations.Add("SelfRefenceRelation", objDataSet.Tables(0).Columns("TaskId"), objDataSet.Tables(0).Columns("ParentTaskId"), False)
        End If

        Dim rowCount As Integer = 0

        Dim objParentDataRow As DataRow

        ' Only rows with the empty GUID as ParentTaskId start a branch. Every other row is written
        ' only when its parent's branch reaches it.
        For Each objParentDataRow In objDataSet.Tables(0).Rows

            If objParentDataRow.Item("ParentTaskId").ToString = "00000000-0000-0000-0000-000000000000" Then


                Dim objParentNode As DataRow = objDataTable.NewRow
                Dim sSpace As String = ""
                '-------- Populate First Level data like Root level Items of the Tree ------
                objParentNode.Item("TaskId") = objParentDataRow.Item("TaskId")
                objParentNode.Item("ProjectId") = objParentDataRow.Item("ProjectId")
                objParentNode.Item("MilestoneId") = objParentDataRow.Item("MilestoneId")
                objParentNode.Item("ID") = objParentDataRow.Item("ID")
                objParentNode.Item("ProjectName") = objParentDataRow.Item("ProjectName")
                objParentNode.Item("TaskCode") = objParentDataRow.Item("TaskCode")
                ' A task that has children is wrapped in bold and underline. The name is
                ' HTML-encoded first, so only the added markup is active and user-typed characters
                ' such as "<" are shown as text.
                If objParentDataRow.GetChildRows("SelfRefenceRelation").Count > 0 Then
                    objParentNode.Item("TaskName") = "<b><u>" & HttpUtility.HtmlEncode(objParentDataRow.Item("TaskName").ToString) & "</u></b>"
                Else
                    objParentNode.Item("TaskName") = HttpUtility.HtmlEncode(objParentDataRow.Item("TaskName").ToString)
                End If

                ' The dates are copied as already-formatted strings from the query, including the
                ' single space that stands for the 1900 empty date.
                objParentNode.Item("StartDate") = objParentDataRow.Item("StartDate")
                objParentNode.Item("DueDate") = objParentDataRow.Item("DueDate")

                objParentNode.Item("TaskStatusName") = objParentDataRow.Item("TaskStatusName")
                objParentNode.Item("PriorityName") = objParentDataRow.Item("PriorityName")
                objParentNode.Item("StatusName") = objParentDataRow.Item("StatusName")
                objParentNode.Item("ParentTaskId") = objParentDataRow.Item("ParentTaskId")
                ' The parent row is added before its descendants are walked, so the grid lists a
                ' parent immediately above its subtree. sSpace starts empty for each top-level
                ' task.
                objDataTable.Rows.Add(objParentNode)
                '-------- Populate Second Level or the SubLevel or the Child Level of the Tree ------
                RecursivelyLoadGrid(objParentDataRow, objDataTable, sSpace)

            End If
            rowCount = rowCount + 1

        Next

        ' Columns are removed by index, and the indexes shift after the first call. Removing 0
        ' drops TaskId; what was column 9, TaskStatusName, then sits at index 8 and is removed
        ' next.
        If Not bWithId Then
            objDataTable.Columns.RemoveAt(0)
            objDataTable.Columns.RemoveAt(8)
        End If
        Return objDataTable
    End Function

    ''' <summary>
    ''' Recursively Load Grid
    ''' </summary>
    ''' <param name="oDataRow">Parent Task Datarow</param>
    ''' <param name="objDataTable">Datatable</param>
    ''' <param name="sSpace">Task Name Space</param>
    ''' <remarks></remarks>
    Private Sub RecursivelyLoadGrid(ByVal oDataRow As DataRow, ByRef objDataTable As DataTable, ByRef sSpace As String)
        ' Adds every child of oDataRow, and recursively their children, right after the parent's
        ' row. sSpace is passed ByRef, so indentation added while handling one child stays in
        ' effect for its later siblings and for the caller's remaining loop.
        Dim blnNotShowSpace As Boolean = True
        For Each oChildRow As DataRow In oDataRow.GetChildRows("SelfRefenceRelation")

            Dim objSubLevelNode As DataRow = objDataTable.NewRow

            objSubLevelNode.Item("TaskId") = oChildRow.Item("TaskId")
            ' ProjectId, MilestoneId and ProjectName are taken from the parent row passed in, not
            ' from the child, so every descendant shows the values of the row it hangs under.
            objSubLevelNode.Item("ProjectId") = oDataRow.Item("ProjectId")
            objSubLevelNode.Item("MilestoneId") = oDataRow.Item("MilestoneId")
            objSubLevelNode.Item("ID") = oChildRow.Item("ID")
            objSubLevelNode.Item("ProjectName") = oDataRow.Item("ProjectName")
            objSubLevelNode.Item("TaskCode") = oChildRow.Item("TaskCode")

            ' A child that has its own children adds one indentation step each time and is shown
            ' bold and underlined. For example, two such siblings under one parent get three and
            ' then six non-breaking spaces.
            If oChildRow.GetChildRows("SelfRefenceRelation").Count > 0 Then
                sSpace = sSpace + strSpace
                objSubLevelNode.Item("TaskName") = "<b>" + sSpace & "<u>" & HttpUtility.HtmlEncode(oChildRow.Item("TaskName").ToString) & "</u></b>"
            Else
                ' Among leaf children, only the first one in this call adds an indentation step.
                ' Later leaves in the same call reuse the indent already reached.
                If blnNotShowSpace Then
                    sSpace = sSpace + strSpace
                    blnNotShowSpace = False
                End If

                objSubLevelNode.Item("TaskName") = sSpace & HttpUtility.HtmlEncode(oChildRow.Item("TaskName").ToString)
            End If

            objSubLevelNode.Item("StartDate") = oChildRow.Item("StartDate")
            objSubLevelNode.Item("DueDate") = oChildRow.Item("DueDate")
            objSubLevelNode.Item("TaskStatusName") = oChildRow.Item("TaskStatusName")
            objSubLevelNode.Item("PriorityName") = oChildRow.Item("PriorityName")
            objSubLevelNode.Item("StatusName") = oChildRow.Item("StatusName")
            objSubLevelNode.Item("ParentTaskId") = oChildRow.Item("ParentTaskId")
            objDataTable.Rows.Add(objSubLevelNode)
            ' Recursion depth follows the task tree. The relation must not contain cycles, because
            ' a task that is its own ancestor would recurse without end.
            RecursivelyLoadGrid(oChildRow, objDataTable, sSpace)

        Next
    End Sub

    ''' <summary>
    ''' Task Data Load to Grid
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DataGrid()
        ' Binds the hierarchical table from LoadGridView. Sorting, paging and searching later bind
        ' BindGrid results instead.
        Try
            dt = LoadGridView()
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        Grd.DataSource = dt
        Grd.DataBind()
        ' In project mode the grid's second declared column is hidden, since every row belongs to
        ' the same project.
        If strProjectId <> Nothing Then
            Grd.Columns(1).Visible = False
        End If

        ' An empty table shows the "No Task found" label. With at least one row the label is
        ' hidden again.
        If dt.Rows.Count <= 0 Then
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No Task found)"
        Else
            lblNoRecordMessage.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Grid Page Index Changing
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging
        ' The new page is bound from BindGrid, the flat sorted list, rather than the indented tree
        ' from LoadGridView. The edit form and the search box are also cleared.
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Grid Selected Index Changing
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Grd_SelectedIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        ' Fills the edit form from the selected row's data key (the task id) and keeps that id in
        ' ViewState. The update and delete handlers know which task to change only through IDExpr.
        SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString())
        upAddIn.Visible = True
        Me.ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value.ToString()
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Grid Sorting
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Grd_Sorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles Grd.Sorting
        ' Clicking the same column again flips the direction stored in ViewState; a different
        ' column starts ascending. For example, TaskName, then TaskName, then ID gives "TaskName
        ' ASC", then "TaskName DESC", then "ID ASC".
        If Me.ViewState("sortExpr") = e.SortExpression Then
            If Not Me.ViewState("sortExprType") Is Nothing Then
                If Me.ViewState("sortExprType") = " DESC" Then
                    Me.ViewState("sortExprType") = " ASC"
                ElseIf Me.ViewState("sortExprType") = " ASC" Then
                    Me.ViewState("sortExprType") = " DESC"
                End If
            End If
        Else
            Me.ViewState("sortExprType") = " ASC"
        End If

        Me.ViewState("sortExpr") = e.SortExpression
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Bind Grid
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function BindGrid() As DataView
        ' Reloads the flat, unindented task list for the current mode and returns it as a view,
        ' sorted by the stored column and direction when one exists.
        Dim uv As New DataView
        Try
            If strProjectId = Nothing Then
                dt = objTasks.GetTaskDataTable(True, _
                                                 "", _
                                                 0, _
                                                 "", _
                                                 "", _
                                                 "", _
                                                 "", _
                                                 "", _
                                                 "", _
                                                 "", _
                                                0, _
                                                0, _
                                                #1/1/1900#, _
                                                #1/1/1900#, _
                                                "", _
                                                "", _
                                                Nothing, _
                                                Nothing, _
                                                Nothing, _
                                                Nothing, _
                                                Nothing, _
                                                0, _
                                                Nothing, _
                                                0, _
                                                "", _
                                                "", _
                                                Nothing, _
                                                "", _
                                                Nothing, _
                                                #1/1/1900#, _
                                                #1/1/1900#, _
                                                "", _
                                                #1/1/1900#, _
                                                #1/1/1900#, _
                                                "", _
                                                #1/1/1900#, _
                                                "", _
                                                Session("ses_objEmployee").AccountId.ToString, _
                                                "", "", "", "", "", "", "", "", "", "", "", strField, strJoin, "", Session("ses_objEmployee").EmployeeId.ToString)
            Else
                dt = objTasks.GetTaskDataTable(True, _
                                                 "", _
                                                 0, _
                                                 strProjectId, _
                                                 "", _
                                                 "", _
                                                 "", _
                                                 "", _
                                                 "", _
                                                 "", _
                                                0, _
                                                0, _
                                                #1/1/1900#, _
                                                #1/1/1900#, _
                                                "", _
                                                "", _
                                                Nothing, _
                                                Nothing, _
                                                Nothing, _
                                                Nothing, _
                                                Nothing, _
                                                0, _
                                                Nothing, _
                                                0, _
                                                "", _
                                                "", _
                                                Nothing, _
                                                "", _
                                                Nothing, _
                                                #1/1/1900#, _
                                                #1/1/1900#, _
                                                "", _
                                                #1/1/1900#, _
                                                #1/1/1900#, _
                                                "", _
                                                #1/1/1900#, _
                                                "", _
                                                Session("ses_objEmployee").AccountId.ToString, _
                                                "", "", "", "", "", "", "", "", "", "", "", strField, strJoin, "", Session("ses_objEmployee").EmployeeId.ToString)
            End If

        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' Names are HTML-encoded in the table itself, so the view that is bound shows user text
        ' literally.
        For Each objRow As DataRow In dt.Rows
            objRow.Item("TaskName") = HttpUtility.HtmlEncode(objRow.Item("TaskName").ToString)
        Next
        ' sortExpr and sortExprType are stored with the direction's leading space, so
        ' concatenating them gives a valid Sort string such as "DueDate DESC".
        If Not Me.ViewState("sortExpr") Is Nothing Then
            uv = New DataView
            uv.Table = dt
            Try
                ' An invalid sort expression raises an exception. It is ignored, and the view is
                ' returned unsorted.
                uv.Sort = Me.ViewState("sortExpr") & Me.ViewState("sortExprType")
            Catch exSort As Exception
            End Try


        Else
            uv = dt.DefaultView
        End If
        Return uv
    End Function

    ''' <summary>
    ''' Bind Grid View Using Search String
    ''' </summary>
    ''' <param name="strSearch">Search String</param>
    ''' <returns>DataView</returns>
    ''' <remarks></remarks>
    Private Function BindGrid(ByVal strSearch As String) As DataView
        ' Search version of BindGrid. It reloads the same flat list, filters it across the text
        ' columns and the numeric ID, then HTML-encodes names in the filtered copy.
        Dim uv As New DataView
        Try
            If strProjectId = Nothing Then
                dt = objTasks.GetTaskDataTable(True, _
                                                 "", _
                                                 0, _
                                                 "", _
                                                 "", _
                                                 "", _
                                                 "", _
                                                 "", _
                                                 "", _
                                                 "", _
                                                0, _
                                                0, _
                                                #1/1/1900#, _
                                                #1/1/1900#, _
                                                "", _
                                                "", _
                                                Nothing, _
                                                Nothing, _
                                                Nothing, _
                                                Nothing, _
                                                Nothing, _
                                                0, _
                                                Nothing, _
                                                0, _
                                                "", _
                                                "", _
                                                Nothing, _
                                                "", _
                                                Nothing, _
                                                #1/1/1900#, _
                                                #1/1/1900#, _
                                                "", _
                                                #1/1/1900#, _
                                                #1/1/1900#, _
                                                "", _
                                                #1/1/1900#, _
                                                "", _
                                                Session("ses_objEmployee").AccountId.ToString, _
                                                "", "", "", "", "", "", "", "", "", "", "", strField, strJoin, "", Session("ses_objEmployee").EmployeeId.ToString)
            Else
                dt = objTasks.GetTaskDataTable(True, _
                                                 "", _
                                                 0, _
                                                 strProjectId, _
                                                 "", _
                                                 "", _
                                                 "", _
                                                 "", _
                                                 "", _
                                                 "", _
                                                0, _
                                                0, _
                                                #1/1/1900#, _
                                                #1/1/1900#, _
                                                "", _
                                                "", _
                                                Nothing, _
                                                Nothing, _
                                                Nothing, _
                                                Nothing, _
                                                Nothing, _
                                                0, _
                                                Nothing, _
                                                0, _
                                                "", _
                                                "", _
                                                Nothing, _
                                                "", _
                                                Nothing, _
                                                #1/1/1900#, _
                                                #1/1/1900#, _
                                                "", _
                                                #1/1/1900#, _
                                                #1/1/1900#, _
                                                "", _
                                                #1/1/1900#, _
                                                "", _
                                                Session("ses_objEmployee").AccountId.ToString, _
                                                "", "", "", "", "", "", "", "", "", "", "", strField, strJoin, "", Session("ses_objEmployee").EmployeeId.ToString)
            End If

        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try


        ' The filter is applied to the raw names before encoding. A search for "&" matches the
        ' stored character rather than its encoded entity.
        uv = New DataView
        uv.Table = dt
        uv.Sort = String.Empty
        Dim strNew As String
        Dim objRegex As Regex
        strNew = strSearch
        ' Only the digits of the search are kept for the ID match. "T-12a" becomes "12" and
        ' matches ID 12.
        objRegex = New Regex("[^0-9]")
        strNew = objRegex.Replace(strNew, "")
        Dim intNumber As Integer
        ' When no digits remain, TryParse fails and intNumber stays 0, so the clause becomes "ID
        ' in (0)". That matches a task only if its stored ID is 0.
        Integer.TryParse(strNew, intNumber)

        ' Quotes are doubled so the search cannot close the filter's string literal. [, ], * and %
        ' are wrapped in brackets so they match literally inside LIKE; for example "50%" becomes
        ' "50[%]".
        Dim strFilterSearch As String = Regex.Replace(strSearch.Replace("'", "''"), "[\[\]\*%]", "[$0]")
        ' Rows match when any listed text column contains the search anywhere, or when ID equals
        ' the digits extracted above.
        uv.RowFilter = "TaskCode LIKE '%" + strFilterSearch + "%' Or TaskName LIKE '%" + strFilterSearch + "%' Or StartDate LIKE '%" + strFilterSearch + "%' Or DueDate LIKE '%" + strFilterSearch + "%' Or TaskStatusName LIKE '%" + strFilterSearch + "%' Or PriorityName LIKE '%" + strFilterSearch + "%' Or StatusName LIKE '%" + strFilterSearch + "%' Or ID in (" & intNumber & ")"
        ' ToTable copies only the filtered rows, in view order, into a new table. The encoding
        ' loop below therefore changes only that copy.
        dt = uv.ToTable()
        For Each objRow As DataRow In dt.Rows
            objRow.Item("TaskName") = HttpUtility.HtmlEncode(objRow.Item("TaskName").ToString)
        Next
        Return dt.DefaultView
    End Function

    ''' <summary>
    ''' Search Click
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSearch.Click
        ' An empty search box falls back to the unfiltered, sorted list.
        Dim strSearch As String = txtSearch.Text.ToString()
        If strSearch.Length > 0 Then
            Grd.DataSource = BindGrid(strSearch)
        Else
            Grd.DataSource = BindGrid()
        End If
        Grd.DataBind()
        ClearValue()
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Clear Values
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClearValue()
        ' Returns the form to add mode: clears inputs, selections and the stored parent id, shows
        ' Save and Save More, and hides Update and Delete. Callers that need the team list must
        ' call AssignEmployee afterwards, because the checkbox items are removed here.
        txtID.Text = ""
        chkAssignedTo.SelectedIndex = -1
        txtParentTask.Text = ""
        Me.ViewState("PARENTTASKID") = Nothing
        'chkMilestone Id
        ddMilestone.SelectedIndex = -1
        txtTaskCode.Text = ""
        txtTaskName.Text = ""
        txtTaskDesciption.Text = ""
        'chkTaskType Id
        ddTaskType.SelectedIndex = -1
        txtDuration.Text = ""
        txtCompletedPersentage.Text = ""
        txtStartDate.Text = ""
        txtDueDate.Text = ""
        'chkTaskStatus Id
        ddTaskStatus.SelectedIndex = -1
        'chkPriority Id
        ddPriority.SelectedIndex = -1
        chkAllEmployeeTask.Checked = False
        chkCompleted.Checked = False
        chkParentTask.Checked = False
        chkBillable.Checked = False
        'chkEstimatedCostCurrency Id
        ddEstimatedCostCurrency.SelectedValue = Session("ses_objEmployee").Account.CurrencyId.ToString
        txtEstimatedCost.Text = ""
        txtEstimatedTime.Text = ""
        'chkWorkType Id
        ddWorkType.SelectedIndex = -1
        'chkEmployeeRateCurrency Id
        ddEmployeeRateCurrency.SelectedValue = Session("ses_objEmployee").Account.CurrencyId.ToString
        txtEmployeeRate.Text = ""
        'chkBillingRateCurrency Id
        ddBillingRateCurrency.SelectedValue = Session("ses_objEmployee").Account.CurrencyId.ToString
        txtBillingRate.Text = ""
        txtBillingRateStartDate.Text = ""
        txtBillingRateEndDate.Text = ""
        'rdChk status id
        radStatus.SelectedIndex = 1

        ' Clearing IDExpr ends edit mode. The update and delete handlers stop at once while it is
        ' Nothing, and GetValuse treats the next save as a new task.
        Grd.SelectedIndex = -1
        Me.ViewState("IDExpr") = Nothing
        ' The currency lists were set just above to the account's base currency; assigning a
        ' SelectedValue that is not among a list's items raises an exception. The checkbox items
        ' removed here are rebuilt by AssignEmployee.
        chkAssignedTo.Items.Clear()
        imgSave.Visible = True
        btnSaveMore.Visible = True
        imgDelete.Visible = False
        imgupdate.Visible = False
        ' The billing rate defaults to the project's DefaultBillingRate. In personal mode
        ' objProject is a new, unloaded project, so its default value is used.
        txtBillingRate.Text = objProject.DefaultBillingRate
    End Sub

    ''' <summary>
    ''' Selected Value Set Controls
    ''' </summary>
    ''' <param name="strID">String Task Id</param>
    ''' <remarks></remarks>
    Private Sub SetValue(ByVal strID As String)
        ' Loads the task and fills every form control from it, then switches the buttons to edit
        ' mode. The lookup lists are rebuilt after loading because the milestone and team lists
        ' depend on the task's project in personal mode.
        Try
            objTask = objTasks.GetById(strID)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' These run before IDExpr is stored for the new selection. If an earlier selection is
        ' still in ViewState, the lists are queried with an empty status filter; otherwise with
        ' the fixed GUID.
        MilestoneDropDown()
        TaskTypeDropDown()
        TaskStatusDropDown()
        PriorityDropDown()
        EstimatedCostCurrencyDropDown()
        WorkTypeDropDown()
        EmployeeRateCurrencyDropDown()
        BillingRateCurrencyDropDown()
        ' Zero and the 1900 date are treated as "not set" and shown as empty boxes. GetValuse
        ' turns empty boxes back into 0 and 1900, so values round-trip.
        txtID.Text = IIf(objTask.ID = 0, "", objTask.ID)
        ' The parent id goes into ViewState, the same place the tree selection writes. GetValuse
        ' reads it back, so the parent is kept on save unless a new tree node is picked.
        txtParentTask.Text = objTask.objParentTask.TaskName
        Me.ViewState("PARENTTASKID") = objTask.ParentTaskId.ToString
        'Milestone Id
        MilestoneDropDown()
        SetMilestoneDropdown()
        txtTaskCode.Text = objTask.TaskCode.ToString
        txtTaskName.Text = objTask.TaskName.ToString
        txtTaskDesciption.Text = objTask.TaskDesciption.ToString
        'Task Type Id
        SetTaskTypeDropdown()
        txtDuration.Text = IIf(objTask.Duration = 0, "", objTask.Duration)
        txtCompletedPersentage.Text = IIf(objTask.CompletedPersentage = 0, "", objTask.CompletedPersentage)
        ' Dates are shown with ToShortDateString, which uses the current culture. The save path
        ' converts the text back with implicit conversion under the same culture.
        txtStartDate.Text = IIf((objTask.StartDate = #1/1/1900#), "", objTask.StartDate.ToShortDateString)
        txtDueDate.Text = IIf((objTask.DueDate = #1/1/1900#), "", objTask.DueDate.ToShortDateString)
        'Task Status Id
        SetTaskStatusDropdown()
        'Priority Id
        SetPriorityDropdown()
        chkAllEmployeeTask.Checked = objTask.AllEmployeeTask
        chkCompleted.Checked = objTask.Completed
        chkParentTask.Checked = objTask.ParentTask
        chkBillable.Checked = objTask.Billable
        'EstimatedCost Currency Id
        SetEstimatedCostCurrencyDropdown()
        txtEstimatedCost.Text = IIf(objTask.EstimatedCost = 0, "", objTask.EstimatedCost)
        txtEstimatedTime.Text = IIf(objTask.EstimatedTime = 0, "", objTask.EstimatedTime)
        'WorkType Id
        SetWorkTypeDropdown()
        'EmployeeRate Currency Id
        SetEmployeeRateCurrencyDropdown()
        txtEmployeeRate.Text = IIf(objTask.EmployeeRate = 0, "", objTask.EmployeeRate)
        'BillingRate Currency Id
        SetBillingRateCurrencyDropdown()
        txtBillingRate.Text = IIf(objTask.BillingRate = 0, "", objTask.BillingRate)
        txtBillingRateStartDate.Text = IIf((objTask.BillingRateStartDate = #1/1/1900#), "", objTask.BillingRateStartDate.ToShortDateString)
        txtBillingRateEndDate.Text = IIf((objTask.BillingRateEndDate = #1/1/1900#), "", objTask.BillingRateEndDate.ToShortDateString)

        ' Selects the radio item matching the task's StatusId. If the status is not in the list,
        ' the previous selection stays.
        SetValuesStatus(objTask.StatusId.ToString)

        ' Rebuilds the team checkboxes now that objTask has a TaskId, so current members come back
        ' ticked.
        AssignEmployee()

        imgSave.Visible = False
        btnSaveMore.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True
        ' The task name is JavaScript-encoded so quotes or line breaks in it cannot break the
        ' confirm() string. Returning false from confirm cancels the delete postback.
        imgDelete.Attributes("onclick") = "javascript:return confirm('Delete Task named " + HttpUtility.JavaScriptStringEncode(objTask.TaskName) + " ?')"
    End Sub

    ''' <summary>
    ''' Assign Employee to CheckBox List
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AssignEmployee()
        ' Rebuilds the checkbox list from the project team. For a stored task, each employee is
        ' ticked when a task-team record exists for them; for a new task all boxes start unticked.
        chkAssignedTo.Items.Clear()
        Dim objProjectTeam As New ProjectTeam
        Dim objProjectTeams As New ProjectTeams
        Dim arramount As New ArrayList
        ' Team members come from the query project, or from the loaded task's project in personal
        ' mode. If objTask was never loaded, that is its empty ProjectId.
        arramount = objProjectTeams.GetProjectTeams(True, "", IIf(strProjectId = Nothing, objTask.ProjectId.ToString, strProjectId), "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "")
        Dim li As ListItem
        For Each objProjectTeam In arramount
            li = New ListItem
            li.Value = objProjectTeam.EmployeeId.ToString
            li.Text = objProjectTeam.Employee().FullName
            ' Ticking runs one task-team query per team member, so building the list makes one
            ' database call for each employee.
            If objTask.TaskId <> Nothing Then
                li.Selected = IsEmployeeAssigne(objProjectTeam.EmployeeId.ToString, objTask.TaskId.ToString)
            End If
            chkAssignedTo.Items.Add(li)
        Next
        chkAssignedTo.DataBind()
    End Sub

    ''' <summary>
    ''' Is Employee Assigne
    ''' </summary>
    ''' <param name="intEmployeeId"></param>
    ''' <param name="intTaskId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsEmployeeAssigne(ByVal intEmployeeId As String, ByVal intTaskId As String) As Boolean
        ' True when the task-team query for this task and employee returns at least one record.
        ' Despite their names, both parameters are GUID strings.
        Dim bRetValue As Boolean = False
        If objTaskTeams.GetTaskTeams(True, "", intTaskId, intEmployeeId, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "").Count > 0 Then
            bRetValue = True
        End If
        Return bRetValue
    End Function

    ''' <summary>
    ''' Assigned Employee Names
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AssignEmployee(ByVal gudTaskId As Guid) As String
        ' Joins the full names of the task's team members with ", " and adds no separator after
        ' the last one. Three members give "A, B, C"; none gives an empty string.
        Dim strAssignEmployee As String = ""
        Dim i As Integer = 0
        Dim arramount As New ArrayList
        Dim objTaskTeam As New TaskTeam
        arramount = objTaskTeams.GetTaskTeams(True, "", gudTaskId.ToString, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "")
        For Each objTaskTeam In arramount
            ' i counts the names already added, so the IIf leaves out the comma only when i
            ' reaches Count - 1, the last entry.
            strAssignEmployee = strAssignEmployee + objTaskTeam.Employee().FullName & IIf(i = arramount.Count - 1, "", ", ")
            i = i + 1
        Next
        Return strAssignEmployee
    End Function

    ''' <summary>
    ''' Save TaskTeam
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SaveTaskTeam()
        ' Writes the checkbox state to the task-team records one employee at a time. It must run
        ' after SaveValues, because it uses objTask.TaskId, and for a new task that id exists only
        ' once Save has returned the stored task.
        Dim i As Integer = 0
        Dim arramount As New ArrayList
        Dim strEmployeeId As String = ""
        Dim bChecked As Boolean
        For i = 0 To chkAssignedTo.Items.Count - 1
            strEmployeeId = chkAssignedTo.Items(i).Value
            ' Looks up an existing record for this task and employee. The first match is reused;
            ' otherwise a new TaskTeam is prepared.
            arramount = objTaskTeams.GetTaskTeams(True, "", objTask.TaskId.ToString, strEmployeeId, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "")
            bChecked = chkAssignedTo.Items(i).Selected
            If arramount.Count > 0 Then
                objTaskTeam = arramount(0)
            Else
                objTaskTeam = New TaskTeam
            End If

            ' An existing member who is now unticked gets a fixed status GUID and modification
            ' stamps. An unticked employee with no record is skipped, so no record is created for
            ' them.
            If arramount.Count <> 0 And Not bChecked Then
                objTaskTeam.StatusId = New Guid("30c0ecbb-ef4c-405f-96c1-e18f5be92439")
                ' All stamps use the employee's own time zone, looked up by id.
                ' FindSystemTimeZoneById throws if the stored value is not a time zone id known to
                ' the server.
                objTaskTeam.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                objTaskTeam.ModificationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                objTaskTeam.ModifyById = Session("ses_objEmployee").EmployeeId
                Try
                    objTaskTeams.Save(objTaskTeam, False, True)
                Catch oTSException As TSException
                    Session("ses_objException") = oTSException
                    Response.Redirect("ErrorPage.aspx")
                End Try
            ElseIf bChecked Then
                ' A ticked employee gets a different fixed status GUID and is saved. The creation
                ' stamps are written even when an existing record is reused, so re-saving a ticked
                ' member resets its CreationDate.
                objTaskTeam.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
                objTaskTeam.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                objTaskTeam.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                objTaskTeam.CreatedById = Session("ses_objEmployee").EmployeeId
                objTaskTeam.AccountId = Session("ses_objEmployee").AccountId
                objTaskTeam.EmployeeId = New Guid(strEmployeeId)
                objTaskTeam.TaskId = objTask.TaskId
                Try
                    objTaskTeams.Save(objTaskTeam, False, True)
                Catch oTSException As TSException
                    Session("ses_objException") = oTSException
                    Response.Redirect("ErrorPage.aspx")
                End Try
            End If

        Next
    End Sub

    'btnback Click
    Private Sub btnback_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnback.Click
        ' The FromProject query flag chooses which page to return to; without it the employee
        ' project list is used.
        If Request.QueryString("FromProject") = Nothing Then
            Response.Redirect("EmployeeProject.aspx")
        Else
            Response.Redirect("Project.aspx")
        End If

    End Sub

    ''' <summary>
    ''' Update Button Click
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub imgupdate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgupdate.Click
        ' Update needs a selected task. After ClearValue or a fresh load IDExpr is Nothing, and
        ' the click does nothing.
        If Me.ViewState("IDExpr") Is Nothing Then
            Exit Sub
        End If
        Try
            ' The stored task is reloaded first. CheckDate compares its saved dates with the form,
            ' and GetValuse then copies the form values over it.
            objTask = objTasks.GetById(Me.ViewState("IDExpr").ToString)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' Picking the task itself as its own parent only shows LabParentTask, and nothing is
        ' saved.
        If Me.ViewState("PARENTTASKID") = objTask.TaskId.ToString Then
            LabParentTask.Visible = True
        Else
            ' A blank start box falls back to the stored start date, so CheckDate sees no start
            ' change. IIf evaluates both branches, and the text is converted to a Date using the
            ' current culture.
            StartDateForCheck = IIf(txtStartDate.Text = "", objTask.StartDate, txtStartDate.Text)
            If txtDueDate.Text <> "" Then
                EndDateForCheck = Date.Parse(txtDueDate.Text)
            End If
            ' Must run before GetValuse overwrites objTask's dates, because it measures the shift
            ' as the difference between the stored and the typed dates.
            CheckDate()
            ' GetValuse with True; the shown body of GetValuse does not read its bEdit argument.
            GetValuse(True)
            SaveValues()
            SaveTaskTeam()
            ClearValue()
            upAddIn.Visible = False
            DataGrid()
            LoadTreeView()
            Grd.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Cancel Button Click
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        ' Refills the team checkboxes after ClearValue emptied them. objTask is new at this point,
        ' so every box is unticked.
        ClearValue()
        AssignEmployee()
        upAddIn.Visible = False
    End Sub

    ''' <summary>
    ''' Add Button Click
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click
        ClearValue()
        ' The suggested ID is whatever IDCheck returns for the account and project, plus one; for
        ' example 41 gives 42. The user can overwrite it, and txtID_TextChanged then checks the
        ' typed value.
        Dim intIDCheck As Integer = objTasks.IDCheck(Session("ses_objEmployee").AccountId.ToString, strProjectId) + 1
        txtID.Text = intIDCheck.ToString
        AssignEmployee()
        upAddIn.Visible = True
    End Sub

    ''' <summary>
    ''' Delete Button Click
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub imgDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgDelete.Click
        ' Delete works on the selected task only. Without IDExpr nothing happens.
        If Me.ViewState("IDExpr") Is Nothing Then
            Exit Sub
        End If
        Try
            ' Deletion sets the task's status to a fixed GUID through SetStatusGUID. The task
            ' returned by that call replaces objTask, and SaveValues stores it.
            objTask = objTasks.SetStatusGUID(Me.ViewState("IDExpr").ToString, "30c0ecbb-ef4c-405f-96c1-e18f5be92439")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' The form is not read before saving, so only the status change is persisted. SaveTaskTeam
        ' still applies the checkbox state as it was posted.
        SaveValues()
        SaveTaskTeam()
        ClearValue()
        upAddIn.Visible = False
        DataGrid()

        LoadTreeView()
        Grd.Focus()
    End Sub

    ''' <summary>
    ''' Save Button Click
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub imgSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgSave.Click
        ' Same date capture as update. For a new task, objTask is still the empty task created for
        ' this request, so CheckDate returns at once.
        StartDateForCheck = IIf(txtStartDate.Text = "", objTask.StartDate, txtStartDate.Text)
        If txtDueDate.Text <> "" Then
            EndDateForCheck = Date.Parse(txtDueDate.Text)
        End If
        ' Runs before GetValuse fills objTask from the form; for an add it exits early because
        ' TaskId is empty.
        CheckDate()
        GetValuse()
        SaveValues()
        SaveTaskTeam()
        ClearValue()
        upAddIn.Visible = False
        DataGrid()

        LoadTreeView()
        Grd.Focus()
    End Sub

    ''' <summary>
    ''' Check Date
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CheckDate()
        ' Shifts related dates by as many days as the task's start or due date moved. A start
        ' change moves the project start and each ancestor task's start; a due change moves the
        ' project due date, the milestone date if one is set, and each ancestor's due date. Every
        ' change is saved immediately.
        Dim objProject As New TTS.Project
        Dim objProjectMilestone As New TTS.ProjectMilestone
        Dim objCheckTask As New TTS.Task
        Dim objProjects As New Projects
        Dim objProjectMilestones As New ProjectMilestones
        Dim objTasks As New Tasks
        Dim strDueDate As String = txtDueDate.Text
        ' A new task (add) has no stored dates to shift the project by.
        If objTask.TaskId = Guid.Empty Then Exit Sub
        ' The project, milestone and parent are read through objTask's navigation properties.
        ' Milestone and parent are kept only when their ids are not the empty GUID, so unset links
        ' are never saved.
        objProject = objTask.Project
        If objTask.Milestone.ProjectMilestoneId <> Guid.Parse("00000000-0000-0000-0000-000000000000") Then
            objProjectMilestone = objTask.Milestone
        End If
        If objTask.objParentTask.TaskId <> Guid.Parse("00000000-0000-0000-0000-000000000000") Then
            objCheckTask = objTask.objParentTask
        End If
        ' Stored start earlier than typed start means a move forward. For example, stored 3/1 and
        ' typed 3/4 give Days = 3, and the project start moves three days later.
        If objTask.StartDate < StartDateForCheck Then
            ' TotalDays is a Double; assigning it to an Integer rounds to the nearest whole day,
            ' with halves going to the even number.
            Dim Days As Integer = (StartDateForCheck - objTask.StartDate).TotalDays
            objProject.StartDate = objProject.StartDate.AddDays(Days)
            objProjects.Save(objProject, True, True)
            ' Each pass shifts the current ancestor, saves it, and steps to its parent. The loop
            ' ends when the current task's parent has an empty ParentTaskId. A pass whose task id
            ' is empty makes no change.
            Do
                If objCheckTask.TaskId <> Guid.Parse("00000000-0000-0000-0000-000000000000") Then
                    objCheckTask.StartDate = objCheckTask.StartDate.AddDays(Days)
                    objTasks.Save(objCheckTask, True, True)
                    objCheckTask = objCheckTask.objParentTask
                End If
            Loop Until objCheckTask.objParentTask.ParentTaskId = Guid.Parse("00000000-0000-0000-0000-000000000000")
        ElseIf objTask.StartDate > StartDateForCheck Then
            ' Stored start later than typed start means a move back. The positive gap is negated;
            ' for example, stored 3/10 and typed 3/7 give Days = -3.
            Dim Days As Integer = (objTask.StartDate.Subtract(StartDateForCheck)).TotalDays
            Days = Days * (-1)
            objProject.StartDate = objProject.StartDate.AddDays(Days)
            objProjects.Save(objProject, True, True)
            Do
                If objCheckTask.TaskId <> Guid.Parse("00000000-0000-0000-0000-000000000000") Then
                    objCheckTask.StartDate = objCheckTask.StartDate.AddDays(Days)
                    objTasks.Save(objCheckTask, True, True)
                    objCheckTask = objCheckTask.objParentTask
                End If

            Loop Until objCheckTask.objParentTask.ParentTaskId = Guid.Parse("00000000-0000-0000-0000-000000000000")
        End If

        ' The due-date shift runs only when the stored due date is set and the due box is filled.
        ' The stored date is compared with its short-date text "1/1/1900", which matches only
        ' under a culture whose short dates print in that form.
        If objTask.DueDate.ToShortDateString <> "1/1/1900" AndAlso strDueDate <> "" Then
            If objTask.DueDate < EndDateForCheck Then
                Dim Days As Integer = (EndDateForCheck.Subtract(objTask.DueDate)).TotalDays
                objProject.DueDate = objProject.DueDate.AddDays(Days)
                objProjects.Save(objProject, True, True)
                ' The milestone date moves by the same number of days as the due date, but only
                ' when the task has a milestone.
                If objProjectMilestone.ProjectMilestoneId <> Guid.Parse("00000000-0000-0000-0000-000000000000") Then
                    objProjectMilestone.MilestoneDate = objProjectMilestone.MilestoneDate.AddDays(Days)
                    objProjectMilestones.Save(objProjectMilestone, True, True)
                End If
                Do
                    If objCheckTask.TaskId <> Guid.Parse("00000000-0000-0000-0000-000000000000") Then
                        objCheckTask.DueDate = objCheckTask.DueDate.AddDays(Days)
                        objTasks.Save(objCheckTask, True, True)
                        objCheckTask = objCheckTask.objParentTask
                    End If

                Loop Until objCheckTask.objParentTask.ParentTaskId = Guid.Parse("00000000-0000-0000-0000-000000000000")
            ElseIf objTask.DueDate > EndDateForCheck Then
                Dim Days As Integer = (objTask.DueDate.Subtract(EndDateForCheck)).TotalDays
                Days = Days * (-1)
                objProject.DueDate = objProject.DueDate.AddDays(Days)
                objProjects.Save(objProject, True, True)
                If objProjectMilestone.ProjectMilestoneId <> Guid.Parse("00000000-0000-0000-0000-000000000000") Then
                    objProjectMilestone.MilestoneDate = objProjectMilestone.MilestoneDate.AddDays(Days)
                    objProjectMilestones.Save(objProjectMilestone, True, True)
                End If
                Do
                    If objCheckTask.TaskId <> Guid.Parse("00000000-0000-0000-0000-000000000000") Then
                        objCheckTask.DueDate = objCheckTask.DueDate.AddDays(Days)
                        objTasks.Save(objCheckTask, True, True)
                        objCheckTask = objCheckTask.objParentTask
                    End If
                Loop Until objCheckTask.objParentTask.ParentTaskId = Guid.Parse("00000000-0000-0000-0000-000000000000")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Save More Button Click
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnSaveMore_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSaveMore.Click
        ' Saves and stays in add mode, then suggests the next ID so another task can be entered at
        ' once. CheckDate is not called on this path.
        GetValuse()
        SaveValues()
        SaveTaskTeam()
        ClearValue()
        ' Same next-ID suggestion as btnAdd_Click; the form was cleared just before.
        Dim intIDCheck As Integer = objTasks.IDCheck(Session("ses_objEmployee").AccountId.ToString, strProjectId) + 1
        txtID.Text = intIDCheck.ToString
        DataGrid()
        LoadTreeView()
    End Sub

    ''' <summary>
    ''' Get Values from Controls
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)
        ' Chooses between edit and create. For an edit, a changed status goes through
        ' SetStatusGUID, whose returned task replaces objTask before the other fields are copied
        ' onto it.
        If Me.ViewState("IDExpr") IsNot Nothing Then
            objTask.TaskId = New Guid(Me.ViewState("IDExpr").ToString)
            ' Parsing the selected status value as a GUID needs a selected radio item. ClearValue
            ' and FillStatusRadioList both select one.
            If objTask.StatusId <> New Guid(radStatus.SelectedItem.Value) Then
                objTask = objTasks.SetStatusGUID(Me.ViewState("IDExpr").ToString, radStatus.SelectedItem.Value)
            End If
            objTask.ModificationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objTask.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
        Else
            ' For a new task the status, its change date and the creator stamps are set here; the
            ' edit branch sets modification stamps instead.
            objTask.StatusId = New Guid(radStatus.SelectedItem.Value)
            objTask.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objTask.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
            objTask.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        End If
        objTask.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
        ' An empty box becomes 0; any other text is converted implicitly to an integer.
        ' Non-numeric text raises a conversion exception here, which no Try block catches.
        objTask.ID = IIf(txtID.Text = "", 0, txtID.Text)
        ' ProjectId is overwritten only in project mode. In personal mode the task keeps the
        ' project it was loaded with.
        If strProjectId IsNot Nothing Then
            objTask.ProjectId = New Guid(strProjectId)
        End If

        ' No stored parent means top level, written as the empty GUID. The grid and the tree treat
        ' that value as a root.
        objTask.ParentTaskId = New Guid(IIf(Me.ViewState("PARENTTASKID") Is Nothing, "00000000-0000-0000-0000-000000000000", Me.ViewState("PARENTTASKID")).ToString)
        'Milestone Id
        objTask.MilestoneId = DropDownValue(ddMilestone)
        objTask.TaskCode = txtTaskCode.Text.ToString
        objTask.TaskName = txtTaskName.Text.ToString
        objTask.TaskDesciption = txtTaskDesciption.Text.ToString
        'Task Type Id
        objTask.TaskTypeId = DropDownValue(ddTaskType)
        ' Numeric boxes follow the same rule as ID: empty saves 0, which SetValue shows again as
        ' an empty box.
        objTask.Duration = IIf(txtDuration.Text = "", 0, txtDuration.Text)
        objTask.CompletedPersentage = IIf(txtCompletedPersentage.Text = "", 0, txtCompletedPersentage.Text)
        ' An empty date box saves the 1900 date that the queries and SetValue treat as "no date".
        objTask.StartDate = IIf(txtStartDate.Text = "", #1/1/1900#, txtStartDate.Text)
        objTask.DueDate = IIf(txtDueDate.Text = "", #1/1/1900#, txtDueDate.Text)
        'Task Status Id
        objTask.TaskStatusId = DropDownValue(ddTaskStatus)
        'Priority Id
        objTask.PriorityId = DropDownValue(ddPriority)
        objTask.AllEmployeeTask = chkAllEmployeeTask.Checked
        ' AllProjectTask is always written as False from this page.
        objTask.AllProjectTask = False
        objTask.Completed = chkCompleted.Checked
        objTask.ParentTask = chkParentTask.Checked
        objTask.Billable = chkBillable.Checked
        'EstimatedCost Currency Id
        objTask.EstimatedCostCurrencyId = DropDownValue(ddEstimatedCostCurrency)
        objTask.EstimatedCost = IIf(txtEstimatedCost.Text = "", 0, txtEstimatedCost.Text)
        objTask.EstimatedTime = IIf(txtEstimatedTime.Text = "", 0, txtEstimatedTime.Text)
        'WorkType Id
        objTask.WorkTypeId = DropDownValue(ddWorkType)
        'EmployeeRate Currency Id
        objTask.EmployeeRateCurrencyId = DropDownValue(ddEmployeeRateCurrency)
        objTask.EmployeeRate = IIf(txtEmployeeRate.Text = "", 0, txtEmployeeRate.Text)
        'BillingRate Currency Id
        objTask.BillingRateCurrencyId = DropDownValue(ddBillingRateCurrency)
        objTask.BillingRate = IIf(txtBillingRate.Text = "", 0, txtBillingRate.Text)
        objTask.BillingRateStartDate = IIf(txtBillingRateStartDate.Text = "", #1/1/1900#, txtBillingRateStartDate.Text)
        objTask.BillingRateEndDate = IIf(txtBillingRateEndDate.Text = "", #1/1/1900#, txtBillingRateEndDate.Text)

    End Sub

    ''' <summary>
    ''' Save to Database
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SaveValues()
        Try
            ' The task returned by Save replaces objTask, giving SaveTaskTeam the stored TaskId.
            ' Only TSException is caught; other exceptions propagate.
            objTask = objTasks.Save(objTask, True, True)
        Catch oTSException As TSException
            Session("ses_objException") = oTSException
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Dropdown Value
    ''' </summary>
    ''' <param name="dd">DropDownList</param>
    ''' <returns>GUID Value</returns>
    ''' <remarks></remarks>
    Private Function DropDownValue(ByRef dd As DropDownList) As Guid
        ' Returns the selected item's value as a GUID, or the empty GUID when the list has no
        ' items. A non-GUID item value would throw.
        Dim drpValue As Guid
        If dd.Items.Count > 0 Then
            drpValue = New Guid(dd.SelectedItem.Value)
        End If
        Return drpValue
    End Function

#Region "Export"

    ''' <summary>
    ''' Exports every task, not only the current grid page: LoadGridView(False) is bound to a new
    ''' DataGrid, and its HTML is sent as a .doc attachment. Response.End stops the rest of the page
    ''' from rendering into the file.
    ''' </summary>
    Private Sub btnWord_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs) Handles btnWord.Click
        Dim objResponse As HttpResponse = System.Web.HttpContext.Current.Response

        objResponse.Clear()
        objResponse.Charset = ""
        ' The body is HTML rendered from the grid; only the content type and file name tell the
        ' client to open it in a word processor. Task names keep the bold, underline and indent
        ' markup that LoadGridView added.
        objResponse.ContentType = "application/vnd.ms-word "
        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)

                'To Export all pages
                Dim dtGrid As New DataGrid
                Try
                    dtGrid.DataSource = LoadGridView(False)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try

                dtGrid.DataBind()

                ' RenderControl on a DataGrid that is not in the page's control tree writes its
                ' table HTML into the StringWriter without rendering the page.
                dtGrid.RenderControl(hw)

                objResponse.Write(sw.ToString())
                ' Ends the response at once, so nothing after this point, including the page's
                ' normal output, reaches the download.
                objResponse.[End]()
            End Using
        End Using
    End Sub

    Private Sub btnExcel_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs) Handles btnExcel.Click
        Dim objResponse As HttpResponse = System.Web.HttpContext.Current.Response

        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/vnd.ms-excel"
        objResponse.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)

                'To Export all pages
                Dim dtGrid As New DataGrid
                Try
                    dtGrid.DataSource = LoadGridView(False)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try

                dtGrid.DataBind()

                dtGrid.RenderControl(hw)

                objResponse.Write(sw.ToString())
                objResponse.[End]()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Renders the same export grid to HTML, then has iTextSharp's HTMLWorker parse that HTML into
    ''' an A4 PDF written straight to the response stream.
    ''' </summary>
    Private Sub btnPDF_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs) Handles btnPDF.Click

        Dim objResponse As HttpResponse = System.Web.HttpContext.Current.Response

        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/pdf"
        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)

                'To Export all pages
                Dim dtGrid As New DataGrid
                Try
                    dtGrid.DataSource = LoadGridView(False)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try

                dtGrid.DataBind()

                dtGrid.RenderControl(hw)
                Dim sr As New StringReader(sw.ToString())

                ' A4 page with left, right and top margins of 10 points and no bottom margin.
                Dim pdfdoc As New iTextSharp.text.Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New iTextSharp.text.html.simpleparser.HTMLWorker(pdfdoc)
                iTextSharp.text.pdf.PdfWriter.GetInstance(pdfdoc, objResponse.OutputStream)
                pdfdoc.Open()
                htmlparser.Parse(sr)
                pdfdoc.Close()
                objResponse.[End]()
            End Using
        End Using


    End Sub


    ''' <summary>
    ''' Writes the export table as CSV. The header line lists the column names and each data line
    ''' lists every cell in quotes; both lines end with a trailing comma.
    ''' </summary>
    Private Sub btnCSV_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "

        Dim dtEvents As New DataTable
        Dim sb As New System.Text.StringBuilder

        Try
            dtEvents = LoadGridView(False)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        For k As Integer = 0 To dtEvents.Columns.Count - 1
            ' Column names are written unquoted, so they must not contain commas.
            sb.Append(dtEvents.Columns(k).ColumnName + ",")
        Next
        sb.Append(vbCrLf)

        For i As Integer = 0 To dtEvents.Rows.Count - 1

            For k As Integer = 0 To dtEvents.Columns.Count - 1
                ' Embedded quotes are doubled inside the quoted field, so a value He said "hi" is
                ' written as "He said ""hi""". Task names carry the HTML markup and entities added
                ' by LoadGridView.
                sb.Append("""" & dtEvents.Rows(i)(k).ToString().Replace("""", """""") & """,")
            Next

            sb.Append(vbCrLf)
        Next
        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.[End]()
    End Sub

#End Region

#Region "TreeView"


    ''' <summary>
    ''' Builds the parent-task picker from a flat query of TaskId, ParentTaskId and TaskName, linked
    ''' by the same self-relation as the grid. It runs after every save so new tasks can be chosen
    ''' as parents.
    ''' </summary>
    Private Sub LoadTreeView()
        tvParentTask.Nodes.Clear()
        Dim objDataSet As New DataSet
        ' Only the three columns the tree needs are selected, and no joins are passed.
        Dim strField() As String = {"tblTask.TaskId", "tblTask.ParentTaskId", "tblTask.TaskName"}

        If strProjectId = Nothing Then
            ' Both calls pass an empty string as the last argument, where the grid queries pass
            ' the employee id.
            objDataSet.Tables.Add(objTasks.GetTaskDataTable(True, "", 0, "", "", "", "", "", "", "", 0, 0, #1/1/1900#, #1/1/1900#, "", "", Nothing, Nothing, Nothing, Nothing, Nothing, 0, Nothing, 0, "", "", Nothing, "", Nothing, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", strField, Nothing, "", "").Copy)
        Else
            objDataSet.Tables.Add(objTasks.GetTaskDataTable(True, "", 0, strProjectId, "", "", "", "", "", "", 0, 0, #1/1/1900#, #1/1/1900#, "", "", Nothing, Nothing, Nothing, Nothing, Nothing, 0, Nothing, 0, "", "", Nothing, "", Nothing, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", strField, Nothing, "", "").Copy)
        End If


        If Not objDataSet.Relations.Contains("SelfRefenceRelation") Then
            objDataSet.Relations.Add("SelfRefenceRelation", objDataSet.Tables(0).Columns("TaskId"), objDataSet.Tables(0).Columns("ParentTaskId"), False)
        End If

        Dim objParentDataRow As DataRow
        '------------ Populate Root Node of the Tree ----------------
        Dim objParentNode As New TreeNode

        ' The first node stands for "no parent"; its value is the empty GUID that GetValuse stores
        ' for top-level tasks.
        objParentNode.Text = "--Root--"
        objParentNode.Value = "00000000-0000-0000-0000-000000000000"

        tvParentTask.Nodes.Add(objParentNode)

        ' Top-level tasks are added beside the --Root-- node at the first level, not under it.
        ' Their children nest below them through RecursivelyLoadTree.
        For Each objParentDataRow In objDataSet.Tables(0).Rows
            '-------- Populate First Level data like Root level Items of the Tree ------
            If objParentDataRow.Item("ParentTaskId").ToString = "00000000-0000-0000-0000-000000000000" Then
                Dim ChildNode As New TreeNode

                ' Node text is HTML-encoded for display. tvParentTask_SelectedNodeChanged decodes
                ' it again before copying it into the text box.
                ChildNode.Text = HttpUtility.HtmlEncode(objParentDataRow.Item("TaskName").ToString)
                ChildNode.Value = objParentDataRow.Item("TaskId").ToString
                '-------- Add Child Node to the Parent Tree Node ------
                tvParentTask.Nodes.Add(ChildNode)
                '-------- Populate Second Level or the SubLevel or the Child Level of the Tree ------
                RecursivelyLoadTree(objParentDataRow, ChildNode)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Recursively Load Tree
    ''' </summary>
    ''' <param name="oDataRow">Parent Task Datarow</param>
    ''' <param name="oNode">TreeNode</param>
    ''' <remarks></remarks>
    Private Sub RecursivelyLoadTree(ByVal oDataRow As DataRow, ByRef oNode As TreeNode)
        ' Adds each child row as a node under oNode and recurses into it, giving one node level
        ' per task level. The relation must not contain cycles.
        Dim oChildRow As DataRow
        For Each oChildRow In oDataRow.GetChildRows("SelfRefenceRelation")
            Dim ChildNode As New TreeNode
            ChildNode.Text = HttpUtility.HtmlEncode(oChildRow.Item("TaskName").ToString)
            ChildNode.Value = oChildRow.Item("TaskId").ToString
            oNode.ChildNodes.Add(ChildNode)
            RecursivelyLoadTree(oChildRow, ChildNode)
        Next
    End Sub

    Private Sub tvParentTask_SelectedNodeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tvParentTask.SelectedNodeChanged
        ' The chosen node's value is the parent id that GetValuse saves. Choosing --Root-- stores
        ' the empty GUID and makes the task top level.
        txtParentTask.Text = HttpUtility.HtmlDecode(tvParentTask.SelectedNode.Text)
        Me.ViewState("PARENTTASKID") = tvParentTask.SelectedNode.Value
    End Sub

#End Region

    ''' <summary>
    ''' Shows LabID when the typed ID parses as an integer and IDCheck, given that number, the
    ''' account and the project, returns true. Non-numeric text skips the query and keeps the label
    ''' hidden.
    ''' </summary>
    Protected Sub txtID_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim intID As Integer
        ' AndAlso short-circuits, so IDCheck is not called unless the text is a valid integer.
        Dim bCheck As Boolean = Integer.TryParse(txtID.Text.ToString, intID) AndAlso objTasks.IDCheck(intID, Session("ses_objEmployee").AccountId.ToString, strProjectId)
        If bCheck Then
            LabID.Visible = True
        Else
            LabID.Visible = False
        End If
    End Sub

End Class
